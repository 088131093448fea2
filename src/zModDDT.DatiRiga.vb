' Handles the line-entry part of the zModDDT form. It fills ComboBox2 and ComboBox4 from the
' Misura and Pagamento tables over the shared objConnection. It filters keystrokes in TextBox10,
' TextBox12 and TextBox14, and enables Button4, Button5 and Button6 only when the entered data
' allow it. Each TextChanged and SelectedIndexChanged handler re-runs the same Button5 rule, so a
' change to any field involved re-checks it. Clicking Button5 calls inserisciriga to append a row
' to DataGridView1, and only if the grid grew does aggiornatotali add that row into the totals in
' DataGridView2 and DataGridView3.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    ''' <summary>
    ''' Enabled only while TextBox10, TextBox11, TextBox12, TextBox14, ComboBox2 and ComboBox3 all
    ''' hold text and TextBox14 is not above TextBox12 times TextBox10; its click appends the line.
    ''' </summary>
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Swallows every keystroke, so ComboBox2 can only take a value picked from the list that
    ''' riempiMisura fills.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled() = True
    End Sub
    ''' <summary>
    ''' Marks every keystroke as handled, so no text can be typed into the box it serves.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True

    End Sub
    ''' <summary>
    ''' Reloads through riempidaticlienti, then allows Button6 only when DataGridView1 already holds
    ''' a row and ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Any change of CheckBox1 reloads through riempidaticlienti, the same call made on a ComboBox1
    ''' selection.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    ''' <summary>
    ''' Loads every Nome from Misura into ComboBox2. A count query first sizes the loop, then a
    ''' second reader yields that many rows; with a count of 0 the second query is skipped and the
    ''' list stays empty.
    ''' </summary>
    Private Sub riempiMisura()

        ' Any failure jumps to Err_Routine, which closes the connection and reports the error.
        On Error GoTo Err_Routine

        ComboBox2.Items.Clear()

        ' objConnection is shared across the form; it is opened here only when closed and is
        ' closed again before the routine ends.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String
        sql = "SELECT count(*) FROM Misura "
        Dim objCommand As New MySqlClient.MySqlCommand(sql, objConnection)
        Dim objReader As MySqlClient.MySqlDataReader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim numRows As Integer = CInt(objReader.Item(0))
        ' The first reader must be closed before the second command runs, because a
        ' MySqlConnection allows only one open reader at a time.
        objReader.Close()

        If numRows > 0 Then
            sql = "SELECT Nome FROM Misura "
            Dim sqlcomm As New MySqlClient.MySqlCommand(sql, objConnection)
            Dim sqlreader As MySqlClient.MySqlDataReader

            sqlreader = sqlcomm.ExecuteReader()
            ' Reads exactly numRows rows, the figure returned by the count query.
            For i As Integer = 0 To numRows - 1
                sqlreader.Read()
                ComboBox2.Items.Add(sqlreader(0))

            Next
            sqlreader.Close()
        End If

        ' Normal completion also falls through to Err_Routine; there Err.Number is 0, so only the
        ' close check runs and nothing is shown or logged.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Err_Routine:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' On error, shows the error number and appends one line to Error.log in the application
        ' folder, stamped with day/month/year and hour:minute.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Same two-step load as riempiMisura, but from Pagamento into ComboBox4, whose text in turn
    ''' gates Button6.
    ''' </summary>
    Private Sub riempiPagamento()

        On Error GoTo Err_Routine

        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sql As String
        sql = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New MySqlClient.MySqlCommand(sql, objConnection)
        Dim objReader As MySqlClient.MySqlDataReader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim numRows As Integer = CInt(objReader.Item(0))
        objReader.Close()

        If numRows > 0 Then
            sql = "SELECT Nome FROM Pagamento "
            Dim sqlcomm As New MySqlClient.MySqlCommand(sql, objConnection)
            Dim sqlreader As MySqlClient.MySqlDataReader

            sqlreader = sqlcomm.ExecuteReader()
            For i As Integer = 0 To numRows - 1
                sqlreader.Read()
                ComboBox4.Items.Add(sqlreader(0))

            Next
            sqlreader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Err_Routine:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Lets through digits, backspace (code 8) and comma (code 44); any other key is discarded.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        If IsNumeric(e.KeyChar) = False Then
            If Asc(e.KeyChar) <> 8 Then
                If Asc(e.KeyChar) <> 44 Then
                    e.Handled() = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On leaving, the text is split at commas, and more than one comma gives UBound above 1, so
    ''' the box is cleared and a warning shown. Example: "1,5" splits into 2 parts (UBound 1, kept);
    ''' "1,5,2" splits into 3 (UBound 2, cleared).
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave

        Dim [char]
        Dim UBarr As Integer

        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        [char] = Split(TextBox10.Text, ",")
        UBarr = UBound([char])
        If UBarr > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If

    End Sub

    ''' <summary>
    ''' Button5 needs all six fields filled and TextBox14 not above TextBox12 times TextBox10.
    ''' Example: TextBox12 = 3 and TextBox10 = 4 give 12; TextBox14 = 10 enables Button5, while 15
    ''' disables it.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

        ' Resume Next covers text that does not convert to Double: the failed assignment is
        ' skipped and the variable keeps 0, so an empty TextBox10 leaves oldText at 0.
        On Error Resume Next

        Dim newText As Double = TextBox14.Text * 1
        Dim oldText As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And newText <= oldText Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Same Button5 rule as TextBox10_TextChanged; TextBox11 takes part only through its non-empty
    ''' check.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged

        On Error Resume Next

        Dim newText As Double = TextBox14.Text * 1
        Dim oldText As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And newText <= oldText Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Same key filter as TextBox10.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress

        If IsNumeric(e.KeyChar) = False Then
            If Asc(e.KeyChar) <> 8 Then
                If Asc(e.KeyChar) <> 44 Then
                    e.Handled() = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty text becomes "0,00", and text with two or more commas is reset to "0,00" with a
    ''' warning.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        Dim [char]
        Dim UBarr As Integer

        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        [char] = Split(TextBox12.Text, ",")
        UBarr = UBound([char])
        If UBarr > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking into the box clears the "0,00" default set on Leave, so typing starts from empty.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Besides the Button5 rule, enables Button4 only when this box has text and ComboBox3 holds a
    ''' value other than "Esente".
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged

        On Error Resume Next

        Dim newText As Double
        newText = TextBox14.Text * 1
        If TextBox14.Text <> "" Then
            newText = TextBox14.Text
        End If
        Dim oldText As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And newText <= oldText Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False
        End If


        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same filter, Leave default of "0,00" and click clearing as TextBox12.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress

        If IsNumeric(e.KeyChar) = False Then
            If Asc(e.KeyChar) <> 8 Then
                If Asc(e.KeyChar) <> 44 Then
                    e.Handled() = True
                End If
            End If
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        Dim [char]
        Dim UBarr As Integer

        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        [char] = Split(TextBox14.Text, ",")
        UBarr = UBound([char])
        If UBarr > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Keeps Button5 in step when TextBox14 changes, since its value is the one compared against
    ''' TextBox12 times TextBox10.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged

        On Error Resume Next

        Dim newText As Double = TextBox14.Text * 1
        Dim oldText As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And newText <= oldText Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Selecting from ComboBox2 re-checks the Button5 rule, which requires a non-empty ComboBox2.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next

        Dim newText As Double = TextBox14.Text
        Dim oldText As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And newText <= oldText Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the Button5 and Button4 rules again, since both depend on ComboBox3.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next

        Dim newText As Double = TextBox14.Text
        Dim oldText As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And newText <= oldText Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" shows ComboBox6, TextBox13, Label17 and Label18. For any other value they are
        ' hidden only while ARTIVA is 0; otherwise their visibility is left as it was.
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True

        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If

        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Button6 is decided before the insert, from Button3's state and whether ComboBox4 has text.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' Row count taken before the insert; comparing it afterwards tells whether inserisciriga
        ' appended a row.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()

        ' Must run after inserisciriga, because the totals come from the row it appends, and
        ' only when it did append one.
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub


    ''' <summary>
    ''' Adds one DataGridView1 row into the running totals. riga defaults to -1, which selects the
    ''' last row.
    ''' </summary>
    Private Sub aggiornatotali(Optional riga As Integer = -1)
        On Error GoTo Err_Routine
        ' The line added last, or the line given (Modifica Riga passes the changed one).
        If riga < 0 Then riga = DataGridView1.Rows.Count - 1
        Dim flagmodelecredvoce As Integer
        Dim indice As Integer = 0

        ' Maps ComboBox3 to a DataGridView2 row: "Esente" to 0, "4" to 1, "10" to 2, "20" to 3.
        ' Any other text keeps indice at 0, so that line is added into the same row as "Esente".
        Select Case ComboBox3.Text
            Case "Esente"
                indice = 0
                flagmodelecredvoce = 0
            Case "4"
                indice = 1
                flagmodelecredvoce = 4
            Case "10"
                indice = 2
                flagmodelecredvoce = 10
            Case "20"
                indice = 3
                flagmodelecredvoce = 20
        End Select
        ' With no row given, reads the last row of DataGridView1, so the new line must already be
        ' appended. Its cells 5, 7 and 8 go into the DataGridView2 row chosen above, and 7 and 8 also into the overall
        ' totals in DataGridView3.
        DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1
        ' Multiplying the cell by 1 makes it numeric, so the sum is an addition. Example: with
        ' "10" selected and cells 5, 7 and 8 holding 2, 100 and 10, DataGridView2 row 2 gains 2,
        ' 100 and 10 in cells 0, 2 and 3, and DataGridView3 gains 100 and 10 in cells 0 and 1.
        DataGridView2.Rows(indice).Cells(2).Value = DataGridView2.Rows(indice).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)

        DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)

        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riga).Cells(8).Value * 1)

' Also reached on success; without an error nothing is shown or logged, and no connection is used
' here, so none is closed.
Err_Routine:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
End Class
