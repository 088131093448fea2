' Handles deleting order lines and whole orders on this form, plus the lookups around them.
' Right-clicking a line in DataGridView1 takes its amounts off the matching rate row of
' DataGridView2 and the totals row of DataGridView3, then removes the line; controlloartiva then
' shows or hides the controls tied to a rate of "0". Choosing a year in ComboBox1 fills the month
' list through riempimesi. Button6 deletes the order picked by ComboBox7 and ComboBox1 from the
' database and writes a line to Operazioni. Errors are trapped with On Error, shown in a message
' and appended to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Partial Public Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A right-click with at least one line present asks for confirmation and shows the line's
    ''' description from cell 2. Any other click, or a No answer, only re-runs controlloartiva. Both
    ''' conditions are joined with And, so both sides are evaluated.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errHandler
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim contasorter As Integer = 0
                Dim aliquota As Integer
                Dim contatore As Integer = 0
                ' The line's rate (cell 6) picks the summary row: Esente or FIVA1 to 0, FIVA2 to 1,
                ' FIVA3 to 2, FIVA4 to 3, as when the line was added. Any other rate leaves
                ' contasorter at 0, so the amounts come off the first row.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case "Esente", CStr(FIVA1)
                        contasorter = 0
                        aliquota = FIVA1
                    Case CStr(FIVA2)
                        contasorter = 1
                        aliquota = FIVA2
                    Case CStr(FIVA3)
                        contasorter = 2
                        aliquota = FIVA3
                    Case CStr(FIVA4)
                        contasorter = 3
                        aliquota = FIVA4
                End Select
                ' The cells are late-bound Objects, so text such as "0,00" is converted with the
                ' current culture before subtracting. Gross (cell 5), discount (cell 7) and total
                ' with VAT (cell 8) come off the row's columns 0, 2 and 3; for example, a 10 row
                ' holding 100,00 minus a line of 30,00 leaves 70,00.
                DataGridView2.Rows(contasorter).Cells(0).Value = DataGridView2.Rows(contasorter).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(contasorter).Cells(2).Value = DataGridView2.Rows(contasorter).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(contasorter).Cells(3).Value = DataGridView2.Rows(contasorter).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' The grand totals in DataGridView3 lose the same discount (cell 7) and total with
                ' VAT (cell 8). The gross amount is not taken off them.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' The row is removed only after all five subtractions, because each of them reads
                ' its amounts through CurrentRow, which points at another line after RemoveAt.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' Emptying the grid sets the four rate rows (indexes 0 to 3) and both totals to
                ' the text "0,00" and disables Button6. DataGridView2 must therefore hold at least
                ' four rows.
                If DataGridView1.Rows.Count = 0 Then
                    Do Until contatore > 3
                        DataGridView2.Rows(contatore).Cells(0).Value = "0,00"
                        DataGridView2.Rows(contatore).Cells(2).Value = "0,00"
                        DataGridView2.Rows(contatore).Cells(3).Value = "0,00"
                        contatore += 1
                    Loop
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
        End If
        ' This runs on every mouse down that raises no error, not only after a deletion, so the
        ' extra controls follow the lines now in the grid.
        controlloartiva()
' Execution falls through this label on success too. Err.Number is 0 then, so the handler acts
' only after an error. The log time is not padded, so 09:07 is written as Ora:9:7.
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & _
                vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" _
            & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" _
            & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' The first line whose Cells(6) is "0" sets ARTIVA to 1, shows the extra controls and ends the
    ''' scan. Otherwise, and with no rows, ARTIVA stays 0 and the extra controls stay hidden.
    ''' </summary>
    Private Sub controlloartiva()
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For rowindexer As Integer = 0 To DataGridView1.RowCount - 1
            ' If the cell holds a string, it must be exactly "0" to match. A cell holding "0,00"
            ' does not count.
            If DataGridView1.Rows(rowindexer).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Only the form is cleared here. Nothing in the database is deleted.
        If MsgBox("Cancellare tutte le righe dell'ordinazione?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Clears the loaded order from the form: all lines, the four rate rows, both totals, TextBox23
    ''' and, through cancelladaticliente, the customer fields. The database is not touched.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo errHandler

        DataGridView1.Rows.Clear()
        Dim contatore As Integer = 0
        Do Until contatore > 3
            DataGridView2.Rows(contatore).Cells(0).Value = "0,00"
            DataGridView2.Rows(contatore).Cells(2).Value = "0,00"
            DataGridView2.Rows(contatore).Cells(3).Value = "0,00"
            contatore += 1
        Loop
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & _
                vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" _
            & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" _
            & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Blanks the customer combo and text fields. It is called last by cancellafattura.
    ''' </summary>
    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox22.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Swallowing every key means the user can only pick from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when both Button3 and Button5 are enabled; otherwise it is
        ' disabled.
        If Button3.Enabled And Button5.Enabled Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on each click, so it opens with default settings rather than
        ' those from the last use.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errHandler
        ' The connection is shared by the form's database methods. Each one opens it only if it is
        ' closed and closes it at the end.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim scmd As String
        Dim cerca As String
        cerca = ComboBox5.Text
        ' The code is passed as a parameter rather than pasted into the text. Only the first
        ' matching row is read.
        scmd = "SELECT * FROM Materiale WHERE CodInterno=@codice"
        Dim objCmd As New MySqlCommand(scmd, objConnection)
        objCmd.Parameters.AddWithValue("@codice", cerca)
        Dim objDataReader As MySqlDataReader = objCmd.ExecuteReader
        ' With no matching material, Read returns False and reading a column raises an error,
        ' which the handler reports.
        objDataReader.Read()
        ' Column 1 goes to TextBox11 and column 5 to TextBox12, taken by position in Materiale.
        TextBox11.Text = objDataReader(1).ToString
        TextBox12.Text = objDataReader(5).ToString
        objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errHandler:
        If Err.Number <> 0 Then
            ' objDataReader is Nothing if the error came before ExecuteReader returned, hence the
            ' check. Closing the reader and the connection lets the next call open them again.
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & _
                vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" _
            & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" _
            & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The message names the order by its number from ComboBox7 and its year from ComboBox1,
        ' the same pair that eliminafattura looks up.
        If MsgBox("Eliminare l'ordinazione N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            eliminafattura()
            riempicombofatture()
        End If
        ' These lines run whatever the answer, so Button6 stays off until ComboBox4 enables it
        ' again.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Deletes one order picked by number and year. Its ID is read from Ordinazioni; then its lines
    ''' in ContenutoOrdinazione, the Ordinazioni row and any Table01 rows with CampoA3 equal to that
    ''' ID are deleted, and a line is written to Operazioni. A failure jumps to the handler and
    ''' leaves any earlier deletes in place.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo errHandler
        Dim objCommand5 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand5.Connection = objConnection
        Dim sqlquery, sqlcommand3, sqlcommand4, sqlcommand5, sqlcommand6 As MySqlCommand
        Dim objDataReader, objDataReader2, objDataReader3 As MySqlDataReader
        Dim recs As Object
        Dim recs2, recs3 As MySqlDataAdapter
        Dim contarighe As Integer
        Dim scmd As String
        Dim giorno, mese, anno As Integer
        Dim IDordinazione As Integer
        Dim oggi As New Date
        oggi = DateTime.Now.Date
        giorno = oggi.Day
        mese = oggi.Month
        anno = oggi.Year

        ' A count of 0 means there is no such order, and the method ends with a warning. Only a
        ' positive count leads to fetching the ID.
        scmd = "SELECT count(*) FROM Ordinazioni WHERE Numero=@numero AND Anno=@anno"
        sqlquery = New MySqlCommand(scmd, objConnection)
        sqlquery.Parameters.AddWithValue("@numero", ComboBox7.Text)
        sqlquery.Parameters.AddWithValue("@anno", ComboBox1.Text)
        objDataReader = sqlquery.ExecuteReader
        objDataReader.Read()
        recs = objDataReader(0)
        objDataReader.Close()
        If recs > 0 Then
            ' If several rows share the number and year, only the first ID returned is used.
            scmd = "SELECT ID FROM Ordinazioni WHERE Numero=@numero AND Anno=@anno"
            sqlcommand3 = New MySqlCommand(scmd, objConnection)
            sqlcommand3.Parameters.AddWithValue("@numero", ComboBox7.Text)
            sqlcommand3.Parameters.AddWithValue("@anno", ComboBox1.Text)
            objDataReader2 = sqlcommand3.ExecuteReader
            objDataReader2.Read()
            IDordinazione = objDataReader2(0)
            objDataReader2.Close()
            ' Lines in ContenutoOrdinazione refer to the order through Fattura, so they are
            ' removed by the same ID before the Ordinazioni row.
            scmd = "DELETE FROM ContenutoOrdinazione WHERE Fattura=" & IDordinazione & ""
            sqlcommand5 = New MySqlCommand(scmd, objConnection)
            recs2 = sqlcommand5.ExecuteScalar()
            scmd = "DELETE FROM Ordinazioni WHERE ID=" & IDordinazione & ""
            sqlcommand6 = New MySqlCommand(scmd, objConnection)
            recs3 = sqlcommand6.ExecuteScalar()
            ' CampoA3 is matched against the ID as quoted text; for example, ID 57 gives WHERE
            ' CampoA3='57'. The delete runs only when this count is above 0.
            scmd = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3='" & IDordinazione & "'"
            sqlcommand4 = New MySqlCommand(scmd, objConnection)
            objDataReader3 = sqlcommand4.ExecuteReader
            objDataReader3.Read()
            contarighe = objDataReader3(0)
            objDataReader3.Close()
            If contarighe > 0 Then
                scmd = "DELETE FROM Table01 WHERE CampoA3='" & IDordinazione & "'"
                Dim sqlcommand7 As New MySqlCommand(scmd, objConnection)
                Dim recs4 As MySqlDataAdapter = sqlcommand7.ExecuteScalar()
            End If
            ' The connection is closed and opened again before the log insert.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' The user name for the log comes from TextBox6 on Principale.
            Dim operazioni As String = Principale.TextBox6.Text
            ' Data and Ora both start from Principale.DataMySql for today. Ora adds the hour,
            ' minute and second without padding, so 09:05:03 is written as 9:5:3 after the date.
            scmd = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@testo,@utente);"
            Dim objCommand4 As New MySqlCommand(scmd, objConnection)
            objCommand4.Parameters.AddWithValue("@testo", "Eliminata l'ordinazione N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            objCommand4.Parameters.AddWithValue("@utente", operazioni)
            Dim recs5 As MySqlDataAdapter = objCommand4.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Ordinazione eliminata")
        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & _
                vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" _
            & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" _
            & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (code 8) and comma (code 44) get through. A period or a letter is
        ' swallowed, so 12,50 can be typed but 12.50 cannot.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the 0,00 placeholder so typing does not append to it. Any other value is
        ' kept.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' This is the same filter as TextBox15, with the same placeholder handling on click below.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' This is the same filter as TextBox15, with the same placeholder handling on click below.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Typing is blocked, so the year can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The two placeholder texts are skipped. "Selezionare un Anno." matches neither branch and
        ' changes nothing.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ordinazione emessa" Then
            ComboBox9.Enabled = True
            ' Picking a real year reloads the months and clears the order number and the loaded
            ' order, since these belonged to the previous year.
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna ordinazione emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have orders in the year shown in ComboBox1.
    ''' The count is read first, then exactly that many rows are read from the same distinct query,
    ''' so the two queries must agree. For example, orders in months 3, 3 and 7 give a count of 2
    ''' and the items 3 and 7, in the order the server returns them.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo errHandler
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        Dim sqlquery As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim recs As Integer
        Dim scmd As String
        scmd = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=@anno) as T1"
        sqlquery = New MySqlCommand(scmd, objConnection)
        sqlquery.Parameters.AddWithValue("@anno", ComboBox1.Text)
        objDataReader = sqlquery.ExecuteReader
        objDataReader.Read()
        recs = objDataReader(0)
        objDataReader.Close()
        ' The list is cleared before either branch, so a year without orders leaves it empty, with
        ' the placeholder text set below.
        ComboBox9.Items.Clear()
        If recs <> 0 Then
            scmd = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=@anno) as T1"
            Dim sqlcommand As New MySqlCommand(scmd, objConnection)
            sqlcommand.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim objDataReader2 As MySqlDataReader = sqlcommand.ExecuteReader
            For rowcontatore As Integer = 0 To recs - 1
                objDataReader2.Read()
                ComboBox9.Items.Add(objDataReader2(0))
            Next
            objDataReader2.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna ordinazione"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & _
                vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" _
            & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" _
            & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
End Class
