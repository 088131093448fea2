' Saves edits to an existing delivery note (DDT) and drives the year, month and number combo boxes
' that choose which note is edited. Choosing a year fills the months that have notes, choosing a
' month fills their numbers, and choosing a number loads that note. emettifattura finds the note's
' ID by number and year, then uses that ID to rewrite the header, the company block, the customer
' block and every content row, and finally appends a log entry. All methods share the form-level
' objConnection, opening it when closed and closing it on exit or in their error handler.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class DelDDT
    Inherits System.Windows.Forms.Form

    'MODIFICA del DDT: la routine aggiorna l'intestazione, i dati anagrafici e le righe del documento selezionato
    Private Sub emettifattura()
        ' Every later statement is filtered by ultimafattura, so the ID lookup must run first; a
        ' runtime error anywhere jumps to eccezzioni, and statements already executed stay applied
        ' because no transaction wraps them.
        Dim ivas As Double
        Dim lstPrezzo As String
        Dim lstQuantita As String
        Dim lstPagamento As String
        Dim lstCodice As String
        Dim lstNumero As String
        Dim sconto As String
        Dim coddes As String
        Dim ragsociale As String = ""
        Dim cognome As String = ""
        Dim nome As String = ""
        Dim piva As String = ""
        Dim cf As String = ""
        Dim via As String = ""
        Dim n As String = ""
        Dim cap As String = ""
        Dim città As String = ""
        Dim stato As String = ""
        Dim provincia As String = ""
        Dim reg As String = ""
        Dim logo As String = ""
        Dim giornocorrente As Integer
        Dim mese As Integer
        Dim anno As Integer
        Dim controllocliente As Object
        Dim ultimafattura As Integer
        Dim insertintestazione As OleDbDataAdapter
        Dim data As Date = Date.Now
        Dim adapter As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim codice As String
        Dim UltimoId As OleDbCommand
        giornocorrente = data.Date.Day
        mese = data.Date.Month
        anno = data.Date.Year
        Dim insert As OleDbCommand
        Dim sql As String
        Dim trovacliente As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intestazione As OleDbDataAdapter
        Dim cercacliente As OleDbCommand
        Dim lfornitori As OleDbCommand
        Dim rddd As OleDbDataReader
        Dim fordat As OleDbCommand
        Dim fordf As OleDbDataAdapter
        Dim loginfo As OleDbDataAdapter
        Dim cmdlog As OleDbCommand
        Dim r As Integer
        '*****INZIO della ROUTINE*****
        On Error GoTo eccezzioni
        Dim cerca As OleDbCommand
        Dim read As OleDbDataReader
        '####################################################################################################
        '###########################VERIFICA L'INTESTAZIONE DEL DDT##########################################
        '####################################################################################################
        cmd = New OleDbCommand()
        ' objConnection is shared with the other methods, so it is opened only when closed here
        ' and closed again at the end or in the error handler.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        sql = "SELECT ID FROM DDT WHERE Numero=? AND Anno=?"
        cerca = New OleDbCommand(sql, objConnection)
        cerca.Parameters.AddWithValue("Numero", ComboBox7.Text)
        cerca.Parameters.AddWithValue("Anno", ComboBox1.Text)
        ' Only the first matching row is read; if no DDT has this number and year, Read returns
        ' False, reading the item raises an error and control jumps to eccezzioni before anything
        ' is changed.
        read = cerca.ExecuteReader
        read.Read()
        ultimafattura = read.Item(0)
        read.Close()
        'ABBIAMO TROVATOL'ULTIMA FATTURA...ORA MODIFICHIAMO I DATI DEL DDT
        sql = "UPDATE DDT SET Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=? WHERE ID=" & ultimafattura & ""
        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls must stay
        ' in the same order as the ? marks in the UPDATE (Numero, Mese, Anno, Pagamento, ST, SIN,
        ' SIM); GIORNO and the ID are concatenated into the text instead.
        UltimoId = New OleDbCommand(sql, objConnection)
        UltimoId.Parameters.AddWithValue("Numero", ComboBox7.Text)
        UltimoId.Parameters.AddWithValue("Mese", ComboBox9.Text)
        UltimoId.Parameters.AddWithValue("Anno", ComboBox1.Text)
        UltimoId.Parameters.AddWithValue("Pagamento", ComboBox4.Text)
        UltimoId.Parameters.AddWithValue("ST", TextBox15.Text)
        UltimoId.Parameters.AddWithValue("SIN", TextBox16.Text)
        UltimoId.Parameters.AddWithValue("SIM", TextBox17.Text)
        intestazione = UltimoId.ExecuteScalar
        '#########################################################################################################
        '##########################GESTIONE INTESTAZIONE E INVIO DIRETTO NEL DATABASE#############################
        '#########################################################################################################

        '############################################################################
        'CONTROLLA LA TABELLA "DatiDDT" CON I DATI ANAGRAFICI DELL'AZIENDA DA STAMPARE
        '############################################################################

        sql = "SELECT count(*) FROM DatiDDT"
        trovacliente = New OleDbCommand(sql, objConnection)
        rdr = trovacliente.ExecuteReader
        rdr.Read()
        controllocliente = rdr.Item(0)
        rdr.Close()
        ' The company block is read only when DatiDDT holds exactly one row; with zero or several
        ' rows the strings stay empty and the following UPDATE writes empty values into
        ' IntestazioneDDT.
        If controllocliente = 1 Then
            sql = "SELECT * FROM DatiDDT"
            Dim prendidat As OleDbCommand
            Dim ottienidati As OleDbDataReader
            prendidat = New OleDbCommand(sql, objConnection)
            ottienidati = prendidat.ExecuteReader
            ottienidati.Read()
            nome = ottienidati.Item(1).ToString
            via = ottienidati.Item(2).ToString
            n = ottienidati.Item(3).ToString
            cap = ottienidati.Item(4).ToString
            città = ottienidati.Item(5).ToString
            stato = ottienidati.Item(6).ToString
            piva = ottienidati.Item(7).ToString
            cf = ottienidati.Item(8).ToString
            reg = ottienidati.Item(9).ToString
            logo = ottienidati.Item(10).ToString
            ' Each single quote is doubled so the value can sit inside the single-quoted literals
            ' of the concatenated UPDATE, for example O'Neil becomes O''Neil.
            nome = nome.Replace("'", "''")
            via = via.Replace("'", "''")
            n = n.Replace("'", "''")
            cap = cap.Replace("'", "''")
            città = città.Replace("'", "''")
            stato = stato.Replace("'", "''")
            piva = piva.Replace("'", "''")
            cf = cf.Replace("'", "''")
            reg = reg.Replace("'", "''")
            logo = logo.Replace("'", "''")
            ottienidati.Close()
        End If
        ' This UPDATE always runs, whether or not the DatiDDT branch filled the variables.
        sql = "UPDATE IntestazioneDDT SET Nome='" & nome & "',Via='" & via & "',N='" & n & "',CAP='" & cap & "',Citta='" & città & "',Stato='" & stato & "',Piva='" & piva & "',CF='" & cf & "',Reg='" & reg & "',Logo='" & logo & "' WHERE Fattura=" & ultimafattura & ""
        UltimoId = New OleDbCommand(sql, objConnection)
        insertintestazione = UltimoId.ExecuteScalar
        '############################################################################
        'CONTROLLA SE IL CLIENTE VIENE MODIFICATO DOPO LA CONVERSIONE DI DDT O RIMANE INVARIATO
        '############################################################################
        sql = "SELECT count(*) FROM Fornitori WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""
        ' With no customer selected (SelectedIndex -1) the count uses ID 0; otherwise CLIENTE
        ' supplies the Fornitori ID for the selected index.
        cercacliente = New OleDbCommand(sql, objConnection)
        rdr = cercacliente.ExecuteReader
        rdr.Read()
        ' The database copy of the customer is used only when exactly one Fornitori row has that
        ' ID; otherwise the else branch takes the values shown on the form.
        If rdr.Item(0) = 1 Then
            sql = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            lfornitori = New OleDbCommand(sql, objConnection)
            rddd = lfornitori.ExecuteReader
            rddd.Read()
            ' Fornitori columns are read by position (1 business name, 2 first name, 3 surname, 4
            ' CF, 7 city, 8 street, 9 number, 10 CAP, 11 country, 17 VAT, 31 province), so a
            ' change to that table's column order shifts these values.
            ragsociale = rddd.Item(1).ToString
            cognome = rddd.Item(3).ToString
            nome = rddd.Item(2).ToString
            via = rddd.Item(8).ToString
            n = rddd.Item(9).ToString
            cap = rddd.Item(10).ToString
            città = rddd.Item(7).ToString
            piva = rddd.Item(17).ToString
            cf = rddd.Item(4).ToString
            provincia = rddd.Item(31).ToString
            stato = rddd.Item(11).ToString
            ragsociale = ragsociale.Replace("'", "''")
            cognome = cognome.Replace("'", "''")
            nome = nome.Replace("'", "''")
            via = via.Replace("'", "''")
            n = n.Replace("'", "''")
            cap = cap.Replace("'", "''")
            città = città.Replace("'", "''")
            piva = piva.Replace("'", "''")
            cf = cf.Replace("'", "''")
            provincia = provincia.Replace("'", "''")
            stato = stato.Replace("'", "''")
            rddd.Close()
            Dim intestazionedocumento As Object = ""
            ' The Intestazione column gets "R" when RadioButton1 is checked and "CN" in every
            ' other case.
            If RadioButton1.Checked = True Then
                intestazionedocumento = "R"
            Else
                intestazionedocumento = "CN"
            End If
            sql = "UPDATE ClienteDDT SET RagSociale='" & ragsociale & "',Cognome='" & cognome & "',Nome='" & nome & "',Via='" & via & "',N='" & n & "',CAP='" & cap & "',Città='" & città & "',Piva='" & piva & "',CF='" & cf & "',Stato='" & stato & "',Provincia='" & provincia & "',Intestazione='" & intestazionedocumento & "' WHERE Fattura=" & ultimafattura & ""
            fordat = New OleDbCommand(sql, objConnection)
            fordf = fordat.ExecuteScalar
        Else
            ' The text boxes are quote-doubled in place so the variables below pick up the doubled
            ' form for the concatenated UPDATE; the same boxes are restored after the UPDATE runs.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La fattura sarà emessa con i dati visualizzati.", vbExclamation)
            ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
            TextBox8.Text = TextBox8.Text.Replace("'", "''")
            TextBox3.Text = TextBox3.Text.Replace("'", "''")

            TextBox4.Text = TextBox4.Text.Replace("'", "''")
            TextBox5.Text = TextBox5.Text.Replace("'", "''")
            TextBox6.Text = TextBox6.Text.Replace("'", "''")
            TextBox7.Text = TextBox7.Text.Replace("'", "''")
            TextBox9.Text = TextBox9.Text.Replace("'", "''")
            TextBox20.Text = TextBox20.Text.Replace("'", "''")
            TextBox19.Text = TextBox19.Text.Replace("'", "''")
            TextBox21.Text = TextBox21.Text.Replace("'", "''")
            TextBox22.Text = TextBox22.Text.Replace("'", "''")
            TextBox18.Text = TextBox18.Text.Replace("'", "''")
            ' nome here replaces the company name stored earlier, so from this point nome and the
            ' other shared variables hold customer data only.
            ragsociale = TextBox20.Text
            cognome = TextBox19.Text
            nome = TextBox21.Text
            via = TextBox4.Text
            n = TextBox5.Text
            cap = TextBox7.Text
            città = TextBox3.Text
            piva = TextBox8.Text
            cf = TextBox9.Text
            stato = TextBox18.Text
            provincia = TextBox22.Text
            Dim intestazionedocumento As Object = ""
            If RadioButton1.Checked = True Then
                intestazionedocumento = "R"
            Else
                intestazionedocumento = "CN"
            End If
            sql = "UPDATE ClienteDDT SET RagSociale='" & ragsociale & "',Cognome='" & cognome & "',Nome='" & nome & "',Via='" & via & "',N='" & n & "',CAP='" & cap & "',Città='" & città & "',Piva='" & piva & "',CF='" & cf & "',Stato='" & stato & "',Provincia='" & provincia & "',Intestazione='" & intestazionedocumento & "' WHERE Fattura=" & ultimafattura & ""
            fordat = New OleDbCommand(sql, objConnection)
            fordf = fordat.ExecuteScalar
            ' Turning each doubled quote back into one restores what the user sees, for example
            ' O''Neil returns to O'Neil.
            ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
            TextBox8.Text = TextBox8.Text.Replace("''", "'")
            TextBox3.Text = TextBox3.Text.Replace("''", "'")

            TextBox4.Text = TextBox4.Text.Replace("''", "'")
            TextBox5.Text = TextBox5.Text.Replace("''", "'")
            TextBox6.Text = TextBox6.Text.Replace("''", "'")
            TextBox7.Text = TextBox7.Text.Replace("''", "'")
            TextBox9.Text = TextBox9.Text.Replace("''", "'")
            TextBox20.Text = TextBox20.Text.Replace("''", "'")
            TextBox19.Text = TextBox19.Text.Replace("''", "'")
            TextBox21.Text = TextBox21.Text.Replace("''", "'")
            TextBox22.Text = TextBox22.Text.Replace("''", "'")
            TextBox18.Text = TextBox18.Text.Replace("''", "'")
        End If
        '############################################################################
        '############################################################################
        'CANCELLIAMO PRIMA LE RIGHE E POI ALLA FINE INSERIAMO I NUOVI DATI.... EVITIAMO DI RIMUOVERE SOLO LE RIGHE NON AZZERATE E SUBIRE LA SFERZATA DEGLI UTENTI
        '############################################################################
        '############################################################################
        sql = "DELETE FROM ContenutoDDT WHERE Fattura=" & ultimafattura & ""
        ' All existing rows of this DDT are deleted first and the grid is then inserted in full,
        ' so rows removed from or emptied in the grid disappear from ContenutoDDT as well.
        UltimoId = New OleDbCommand(sql, objConnection)
        adapter = UltimoId.ExecuteScalar
        For r = 0 To DataGridView1.RowCount - 1
            ' Grid columns map to database fields as follows: cell 3 goes to Descrizione, cell 0
            ' to Un, cell 1 to Quantità, cell 4 to PrezzoUni, cell 2 to CODICE, cell 7 to Sconto,
            ' and cell 6 is the VAT code turned into a rate; lstPrezzo is read but not inserted.
            lstCodice = DataGridView1.Rows(r).Cells(3).Value
            lstNumero = DataGridView1.Rows(r).Cells(0).Value
            lstQuantita = DataGridView1.Rows(r).Cells(1).Value
            lstPrezzo = DataGridView1.Rows(r).Cells(2).Value
            lstPagamento = DataGridView1.Rows(r).Cells(4).Value
            codice = DataGridView1.Rows(r).Cells(6).Value
            sconto = DataGridView1.Rows(r).Cells(7).Value
            coddes = DataGridView1.Rows(r).Cells(2).Value
            lstCodice = Replace(lstCodice, "'", "''")
            ' A code other than 4, 10, 20 or Esente gives 0 as well.
            ivas = 0
            ' Example: a row whose cell 6 holds "10" passes only the second test and gets ivas =
            ' 0.1, which is stored as the row's AliquotaIVA.
            If codice = "4" Then
                ivas = 0.04
            End If
            If codice = "10" Then
                ivas = 0.1
            End If
            If codice = "20" Then
                ivas = 0.2
            End If
            If codice = "Esente" Then
                ivas = 0.0
            End If
            lstNumero = Replace(lstNumero, "'", "''")
            lstQuantita = Replace(lstQuantita, "'", "''")
            lstPagamento = Replace(lstPagamento, "'", "''")
            sconto = Replace(sconto, "'", "''")
            coddes = Replace(coddes, "'", "''")
            ' ivas is concatenated as text, so its decimal separator follows the current culture
            ' (0.1 can appear as 0,1); the ID is concatenated unquoted as a number.
            sql = "INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & ultimafattura & ",'" & lstCodice & "','" & lstNumero & "','" & lstQuantita & "','" & lstPagamento & "','" & ivas & "','" & sconto & "','" & coddes & "')"
            insert = New OleDbCommand(sql, objConnection)
            insertintestazione = insert.ExecuteScalar
        Next
        ' The connection is checked again before logging, so the log insert runs on an open
        ' connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim CodiceLog As String = Principale.TextBox6.Text
        CodiceLog = CodiceLog.Replace("'", "''")
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,'" & CodiceLog & "');"
        ' The time is stored as hour:minute without zero padding, so 09:05 is written as 9:5; only
        ' the message text goes through a parameter.
        cmdlog = New OleDbCommand(sql, objConnection)
        cmdlog.Parameters.AddWithValue("Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        loginfo = cmdlog.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        rdr.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
        '####################################################################################################

        '############################    GESTIONE DEGLI ERRORI   ############################################
eccezzioni:
        ' Err.Number compared with Nothing means any nonzero error: the user is shown the error
        ' number, and a line with date, time, error number, form name and description is appended
        ' to Error.log in the application's startup folder.
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl.ToString() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Lets through only digits, backspace (8) and comma (44), so the field accepts values written
    ''' with a comma decimal separator, such as 12,50.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Clicking a field that still shows the default 0,00 empties it so the user can type a new
    ''' value at once.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox15: digits, backspace and comma only.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Clears the default 0,00 on click, as for TextBox15.
    ''' </summary>
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox15: digits, backspace and comma only.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Clears the default 0,00 on click, as for TextBox15.
    ''' </summary>
    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Marking every key as handled blocks typing, so the year can only be chosen from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' A real year choice resets the chain below it: the month list is refilled for that year and
    ''' the number combo is emptied and disabled until a month is picked.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have DDT rows in the year shown in ComboBox1,
    ''' or disables it with "Nessun DDT" when there are none.
    ''' </summary>
    Private Sub riempimesi()
        '####################################################################################################
        '############################    GESTIONE DEGLI ERRORI   ############################################
        On Error GoTo eccezzioni
        Dim trovacliente As OleDbCommand
        Dim conta As OleDbDataReader
        Dim totale As Int16
        Dim cmd As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        ' Counting over a DISTINCT subquery gives the number of different months rather than the
        ' number of DDTs, and the loop below reads exactly that many rows.
        Dim sql As String = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=?)"
        trovacliente = New OleDbCommand(sql, objConnection)
        trovacliente.Parameters.AddWithValue("Anno", ComboBox1.Text)
        conta = trovacliente.ExecuteReader
        conta.Read()
        totale = conta.Item(0)
        conta.Close()
        ComboBox9.Items.Clear()
        ' Comparing an Int16 with Nothing is a comparison with 0, so this branch runs whenever at
        ' least one month exists.
        If totale <> Nothing Then
            sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=?)"
            Dim aggiungimese As OleDbCommand
            Dim aggiungim As OleDbDataReader
            aggiungimese = New OleDbCommand(sql, objConnection)
            aggiungimese.Parameters.AddWithValue("Anno", ComboBox1.Text)
            aggiungim = aggiungimese.ExecuteReader
            Dim clienti As Integer
            ' Example: if the year has DDTs only in months 3 and 5, totale is 2 and the loop reads
            ' and adds two rows.
            For clienti = 0 To totale - 1
                aggiungim.Read()
                ComboBox9.Items.Add(aggiungim.Item(0))
            Next clienti
            aggiungim.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessun DDT"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

        '############################    GESTIONE DEGLI ERRORI   ############################################
eccezzioni:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl.ToString() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Fills ComboBox7 with the DDT numbers for the chosen year and month, counting them first so
    ''' the reader is advanced exactly that many times.
    ''' </summary>
    Private Sub riempinumeri()
        '####################################################################################################
        '############################    GESTIONE DEGLI ERRORI   ############################################
        On Error GoTo eccezzioni
        Dim conta As OleDbDataReader
        Dim totale As Int16
        Dim cmd As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim sql As String = "SELECT count(*) FROM DDT WHERE Anno=? AND Mese=?"
        Dim cerca As OleDbCommand = New OleDbCommand(sql, objConnection)
        cerca.Parameters.AddWithValue("Anno", ComboBox1.Text)
        cerca.Parameters.AddWithValue("Mese", ComboBox9.Text)
        conta = cerca.ExecuteReader
        Dim read As OleDbDataReader
        conta.Read()
        totale = conta.Item(0)
        conta.Close()
        ComboBox7.Items.Clear()
        ' A zero count disables ComboBox7 and shows "Nessun DDT" in place of a list.
        If totale <> Nothing Then
            sql = "SELECT Numero FROM DDT WHERE Anno=? AND Mese=?"
            Dim aggiungi As OleDbCommand = New OleDbCommand(sql, objConnection)
            aggiungi.Parameters.AddWithValue("Anno", ComboBox1.Text)
            aggiungi.Parameters.AddWithValue("Mese", ComboBox9.Text)
            read = aggiungi.ExecuteReader
            Dim clienti As Integer
            For clienti = 0 To totale - 1
                read.Read()
                ComboBox7.Items.Add(read.Item(0))
            Next clienti
            read.Close()
            ' Setting SelectedIndex to 0 changes the selection from -1, which raises
            ' ComboBox7_SelectedIndexChanged and so loads the first DDT straight away.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessun DDT"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
        '############################    GESTIONE DEGLI ERRORI   ############################################
eccezzioni:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl.ToString() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Typing is blocked so the month comes only from the list filled by riempimesi.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' cancellafattura runs first whenever a number list is active; a real month choice then
    ''' enables ComboBox7 and refills it through riempinumeri.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub
    ''' <summary>
    ''' Typing is blocked so only numbers listed by riempinumeri can be chosen, which keeps the ID
    ''' lookup in emettifattura matched to an existing DDT.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The selected DDT is loaded first; only after that is the customer combo enabled and
    ''' controlloradiobutton called.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub
End Class
