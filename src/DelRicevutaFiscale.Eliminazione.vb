' Lets the user remove single lines from a fiscal receipt shown in DataGridView1, or delete a
' whole stored receipt chosen by year (ComboBox1), month (ComboBox9) and number (ComboBox7).
' Removing a line with a right-click subtracts its amounts from the four VAT summary rows in
' DataGridView2 and from the totals row in DataGridView3, then controlloartiva updates ARTIVA and
' the related controls. Deleting a receipt goes through eliminafattura, which removes the
' receipt's lines, its header and matching Table01 rows, then writes an entry to Operazioni. The
' database methods shown here open objConnection when it is closed and close it before they
' return. On failure each error-handling method shows a message and appends a line to Error.log in
' the startup folder.
Imports System.IO
Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so Handles clauses, such as the ones on ComboBox1
    ''' below, can attach to their events; cancellafattura and cancelladaticliente clear several of
    ''' them.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Acts on DataGridView1.CurrentRow and reads all its amounts before removing it, so the
    ''' summary grids lose exactly what the removed line added.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error jumps to ErrorHandler; a normal run also reaches that label, where
        ' Err.Number is 0 and the Sub exits.
        On Error GoTo ErrorHandler

        ' Left-clicks and clicks on an empty grid skip the removal but still reach controlloartiva
        ' below.
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'N.B: 0=esente o FIVA1;1=FIVA2;2=FIVA3;3=FIVA4

                Dim nrigadg, iva As Integer
                Dim aliquota As String

                ' The line's rate (cell 6) picks the summary row: Esente or FIVA1 is row 0, FIVA2
                ' row 1, FIVA3 row 2 and FIVA4 row 3, as when the line was added. If the rate is
                ' none of these, nrigadg stays 0 and the amounts are taken from the first row.
                nrigadg = 0
                ' A cell with no value makes ToString fail, and control goes to ErrorHandler
                ' before any total has changed.
                aliquota = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

                ' The rates are compared as text, so cell 6 must hold exactly the string CStr
                ' gives for FIVA1 to FIVA4, or the literal "Esente".
                If aliquota = "Esente" Or aliquota = CStr(FIVA1) Then
                    nrigadg = 0
                    iva = FIVA1
                ElseIf aliquota = CStr(FIVA2) Then
                    nrigadg = 1
                    iva = FIVA2
                ElseIf aliquota = CStr(FIVA3) Then
                    nrigadg = 2
                    iva = FIVA3
                ElseIf aliquota = CStr(FIVA4) Then
                    nrigadg = 3
                    iva = FIVA4
                End If

                ' This subtracts the removed line from its VAT summary row: cell 5 (gross) comes
                ' off column 0, cell 7 (discount) off column 2 and cell 8 (total) off column 3.
                ' For example, if row 2 holds 50 in column 0 and the line has 20 in cell 5, the
                ' row drops to 30.
                DataGridView2.Rows(nrigadg).Cells(0).Value = DataGridView2.Rows(nrigadg).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(nrigadg).Cells(2).Value = DataGridView2.Rows(nrigadg).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(nrigadg).Cells(3).Value = DataGridView2.Rows(nrigadg).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                ' The grand totals in DataGridView3 drop by the same cells 7 and 8 that came off
                ' the summary row, so the two grids stay in step.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                ' The row is removed only after every subtraction, because each subtraction finds
                ' its cells through CurrentRow.Index and removing first would point that index at
                ' a different line.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' When the last line is gone, every summary cell is reset to the literal "0,00"
                ' text rather than left as the result of the subtractions, and Button6 is disabled
                ' because there is nothing left to delete.
                If (DataGridView1.Rows.Count = 0) Then
                    Dim d As Integer = 0
                    Do
                        DataGridView2.Rows(d).Cells(0).Value = "0,00"
                        DataGridView2.Rows(d).Cells(2).Value = "0,00"
                        DataGridView2.Rows(d).Cells(3).Value = "0,00"
                        d = d + 1
                    Loop Until d = 4
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
        End If

        ' Runs after every mouse-down on the grid, including left-clicks and a "No" answer, so
        ' ARTIVA and the ComboBox6 group always reflect the rows now present.
        Call controlloartiva()

ErrorHandler:  'Error-handling routine.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathError As String = Application.StartupPath & "\Error.log"
            ' The log entry is built from separate Now fields with no zero padding, so a time of
            ' 9:05 is written as "Ora:9:5".
            File.AppendAllText(sPathError, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Scans rows in order: the first row whose cell 6 equals "0" sets ARTIVA to 1, shows ComboBox6
    ''' disabled with TextBox13, Label17 and Label18, and stops the loop. Each earlier row sets
    ''' ARTIVA to 0 and hides them, so the final result is 1 if any row holds "0". With no rows the
    ''' loop never runs and the previous state is kept.
    ''' </summary>
    Private Sub controlloartiva()
        Dim n As Integer = 0
        For n = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(n).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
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
        ' The whole receipt on screen is cleared only after a "Yes"; cancellafattura does not
        ' touch the database.
        If MsgBox("Cancellare tutte le righe della ricevuta fiscale?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then cancellafattura()
    End Sub

    ''' <summary>
    ''' Empties the line grid, resets all four summary rows and the totals row to "0,00", and clears
    ''' TextBox23 and the customer fields. ARTIVA and Button6 are left unchanged.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo ErrorHandler

        DataGridView1.Rows.Clear()

        Dim d As Integer = 0
        Do
            DataGridView2.Rows(d).Cells(0).Value = "0,00"
            DataGridView2.Rows(d).Cells(2).Value = "0,00"
            DataGridView2.Rows(d).Cells(3).Value = "0,00"
            d = d + 1
        Loop Until d = 4
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
ErrorHandler:  'Error-handling routine.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathError As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPathError, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Has no handler of its own; an error here propagates to the ErrorHandler of cancellafattura,
    ''' which calls it.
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
    ''' Marking every key as handled blocks typing, so ComboBox4 can change only by picking from its
    ''' list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled at the moment the
        ' selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new PrintDialog replaces PrintDialog1 on each click, so it opens with default settings
        ' every time.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErrorHandler

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim sqlString As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim objDataReader1 As Data.OleDb.OleDbDataReader
        Dim CODI As String

        CODI = ComboBox5.Text
        ' Doubling apostrophes keeps a code that contains one inside the SQL string literal.
        CODI = CODI.Replace("'", "''")
        sqlString = "SELECT * FROM Materiale WHERE CodInterno='" & CODI & "'"
        cmd = New Data.OleDb.OleDbCommand(sqlString, objConnection)

        objDataReader1 = cmd.ExecuteReader

        ' Only the first matching row is used. With no match Read returns False, reading column 1
        ' raises an error, and the handler closes the reader and the connection.
        objDataReader1.Read()

        ' Columns are taken by position, 1 into TextBox11 and 5 into TextBox12, so the order of
        ' columns in Materiale matters.
        TextBox11.Text = objDataReader1(1).ToString
        TextBox12.Text = objDataReader1(5).ToString

        objDataReader1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
ErrorHandler:  'Error-handling routine.
        If Err.Number <> 0 Then
            If objDataReader1 IsNot Nothing AndAlso Not objDataReader1.IsClosed Then objDataReader1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathError As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPathError, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Asks for confirmation using the current number and year; after a deletion
        ' riempicombofatture is called to refill the list.
        If MsgBox("Eliminare la Ricevuta Fiscale N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            eliminafattura()
            riempicombofatture()
        End If
        ' These run whether or not the user confirmed, so a new receipt must be chosen before
        ' Button6 can be used again.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Steps run in this order: check that a receipt with the selected number and year exists, read
    ''' its ID, delete its lines, delete the header, delete matching Table01 rows, then log the
    ''' operation. If an error occurs partway, the steps already done stay done.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo ErrorHandler

        Dim command As OleDb.OleDbCommand = New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        command.Connection = objConnection
        Dim sqlstring As String

        Dim cmdA1, cmdA2, cmdB1, cmdB2 As System.Data.OleDb.OleDbCommand
        Dim objDataReader1, objDataReader4 As Data.OleDb.OleDbDataReader

        Dim adapterA_34, adapterC_33 As System.Data.OleDb.OleDbDataAdapter
        Dim cmdB, cmdA As System.Data.OleDb.OleDbCommand
        Dim adapterC As System.Data.OleDb.OleDbDataAdapter
        Dim NUMRIC As Integer

        Dim giorno As Date
        giorno = Date.Now.Date
        Dim GG As Integer = giorno.Day
        Dim MM As Integer = giorno.Month
        Dim AA As Integer = giorno.Year


        sqlstring = "SELECT count(*) FROM RicevuteFiscali WHERE Numero=? AND Anno=?"
        cmdA1 = New Data.OleDb.OleDbCommand(sqlstring, objConnection)
        ' OleDb parameters are matched by position, so they are added in the order of the ?
        ' markers: Numero first, then Anno. CInt fails on non-numeric text and control goes to
        ' ErrorHandler before anything is deleted.
        cmdA1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmdA1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        objDataReader1 = cmdA1.ExecuteReader
        objDataReader1.Read()
        Dim rigaA_34 = objDataReader1(0)
        objDataReader1.Close()
        If rigaA_34 > 0 Then
            sqlstring = "SELECT ID FROM RicevuteFiscali WHERE Numero=? AND Anno=?"
            cmdB1 = New Data.OleDb.OleDbCommand(sqlstring, objConnection)
            cmdB1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
            cmdB1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            objDataReader1 = cmdB1.ExecuteReader
            objDataReader1.Read()
            ' If several rows share the same number and year, only the ID read first is deleted.
            NUMRIC = objDataReader1(0)
            objDataReader1.Close()

            ' Lines in ContenutoRicevutaFiscale are removed first, found by their Fattura column
            ' holding the receipt ID, and only then the header row with that ID.
            sqlstring = "DELETE FROM ContenutoRicevutaFiscale WHERE Fattura=" & NUMRIC & ""
            cmdB2 = New Data.OleDb.OleDbCommand(sqlstring, objConnection)
            adapterA_34 = cmdB2.ExecuteScalar()

            sqlstring = "DELETE FROM RicevuteFiscali WHERE ID=" & NUMRIC & ""
            cmdA2 = New Data.OleDb.OleDbCommand(sqlstring, objConnection)
            adapterC_33 = cmdA2.ExecuteScalar()

            ' CampoA7 is matched as text, so an ID of 57 becomes CampoA7='57'. The delete below
            ' runs only when this count is above zero.
            sqlstring = "SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & NUMRIC & "'"
            cmdA = New Data.OleDb.OleDbCommand(sqlstring, objConnection)
            objDataReader4 = cmdA.ExecuteReader
            objDataReader4.Read()
            Dim rigaA_36 As Integer = objDataReader4(0)
            objDataReader4.Close()
            If rigaA_36 > 0 Then
                sqlstring = "DELETE FROM Table01 WHERE CampoA7='" & NUMRIC & "'"
                cmdB = New Data.OleDb.OleDbCommand(sqlstring, objConnection)
                adapterC = cmdB.ExecuteScalar()
            End If
            ' The connection is closed after the deletions and opened again for the log insert.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            Dim Utent As String
            ' The user name comes from TextBox6 on the Principale form, with apostrophes doubled
            ' for the SQL literal below.
            Utent = My.Forms.Principale.TextBox6.Text
            Utent = Utent.Replace("'", "''")
            ' Data is Now.Date converted to text and Ora is hour:minute without padding, so 14:05
            ' is stored as "14:5".
            sqlstring = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminata la Ricevuta Fiscale N°" & ComboBox7.Text & " del " & ComboBox1.Text & "','" & Utent & "');"
            Dim cmdOperazioni As Data.OleDb.OleDbCommand = New OleDb.OleDbCommand(sqlstring, objConnection)
            Dim adapter As OleDb.OleDbDataAdapter = cmdOperazioni.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            MsgBox("Ricevuta Fiscale eliminata", MsgBoxStyle.OkOnly)
        Else
            ' Reached when the count query found no receipt with that number and year; nothing is
            ' changed.
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If
ErrorHandler:  'Error-handling routine.
        If Err.Number <> 0 Then
            If objDataReader1 IsNot Nothing AndAlso Not objDataReader1.IsClosed Then objDataReader1.Close()
            If objDataReader4 IsNot Nothing AndAlso Not objDataReader4.IsClosed Then objDataReader4.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathError As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPathError, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, Backspace (code 8) and the comma (code 44) get through, so the comma is the
        ' decimal separator, as in "0,00".
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" placeholder so typing starts from an empty box; any other
        ' text is kept.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, Backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15: digits, Backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub ComboBox1_KeyPress1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Blocks typing, so the year can be changed only by picking from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' A real year enables the month list, refills it, clears the receipt number and empties
        ' the grid. The "none issued" text disables the month, number and ComboBox8 controls. The
        ' "Selezionare un Anno." prompt changes nothing.
        If Not ComboBox1.Text = "Selezionare un Anno." And Not ComboBox1.Text = "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have receipts in the selected year. It first
    ''' counts them, then reads exactly that many rows from a second query with the same filter.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo ErrorHandler
        Dim command5 As OleDb.OleDbCommand = New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        command5.Connection = objConnection
        Dim sqlstring5 As String

        Dim cmdA2 As System.Data.OleDb.OleDbCommand
        Dim objDataReader2 As Data.OleDb.OleDbDataReader
        Dim rigaA_32 As Integer

        ' The distinct months are counted through a subquery, so each month is counted once no
        ' matter how many receipts it has.
        sqlstring5 = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=?)"
        cmdA2 = New Data.OleDb.OleDbCommand(sqlstring5, objConnection)
        cmdA2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        objDataReader2 = cmdA2.ExecuteReader
        objDataReader2.Read()
        rigaA_32 = objDataReader2(0)
        objDataReader2.Close()
        ' The list is cleared before either branch, so months from a previously selected year
        ' never remain.
        ComboBox9.Items.Clear()

        If Not rigaA_32 = 0 Then
            Dim i As Integer
            sqlstring5 = "SELECT Mese FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=?)"
            Dim cmdA32 As System.Data.OleDb.OleDbCommand = New Data.OleDb.OleDbCommand(sqlstring5, objConnection)
            cmdA32.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            Dim objDataReader32 As Data.OleDb.OleDbDataReader = cmdA32.ExecuteReader()

            ' Reads exactly rigaA_32 rows, which relies on the count query and this query
            ' returning the same number of months.
            For i = 0 To rigaA_32 - 1
                objDataReader32.Read()
                ComboBox9.Items.Add(objDataReader32(0))
            Next
            objDataReader32.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ' With no months found, the prompt text is shown and the month list is disabled.
            ComboBox9.Text = "Nessuna Ricevuta Fiscale"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
ErrorHandler:  'Error-handling routine.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathError As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(sPathError, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
End Class
