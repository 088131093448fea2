' Part of a Windows Forms window that takes the data for one new row, checks it and keeps running
' totals. The window reads its lookup lists from an Access database through a single shared OLE DB
' connection. Each query method opens that connection only if it is closed and closes it again.
' The key and text handlers allow only digits and a comma in the numeric boxes, and they enable
' Button5 only when all inputs are filled and TextBox14 does not exceed TextBox12 × TextBox10.
' Button5 hands the row to inserisciriga, and only when the grid really grows does aggiornatotali
' add the new last row into the DataGridView2 and DataGridView3 totals.
Imports System.Data
Imports System.Data.OleDb
Imports System.Convert
Imports System.IO
Partial Public Class DelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is constructed, so
    ''' later edits to that box do not reach this connection. All query methods here share this one
    ''' connection object.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim ARTIVA
    Dim CLIENTE() As Integer
    Dim GIORNO As Integer
    Dim NumeroRighe As Integer
    Dim NumPagine As Integer

    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Marks every key press as handled, so when this runs, nothing typed reaches the combo box
    ''' text and the value can only be picked from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled() = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reloads the customer data first, then enables Button6 only when DataGridView1 has rows
        ' and a ComboBox4 entry (filled from the Pagamento table) is chosen.
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    ''' <summary>
    ''' Fills ComboBox2 from the Nome column of Misura in two passes: a count query, then a read
    ''' loop that runs exactly that many times. With zero rows the second query is skipped and the
    ''' list stays empty.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo err_handler
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim S_sql As String = "SELECT count(*) FROM Misura "
        Dim objCommand As New OleDbCommand(S_sql, objConnection)
        Dim objDataReader As OleDbDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        Dim i As Integer = CType(objDataReader(0), Integer)
        objDataReader.Close()

        If i > 0 Then
            S_sql = "SELECT Nome FROM Misura "
            Dim objCommand1 As New OleDbCommand(S_sql, objConnection)
            Dim objDataReader1 As OleDbDataReader = objCommand1.ExecuteReader()

            Dim ciclo As Integer
            For ciclo = 0 To i - 1
                objDataReader1.Read()
                ComboBox2.Items.Add(objDataReader1(0))
            Next
            objDataReader1.Close()
        End If
        ' Success falls through into err_handler, but Err.Number is 0 there, so the error branch
        ' is skipped.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_handler:
        ' On any failure the connection is closed if still open, the user sees the error number,
        ' and a line with the date, time, number, Erl and description is appended to Error.log
        ' next to the executable.
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same two-pass pattern as riempiMisura, filling ComboBox4 from the Pagamento table, with the
    ''' same error handling.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo err_handler
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim S_sql As String = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New OleDbCommand(S_sql, objConnection)
        Dim objDataReader As OleDbDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        Dim i As Integer = CType(objDataReader(0), Integer)
        objDataReader.Close()

        If i > 0 Then
            S_sql = "SELECT Nome FROM Pagamento "
            Dim objCommand1 As New OleDbCommand(S_sql, objConnection)
            Dim objDataReader1 As OleDbDataReader = objCommand1.ExecuteReader()

            Dim ciclo As Integer
            For ciclo = 0 To i - 1
                objDataReader1.Read()
                ComboBox4.Items.Add(objDataReader1(0))
            Next
            objDataReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_handler:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (code 8) and the comma (code 44); every other key is
        ' swallowed. The comma is the only decimal separator accepted, so the text converts to a
        ' number only in a comma-decimal culture.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) <> 44 Then e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Splitting on the comma and checking the upper bound catches more than one comma: "12,5"
        ' gives UBound 1 and is kept, while "1,2,3" gives UBound 2 and the box is cleared with a
        ' warning.
        Dim arr() As String = Split(TextBox10.Text, ",")
        Dim iUBnd As Integer = UBound(arr)
        If iUBnd > 1 Then TextBox10.Text = "" : MsgBox("Quantità NON corretta")
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        ' On Error Resume Next keeps a blank or partial number from raising here; a failed
        ' conversion leaves the variable at 0. The same validity check is repeated in every
        ' handler that can change one of its inputs.
        Dim RimanePrezzo As Double = TextBox14.Text * 1
        Dim RimaneProvv As Double = TextBox12.Text * 1 * TextBox10.Text
        ' Example: TextBox12 "2,50" and TextBox10 "4" give 10; TextBox14 "8" enables Button5,
        ' while "12" disables it. The six inputs must also be non-empty.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And RimanePrezzo <= RimaneProvv Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim RimanePrezzo As Double = TextBox14.Text * 1
        Dim RimaneProvv As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And RimanePrezzo <= RimaneProvv Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) <> 44 Then e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty amount falls back to "0,00", and any amount with more than one comma is reset
        ' to that value with a message.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim arr() As String = Split(TextBox12.Text, ",")
        Dim iUBnd As Integer = UBound(arr)
        If iUBnd > 1 Then TextBox12.Text = "0,00" : MsgBox("Cifra NON corretta")
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clears the "0,00" default on click so the user can type a fresh value without deleting
        ' it first.
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim RimanePrezzo As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then RimanePrezzo = TextBox14.Text
        Dim RimaneProvv As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And RimanePrezzo <= RimaneProvv Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) <> 44 Then e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        ' Same default-and-single-comma rule as TextBox12_Leave, applied to TextBox14.
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim arr() As String = Split(TextBox14.Text, ",")
        Dim iUBnd As Integer = UBound(arr)
        If iUBnd > 1 Then TextBox14.Text = "0,00" : MsgBox("Cifra NON corretta")
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim RimanePrezzo As Double = TextBox14.Text * 1
        Dim RimaneProvv As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And RimanePrezzo <= RimaneProvv Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Changing ComboBox2 re-runs the same Button5 check, since its text is one of the required
        ' inputs.
        On Error Resume Next
        Dim RimanePrezzo As Double = TextBox14.Text * 1
        Dim RimaneProvv As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And RimanePrezzo <= RimaneProvv Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim RimanePrezzo As Double = TextBox14.Text * 1
        Dim RimaneProvv As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And RimanePrezzo <= RimaneProvv Then Button5.Enabled = True Else Button5.Enabled = False
        ' Choosing "Esente" shows ComboBox6, TextBox13 and their labels and leaves at once. For
        ' any other rate they are hidden only when ARTIVA equals 0; otherwise their visibility is
        ' left as it is.
        If ComboBox3.Text = "Esente" Then ComboBox6.Visible = True : TextBox13.Visible = True : Label17.Visible = True : Label18.Visible = True : Exit Sub
        If ARTIVA = 0 Then ComboBox6.Visible = False : TextBox13.Visible = False : Label17.Visible = False : Label18.Visible = False
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 is set from Button3's state and a chosen ComboBox4 entry before the row is
        ' inserted.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
        ' The row count is taken before inserisciriga so that totals are added only if a row was
        ' really appended. A rejected or failed insert leaves the totals untouched.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub

    ''' <summary>
    ''' Adds the values of the last DataGridView1 row into the DataGridView2 row for the current
    ''' ComboBox3 rate and into the single totals row of DataGridView3. It relies on being called
    ''' right after a row was appended, because it always reads the last row.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo err_handler
        Dim w As Integer = 0
        Dim i As Integer = 0
        ' Rate text picks the DataGridView2 row: "Esente" → 0, "4" → 1, "10" → 2, "20" → 3. Any
        ' other text leaves i at 0, so the values go to the "Esente" row.
        Select Case ComboBox3.Text
            Case Is = "Esente"
                i = 0
                w = 0
            Case Is = "4"
                i = 1
                w = 4
            Case Is = "10"
                i = 2
                w = 10
            Case Is = "20"
                i = 3
                w = 20
        End Select

        ' Column 5 of the new row goes into column 0, column 7 into column 2, and column 8 into
        ' column 3 of the chosen totals row. Example: a "10" row with 100 in column 7 and 10 in
        ' column 8 adds 100 and 10 to DataGridView2 row 2.
        DataGridView2.Rows(i).Cells(0).Value = (DataGridView2.Rows(i).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(i).Cells(2).Value = DataGridView2.Rows(i).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(i).Cells(3).Value = (DataGridView2.Rows(i).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        ' The same columns 7 and 8 are also added to DataGridView3 row 0 as overall totals across
        ' all rates.
        DataGridView3.Rows.Item(0).Cells(0).Value = DataGridView3.Rows.Item(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows.Item(0).Cells(1).Value = DataGridView3.Rows.Item(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

err_handler:
        ' Unlike the query methods, there is no connection to close here, so the error path only
        ' reports to the user and appends to Error.log.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        End If
    End Sub

End Class
