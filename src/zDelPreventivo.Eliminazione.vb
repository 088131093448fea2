' Deletes lines from the quote being edited, and deletes whole saved quotes from the MySQL
' database. A right-click on DataGridView1 removes one line and subtracts its amounts from the
' per-rate summary in DataGridView2 and the totals in DataGridView3; controlloartiva then decides
' which rate controls to show. Choosing a year in ComboBox1 clears the form through
' cancellafattura and fills ComboBox9 with that year's months through riempimesi, and Button6
' deletes the chosen quote with eliminafattura. The database methods share objConnection: each
' opens it if it is closed and closes it afterwards. Errors raise a message box and append a line
' to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zDelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only on a right-click while the grid has rows, and asks first, showing column 2 of the
    ''' current row. Every amount is read through CurrentRow before the row is removed, because
    ''' after RemoveAt the current row points elsewhere or nowhere.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error jumps straight to errore and skips the rest, including the
        ' controlloartiva call.
        On Error GoTo errore

        ' A left click, or a click on an empty grid, skips to controlloartiva without changing
        ' anything.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim aliquota As Integer
                Dim riga As Integer = 0
                Dim contatore As Integer
                ''''''Sottrazione imposta
                ''''''''controllo aliquota riga selezionata
                Dim aliquotariga As String

                ' If cell 6 holds Nothing, ToString raises an error, and the handler at errore
                ' reports it.
                aliquotariga = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

                ' The line's rate (cell 6) picks the summary row: Esente or FIVA1 goes to row 0,
                ' FIVA2 to row 1, FIVA3 to row 2 and FIVA4 to row 3, as when the line was added. Any
                ' other text leaves riga at 0, so its amounts come off the first row.
                If aliquotariga = "Esente" Or aliquotariga = CStr(FIVA1) Then
                    riga = 0
                    aliquota = FIVA1
                ElseIf aliquotariga = CStr(FIVA2) Then
                    riga = 1
                    aliquota = FIVA2
                ElseIf aliquotariga = CStr(FIVA3) Then
                    riga = 2
                    aliquota = FIVA3
                ElseIf aliquotariga = CStr(FIVA4) Then
                    riga = 3
                    aliquota = FIVA4
                End If

                ''''''aggiorniamo la tabella per le varie aliquote (in base al tasto pressato)
                DataGridView2.Rows(riga).Cells(0).Value = DataGridView2.Rows(riga).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value

                ' Columns 7 (discount) and 8 (total with VAT) of the selected line come off columns
                ' 2 and 3 of the matching rate row, and also off the two overall totals in
                ' DataGridView3.
                DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                ' Values are Objects, so the subtraction is late-bound and text cells are
                ' converted to numbers first. For example, a rate row whose total is 122,00 drops
                ' to 97,60 when the removed line's column 8 is 24,40.
                DataGridView2.Rows(riga).Cells(3).Value = DataGridView2.Rows(riga).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                '''''''aggiorno la tabella riepilogo delle imposte
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

                ' The overall total with VAT drops by the same line amount as the matching rate
                ' row, so DataGridView2 and DataGridView3 move together.
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value


                ' Removal comes only after all the reads above, since each of them goes through
                ' CurrentRow.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)


                ' When the last line goes, the amounts are overwritten with the text "0,00" rather
                ' than kept as computed values. This matches what cancellafattura writes.
                ' DataGridView2 must have at least four rows, and column 1 of each rate row is
                ' left as it is.
                If DataGridView1.Rows.Count = 0 Then
                    For contatore = 0 To 3
                        DataGridView2.Rows(contatore).Cells(0).Value = "0,00"
                        DataGridView2.Rows(contatore).Cells(2).Value = "0,00"
                        DataGridView2.Rows(contatore).Cells(3).Value = "0,00"
                    Next

                    DataGridView3.Rows(0).Cells(0).Value = "0,00"

                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False ''''''disabilito il tasto Cancellapreventivo''''''''''''''''''''''''''''''''
                End If
            End If
        End If
        ' Runs after every mouse-down that reaches here, including left clicks and deletions the
        ' user declined.
        controlloartiva()
errore:
        ' The normal flow also falls into this label. Err.Number is then zero, so only a real
        ' error shows the message and writes to the log.
        If Err.Number <> 0 Then
            'gestione messaggio di errore
            MsgBox("Unexpected error" & Str(Err.Number) & _
            " in Form " & _
            Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore." _
            )
            ' The log line writes day, month, year, hour and minute without zero padding, followed
            ' by the error number and its description.
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Re-evaluates, from the current lines, whether ARTIVA is set and whether ComboBox6,
    ''' TextBox13, Label17 and Label18 are shown.
    ''' </summary>
    Private Sub controlloartiva()
        Dim r As Integer
        ' It stops at the first line whose column 6 is "0", so a single such line sets ARTIVA to
        ' 1. Only when no line matches does the last pass leave ARTIVA at 0. With no lines, ARTIVA
        ' stays 0 and the controls stay hidden.
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For r = 0 To Me.DataGridView1.RowCount - 1
            ' The comparison is late-bound on the cell's Object value. A cell holding Nothing
            ' counts as an empty string and never matches.
            If Me.DataGridView1.Rows(r).Cells(6).Value = "0" Then
                ''controllo se è rilevazione ai fini IVA
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                ' Leaving here keeps the controls shown and ComboBox6 locked, and the remaining
                ' rows are not checked.
                Return ''''si esce a prescindere
            Else
                ' This branch repeats the reset done before the loop, so a row that does not match
                ' leaves the state as it was.
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next

    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        ' Clears the whole quote only after the user confirms.
        If MsgBox("Cancellare tutte le righe del preventivo?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Empties all lines and writes "0,00" into the same summary cells as the last-line branch of
    ''' the mouse handler. It also clears TextBox23 and the customer fields. Unlike that handler, it
    ''' neither calls controlloartiva nor touches Button6.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo errore

        DataGridView1.Rows.Clear()

        For contatore As Integer = 0 To 3
            DataGridView2.Rows(contatore).Cells(0).Value = "0,00"
            DataGridView2.Rows(contatore).Cells(2).Value = "0,00"
            DataGridView2.Rows(contatore).Cells(3).Value = "0,00"
        Next

        DataGridView3.Rows(0).Cells(0).Value = "0,00"

        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        TextBox23.Text = ""

        cancelladaticliente()

errore:
        If Err.Number <> 0 Then
            'gestione messaggio di errore
            MsgBox("Unexpected error" & Str(Err.Number) & _
            " in Form " & _
            Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore." _
            )
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Sets twelve customer fields to empty text; no database access is involved.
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

    Private Sub ComboBox4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key press as handled means ComboBox4 can only be set by choosing from its
        ' list, not by typing.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged

        ' Button6 becomes usable only while both Button3 and Button5 are enabled; otherwise it is
        ' disabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' A new PrintDialog replaces the field on each click and is shown modally.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Looks up the Materiale row whose CodInterno equals ComboBox5's text, and copies its columns
    ''' 1 and 5 into TextBox11 and TextBox12. If no row matches, Read returns False and reading
    ''' dr(1) raises an error, which sends control to errore.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo errore
        Dim cercanome As String
        ' Opening only when closed lets a connection that is already open be reused. Both the
        ' success path and the error path close it again.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim qry As String
        cercanome = ComboBox5.Text
        qry = "SELECT * FROM Materiale WHERE CodInterno=@codice"
        Dim cmd As MySqlCommand = New MySqlCommand(qry, objConnection)
        cmd.Parameters.AddWithValue("@codice", cercanome)
        Dim dr As MySqlDataReader
        dr = cmd.ExecuteReader
        dr.Read()
        TextBox11.Text = dr(1).ToString
        TextBox12.Text = dr(5).ToString
        dr.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errore:
        If Err.Number <> 0 Then
            ' dr is still Nothing if the failure came before ExecuteReader. The reader is closed
            ' before the connection because the MySQL connector allows one open reader per
            ' connection.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            'gestione messaggio di errore
            MsgBox("Unexpected error" & Str(Err.Number) & _
            " in Form " & _
            Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore." _
            )
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        ''' schermata di cancellazione fattura
        '' numero ComboBox7.Text
        '' anno In ComboBox1.Text
        If MsgBox("Eliminare il preventivo N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The list of quotes is refilled only after a confirmed deletion.
            eliminafattura()
            riempicombofatture()
        End If
        ' Whatever the answer, the number and month combos and Button6 are disabled, so the user
        ' has to make the selection again.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False


    End Sub

    ''' <summary>
    ''' Deletes the quote identified by ComboBox7's number and ComboBox1's year. It counts matches
    ''' first, reads the ID, removes the content rows, the quote row and any Table01 rows tied to
    ''' that ID, and then writes an entry to Operazioni.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo errore
        Dim giorno As Integer
        Dim mese As Integer
        Dim anno As Integer


        ''''''verifica se il preventivo esiste
        Dim cmdselect As MySqlCommand = New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdselect.Connection = objConnection
        ''''in queste variabili inserisco i dati della data attuale
        Dim data As DateTime = Date.Now.Date
        giorno = data.Day
        mese = data.Month
        anno = data.Year
        Dim selectq As String
        ' Number and year go in as parameters taken from the combo texts. A count of zero skips
        ' all deletes and shows "Nessun dato da eliminare".
        selectq = "SELECT count(*) FROM Preventivi WHERE Numero=@numero AND Anno=@anno"
        Dim cmdvd As MySqlCommand = New MySqlCommand(selectq, objConnection)
        cmdvd.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmdvd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim drd As MySqlDataReader
        drd = cmdvd.ExecuteReader
        Dim risultato
        drd.Read()
        risultato = drd(0)
        drd.Close()
        If risultato > 0 Then ''''''le righe da cancellare esistono
            Dim promoid As Integer
            ' If several rows share the same number and year, only the ID from the first row read
            ' is used for every delete below.
            selectq = "SELECT ID FROM Preventivi WHERE Numero=@numero AND Anno=@anno"
            Dim cmdva As MySqlCommand = New MySqlCommand(selectq, objConnection)
            cmdva.Parameters.AddWithValue("@numero", ComboBox7.Text)
            cmdva.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim dra As MySqlDataReader
            dra = cmdva.ExecuteReader
            dra.Read()
            promoid = dra(0)
            dra.Close()

            Dim qryd As String
            ''''''cancellazione del preventivo in ContenutoPreventivo
            qryd = "DELETE FROM ContenutoPreventivo WHERE Fattura=" & promoid & ""
            Dim cmd1 As MySqlCommand = New MySqlCommand(qryd, objConnection)
            Dim dr1 As MySqlDataAdapter
            dr1 = cmd1.ExecuteScalar

            ''''''cancellazione del preventivo in Preventivi
            qryd = "DELETE FROM Preventivi WHERE ID=" & promoid & ""
            Dim cmd2 As MySqlCommand = New MySqlCommand(qryd, objConnection)
            Dim dr2 As MySqlDataAdapter
            dr2 = cmd2.ExecuteScalar


            Dim numerorighe As Integer
            ''''''verifico se ci sono rate inserite
            selectq = "SELECT count(CampoA6) FROM Table01 WHERE CampoA5='" & promoid & "'"
            Dim cmdnr As MySqlCommand = New MySqlCommand(selectq, objConnection)
            Dim drnr As MySqlDataReader
            drnr = cmdnr.ExecuteReader
            drnr.Read()
            numerorighe = drnr(0)
            drnr.Close()
            If numerorighe > 0 Then
                qryd = "DELETE FROM Table01 WHERE CampoA5='" & promoid & "'"
                Dim cmd4 As MySqlCommand = New MySqlCommand(qryd, objConnection)
                Dim dr4 As MySqlDataAdapter
                dr4 = cmd4.ExecuteScalar
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ''''''operazione di registro
            Dim CercaNome As String
            CercaNome = Principale.TextBox6.Text
            ' Data receives the date formatted by Principale.DataMySql with "D". Ora joins that
            ' same date with the hour, minute and second, unpadded. The description and the user
            ' name from Principale.TextBox6 are passed as parameters.
            selectq = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@testo,@utente);"
            Dim cmdnro As MySqlCommand = New MySqlCommand(selectq, objConnection)
            cmdnro.Parameters.AddWithValue("@testo", "Eliminata il preventivo N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            cmdnro.Parameters.AddWithValue("@utente", CercaNome)
            Dim drnro As MySqlDataAdapter
            drnro = cmdnro.ExecuteScalar
            ''''''''object chiudo la connessione
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' Reached only if every statement above succeeded; any failure jumps to errore
            ' instead.
            MsgBox("Preventivo eliminato")
        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If

errore:
        If Err.Number <> 0 Then
            ' Closes the count reader if the error struck while it was still open, then the
            ' connection, before reporting.
            If drd IsNot Nothing AndAlso Not drd.IsClosed Then drd.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            'gestione messaggio di errore
            MsgBox("Unexpected error" & Str(Err.Number) & _
            " in Form " & _
            Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore." _
            )
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through digits, backspace (code 8) and the comma (code 44), which is the decimal
        ' separator used in "0,00"; every other key is dropped. For example, typing "12,5" passes,
        ' while "." or "-" is ignored.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" placeholder so a value can be typed from scratch; any other
        ' text is kept.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub


    Private Sub TextBox16_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15: digits, backspace and comma only.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If

    End Sub

    Private Sub TextBox17_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15 and TextBox16.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If

    End Sub

    Private Sub ComboBox1_KeyPress1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Typing is suppressed, so a year can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The two placeholder texts are excluded, so only a real year loads months and clears the
        ' quote on screen. "Selezionare un Anno." matches neither branch and changes nothing.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessun preventivo emesso" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessun preventivo emesso" Then
            ' With no quotes issued, the month, number and ComboBox8 selectors are all disabled.
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have quotes in the year shown in ComboBox1. A
    ''' count query runs first, and its result sets how many rows the second query reads.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo errore

        Dim ncmd As MySqlCommand = New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ncmd.Connection = objConnection

        ''''verifico quante righe ci sono
        Dim qry As String
        Dim returnvalue As Integer
        qry = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=@anno) as T1"
        Dim cmd As MySqlCommand = New MySqlCommand(qry, objConnection)
        cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim dr As MySqlDataReader
        dr = cmd.ExecuteReader
        Dim riga As Integer = 0
        dr.Read()

        returnvalue = dr(0)

        dr.Close()
        ComboBox9.Items.Clear()
        ' An Integer used as a condition is True for any nonzero count, so zero months takes the
        ' Else branch.
        If returnvalue Then
            ' Same subquery as the count above, so the rows read match the months counted. There
            ' is no ORDER BY, so months appear in the order the server returns them.
            qry = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=@anno) as T1"

            Dim id As MySqlCommand = New MySqlCommand(qry, objConnection)
            id.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim drid As MySqlDataReader
            drid = id.ExecuteReader

            ' Reads exactly the counted number of rows and adds each month value to the list.
            For riga = 0 To returnvalue - 1
                drid.Read()
                ComboBox9.Items.Add(drid(0))
            Next
            drid.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ' With no months, the combo shows "Nessuna preventivo" and is disabled.
            ComboBox9.Text = "Nessuna preventivo"
            ComboBox9.Enabled = False
        End If
        ''''''''object chiudo la connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        ' As in the other handlers, this block also runs on normal completion, and it acts only
        ' when Err.Number is nonzero.
        If Err.Number <> 0 Then
            'gestione messaggio di errore
            MsgBox("Unexpected error" & Str(Err.Number) & _
            " in Form " & _
            Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore." _
            )
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
