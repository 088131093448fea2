' Saves the edits made on the form to an existing order, found by its number and year, across
' several MySQL tables over the shared objConnection. emettifattura first looks up the order's ID
' in Ordinazioni and then uses that ID as the key for every later step: the order header, the
' issuer block, the recipient block, the item rows and the Table01 text. It then writes an audit
' row to Operazioni, closes the connection and passes the same ID to controllaMerceOrdinata. The
' form-level GIORNO keeps the day value between calls.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept at form level, so when TextBox1 is empty the UPDATE reuses the day from an earlier
    ''' call, or 0 on the first call.
    ''' </summary>
    Dim GIORNO As Integer

    ''' <summary>
    ''' CheckBox5 decides whether recipient data is reloaded from Fornitori or taken from the
    ''' textboxes; TextBox15, TextBox16 and TextBox17 feed the ST, SIN and SIM columns of
    ''' Ordinazioni.
    ''' </summary>
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Runs the save in a fixed order: resolve ID, update Ordinazioni, update
    ''' IntestazioneOrdinazione, update ClienteOrdinazione, replace ContenutoOrdinazione, then
    ''' update or insert into Table01 and log the change. Every statement after the first depends on
    ''' id1, so ComboBox7 and ComboBox1 must identify an order that already exists.
    ''' </summary>
    Private Sub emettifattura()
        Dim PrezzoNetto As Double
        Dim Query As String
        Dim command, command1, command6 As MySqlCommand
        Dim dataRes As MySqlDataReader
        Dim Nome, Via, NCivico, Cap, Citta, Piva, CF, Stato As String
        Dim RagSociale, Cognome, Provincia As String
        Dim adp, adp1, adp6 As MySqlDataAdapter
        Dim pagam As String
        Provincia = ""
        Citta = ""
        'Per reperire data (Oggi)
        Dim GiornoOggi, Mese, Anno As Integer
        'Variabili Fisse
        Dim nome1 As String
        RagSociale = ""
        nome1 = ""
        Cognome = ""
        Nome = ""
        Via = ""
        NCivico = ""
        Cap = ""
        Piva = ""
        CF = ""
        Stato = ""
        Dim reader7 As MySqlDataReader
        command = New MySqlCommand
        ' Opens the connection only when it is closed, because the method closes it near the end
        ' and the next call has to reopen it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command.Connection = objConnection
        Dim query123 As String
        Dim id1 As Integer
        Dim command0, command00, command01 As MySqlCommand
        Dim reader0, reader00 As MySqlDataReader
        Dim sped As String
        Dim varA, OpzioneVet As String
        Dim targa As String = ""
        Dim contare As Integer
        Dim adapter, adapter01 As MySqlDataAdapter
        Dim variabiletesto, UtenteAlert As String
        Dim SerialeUni, PrezUnitIVA, aliq, PrezConSconto, PrezzoSenzaIVA, CodiceArt, descr, scont As String

        GiornoOggi = Now.Date.Day
        Mese = Now.Date.Month
        Anno = Now.Date.Year
        ' Confermato stores the literal text SI or NO taken from CheckBox4, not a boolean.
        pagam = "NO"
        If CheckBox4.Checked = True Then
            pagam = "SI"
        End If
        'Selezione dell'ID dalla tabella ===> Ordinazioni
        'Tale ID verrà utilizzato come Transaction ID che mi raccorderà le tabelle 
        command = New MySqlCommand("SELECT ID FROM Ordinazioni WHERE Numero=@Numero AND Anno=@Anno", objConnection)
        command.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        command.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        ' The result of Read is not checked, so when no order matches, Item(0) raises an
        ' exception; the Finally block still closes the reader.
        reader7 = command.ExecuteReader
        Try
            reader7.Read()
            id1 = reader7.Item(0)
        Finally
            reader7.Close()
        End Try
        If TextBox1.Text <> "" Then
            ' The text is converted to Integer implicitly: "15" gives 15, and non-numeric text
            ' raises an InvalidCastException before any write happens.
            GIORNO = TextBox1.Text
        End If
        '*** INSERIMENTO DATI Ordinazioni ***
        command = New MySqlCommand("UPDATE Ordinazioni SET Numero=@Numero,Giorno=" & GIORNO & ",Mese=@Mese,Anno=@Anno,Pagamento=@Pagamento,ST=@ST,SIN=@SIN,SIM=@SIM,Validita=@Validita,Confermato='" & pagam & "' WHERE ID=" & id1 & "", objConnection)
        ' Numero and Anno are bound to the same combo values used to find the ID, so in effect
        ' this UPDATE changes only the day, month, payment, ST/SIN/SIM, Validita and Confermato.
        command.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        command.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        command.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        command.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        command.Parameters.AddWithValue("@ST", TextBox15.Text)
        command.Parameters.AddWithValue("@SIN", TextBox16.Text)
        command.Parameters.AddWithValue("@SIM", TextBox17.Text)
        command.Parameters.AddWithValue("@Validita", TextBox23.Text)
        adp = command.ExecuteScalar
        '*** FINE INSERIMENTO Ordinazioni ***
        'Apro la tabella con le variabili fisse.
        Query = "SELECT count(*) FROM DatiOrdinazione"
        ' Counts the rows of DatiOrdinazione to decide whether the issuer data can be read from
        ' it.
        command = New MySqlCommand(Query, objConnection)
        dataRes = command.ExecuteReader

        dataRes.Read()
        Dim riga As Object = dataRes.Item(0)
        dataRes.Close()

        ' Reads the issuer data only when exactly one row exists. With 0 or 2 rows all fields stay
        ' empty, and the UPDATE below then blanks the order's IntestazioneOrdinazione row.
        If riga = 1 Then 'se i dati esistono li leggo sennò li lascio vuoti
            Query = "SELECT * FROM DatiOrdinazione"
            command0 = New MySqlCommand(Query, objConnection)
            reader0 = command0.ExecuteReader
            reader0.Read()
            ' Uses column ordinals 1 to 10 of SELECT *, skipping column 0, so this depends on the
            ' column order of the DatiOrdinazione table.
            Nome = reader0.Item(1).ToString
            Via = reader0.Item(2).ToString
            NCivico = reader0.Item(3).ToString
            Cap = reader0.Item(4).ToString
            Citta = reader0.Item(5).ToString
            Stato = reader0.Item(6).ToString
            Piva = reader0.Item(7).ToString
            CF = reader0.Item(8).ToString
            targa = reader0.Item(9).ToString
            nome1 = reader0.Item(10).ToString
            reader0.Close()
        End If

        '*** INSERIMENTO DATI IntestazioneOrdinazione ***
        command = New MySqlCommand("UPDATE IntestazioneOrdinazione SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo WHERE Fattura=" & id1 & "", objConnection)
        ' The IntestazioneOrdinazione row is matched by Fattura equal to the order ID and is only
        ' updated; nothing is inserted if that row is missing.
        command.Parameters.AddWithValue("@Nome", Nome)
        command.Parameters.AddWithValue("@Via", Via)
        command.Parameters.AddWithValue("@N", NCivico)
        command.Parameters.AddWithValue("@CAP", Cap)
        command.Parameters.AddWithValue("@Citta", Citta)
        command.Parameters.AddWithValue("@Stato", Stato)
        command.Parameters.AddWithValue("@Piva", Piva)
        command.Parameters.AddWithValue("@CF", CF)
        command.Parameters.AddWithValue("@Reg", targa)
        command.Parameters.AddWithValue("@Logo", nome1)
        adp1 = command.ExecuteScalar

        '*** FINE INSERIMENTO IntestazioneOrdinazione ***

        'Apro la tabella Clienti e verifico se esiste il record che rappresenta il mio ClienteFornitore

        command = New MySqlCommand("SELECT count(*) FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & "", objConnection)
        dataRes = command.ExecuteReader
        dataRes.Read()
        Dim ris As Integer = dataRes.Item(0)

        dataRes.Close()

        ' Loads the recipient from Fornitori only when exactly one record matches and CheckBox5 is
        ' ticked; in every other case it warns and uses the textboxes.
        If ris = 1 And CheckBox5.Checked = True Then
            Query = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            command = New MySqlCommand(Query, objConnection)
            dataRes = command.ExecuteReader
            dataRes.Read()
            ' Uses Fornitori column ordinals as they stand, with Provincia at ordinal 31, so
            ' reordering that table's columns would shift these values.
            RagSociale = dataRes.Item(1).ToString
            Cognome = dataRes.Item(3).ToString
            Nome = dataRes.Item(2).ToString
            Via = dataRes.Item(8).ToString
            NCivico = dataRes.Item(9).ToString
            Cap = dataRes.Item(10).ToString
            Citta = dataRes.Item(7).ToString
            Piva = dataRes.Item(17).ToString
            CF = dataRes.Item(4).ToString
            Provincia = dataRes.Item(31).ToString
            Stato = dataRes.Item(11).ToString
            dataRes.Close()
            Dim intes As Object = ""
            ' Intestazione is stored as R when RadioButton1 is checked, otherwise as CN.
            If RadioButton1.Checked = True Then
                intes = "R"
            Else
                intes = "CN"
            End If

            '*** INSERIMENTO DATI ClienteOrdinazione ***
            Query = "UPDATE ClienteOrdinazione SET RagSociale=@RagSociale,Cognome=@Cognome,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Provincia=@Provincia,Intestazione='" & intes & "' WHERE Fattura=" & id1 & ""
            command = New MySqlCommand(Query, objConnection)
            command.Parameters.AddWithValue("@RagSociale", RagSociale)
            command.Parameters.AddWithValue("@Cognome", Cognome)
            command.Parameters.AddWithValue("@Nome", Nome)
            command.Parameters.AddWithValue("@Via", Via)
            command.Parameters.AddWithValue("@N", NCivico)
            command.Parameters.AddWithValue("@CAP", Cap)
            command.Parameters.AddWithValue("@Citta", Citta)
            command.Parameters.AddWithValue("@Piva", Piva)
            command.Parameters.AddWithValue("@CF", CF)
            command.Parameters.AddWithValue("@Stato", Stato)
            command.Parameters.AddWithValue("@Provincia", Provincia)
            adp = command.ExecuteScalar
            '*** FINE INSERIMENTO ClienteOrdinazione ***
        Else

            ' Warns the user that the recipient data currently on screen will be saved.
            MsgBox("L'Ordinazione sarà emessa con i dati visualizzati del destinatario.", MsgBoxStyle.Exclamation)

            RagSociale = TextBox20.Text
            Cognome = TextBox19.Text
            Nome = TextBox21.Text
            Via = TextBox4.Text
            NCivico = TextBox5.Text
            Cap = TextBox7.Text
            Citta = TextBox3.Text
            Piva = TextBox8.Text
            CF = TextBox9.Text
            Provincia = TextBox22.Text
            Stato = TextBox18.Text

            Dim intest As Object = ""
            If RadioButton1.Checked = True Then
                intest = "R"
            Else
                intest = "CN"
            End If
            '*** INSERIMENTO DATI ClienteOrdinazione ***


            Query = "UPDATE ClienteOrdinazione SET RagSociale=@RagSociale,Cognome=@Cognome,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Provincia=@Provincia,Intestazione='" & intest & "' WHERE Fattura=" & id1 & ""
            command = New MySqlCommand(Query, objConnection)
            command.Parameters.AddWithValue("@RagSociale", RagSociale)
            command.Parameters.AddWithValue("@Cognome", Cognome)
            command.Parameters.AddWithValue("@Nome", Nome)
            command.Parameters.AddWithValue("@Via", Via)
            command.Parameters.AddWithValue("@N", NCivico)
            command.Parameters.AddWithValue("@CAP", Cap)
            command.Parameters.AddWithValue("@Citta", Citta)
            command.Parameters.AddWithValue("@Piva", Piva)
            command.Parameters.AddWithValue("@CF", CF)
            command.Parameters.AddWithValue("@Stato", Stato)
            command.Parameters.AddWithValue("@Provincia", Provincia)
            adp = command.ExecuteScalar
            '*** FINE INSERIMENTO DATI ClienteOrdinazione ***
        End If

        '*** INSERIMENTO ContenutoOrdinazione ***
        Query = "DELETE FROM ContenutoOrdinazione WHERE Fattura=" & id1 & ""
        ' Deletes every existing item row of the order and then rebuilds them from the grid, so
        ' rows removed from the grid also disappear from the table. No transaction is used, so a
        ' failure inside the loop leaves only the rows inserted before it.
        command = New MySqlCommand(Query, objConnection)
        adp = command.ExecuteScalar
        For j = 0 To DataGridView1.RowCount - 1 'facciamo un ciclo per tutte le righe del datagridview
            sped = DataGridView1.Rows(j).Cells(3).Value
            SerialeUni = DataGridView1.Rows(j).Cells(0).Value
            ' Swaps the decimal comma for a dot before it is sent as text, so "12,50" becomes
            ' "12.50".
            PrezUnitIVA = DataGridView1.Rows(j).Cells(1).Value.ToString.Replace(",", ".") 'formatiamo per mysql
            aliq = DataGridView1.Rows(j).Cells(2).Value
            PrezConSconto = DataGridView1.Rows(j).Cells(4).Value.ToString.Replace(",", ".")
            PrezzoSenzaIVA = DataGridView1.Rows(j).Cells(9).Value.ToString.Replace(",", ".")
            OpzioneVet = DataGridView1.Rows(j).Cells(6).Value
            CodiceArt = DataGridView1.Rows(j).Cells(7).Value.ToString.Replace(",", ".")
            descr = DataGridView1.Rows(j).Cells(2).Value

            ' Cell 6 is divided by 100: 20 becomes 0.2, which CStr may render as "0,2" under an
            ' Italian culture, and the Replace turns it into "0.2".
            PrezzoNetto = DataGridView1.Rows(j).Cells(6).Value / 100
            scont = CStr(PrezzoNetto)
            scont = scont.Replace(",", ".")

            '*** INSERIMENTO ContenutoOrdinazione ***
            Query = "INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & id1 & ",@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)"

            ' Values are bound as written: cell 3 goes to Descrizione, cell 0 to Un, cell 1 to
            ' Quantità, cell 4 to PrezzoUni, the cell 6 fraction to AliquotaIVA, cell 7 to Sconto,
            ' cell 2 to CODICE and cell 9 to Prez3.
            command1 = New MySqlCommand(Query, objConnection)
            command1.Parameters.AddWithValue("@Descrizione", sped)
            command1.Parameters.AddWithValue("@Un", SerialeUni)
            command1.Parameters.AddWithValue("@Quantita", PrezUnitIVA)
            command1.Parameters.AddWithValue("@PrezzoUni", PrezConSconto)
            command1.Parameters.AddWithValue("@AliquotaIVA", scont)
            command1.Parameters.AddWithValue("@Sconto", CodiceArt)
            command1.Parameters.AddWithValue("@CODICE", descr)
            command1.Parameters.AddWithValue("@Prez3", PrezzoSenzaIVA)
            adp1 = command1.ExecuteScalar
            '*** FINE INSERIMENTO ContenutoOrdinazione ***
        Next

        '*** INSERIMENTO Table01_Edit (Condizioni di Vendita) ***
        '-- Insertie Update --

        Query123 = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3='" & id1 & "'"
        ' Counts the Table01 rows whose CampoA3 holds the order ID as text, so that the next step
        ' either updates or inserts.
        command00 = New MySqlCommand(Query123, objConnection)
        reader00 = command00.ExecuteReader
        reader00.Read()
        contare = reader00.Item(0)
        reader00.Close()
        ' Upsert on the order ID: if rows exist, CampoA4 is overwritten with TextBox23 on all of
        ' them; if none exist, a single row is inserted.
        If contare > 0 Then
            'execute an update query
            varA = TextBox23.Text
            Query = "UPDATE Table01 SET CampoA4=@CampoA4 WHERE CampoA3='" & id1 & "'"
            command = New MySqlCommand(Query, objConnection)
            command.Parameters.AddWithValue("@CampoA4", varA)
            adapter = command.ExecuteScalar

        Else
            'execute an insert query
            variabiletesto = TextBox23.Text
            Query = "INSERT INTO Table01 (CampoA3,CampoA4) VALUES ('" & id1 & "',@CampoA4)"
            command01 = New MySqlCommand(Query, objConnection)
            command01.Parameters.AddWithValue("@CampoA4", variabiletesto)
            adapter01 = command01.ExecuteScalar
        End If
        ' Reopens the connection in case it was closed, so the audit insert below can run.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        '---- Operazioni Utente -----

        UtenteAlert = Principale.TextBox6.Text

        ' Both Data and Ora start from the same date string; the time part is not zero-padded, so
        ' 9:05:03 is written as 9:5:3.
        Query = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
        command6 = New MySqlCommand(Query, objConnection)
        ' The log text names the order by number and year, and the user comes from TextBox6 on the
        ' Principale form.
        command6.Parameters.AddWithValue("@Testo", "Modificata l'Ordinazione N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        command6.Parameters.AddWithValue("@Utente", UtenteAlert)
        adp6 = command6.ExecuteScalar

        ' The connection is closed before controllaMerceOrdinata is called.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        ' Passes the order ID that the item rows were just rebuilt under.
        controllaMerceOrdinata(id1)

        ' When Err.Number is nonzero, the user sees the error number and a line is appended to
        ' Error.log in the startup folder with the date, time, number, Erl and description.
        If Err.Number = 0 Then
            Exit Sub
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, Now.Date.Day.ToString & "/" & Now.Date.Month.ToString & "/" & Now.Date.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number() & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If

    End Sub
End Class
