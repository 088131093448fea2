' Lets a user pick a year and month of saved invoices, work on the lines of the invoice shown, and
' delete a whole invoice from the MySQL database with an entry in the Operazioni log table. All
' queries share one connection field, whose string is built from Principale's text boxes; each
' method opens it if it is closed and closes it when done. Picking a year in ComboBox1 clears the
' screen and fills ComboBox9 with months through riempimesi. Button6 runs eliminafattura for the
' number in ComboBox7 and the year in ComboBox1, then calls riempicombofatture. Right-clicking a
' line removes it from the grid only and takes its amounts off the totals grids.
Imports MySql.Data.MySqlClient
Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    'Aprire connessione
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    'dichiarazione variabilidel batch 

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' DataGridView3 is used as a single totals row: cell 0 is the taxable base (imponibile) and
    ''' cell 1 the tax (imposta), as the right-click handler and the clearing code treat them.
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' DataGridView2 is used as four totals rows, indexed 0 to 3 as the rate match in the
    ''' right-click handler picks them; cells 0, 2 and 3 hold amounts, and the clearing code resets
    ''' only those cells.
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Works on CurrentRow, the row that has focus, and reads its cells 5, 6, 7 and 8. The deletion
    ''' is shown on screen only and is not written to the database.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error jumps to salta with Err set, for example when cell 6 is empty and
        ' ToString fails. A normal run also falls through to salta, but with Err.Number at 0, so
        ' no message appears.
        On Error GoTo salta
        Dim i As Integer
        ' A left click, or a click on an empty grid, goes straight to controlloartiva without
        ' asking.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf &
   "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value,
   MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'RIALLINEO I VALORI SULLA GRIGLIA DEI TOTALI
                Dim i1 As Integer = 0, i2 As Integer
                ' The rate is kept as text, so it is compared with CStr of each FIVA value rather
                ' than as a number.
                Dim e1 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                ' The rate in cell 6 picks the totals row: "Esente" or FIVA1 row 0, FIVA2 row 1,
                ' FIVA3 row 2, FIVA4 row 3, as when the line was added. Any other text leaves i1
                ' at 0, so the amounts come off the first row.
                If e1 = "Esente" Or e1 = CStr(FIVA1) Then
                    i1 = 0 : i2 = FIVA1
                ElseIf e1 = CStr(FIVA2) Then
                    i1 = 1 : i2 = FIVA2
                ElseIf e1 = CStr(FIVA3) Then
                    i1 = 2 : i2 = FIVA3
                ElseIf e1 = CStr(FIVA4) Then
                    i1 = 3 : i2 = FIVA4
                End If
                ' Each totals cell drops by the matching line cell (gross 5, discount 7, total 8),
                ' so a row holding 250 and a line of 100 leaves 150. Cell 1 of the totals row is
                ' not adjusted.
                DataGridView2.Rows(i1).Cells(0).Value = DataGridView2.Rows(i1).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(i1).Cells(2).Value = DataGridView2.Rows(i1).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(i1).Cells(3).Value = DataGridView2.Rows(i1).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                'GRIGLIA DATAGRID3
                'imponibile
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                'imposta
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                ' The row is removed only after the subtractions, because they read its amounts
                ' through CurrentRow; removing it first would make CurrentRow point at another
                ' line.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' When the last line is gone, the totals are set to the literal text "0,00",
                ' whatever the subtractions left behind. Button6 is disabled, and it is enabled
                ' again only from the ComboBox4 handler.
                If DataGridView1.Rows.Count = 0 Then
                    For i = 0 To 3
                        DataGridView2.Rows(i).Cells(0).Value = "0,00"
                        DataGridView2.Rows(i).Cells(2).Value = "0,00"
                        DataGridView2.Rows(i).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = 0
                End If
            End If
        End If
        ' Runs whether the user answered Yes or No, and also after a left click, so the rate
        ' controls always match the grid.
        controlloartiva()
salta:
        ' The same report block closes every method that has On Error. It shows the error number
        ' and appends one line to Error.log in the application folder, creating the file if it
        ' does not exist.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathname As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            ' Day, month, hour and minute are not zero-padded, so 9 March at 14:05 is written as
            ' "9/3/<year> Ora:14:5".
            Dim sErrorTime As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute
            Dim FileContents As String = sErrorTime & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(sPathname, FileContents)
        Else
        End If
    End Sub


    ''' <summary>
    ''' The first line whose cell 6 equals "0" sets ARTIVA to 1, shows ComboBox6 locked with
    ''' TextBox13 and both labels, and stops the scan. Otherwise each row checked sets ARTIVA back
    ''' to 0 and hides those controls. With no lines ARTIVA is 0 and those controls are hidden.
    ''' </summary>
    Private Sub controlloartiva()
        Dim i As Integer
        ARTIVA = 0
        ComboBox6.Enabled = 1
        ComboBox6.Visible = 0
        TextBox13.Visible = 0
        Label17.Visible = 0
        Label18.Visible = 0
        For i = 0 To DataGridView1.RowCount - 1
            ' Cell 6 is compared with the text "0", so a rate stored as "0,00" or 0.0 does not
            ' count as a match.
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = 0
                ComboBox6.Visible = 1
                TextBox13.Visible = 1
                Label17.Visible = 1
                Label18.Visible = 1
                Exit Sub
            Else
                ARTIVA = 0

                ComboBox6.Enabled = 1
                ComboBox6.Visible = 0
                TextBox13.Visible = 0
                Label17.Visible = 0
                Label18.Visible = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Asks first, then clears only what is on screen; nothing is deleted from the database.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Resets the form in this order: the line grid, the four totals rows, the single totals row,
    ''' TextBox23 and then the client fields. No query is run, and any error goes to the shared
    ''' report block.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo salta
        DataGridView1.Rows.Clear()
        Dim i As Integer
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        'cancella dati cliente
        cancelladaticliente()
salta:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathname As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            Dim sErrorTime As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute
            Dim FileContents As String = sErrorTime & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(sPathname, FileContents)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Blanks only the Text of the client fields, so any list items already loaded in ComboBox8
    ''' stay.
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
    ''' Setting Handled to True rejects every typed key, so ComboBox4 can change only by picking
    ''' from its list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Button6 is enabled only when both Button3 and Button5 are enabled at the moment ComboBox4
    ''' changes; otherwise it is disabled.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = 1
        Else
            Button6.Enabled = 0
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog replaces the PrintDialog1 field on every click.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Looks up the Materiale row whose CodEsterno equals the text in ComboBox5, then copies column
    ''' 1 into TextBox11 and column 4 into TextBox12, reading from the first row returned. If
    ''' nothing matches, Read returns False, reading a column raises an error, and control goes to
    ''' salta.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo salta
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim CercaCodice As MySqlCommand, myreadercodice As MySqlDataReader, sqlQuerycodice As String, xnome As String
        xnome = ComboBox5.Text
        sqlQuerycodice = "SELECT * FROM Materiale WHERE CodEsterno=@codice"
        CercaCodice = New MySqlCommand(sqlQuerycodice, objConnection)
        CercaCodice.Parameters.AddWithValue("@codice", xnome)
        myreadercodice = CercaCodice.ExecuteReader
        myreadercodice.Read()
        TextBox11.Text = myreadercodice(1).ToString
        TextBox12.Text = myreadercodice(4).ToString
        myreadercodice.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
salta:
        If Err.Number <> 0 Then
            ' The error path skips the normal close above, so the connection is closed here
            ' instead.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathname As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            Dim sErrorTime As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute
            Dim FileContents As String = sErrorTime & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(sPathname, FileContents)
        Else
        End If
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The delete uses the invoice number text from ComboBox7 and the year text from ComboBox1,
        ' as they are at the moment of the click.
        If MsgBox("Eliminare la Fattura N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ' azzera dati vecchia fattura
            eliminafattura()
            riempicombofatture()

        End If
        ' Runs after either answer, so the user must pick a year again before the invoice and
        ' month lists can be used.
        ComboBox7.Enabled = 0
        ComboBox9.Enabled = 0
        Button6.Enabled = 0
    End Sub

    ''' <summary>
    ''' Counts the matching invoices first. Only if the count is above zero does it read the ID,
    ''' delete the invoice's lines, delete the invoice itself and write a log row. A count of zero
    ''' just shows a message. The connection is closed after the deletes and opened again for the
    ''' log insert.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo salta
        'su db
        ' verifica esistenza fattura
        Dim sSoloAnno As Integer
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        Dim mydata As DateTime = DateTime.Now.Date
        Dim mygiorno As Integer = mydata.Day
        Dim mymese As Integer = mydata.Month
        sSoloAnno = mydata.Year
        Dim CercaFatturaSalvato As MySqlCommand, myreaderfatturasalvato As MySqlDataReader, sqlQueryFatturaSalvato As String, Risultato
        sqlQueryFatturaSalvato = "SELECT count(*) FROM FattureR WHERE Numero=@numero AND Anno=@anno AND Numerazione=''"
        CercaFatturaSalvato = New MySqlCommand(sqlQueryFatturaSalvato, objConnection)
        CercaFatturaSalvato.Parameters.AddWithValue("@numero", ComboBox7.Text)
        CercaFatturaSalvato.Parameters.AddWithValue("@anno", ComboBox1.Text)
        myreaderfatturasalvato = CercaFatturaSalvato.ExecuteReader
        myreaderfatturasalvato.Read()
        ' Risultato is declared without a type, so the comparison with 0 below is done late-bound
        ' on the value the reader returns.
        Risultato = myreaderfatturasalvato(0)
        myreaderfatturasalvato.Close()

        If Risultato > 0 Then

            Dim CercaFattura As MySqlCommand, myreaderFattura As MySqlDataReader, sqlQueryFattura As String, mioid As Integer
            sqlQueryFattura = "SELECT ID FROM FattureR WHERE Numero=@numero AND Anno=@anno AND Numerazione=''"
            CercaFattura = New MySqlCommand(sqlQueryFattura, objConnection)
            CercaFattura.Parameters.AddWithValue("@numero", ComboBox7.Text)
            CercaFattura.Parameters.AddWithValue("@anno", ComboBox1.Text)
            myreaderFattura = CercaFattura.ExecuteReader
            myreaderFattura.Read()
            ' If more than one invoice matches the number and year, only the ID from the first row
            ' read is used.
            mioid = myreaderFattura(0)
            myreaderFattura.Close()
            'cancello il contenuto della fattura
            Dim deleteCommand As MySqlCommand, ris1 As MySqlDataAdapter
            Dim mydeleteCommand As MySqlCommand
            Dim mysqlDelete As MySqlDataAdapter
            'Elimina record da contenutofattura
            sqlQueryFattura = "DELETE FROM ContenutoFatturaR WHERE Fattura=" & mioid & ""
            deleteCommand = New MySqlCommand(sqlQueryFattura, objConnection)
            ris1 = deleteCommand.ExecuteScalar
            'Elimina record da fattura
            sqlQueryFattura = "DELETE FROM FattureR WHERE ID=" & mioid & ""
            mydeleteCommand = New MySqlCommand(sqlQueryFattura, objConnection)
            mysqlDelete = mydeleteCommand.ExecuteScalar

            'Chiudiamo la connessione
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            'scrivere log
            'operazioni ho fatt
            Dim CercaOperazione As MySqlCommand, myreaderOperazione As MySqlDataAdapter, sqlQueryOperazione As String
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim risu As String
            risu = Principale.TextBox6.Text
            sqlQueryOperazione = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@data,@ora,@testo,@utente);"
            CercaOperazione = New MySqlCommand(sqlQueryOperazione, objConnection)
            ' Data gets Principale.DataMySql of today's date with "D". Ora gets that same text, a
            ' space and the time, with no zero-padding, for example "... 14:5:9" at 14:05:09.
            CercaOperazione.Parameters.AddWithValue("@data", Principale.DataMySql(Now.Date, "D"))
            CercaOperazione.Parameters.AddWithValue("@ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
            ' The log text repeats the same ComboBox7 and ComboBox1 values that were used for the
            ' delete.
            CercaOperazione.Parameters.AddWithValue("@testo", "Eliminata la Fattura(R) N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            CercaOperazione.Parameters.AddWithValue("@utente", risu)
            myreaderOperazione = CercaOperazione.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            'fine scrittura log
            MsgBox("Fattura eliminata")
        Else
            ' Nothing matched, so nothing is deleted, no log row is written and the connection
            ' stays open.
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)

        End If
salta:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathname As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            Dim sErrorTime As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute
            Dim FileContents As String = sErrorTime & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(sPathname, FileContents)
        Else
        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Digits, backspace (8) and comma (44) get through; every other key, including a dot or a
        ' minus sign, is dropped. This keeps decimal input in the comma form used by "0,00".
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'solo 0-9, virgola e backspace
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" text so typing starts in an empty box; any other text is left
        ' as it is.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'solo 0-9, virgola e backspace
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'solo 0-9, virgola e backspace
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    ''' <summary>
    ''' Typing is blocked, so a year can be chosen only from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A real year enables the month list, refills it, disables and blanks the invoice selector,
    ''' and clears the screen. The "Nessuna fattura registrata" text disables the month, invoice and
    ''' client selectors. The "Selezionare un Anno." prompt changes nothing.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna fattura registrata" Then
            ComboBox9.Enabled = 1
            riempimesi()
            ComboBox7.Enabled = 0
            ComboBox7.Text = ""
            'cancella dati fattura e dati cliente
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna fattura registrata" Then
            ComboBox9.Enabled = 0
            ComboBox7.Enabled = 0
            ComboBox8.Enabled = 0
        End If
    End Sub

    ''' <summary>
    ''' First counts the distinct months that have invoices for the chosen year, then reads exactly
    ''' that many Mese values into ComboBox9. ComboBox9 is emptied before the check, so a year with
    ''' no invoices leaves it without items.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo salta
        Dim cmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        'verifica quante fatture ci sono per l'anno scelto
        Dim CercaSalvato As MySqlCommand, myreadersalvato As MySqlDataReader, sqlQuerysalvato As String, Risultato As Integer
        ' The count query wraps the same DISTINCT Mese subquery as the list query, so the loop
        ' below runs exactly as many times as the rows it will read.
        sqlQuerysalvato = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=@anno AND Numerazione='') as T1"
        CercaSalvato = New MySqlCommand(sqlQuerysalvato, objConnection)
        CercaSalvato.Parameters.AddWithValue("@anno", ComboBox1.Text)
        myreadersalvato = CercaSalvato.ExecuteReader
        myreadersalvato.Read()
        Risultato = myreadersalvato(0)
        myreadersalvato.Close()
        ComboBox9.Items.Clear()
        If Risultato <> 0 Then
            Dim CercaSalvato1 As MySqlCommand, myreadersalvato1 As MySqlDataReader, sqlQuerysalvato1 As String
            sqlQuerysalvato1 = "SELECT Mese FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=@anno AND Numerazione='') as T1"
            CercaSalvato1 = New MySqlCommand(sqlQuerysalvato1, objConnection)
            CercaSalvato1.Parameters.AddWithValue("@anno", ComboBox1.Text)
            myreadersalvato1 = CercaSalvato1.ExecuteReader
            'carica combomesi
            Dim i As Integer
            For i = 0 To Risultato - 1
                myreadersalvato1.Read()
                ' Each Mese value is added as the reader returns it, without conversion, so
                ' ComboBox9 shows whatever form the column stores.
                ComboBox9.Items.Add(myreadersalvato1(0))
            Next
            myreadersalvato1.Close()
            ' "Selezionare" is set as the display text only and is not one of the items, so it
            ' disappears once the user picks a month.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = 1
        Else
            ' With no months, the prompt changes to "Nessuna fattura" and ComboBox9 is disabled,
            ' overriding the enabling done by the ComboBox1 handler.
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = 0
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
salta:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf &
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPathname As String = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            Dim sErrorTime As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute
            Dim FileContents As String = sErrorTime & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(sPathname, FileContents)
        Else
        End If
    End Sub

End Class
