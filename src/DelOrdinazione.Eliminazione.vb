' Deletes order lines and whole orders on this form and keeps the form's totals in step. A
' right-click on a line in DataGridView1 removes it after confirmation and subtracts its amounts
' from the per-rate rows of DataGridView2 and the overall totals in DataGridView3, while Button8
' clears every line, the totals and the customer fields without touching the database. Button6
' deletes the order picked by number (ComboBox7) and year (ComboBox1) from the database, with its
' lines and matching Table01 rows, then writes an entry to Operazioni. Choosing a year fills
' ComboBox9 with the distinct months that have orders. The database methods share objConnection,
' opening it when closed and closing it when done, and the methods with a Message label report any
' runtime error in a message box and append it to Error.log in the startup folder.
Imports System.Data.OleDb

Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced by a new PrintDialog on each Button1 click.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' Filled by riempimesi with the distinct months of the chosen year, and disabled again after
    ''' an order is deleted.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Its text is the order number that eliminafattura converts with CInt, so it must hold a whole
    ''' number when Button6 is pressed.
    ''' </summary>
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' TextBox22, TextBox21, TextBox19, TextBox20, TextBox18, TextBox9, TextBox7, TextBox5 and
    ''' TextBox4 are among the customer fields that cancelladaticliente empties.
    ''' </summary>
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Acts on DataGridView1.CurrentRow, the row holding the current cell, and not on a row
    ''' computed from the mouse position.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' An error jumps to Message; on success control also falls through to Message, where
        ' Err.Number is 0 and nothing is shown.
        On Error GoTo Message

        ' A right-click on an empty grid does nothing, so CurrentRow is never read when there are
        ' no rows.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            ' Cell 2 supplies the description in the prompt, and Chr(13) & Chr(10) puts it on a
            ' second line.
            If MsgBox("Eliminare la riga selezionata? " & Chr(13) & Chr(10) & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim numriga As Integer = 0
                Dim iva As Integer
                ' The line's VAT rate (cell 6) picks the DataGridView2 row: Esente or FIVA1 is row
                ' 0, FIVA2 row 1, FIVA3 row 2 and FIVA4 row 3, as when the line was added. Any other
                ' rate leaves numriga at 0.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case "Esente", CStr(FIVA1)
                        numriga = 0
                        iva = FIVA1
                    Case CStr(FIVA2)
                        numriga = 1
                        iva = FIVA2
                    Case CStr(FIVA3)
                        numriga = 2
                        iva = FIVA3
                    Case CStr(FIVA4)
                        numriga = 3
                        iva = FIVA4
                End Select
                ' The subtractions must run before RemoveAt, because they read the values through
                ' CurrentRow. For example, a line with cell 7 = 10,00 and cell 8 = 99,00 lowers its
                ' band's columns 2 and 3 and the grand totals by those amounts, and its gross (cell
                ' 5) comes off the band's column 0.
                DataGridView2.Rows(numriga).Cells(0).Value = DataGridView2.Rows(numriga).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(numriga).Cells(2).Value = DataGridView2.Rows(numriga).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(numriga).Cells(3).Value = DataGridView2.Rows(numriga).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' When the last line goes, the totals are set to the text "0,00" instead of being
                ' left as the result of the subtractions, and Button6 is turned off.
                If DataGridView1.Rows.Count = 0 Then
                    Dim y As Integer = 0
                    ' Do...Loop While tests after the body, so y takes 0, 1, 2 and 3: four passes,
                    ' one for each DataGridView2 row that numriga can select.
                    Do
                        DataGridView2.Rows(y).Cells(0).Value = "0,00"
                        DataGridView2.Rows(y).Cells(2).Value = "0,00"
                        DataGridView2.Rows(y).Cells(3).Value = "0,00"
                        y = y + 1
                    Loop While y <= 3
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If


            End If
        End If
        ' Sits outside both Ifs, so every mouse-down, including left clicks and declined prompts,
        ' recomputes ARTIVA and the visibility of ComboBox6, TextBox13 and the two labels.
        controlloartiva()
Message:

        ' Err.Number is non-zero only when the jump came from an error, so a normal pass exits
        ' here silently.
        With Err()
            If .Number <> 0 Then
                MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim file As String = Application.StartupPath & "\Error.log"
                ' Day, month, hour and minute are written without zero padding, so 9:05 is logged
                ' as "Ora:9:5".
                System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Else
            End If
        End With
    End Sub

    ''' <summary>
    ''' The loop stops at the first line whose cell 6 is "0", so ARTIVA is 1 if any line has it.
    ''' Otherwise, and with no lines, ARTIVA stays 0 and the controls stay hidden.
    ''' </summary>
    Private Sub controlloartiva()
        ' The reset comes before the loop, so with zero rows the loop body never runs and the
        ' hidden state stands.
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False

        For i As Integer = 0 To DataGridView1.RowCount - 1

            ' The first line whose rate cell is "0" shows the extra controls and locks ComboBox6,
            ' and Exit For keeps later lines from hiding them again.
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
            Else
                ' For each non-matching line this repeats the reset; only a later match before the
                ' loop ends changes the outcome.
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False

            End If

        Next i


    End Sub

    ''' <summary>
    ''' Clears the order only on the form; cancellafattura deletes nothing from the database.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If MsgBox("Cancellare tutte le righe dell'ordinazione?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If

    End Sub

    ''' <summary>
    ''' Empties the grid, zeroes the four rate rows and the grand totals, clears TextBox23 and then
    ''' the customer fields, in that order.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo Message

        DataGridView1.Rows.Clear()


        Dim y As Integer = 0
        ' Same four-pass reset as in the right-click handler: rows 0 to 3 of DataGridView2.
        Do
            DataGridView2.Rows(y).Cells(0).Value = "0,00"
            DataGridView2.Rows(y).Cells(2).Value = "0,00"
            DataGridView2.Rows(y).Cells(3).Value = "0,00"
            y = y + 1
        Loop While y <= 3
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""


        ' cancelladaticliente has no handler of its own, so an error inside it is caught by this
        ' method's Message block.
        cancelladaticliente()

Message:
        With Err()
            If .Number <> 0 Then
                MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim file As String = Application.StartupPath & "\Error.log"
                System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Else
            End If
        End With
    End Sub


    ''' <summary>
    ''' Only blanks the Text of the customer combo box and text boxes; it does not change their
    ''' Enabled or Visible state.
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

    ''' <summary>
    ''' Discarding every keystroke means the value can change only by picking an item from the list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Button6 becomes usable only when both Button3 and Button5 are enabled at the moment the
    ''' selection changes.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the print dialog; this method prints nothing itself.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.PrintDialog1 = New PrintDialog()

        PrintDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Reads the Materiale row whose CodInterno equals the selected text and copies its second and
    ''' sixth columns, by position, into TextBox11 and TextBox12.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Message

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim stringa As String = ComboBox5.Text
        ' Doubling single quotes keeps a quote in the code from closing the SQL literal: D'A
        ' becomes D''A.
        stringa = stringa.Replace("'", "''")
        Dim Sql As String
        Sql = "SELECT * FROM Materiale WHERE CodInterno='" & stringa & "'"
        Dim objCommand As New OleDbCommand(Sql, objConnection)
        Dim drfields As OleDbDataReader
        drfields = objCommand.ExecuteReader
        ' If no row matches, reading drfields(1) raises an error and control goes to the Message
        ' block.
        drfields.Read()
        TextBox11.Text = drfields(1).ToString
        TextBox12.Text = drfields(5).ToString

        drfields.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Message:
        With Err()
            If .Number <> 0 Then
                MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim file As String = Application.StartupPath & "\Error.log"
                System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Else
            End If
        End With
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes the order and refills the order list through
    ''' riempicombofatture.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If MsgBox("Eliminare l'ordinazione N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            eliminafattura()
            riempicombofatture()
        End If
        ' These run whether or not the user confirmed, so a new number and month must be chosen
        ' again before the next deletion.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False

    End Sub

    ''' <summary>
    ''' Runs an existence check, the ID lookup, the deletion of the order lines, the order row and
    ''' its Table01 rows, then the Operazioni log entry; the later statements all use the ID read in
    ''' the second step.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo Message
        Dim objcmd As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objcmd.Connection = objConnection
        Dim objCommand As OleDbCommand
        Dim Sql As String
        Dim objAdapter1 As OleDbDataAdapter
        Dim dataDate As Date = Date.Now.Date
        Dim day As Integer = dataDate.Day
        Dim month As Integer = dataDate.Month
        Dim year As Integer = dataDate.Year
        ' OleDb binds ? placeholders by position, not by name, so the Numero value must be added
        ' before Anno.
        Sql = "SELECT count(*) FROM Ordinazioni WHERE Numero=? AND Anno=?"
        objCommand = New OleDbCommand(Sql, objConnection)
        ' CInt raises an error on an empty or non-numeric number or year, which skips every
        ' deletion and goes to Message.
        objCommand.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        objCommand.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        Dim objDataReader As OleDbDataReader
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        Dim Numero As Object = objDataReader(0)
        objDataReader.Close()
        ' Numero holds the count as Object, so this comparison is resolved at run time.
        If Numero > 0 Then

            ' If several rows share the same number and year, only the first ID returned is read
            ' and deleted.
            Sql = "SELECT ID FROM Ordinazioni WHERE Numero=? AND Anno=?"
            Dim objCommand0 As New OleDbCommand(Sql, objConnection)
            objCommand0.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
            objCommand0.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
            Dim drfields As OleDbDataReader
            drfields = objCommand0.ExecuteReader
            drfields.Read()
            Dim IDF As Integer = drfields(0)
            drfields.Close()

            ' The order's lines are found by their Fattura column holding the order ID, and are
            ' removed before the order row itself.
            Sql = "DELETE FROM ContenutoOrdinazione WHERE Fattura=" & IDF & ""
            Dim objCommand1 As New OleDbCommand(Sql, objConnection)
            Dim objAdapter11 As OleDbDataAdapter
            objAdapter11 = objCommand1.ExecuteScalar


            Sql = "DELETE FROM Ordinazioni WHERE ID=" & IDF & ""
            Dim objCommand2 As New OleDbCommand(Sql, objConnection)
            Dim objAdapter22 As OleDbDataAdapter
            objAdapter22 = objCommand2.ExecuteScalar

            ' CampoA3 is matched against the ID as quoted text: an ID of 42 gives CampoA3='42'.
            ' The DELETE runs only when the count is above zero.
            Sql = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3='" & IDF & "'"
            Dim objCommand3 As New OleDbCommand(Sql, objConnection)
            Dim drfields03 As OleDbDataReader
            drfields03 = objCommand3.ExecuteReader
            drfields03.Read()
            Dim Conta As Integer = drfields03(0)
            drfields03.Close()
            If Conta > 0 Then
                Sql = "DELETE FROM Table01 WHERE CampoA3='" & IDF & "'"
                Dim objCommand4 As New OleDbCommand(Sql, objConnection)
                Dim objAdapte44 As OleDbDataAdapter
                objAdapte44 = objCommand4.ExecuteScalar
            End If

            ' The connection is closed and opened again between the deletions and the log insert.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If


            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If


            ' The user name stored in the log comes from TextBox6 on the Principale form.
            Dim cicciobello As String = Principale.TextBox6.Text
            ' Data and Ora are built into the SQL as text, the date in the current culture's
            ' format and the time unpadded (9:05 gives '9:5'); only Testo and Utente are
            ' parameters, bound in that order.
            Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
            Dim objCommand01 As New OleDbCommand(Sql, objConnection)
            ' With 12 in ComboBox7, the text reads "Eliminata l'ordinazione N°12 del " followed by
            ' the year text.
            objCommand01.Parameters.AddWithValue("Testo", "Eliminata l'ordinazione N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            objCommand01.Parameters.AddWithValue("Utente", cicciobello)
            Dim objAdapte01 As OleDbDataAdapter
            objAdapte01 = objCommand01.ExecuteScalar


            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If


            MsgBox("Ordinazione eliminata")

        Else
            ' Reached when the count is 0, so nothing has been deleted.
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)

        End If

Message:
        With Err()
            If .Number <> 0 Then
                MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim file As String = Application.StartupPath & "\Error.log"
                System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Else
            End If
        End With
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through digits, backspace (code 8) and the comma (code 44) used as the decimal
        ' separator in values such as "0,00"; every other key is discarded.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'ammette solo numeri 
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' This clears the clicked box when it still holds "0,00".
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'ammette solo numeri 
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same behaviour as TextBox15: a click on the untouched "0,00" empties the box for typing.
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'ammette solo numeri 
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same click behaviour as TextBox15.
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    ''' <summary>
    ''' Blocks typing so the year can only come from the list, as with ComboBox4.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A real year fills the months, blanks the order number and clears the form; "Selezionare un
    ''' Anno." changes nothing, and "Nessuna ordinazione emessa" disables the month, number and
    ''' customer combo boxes.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ordinazione emessa" Then
            ComboBox9.Enabled = True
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
    ''' Counts the year's distinct months first, then reads exactly that many rows from the second
    ''' query into ComboBox9.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo Message

        Dim objcmd As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objcmd.Connection = objConnection
        Dim objCommand As OleDbCommand
        Dim Sql As String
        ' Counts distinct months: orders in months 3, 3 and 5 give 2.
        Sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=?)"
        objCommand = New OleDbCommand(Sql, objConnection)
        objCommand.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        Dim objDataReader As OleDbDataReader
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        Dim numeromesi As Integer = objDataReader(0)
        objDataReader.Close()
        ' Clearing first drops the months of the previously selected year, so they are not listed
        ' twice.
        ComboBox9.Items.Clear()
        If numeromesi <> 0 Then
            ' No ORDER BY is given, so the months appear in the order the database returns them.
            Sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Ordinazioni WHERE Anno=?)"
            Dim objCommand2 As OleDbCommand
            Dim objDataReader02 As OleDbDataReader
            objCommand2 = New OleDbCommand(Sql, objConnection)
            objCommand2.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
            objDataReader02 = objCommand2.ExecuteReader()
            For i As Integer = 0 To numeromesi - 1
                objDataReader02.Read()
                ComboBox9.Items.Add(objDataReader02(0))

            Next
            objDataReader02.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ' With no months the combo shows "Nessuna ordinazione" and is disabled, so no order
            ' can be chosen for that year.
            ComboBox9.Text = "Nessuna ordinazione"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Message:
        With Err()
            If .Number <> 0 Then
                MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
                Dim file As String = Application.StartupPath & "\Error.log"
                System.IO.File.AppendAllText(file, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Else
            End If
        End With
    End Sub

End Class
