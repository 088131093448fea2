' Handles the line-entry part of an order form. Typing is blocked in the list combos, the numeric
' boxes are filtered, and ComboBox2 and ComboBox4 are filled from the MySQL tables Misura and
' Pagamento. Every change to TextBox10, TextBox11, TextBox12, TextBox14, ComboBox2 or ComboBox3
' reruns the same check, which enables Button5 only when all of them have text and TextBox14 does
' not exceed TextBox12 times TextBox10. Button5 calls inserisciriga, and only when DataGridView1
' gained a row does aggiornatotali add that new last row into the per-rate totals in DataGridView2
' and the grand totals in DataGridView3. Both loaders share objConnection: each opens it only if
' it is closed and closes it before returning.
Imports MySql.Data.MySqlClient

Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Untyped field, compared with 0 in ComboBox3_SelectedIndexChanged. In VB an unassigned value
    ''' compares equal to 0, so until something stores another value, choosing a rate other than
    ''' Esente hides the exemption controls.
    ''' </summary>
    Dim ARTIVA
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Marking every keypress as handled discards typed characters, so the value can only come from
    ''' the drop-down list; ComboBox1 and ComboBox2 below follow the same rule.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler. Button6 needs at least
    ''' one row in DataGridView1 and a value in ComboBox4, the list loaded from Pagamento.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Toggling CheckBox1 reloads the customer data through riempidaticlienti.
        riempidaticlienti()

    End Sub
    ''' <summary>
    ''' Fills ComboBox2 with Nome from Misura in two steps: a count, then a read loop that runs
    ''' exactly that many times. A count of zero skips the second query and leaves the list empty.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo L0
        ComboBox2.Items.Clear()
        ' Open only when closed. An error jumps to L0, past the Close below; L0 closes it then.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As MySqlCommand
        Dim dr As MySqlDataReader
        Dim n As Integer
        Dim query As String
        query = "SELECT count(*) FROM Misura "
        cmd = New MySqlCommand(query, objConnection)
        dr = cmd.ExecuteReader()
        dr.Read()
        n = dr.Item(0)
        ' The first reader must be closed before cmd2 runs, because MySql.Data allows only one
        ' open reader per connection.
        dr.Close()
        If n > 0 Then
            query = "SELECT Nome FROM Misura "
            Dim cmd2 As New MySqlCommand(query, objConnection)
            Dim dr2 As MySqlDataReader
            dr2 = cmd2.ExecuteReader()
            For i = 0 To n - 1
                dr2.Read()
                ComboBox2.Items.Add(dr2.Item(0))
            Next
            dr2.Close()
        End If
        ' On the normal path the connection is closed here. L0 is then reached with Err.Number 0,
        ' so nothing else happens.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        ' Reached only through On Error. It closes the connection if it is still open, shows the
        ' error number, and appends a day/month/year hour:minute line with the number and
        ' description to Error.log in the startup folder.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore." _
                     )
            'Write into file.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else
        End If
    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 with Nome from Pagamento and
    ''' using the same error path.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo L0
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As MySqlCommand
        Dim dr As MySqlDataReader
        Dim n As Integer
        Dim query As String
        query = "SELECT count(*) FROM Pagamento "
        cmd = New MySqlCommand(query, objConnection)
        dr = cmd.ExecuteReader()
        dr.Read()
        n = dr.Item(0)
        dr.Close()
        If n > 0 Then
            query = "SELECT Nome FROM Pagamento "
            Dim cmd2 As New MySqlCommand(query, objConnection)
            Dim dr2 As MySqlDataReader
            dr2 = cmd2.ExecuteReader()
            For i = 0 To n - 1
                dr2.Read()
                ComboBox4.Items.Add(dr2.Item(0))
            Next
            dr2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore." _
                     )
            'Write into file.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else
        End If
    End Sub

    ''' <summary>
    ''' Lets through digits, backspace (8) and comma (44) and drops everything else. For example,
    ''' "7" and "," pass while "." and "a" are discarded, so the comma is the only decimal
    ''' separator.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Split on commas gives one more part than there are commas. "1,5" gives UBound 1 and is kept;
    ''' "1,2,3" gives UBound 2, so the box is cleared. An empty box stays empty.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim result() As String
        Dim numcifre As Integer
        result = Split(TextBox10.Text, ",")
        numcifre = UBound(result)
        If numcifre > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' With Resume Next, a failed conversion (empty or partial text) skips that assignment and
    ''' leaves the Double at 0. For example, with comma decimals TextBox12 "2,50" and TextBox10 "4"
    ''' give QUANTITATOTALE 10; TextBox14 "8" passes because 8 &lt;= 10, while "12" would disable
    ''' Button5.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim TOTFESTRA As Double = TextBox14.Text * 1
        Dim QUANTITATOTALE As Double = CDbl(TextBox12.Text) * 1 * TextBox10.Text

        ' All four text boxes and both combos must be non-empty, and TOTFESTRA must not exceed
        ' QUANTITATOTALE. Button5 is recomputed on every change, so clearing any field disables it
        ' again.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And TOTFESTRA <= QUANTITATOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' TextBox11 runs the same rule; it is only tested for being non-empty and does not enter the
    ''' calculation.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim TOTFESTRA As Double = TextBox14.Text * 1
        Dim QUANTITATOTALE As Double = CDbl(TextBox12.Text) * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And TOTFESTRA <= QUANTITATOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same digit, backspace and comma filter as TextBox10.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike TextBox10, an empty box is put back to "0,00", and text with more than one comma is
    ''' reset to "0,00" with a warning.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim result() As String
        Dim numcifre As Integer
        result = Split(TextBox12.Text, ",")
        numcifre = UBound(result)
        If numcifre > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking clears the "0,00" placeholder so typing starts on an empty box; Leave restores it
    ''' if the box is left blank.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Reruns the Button5 rule when the price changes. When TextBox14 has text, TOTFESTRA is
    ''' converted a second time, which gives the same value as the first assignment.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim TOTFESTRA As Double = TextBox14.Text * 1
        If (TextBox14.Text <> "") Then
            TOTFESTRA = TextBox14.Text
        End If
        Dim QUANTITATOTALE As Double = CDbl(TextBox12.Text) * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And TOTFESTRA <= QUANTITATOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same empty-to-"0,00" and single-comma rules as TextBox12.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim result() As String
        Dim numcifre As Integer
        result = Split(TextBox14.Text, ",")
        numcifre = UBound(result)
        If numcifre > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Same placeholder clearing as TextBox12.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Reruns the Button5 rule when TextBox14 changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim TOTFESTRA As Double = TextBox14.Text * 1
        Dim QUANTITATOTALE As Double = CDbl(TextBox12.Text) * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And TOTFESTRA <= QUANTITATOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Choosing from ComboBox2 reruns the Button5 rule, since ComboBox2 must be non-empty.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim TOTFESTRA As Double = TextBox14.Text
        Dim QUANTITATOTALE As Double = CDbl(TextBox12.Text) * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And TOTFESTRA <= QUANTITATOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Besides the Button5 rule, "Esente" shows ComboBox6, TextBox13, Label17 and Label18. Any
    ''' other rate hides them only when ARTIVA equals 0; otherwise their visibility is left as it
    ''' is.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim TOTFESTRA As Double = TextBox14.Text
        Dim QUANTITATOTALE As Double = CDbl(TextBox12.Text) * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And TOTFESTRA <= QUANTITATOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        Else
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Button6 follows Button3, which ComboBox1_SelectedIndexChanged enables, together with a
    ''' non-empty ComboBox4.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The row count is taken before inserting, so totals are added only when inserisciriga
        ' really appended a row. Otherwise the previous last row would be counted twice.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub
    ''' <summary>
    ''' Adds the last row of DataGridView1 into the totals, so it must run right after a successful
    ''' insert. ComboBox3 selects the DataGridView2 row: Esente is 0, "4" is 1, "10" is 2 and "20"
    ''' is 3; any other text leaves iva at 0. For example, rate "10" with cells 5, 7 and 8 equal to
    ''' 3, 100 and 10 adds those to row 2 cells 0, 2 and 3, and adds 100 and 10 to DataGridView3 row
    ''' 0.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo L0
        Dim i As Integer
        Dim iva As Integer = 0
        Select Case ComboBox3.Text
            Case "Esente"
                iva = 0
                i = 0
            Case "4"
                iva = 1
                i = 4
            Case "10"
                iva = 2
                i = 10
            Case "20"
                iva = 3
                i = 20
        End Select
        DataGridView2.Rows(iva).Cells(0).Value = (DataGridView2.Rows(iva).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(iva).Cells(2).Value = (DataGridView2.Rows(iva).Cells(2).Value) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(iva).Cells(3).Value = (DataGridView2.Rows(iva).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value) + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
' Same message and Error.log line as the loaders; no connection is involved here, so none is
' closed.
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore." _
                     )
            'Write into file.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else
        End If
    End Sub
End Class
