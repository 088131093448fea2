' Handles line entry on the form. It fills ComboBox2 and ComboBox4 with the Nome values of the
' Misura and Pagamento tables, limits and checks what can be typed into the quantity and amount
' text boxes, and enables Button5 only when the line is complete and TextBox14 does not exceed
' TextBox12 times TextBox10. Button5 passes the line to inserisciriga; if a row was added to
' DataGridView1, aggiornatotali adds that last row into the per-rate totals in DataGridView2 and
' the overall totals in DataGridView3. The database and totals routines share objConnection,
' opening it only when it is closed, and on error show a message and append a line to Error.log in
' the startup folder.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Convert
Imports System.Globalization.CultureInfo

Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComboBox2 is filled from Misura by riempiMisura and ComboBox4 from Pagamento by
    ''' riempiPagamento; an empty ComboBox4 keeps Button6 disabled.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    ''' <summary>
    ''' Button5 is enabled or disabled by the TextChanged and SelectedIndexChanged checks below, so
    ''' a click means every field was filled when the last check ran.
    ''' </summary>
    Friend WithEvents Button5 As System.Windows.Forms.Button

    ''' <summary>
    ''' Discarding every key press stops typed characters from reaching the box, so its text changes
    ''' only by choosing from the list; the exact text tests in aggiornatotali and the "Esente" test
    ''' depend on that.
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
    ''' Button6 needs both at least one line in DataGridView1 and a payment chosen in ComboBox4;
    ''' either one missing disables it.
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

    ''' <summary>
    ''' Runs riempidaticlienti on every toggle, whether the box is being checked or unchecked.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls replace the list instead of appending duplicates; the
    ''' row count read first sets how many names the second query reads.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo ERR_riempiMisura
        ComboBox2.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Comando As New MySqlCommand
        Dim Lettore As MySqlDataReader

        Dim sql As String
        Dim num_rg As Integer

        sql = "SELECT count(*) FROM Misura "

        Comando = New MySqlCommand(sql, objConnection)
        Lettore = Comando.ExecuteReader
        Lettore.Read()
        num_rg = Lettore.Item(0)
        ' The count reader must be closed before the second command runs, because a
        ' MySqlConnection allows only one open reader at a time.
        Lettore.Close()
        If num_rg > 0 Then
            sql = "SELECT Nome FROM Misura "
            Dim cmd As New MySqlCommand(sql, Me.objConnection)
            Dim rd As MySqlDataReader = cmd.ExecuteReader()

            For i As Integer = 0 To num_rg - 1
                rd.Read()
                ComboBox2.Items.Add(rd.Item(0))
            Next
            rd.Close()
        End If
        ' The connection is closed here on success even if it was already open when the routine
        ' began.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Success also falls through to this label with Err.Number at 0 and exits; on error a line such as
' "day/month/year Ora:hour:minute - Error Number: ..." is appended, and AppendAllText creates
' Error.log if it does not exist.
ERR_riempiMisura:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'il file lo salvo nella cartella dell'Application.startupPath
            Dim fname As String
            fname = Application.StartupPath & "\Error.log"
            Dim _Err As String
            _Err = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(fname, _Err)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from Pagamento.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo ERR_riempiPagamento
        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Comando As New MySqlCommand
        Dim Lettore As MySqlDataReader

        Dim sql As String
        Dim num_rg As Integer

        sql = "SELECT count(*) FROM Pagamento "

        Comando = New MySqlCommand(sql, objConnection)
        Lettore = Comando.ExecuteReader
        Lettore.Read()
        num_rg = Lettore.Item(0)
        Lettore.Close()
        If num_rg > 0 Then
            sql = "SELECT Nome FROM Pagamento "
            Dim cmd As New MySqlCommand(sql, Me.objConnection)
            Dim rd As MySqlDataReader = cmd.ExecuteReader()

            For i As Integer = 0 To num_rg - 1
                rd.Read()
                ComboBox4.Items.Add(rd.Item(0))
            Next
            rd.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ERR_riempiPagamento:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'il file lo salvo nella cartella dell'Application.startupPath
            Dim fname As String
            fname = Application.StartupPath & "\Error.log"
            Dim _Err As String
            _Err = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(fname, _Err)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (character code 8) and the comma (code 44), which serves
        ' as the decimal separator; every other key is dropped.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""

        ' More than one comma makes the text invalid: "1,2,3" splits into three parts, UBound is
        ' 2, so the box is cleared; "1,5" gives UBound 1 and is kept. Unlike the amount boxes, an
        ' empty quantity stays empty.
        Dim s() As String = Split(TextBox10.Text, ",")

        Dim lb As Integer = UBound(s)
        If lb > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Button5 rule: all four text boxes and both combo boxes filled, and TextBox14 no greater than
    ''' TextBox12 times TextBox10. Example: TextBox12 "2,50" and TextBox10 "4" give 10, so TextBox14
    ''' "8" enables the button and "12" disables it.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' If a conversion throws, for example on empty text, the variable keeps 0 and execution
        ' continues; the empty-text tests in the condition still reject the line.
        On Error Resume Next
        Dim prezzo1 As Double = TextBox14.Text * 1
        Dim prezzo2 As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo1 <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim prezzo1 As Double = TextBox14.Text * 1
        Dim prezzo2 As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo1 <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty or malformed amount becomes "0,00", so the field always holds a value after
        ' focus leaves it.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"

        Dim s() As String = Split(TextBox12.Text, ",")

        Dim lb As Integer = UBound(s)
        If lb > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clicking removes the "0,00" placeholder so the user can type a new amount without
        ' deleting it first.
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same enabling rule as TextBox10_TextChanged, run again because TextBox12 is one factor of
    ''' the product.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim prezzo1 As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then prezzo1 = TextBox14.Text
        Dim prezzo2 As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo1 <= prezzo2 Then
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

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"

        Dim s() As String = Split(TextBox14.Text, ",")

        Dim lb As Integer = UBound(s)
        If lb > 1 Then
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
    ''' Same rule, run again when the compared amount changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim prezzo1 As Double = TextBox14.Text * 1
        Dim prezzo2 As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo1 <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Same enabling rule; changing a combo selection has to re-run it because both combos are part
    ''' of the condition.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim prezzo1 As Double = TextBox14.Text
        Dim prezzo2 As Double = TextBox12.Text * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo1 <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim prezzo1 As Double = TextBox14.Text
        Dim prezzo2 As Double = TextBox12.Text * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo1 <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" shows ComboBox6, TextBox13 and the two labels; any other rate hides them only
        ' when ARTIVA is 0, otherwise they stay as they were.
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

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 is updated before the insert and depends on Button3 being enabled and a payment
        ' being chosen.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The row count is saved before the insert so the totals change only if inserisciriga
        ' actually added a row; otherwise the previous last row would be counted a second time.
        Dim nrighe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > nrighe Then aggiornatotali()
    End Sub

    ''' <summary>
    ''' Reads the last row of DataGridView1 as the line just added and adds its cells 5, 7 and 8 to
    ''' cells 0, 2 and 3 of the rate row, and its cells 7 and 8 to cells 0 and 1 of DataGridView3's
    ''' first row. Example: with ComboBox3 equal to CStr(FIVA3) and a last row holding 50, 10 and
    ''' 60, DataGridView2 row 2 grows by 50, 10 and 60, and DataGridView3 grows by 10 and 60.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo ERR_aggiornatotali
        Dim eee As Integer
        Dim c As Integer = 0
        ' The VAT text picks the DataGridView2 row: Esente or FIVA1 is 0, FIVA2 is 1, FIVA3 is 2,
        ' FIVA4 is 3 (the form's rates, as the load and the print use them). Any other text leaves
        ' c at 0, so the line lands in the exempt row. DataGridView2 needs four rows and
        ' DataGridView3 one, or the index error goes to the log.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                c = 0
                eee = FIVA1
            Case CStr(FIVA2)
                c = 1
                eee = FIVA2
            Case CStr(FIVA3)
                c = 2
                eee = FIVA3
            Case CStr(FIVA4)
                c = 3
                eee = FIVA4
        End Select
        ' Multiplying the cell value by 1 turns it into a number, so the + adds the values rather
        ' than joining two strings.
        Me.DataGridView2.Rows(c).Cells(0).Value = Me.DataGridView2.Rows(c).Cells(0).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(5).Value * 1
        Me.DataGridView2.Rows(c).Cells(2).Value = Me.DataGridView2.Rows(c).Cells(2).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        Me.DataGridView2.Rows(c).Cells(3).Value = Me.DataGridView2.Rows(c).Cells(3).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(8).Value * 1
        Me.DataGridView3.Rows(0).Cells(0).Value = Me.DataGridView3.Rows(0).Cells(0).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        Me.DataGridView3.Rows(0).Cells(1).Value = Me.DataGridView3.Rows(0).Cells(1).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(8).Value * 1
' Reached on success too; Err.Number 0 exits, while any failure, such as a missing grid row, is
' shown and logged in the same format as the fill routines.
ERR_aggiornatotali:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'il file lo salvo nella cartella dell'Application.startupPath
            Dim fname As String
            fname = Application.StartupPath & "\Error.log"
            Dim _Err As String
            _Err = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(fname, _Err)
        Else
            Exit Sub
        End If
    End Sub

End Class
