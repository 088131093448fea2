' Runs the line-entry part of an invoice form. It fills the measure and payment combo boxes from
' MySQL tables, limits the numeric text boxes to digits and a comma, and enables Button5 only when
' every line field is filled and TextBox14 does not exceed TextBox12 times TextBox10. Button5
' calls inserisciriga. If that adds a row to DataGridView1, aggiornatotali adds that last row into
' per-rate totals in DataGridView2 and running totals in DataGridView3. The two fill routines
' share objConnection: each opens it if closed and closes it on both the normal and the error
' path. Errors show a message box and append a line to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    ''Key 
    Private Sub ComboBox3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        ' Marking every typed character as handled drops it, so the combo box text changes only
        ' when an item is picked from the list.
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        zModCliente.Show()
    End Sub
    ''' <summary>
    ''' Enables Button3, refreshes the client data, then enables Button6 only when DataGridView1 has
    ''' at least one row and a payment is chosen in ComboBox4.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Runs a count query first and then reads exactly that many names into ComboBox2. When the
    ''' count is 0 the second query is skipped and the list stays empty.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errr
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim TestoQuery As String = "SELECT count(*) FROM Misura "
        Dim objCmdSelect As New MySqlCommand(TestoQuery, objConnection)
        Dim objDRDati As MySqlDataReader = objCmdSelect.ExecuteReader()
        objDRDati.Read()
        Dim ris As Integer = (CInt(objDRDati.Item(0)))
        objDRDati.Close()
        If ris > 0 Then
            TestoQuery = "SELECT Nome FROM Misura "
            Dim objCmdSelect1 As New MySqlCommand(TestoQuery, objConnection)
            Dim objDRDati1 As MySqlDataReader = objCmdSelect1.ExecuteReader()
            ' Each iteration does one Read and adds column 0 of that row, so the number of items
            ' added equals the count from the first query.
            For i As Integer = 0 To ris - 1
                objDRDati1.Read()
                ComboBox2.Items.Add(objDRDati1.Item(0))
            Next i
            objDRDati1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Execution reaches this label on success as well as on error. Err.Number is 0 after a clean run,
' so only a real failure closes the connection, warns the user and writes the log.
errr:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & (Err.Number.ToString) & " in Form " & Me.Name.ToString & _
        vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The timestamp parts are not zero-padded, so minute 7 is written as 7, not 07. Each
            ' entry ends with a newline, so there is one error per line.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString _
                                      & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString _
                                      & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Same two-query pattern as riempiMisura, reading names from the Pagamento table into
    ''' ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errr
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim TestoQuery As String = "SELECT count(*) FROM Pagamento "
        Dim objCmdSelect As New MySqlCommand(TestoQuery, objConnection)
        Dim objDRDati As MySqlDataReader = objCmdSelect.ExecuteReader()
        objDRDati.Read()
        Dim ris As Integer = CInt(objDRDati.Item(0))
        objDRDati.Close()
        If ris > 0 Then
            TestoQuery = "SELECT Nome FROM Pagamento "
            Dim objCmdSelect1 As New MySqlCommand(TestoQuery, objConnection)
            Dim objDRDati1 As MySqlDataReader = objCmdSelect1.ExecuteReader()
            For i As Integer = 0 To ris - 1
                objDRDati1.Read()
                ComboBox4.Items.Add(objDRDati1.Item(0))
            Next i
            objDRDati1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errr:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & (Err.Number.ToString) & " in Form " & Me.Name.ToString & _
        vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString _
                                      & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString _
                                      & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub
    Private Sub TextBox10_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Keeps digits, backspace (code 8) and comma (code 44); every other key is discarded. A
        ' pasted value is not filtered here.
        If Not IsNumeric(e.KeyChar()) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox10_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox10.Leave
        ' Unlike the price fields, an empty quantity is left empty instead of being set to 0,00.
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Split on the comma gives one more part than there are commas. "12,5" gives UBound 1 and
        ' is kept, while "1,2,3" gives UBound 2 and clears the field.
        Dim words As String() = Split(TextBox10.Text, ",")
        Dim word As Integer = UBound(words)
        If word > 1 Then
            TextBox10.Text = "" : MsgBox("Quantità NON corretta")
        End If
    End Sub
    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        ' Resume Next lets a failed CDbl on an empty or partial field skip its assignment, so that
        ' operand stays 0. CDbl follows the current culture, so the comma is read as a decimal
        ' separator only where the culture uses one.
        Dim impDocQtyu As Double = CDbl(TextBox14.Text) * 1
        Dim impDocPqu As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' All conditions are evaluated because And does not short-circuit. Example: TextBox12
        ' "2,50" and TextBox10 "4" give 10, so TextBox14 "10,00" enables Button5 and "10,01"
        ' disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And impDocQtyu <= impDocPqu Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim impDocQtyu As Double = CDbl(TextBox14.Text) * 1
        Dim impDocPqu As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
        ComboBox3.Text <> "" And impDocQtyu <= impDocPqu Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox12_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar()) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox12_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox12.Leave
        ' An empty price becomes the placeholder 0,00, and the same one-comma check as the
        ' quantity applies.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim words As String() = Split(TextBox12.Text, ",")
        Dim word As Integer = UBound(words)
        If word > 1 Then
            TextBox12.Text = "0,00" : MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox12_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clicking clears the 0,00 placeholder so that typing starts from an empty field. Any
        ' other value is left as typed.
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim impDocQtyu As Double = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then impDocQtyu = CDbl(TextBox14.Text)
        Dim impDocPqu As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And impDocQtyu <= impDocPqu Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox14_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar()) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox14_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim words As String() = Split(TextBox14.Text, ",")
        Dim word As Integer = UBound(words)
        If word > 1 Then
            TextBox14.Text = "0,00" : MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox14_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub
    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim impDocQtyu As Double = CDbl(TextBox14.Text) * 1
        Dim impDocPqu As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And impDocQtyu <= impDocPqu Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    ''' <summary>
    ''' Repeats the Button5 check when the measure changes, so picking a measure can enable the
    ''' button once the numeric fields already pass.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim impDocQtyu As Double = CDbl(TextBox14.Text)
        Dim impDocPqu As Double = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And impDocQtyu <= impDocPqu Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim impDocQtyu As Double = CDbl(TextBox14.Text)
        Dim impDocPqu As Double = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And impDocQtyu <= impDocPqu Then Button5.Enabled = True Else Button5.Enabled = False
        ' The rate "Esente" shows ComboBox6, TextBox13 and their two labels. Any other rate hides
        ' them only when ARTIVA equals 0; otherwise they keep their current visibility.
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True : TextBox13.Visible = True : Label17.Visible = True : Label18.Visible = True
        Else
            If ARTIVA = 0 Then
                ComboBox6.Visible = False : TextBox13.Visible = False : Label17.Visible = False : Label18.Visible = False
            End If
        End If
    End Sub
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' Button6 is set from Button3's state and the payment choice before the new row is
        ' inserted.
        If Button3.Enabled And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
        ' The row count taken before inserisciriga lets the totals be updated only when a row was
        ' actually appended. An insert that adds nothing leaves the totals untouched.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub

    ''' <summary>
    ''' Adds only the last row of DataGridView1 into the totals, so it must run exactly once per
    ''' appended row. Running it again would add the same row twice.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo errr
        Dim p As Integer = 0, PerA As Integer
        ' The rate text selects the DataGridView2 row: Esente to 0, 4 to 1, 10 to 2, 20 to 3. Any
        ' other text leaves p at 0, so that line is summed into row 0.
        Select Case ComboBox3.Text
            Case "Esente" : p = 0 : PerA = 0
            Case "4" : p = 1 : PerA = 4
            Case "10" : p = 2 : PerA = 10
            Case "20" : p = 3 : PerA = 20
        End Select
        ' Cell 5 of the new line goes into column 0 of its rate row, cell 7 into column 2 and cell
        ' 8 into column 3. The same cells 7 and 8 also go into the single row of DataGridView3.
        ' Example: a line at rate "20" with cell 7 = 100 and cell 8 = 22 adds 100 to row 3 column
        ' 2 and to DataGridView3 column 0.
        DataGridView2.Rows(p).Cells(0).Value = (DataGridView2.Rows(p).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(p).Cells(2).Value = DataGridView2.Rows(p).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * 1
        DataGridView2.Rows(p).Cells(3).Value = (DataGridView2.Rows(p).Cells(3).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value)) * 1
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
' No connection is used in this routine, so the error path only warns the user and writes the log.
errr:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & (Err.Number.ToString) & " in Form " & Me.Name.ToString & _
        vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString _
                                      & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString _
                                      & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

End Class
