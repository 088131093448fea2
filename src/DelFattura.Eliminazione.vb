' Lets the user pick an invoice by year (ComboBox1), month (ComboBox9) and number (ComboBox7) and
' delete it from the OleDb database through objConnection. It also edits the invoice lines in
' DataGridView1, keeping the per-rate summary in DataGridView2 and the totals in DataGridView3 in
' step with every removal. Each database method opens objConnection if it is closed and closes it
' on the normal path. The ARTIVA field is recomputed from the grid after each mouse press. Runtime
' errors go to a Gestione label that shows a message and appends a line to Error.log in the
' startup folder.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every mouse press ends in controlloartiva, but only a right press on a non-empty grid can
    ''' remove a line. Column 6 of the current line picks the summary row: text equal to
    ''' CStr(FIVA3), for example, gives riga 2.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error jumps to Gestione, so the remaining subtractions, the removal and
        ' controlloartiva are skipped once an error occurs.
        On Error GoTo Gestione
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Dim result As Integer
            result = MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo)
            If result = MsgBoxResult.Yes Then
                Dim riga As Integer
                Dim iva As Integer
                Dim testoiva As String
                ' riga starts at 0, so a column 6 value matching none of FIVA1 to FIVA4 has its
                ' amounts subtracted from summary row 0.
                riga = 0

                ' The match is textual, so it holds only when the cell text is exactly the string
                ' form of the FIVA value.
                testoiva = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                If testoiva = CStr(FIVA1) Then
                    riga = 0
                    iva = FIVA1
                ElseIf testoiva = CStr(FIVA2) Then
                    riga = 1
                    iva = FIVA2
                ElseIf testoiva = CStr(FIVA3) Then
                    riga = 2
                    iva = FIVA3
                ElseIf testoiva = CStr(FIVA4) Then
                    riga = 3
                    iva = FIVA4
                End If

                ' Summary rows 0 to 3 hold FIVA1 to FIVA4. Columns 5, 7 and 8 of the line feed
                ' cells 0, 2 and 3. DataGridView3 row 0 keeps the overall imponibile and importo.
                DataGridView2.Rows(riga).Cells(0).Value = DataGridView2.Rows(riga).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value 'imp.riga
                DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value 'imponibile
                DataGridView2.Rows(riga).Cells(3).Value = DataGridView2.Rows(riga).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value 'importo

                ' The totals lose the same imponibile and importo as the summary row, so
                ' DataGridView3 follows the sum of the four rows.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value 'imponibile
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value 'importo

                ' The row is removed only after all its cells are read, because CurrentRow moves
                ' once it is gone.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' With no lines left, every summary cell is set back to the text "0,00" instead of
                ' keeping whatever the subtractions produced.
                If DataGridView1.Rows.Count = 0 Then

                    Dim counterrighe As Integer
                    counterrighe = 0

                    ' Exactly four summary rows are reset: indices 0 to 3, and the loop stops when
                    ' the counter reaches 4.
                    Do Until counterrighe = 4
                        DataGridView2.Rows(counterrighe).Cells(0).Value = "0,00" 'imp.riga
                        DataGridView2.Rows(counterrighe).Cells(2).Value = "0,00" 'imponibile
                        DataGridView2.Rows(counterrighe).Cells(3).Value = "0,00" 'importo
                        counterrighe = counterrighe + 1
                    Loop

                    DataGridView3.Rows(0).Cells(0).Value = "0,00" 'imponibile
                    DataGridView3.Rows(0).Cells(1).Value = "0,00" 'importo

                    ' Button6 stays off until ComboBox4_SelectedIndexChanged enables it again.
                    Button6.Enabled = False

                End If
            End If

        End If

        ' Runs after left clicks and declined confirmations too, so ARTIVA always reflects the
        ' grid after a mouse press.
        controlloartiva()

        Exit Sub

Gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = Application.StartupPath & "\Error.log"
            Dim message As String = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour.ToString & ":" & Now.Minute.ToString & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(logFile, message)
        Else
        End If
    End Sub

    ''' <summary>
    ''' ARTIVA ends at 1 if any line's column 6 equals "0", since the loop stops there; otherwise it
    ''' ends at 0, also with no lines, and the controls are hidden.
    ''' </summary>
    Private Sub controlloartiva()
        Dim iii As Integer
        iii = 0
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For iii = 0 To DataGridView1.RowCount - 1

            ' Only the first line whose column 6 equals "0" matters; the loop exits there and
            ' later lines are not read.
            If DataGridView1.Rows(iii).Cells(6).Value = "0" Then
                ARTIVA = 1
                ' ComboBox6 is shown but disabled, so it displays its value without letting the
                ' user change it.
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

        Next iii
    End Sub

    ''' <summary>
    ''' A Yes answer clears only the form's fields, never database rows.
    ''' </summary>
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        Dim result As Integer
        result = MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo)
        If result = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' cancellafattura does not call controlloartiva, so ARTIVA and the visibility of ComboBox6
    ''' stay as they were last set.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo Gestione

        DataGridView1.Rows.Clear()

        Dim r As Integer
        r = 0
        Do Until r = 4
            ' These are the same four summary rows the mouse handler subtracts from.
            DataGridView2.Rows(r).Cells(0).Value = "0,00"
            DataGridView2.Rows(r).Cells(2).Value = "0,00"
            DataGridView2.Rows(r).Cells(3).Value = "0,00"
            r = r + 1
        Loop

        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        TextBox23.Text = ""
        ' cancelladaticliente has no handler of its own; an exception thrown there reaches this
        ' method's Gestione.
        cancelladaticliente()

        Exit Sub

Gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = Application.StartupPath & "\Error.log"
            Dim message As String = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour.ToString & ":" & Now.Minute.ToString & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(logFile, message)
        Else
        End If
    End Sub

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
    ''' Marking every key as handled blocks typing, so ComboBox4 can only take a value from its
    ''' list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Button6, which confirms the deletion, is enabled only when Button3 and Button5 are both
    ''' enabled.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub


    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' A new PrintDialog replaces PrintDialog1 on every click, so settings chosen before are
        ' not carried over.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Gestione
        ' The shared connection is opened only if closed, so a call made while it is already open
        ' reuses it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim data1 As OleDb.OleDbDataReader
        Dim stringanew As String = ComboBox5.Text

        ' Apostrophes are doubled so that a code containing one stays inside the quoted SQL
        ' literal.
        stringanew = stringanew.Replace("'", "''")

        sql = "SELECT * FROM Materiale WHERE CodInterno='" & stringanew & "'"
        command = New OleDbCommand(sql, objConnection)
        data1 = command.ExecuteReader

        ' With no matching code, the fields are left as they are and the closes below still run.
        If data1.Read() Then
            ' Fields are read by position in SELECT *, so they depend on the column order of
            ' Materiale; only the first matching row is used.
            TextBox11.Text = data1.Item(1).ToString
            TextBox12.Text = data1.Item(5).ToString
        End If

        data1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
Gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = Application.StartupPath & "\Error.log"
            Dim message As String = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour.ToString & ":" & Now.Minute.ToString & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(logFile, message)
        Else
        End If
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Dim result As Integer
        ' Only the number and the year are shown; the numbering in ComboBox10 also takes part in
        ' the lookup done by eliminafattura.
        result = MsgBox("Eliminare la Fattura N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo)
        If result = MsgBoxResult.Yes Then
            eliminafattura()
            ' TextBoxFOL.Text is compared with 0 through late binding, so its text must convert to
            ' a number or an error is raised.
            If Principale.TextBoxFOL.Text <> 0 Then
                UpFatturaOnLine()
            End If
            If Principale.TextBoxFOL.Text <> 0 Then

                ' SbloccaFattureOnline runs only while neither ModFattura nor InsFattura is
                ' visible.
                If ModFattura.Visible <> True And InsFattura.Visible <> True Then
                    SbloccaFattureOnline()
                End If

                ' Closing the form and exiting skips the disabling below; in the other branch the
                ' invoice list is refilled instead.
                Me.Close()
                Exit Sub
            Else
                riempicombofatture()
            End If

        End If
        ' Also reached when the user answers No, so the selectors and Button6 are disabled either
        ' way.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' The statements run one by one on the shared connection with no transaction, so an error
    ''' after a DELETE leaves the earlier deletions in place and skips the Operazioni record.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo Gestione

        Dim cmd1 As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd1.Connection = objConnection

        Dim sql As String
        Dim command, comando2, comando8789, comando8790 As OleDb.OleDbCommand
        Dim data1 As OleDb.OleDbDataReader
        Dim data2 As OleDb.OleDbDataAdapter
        Dim fdate As Date
        Dim fdate1 As Date
        Dim giorno, mese, anno As Integer
        Dim data22 As OleDb.OleDbDataAdapter
        Dim stringhe As String

        fdate1 = Date.Now
        fdate = fdate1.Date
        giorno = fdate.Day
        mese = fdate.Month
        anno = fdate.Year


        Dim datatest As OleDb.OleDbDataAdapter

        Dim comando111 As OleDb.OleDbCommand
        Dim datack111 As OleDb.OleDbDataReader
        Dim comando112 As OleDb.OleDbCommand
        Dim datack112 As OleDb.OleDbDataAdapter
        Dim retVal210 As Object
        Dim comando109 As OleDb.OleDbCommand
        Dim data110 As OleDb.OleDbDataReader
        Dim numerocodiceperesistente As Integer


        ' The count decides between deleting and the "Nessun dato da eliminare" message before any
        ' row is touched.
        sql = "SELECT count(*) FROM Fatture WHERE Numero=? AND Anno=? AND Numerazione=?"


        command = New OleDbCommand(sql, objConnection)
        ' OleDb parameters bind by position, so they must be added in the order of the
        ' placeholders: Numero, Anno, Numerazione. CInt on non-numeric text raises an error that
        ' lands in Gestione.
        command.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        command.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        command.Parameters.AddWithValue("?", ComboBox10.Text)
        data1 = command.ExecuteReader


        data1.Read()
        retVal210 = data1(0)
        data1.Close()

        If retVal210 > 0 Then
            ' Only the first row is read, so if several invoices share number, year and numbering,
            ' only the first ID is deleted.
            sql = "SELECT ID FROM Fatture WHERE Numero=? AND Anno=? AND Numerazione=?"

            comando109 = New OleDbCommand(sql, objConnection)
            comando109.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
            comando109.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            comando109.Parameters.AddWithValue("?", ComboBox10.Text)
            data110 = comando109.ExecuteReader

            data110.Read()

            numerocodiceperesistente = data110(0)

            data110.Close()

            ' The invoice lines in ContenutoFattura, keyed by the invoice ID, are deleted before
            ' the header row in Fatture.
            sql = "DELETE FROM ContenutoFattura WHERE Fattura=" & CStr(numerocodiceperesistente) & ""
            comando8789 = New OleDbCommand(sql, objConnection)
            datatest = comando8789.ExecuteScalar

            sql = "DELETE FROM Fatture WHERE ID=" & CStr(numerocodiceperesistente) & ""
            comando8790 = New OleDbCommand(sql, objConnection)
            data22 = comando8790.ExecuteScalar

            'estraggo dal riferimento per capire se il documento è associato ad uno scarico automatico
            sql = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & CStr(numerocodiceperesistente) & "'"

            ' CampoA1 is compared as text, so the ID is wrapped in quotes here but not in the two
            ' DELETE statements above.
            comando111 = New OleDbCommand(sql, objConnection)
            datack111 = comando111.ExecuteReader

            datack111.Read()

            Dim quanterigheck As Integer
            quanterigheck = datack111(0)
            datack111.Close()

            ' Rows in Table01 are deleted only when the count found at least one.
            If quanterigheck > 0 Then

                sql = "DELETE FROM Table01 WHERE CampoA1='" & CStr(numerocodiceperesistente) & "'"
                comando112 = New OleDbCommand(sql, objConnection)
                datack112 = comando112.ExecuteScalar

            End If

            ' The connection is closed and opened again before the log entry is written.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            stringhe = Principale.TextBox6.Text
            ' The user name from Principale is escaped the same way as the material code.
            stringhe = stringhe.Replace("'", "''")

            ' Date and time are written as text from Now; the minute is not zero-padded, so 9:05
            ' is stored as "9:5".
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text & "','" & stringhe & "');"
            comando2 = New OleDb.OleDbCommand(sql, objConnection)
            data2 = comando2.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            MsgBox("Fattura eliminata")
        Else
            ' With no matching invoice nothing is deleted and no Operazioni record is written.
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If

        Exit Sub

Gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = Application.StartupPath & "\Error.log"
            Dim message As String = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour.ToString & ":" & Now.Minute.ToString & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(logFile, message)
        Else
        End If
    End Sub

    Private Sub TextBox15_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (8) and the comma (44) get through, so decimals are typed with a
        ' comma.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" placeholder so the user starts from an empty box; any other
        ' value is kept.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox16_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Same filter as TextBox15.
    ''' </summary>
    Private Sub TextBox17_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox17_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Blocking keys keeps the year to list entries, so the sentinel texts checked below are the
    ''' only non-numeric values.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' For "Selezionare un Anno." neither branch runs. For a real year the months are reloaded,
        ' the number is reset and the form is cleared.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna fattura emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna fattura emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counts the distinct months for the selected year and numbering, then reads exactly that many
    ''' rows into ComboBox9.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo Gestione
        Dim cmd As New OleDb.OleDbCommand
        Dim cmd2 As OleDb.OleDbCommand
        Dim data2 As OleDb.OleDbDataReader
        Dim num As Integer
        Dim count123 As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim sql As String

        ' The count goes over a DISTINCT subquery, so each month is counted once however many
        ' invoices it has.
        sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=? AND Numerazione=?)"

        cmd2 = New OleDbCommand(sql, objConnection)
        ' The parameter order matches the placeholders: Anno, then Numerazione.
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        cmd2.Parameters.AddWithValue("?", ComboBox10.Text)
        data2 = cmd2.ExecuteReader
        data2.Read()
        num = data2(0)
        data2.Close()

        ' The list is emptied first, so months from the previous year do not accumulate.
        ComboBox9.Items.Clear()

        If num <> 0 Then
            sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Fatture WHERE Anno=? AND Numerazione=?)"
            cmd2 = New OleDbCommand(sql, objConnection)
            cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            cmd2.Parameters.AddWithValue("?", ComboBox10.Text)
            data2 = cmd2.ExecuteReader

            ' Reads exactly num rows; if the second query returns fewer, reading data2(0) raises
            ' an error that goes to Gestione.
            For count123 = 0 To num - 1
                data2.Read()
                ComboBox9.Items.Add(data2(0))
            Next count123

            data2.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ' With no months, ComboBox9 shows a message and stays disabled, so no number can be
            ' chosen.
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
Gestione:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = Application.StartupPath & "\Error.log"
            Dim message As String = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour.ToString & ":" & Now.Minute.ToString & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(logFile, message)
        Else
        End If
    End Sub

End Class
