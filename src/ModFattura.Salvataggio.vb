' Saves the edits made on this invoice form back to the database and keeps the amount and year
' inputs in a usable state. Clicking Button6 first runs emettifattura, which finds the invoice ID
' from number, year and numbering, then rewrites the Fatture row, the issuer header, the customer
' block, every detail line, the note in Table01 and the custom code in Table03, and finally logs
' the operation. All of this goes through the shared objConnection, which emettifattura opens and
' always closes. The GIORNO field keeps its value between saves, and the customer ID comes from
' the CLIENTE array using the position of the ComboBox8 selection. The year combo handler resets
' the number and month pickers whenever a new year is chosen.
Imports System.IO
Imports System.Data.OleDb


Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    '    ARRAY CONTENENTE L'ID DEI CLIENTI
    Dim GIORNO As Integer

    ''' <summary>
    ''' TextBox15 to TextBox17 hold amounts that are converted with CDbl into the ST, SIN and SIM
    ''' columns, so their key filters below limit them to digits, backspace and comma.
    ''' </summary>
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ComboBox9 holds the month; it is enabled only after a year is picked in ComboBox1 and is
    ''' read with CLng as Mese.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Order matters: the save runs first, then the online step, then the confirmation.
    ''' emettifattura handles its own errors, so the message and the refresh still run after a
    ''' failed save.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Call emettifattura()

        ' The text is converted to a number for the comparison, so any nonzero value sends the
        ' invoice through the online update.
        If Principale.TextBoxFOL.Text <> 0 Then
            Call UpFatturaOnLine()
        End If

        MsgBox("Fattura modificata")
        '    AGGIORNO LA QUERY IN NUMERAZIONEDATECONTABILITA
        NumerazioniDateContabilità.ricerca()

        ' The form closes itself only in the online case; otherwise it stays open after the
        ' message.
        If Principale.TextBoxFOL.Text <> 0 Then

            ' SbloccaFattureOnline runs only when neither the InsFattura nor the DelFattura form
            ' is showing.
            If InsFattura.Visible = False And DelFattura.Visible = False Then
                Call SbloccaFattureOnline()
            End If
            Me.Close()

        End If

    End Sub




    ''' <summary>
    ''' Rewrites every table tied to one invoice. It uses the invoice's ID, found by number, year
    ''' and numbering, as the key, and it applies the statements one by one with no transaction, so
    ''' a failure part way leaves the earlier statements applied.
    ''' </summary>
    Private Sub emettifattura()
        Dim IDFattura As Integer
        Dim ControlloIncasso As OleDb.OleDbCommand
        Dim NFE As OleDbCommand
        Dim RagSoc, Cognome, Nome, ViaDest, CivicoDest, CapDest, comunedest, StatoDest, VatCodeDest, CFdest, regioneDest, ostefu As String
        Dim Logo As String

        ' Unless CheckBox4 is checked, the invoice is saved as unpaid with today's date as
        ' DataPag.
        Dim Pagata As String = "NO"
        Dim DataC As Date = Date.Today
        Dim Datacambio As String

        'PER CAMBIARE LA DATA DI EMISSIONE ESPUTA
        Dim DataE As Date = DataC.Date
        ' Keeps the first ten characters of the date text; with a culture that prints a two-digit
        ' day and month first, this is exactly the date part without the time.
        Datacambio = (DataE.ToString).Substring(0, 10)


        '    SE LA FATTURA E PAGATA PARTE ESPUTA
        If CheckBox4.Checked = True Then
            Pagata = "SI"
            ' Built without zero padding, so day 5 of month 3 becomes "5/3/" followed by the year,
            ' unlike the padded default above.
            Datacambio = DateTimePicker1.Value.Day.ToString + "/" + DateTimePicker1.Value.Month.ToString + "/" + DateTimePicker1.Value.Year.ToString
        End If


        'SVUOTO I MIEI DATI TEMPORANEI
        RagSoc = ""
        Cognome = ""
        Nome = ""
        ViaDest = ""
        CivicoDest = ""
        CapDest = ""
        comunedest = ""
        StatoDest = ""
        VatCodeDest = ""
        CFdest = ""
        regioneDest = ""
        Logo = ""
        ostefu = ""

        'APRO LA CONNESSIONE E ASSEGNO LA CONNESSIONE AL COMANDO
        NFE = New OleDbCommand
        ' The connection is shared, so it is opened only when closed and reused by every command
        ' below.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        NFE.Connection = objConnection
        ' Any exception skips the rest of the save and goes to the Catch, which shows and logs it.
        Try

        Dim DINDONE As Date = Date.Now
        Dim DataSup As Date = DINDONE.Date
        Dim datagiorno As Integer = DataSup.Day
        Dim datamese As Integer = DataSup.Month
        Dim dataanno As Integer = DataSup.Year

        'ASSEGNO AL COMANDO ID LA QUERY PER AVERE IL VALORE DELL ID DELLA FATTURA
        Dim id As New OleDbCommand("SELECT ID FROM Fatture WHERE Numero=? AND Anno=? AND Numerazione=?", objConnection)
        ' CLng throws on empty or non-numeric text, which ends the save in the Catch.
        id.Parameters.AddWithValue("@Numero", CLng(ComboBox7.Text))
        id.Parameters.AddWithValue("@Anno", CLng(ComboBox1.Text))
        id.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim ReaderID As OleDbDataReader
        ReaderID = id.ExecuteReader()

        'POSIZIONO IL READER SUL PRIMO VALORE E ASSEGNO L ID AD IDFATTURA E CHIUDO
        ReaderID.Read()
        IDFattura = ReaderID(0)
        ReaderID.Close()

        'SE IL CAMPO SCADENZA E PIENO ASSEGNO A GIORNO IL SUO VALORE
        If TextBox1.Text <> "" Then
            GIORNO = TextBox1.Text
        End If

        ' Giorno, Pagata and DataPag are joined into the text, while the seven "?" take, in order,
        ' Numero, Mese, Anno, Pagamento, ST, SIN and SIM.
        Dim testo As New OleDbCommand("UPDATE Fatture SET Numero=?,Giorno=" & GIORNO & ",Mese=?,Anno=?" & _
        ",Pagamento=?,ST=?,SIN=?,SIM=?" & _
        ",Pagata='" & Pagata & "',DataPag='" & Datacambio & "' WHERE ID=" & IDFattura & "", objConnection)
        testo.Parameters.AddWithValue("@Numero", CLng(ComboBox7.Text))
        testo.Parameters.AddWithValue("@Mese", CLng(ComboBox9.Text))
        testo.Parameters.AddWithValue("@Anno", CLng(ComboBox1.Text))
        testo.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        ' CDbl follows the current culture; with a comma as decimal separator "12,50" gives 12.5.
        testo.Parameters.AddWithValue("@ST", CDbl(TextBox15.Text))
        testo.Parameters.AddWithValue("@SIN", CDbl(TextBox16.Text))
        testo.Parameters.AddWithValue("@SIM", CDbl(TextBox17.Text))
        Dim aggiorna As OleDbDataAdapter
        aggiorna = testo.ExecuteScalar

        'CONTROLLO SE SONO PRESENTI I DATI DELL'INTESTAZIONE
        ControlloIncasso = New OleDbCommand("SELECT count(*) FROM DatiFatture", objConnection)
        Dim ReaderIC As OleDbDataReader
        ReaderIC = ControlloIncasso.ExecuteReader

        'SE E PRESENTE NEL DATABASE
        ReaderIC.Read()
        Dim NumeroDati As Object = ReaderIC(0)
        ReaderIC.Close()
        ' Only exactly one row is copied; with zero or several rows the header is rewritten with
        ' empty strings.
        If NumeroDati = 1 Then

            ControlloIncasso = New OleDbCommand("SELECT * FROM DatiFatture", objConnection)
            Dim ControlloIn As OleDbDataReader
            ControlloIn = ControlloIncasso.ExecuteReader
            ControlloIn.Read()

            ' Columns are read by position from 1 to 10, skipping column 0, so the column order of
            ' DatiFatture must match these assignments.
            Nome = ControlloIn(1).ToString
            ViaDest = ControlloIn(2).ToString
            CivicoDest = ControlloIn(3).ToString
            CapDest = ControlloIn(4).ToString
            comunedest = ControlloIn(5).ToString
            StatoDest = ControlloIn(6).ToString
            VatCodeDest = ControlloIn(7).ToString
            CFdest = ControlloIn(8).ToString
            regioneDest = ControlloIn(9).ToString
            Logo = ControlloIn(10).ToString

            '                 PER EVITARE PROBLEMI CON INSERIMENTO DATI CONTENENTI APOSTROFI
            Nome = Nome.Replace("'", "''")
            ViaDest = ViaDest.Replace("'", "''")
            CivicoDest = CivicoDest.Replace("'", "''")
            CapDest = CapDest.Replace("'", "''")
            comunedest = comunedest.Replace("'", "''")
            StatoDest = StatoDest.Replace("'", "''")
            VatCodeDest = VatCodeDest.Replace("'", "''")
            CFdest = CFdest.Replace("'", "''")
            regioneDest = regioneDest.Replace("'", "''")
            Logo = Logo.Replace("'", "''")

            ControlloIn.Close()
        End If

        'AGGIORNA INTESTAZIONE FATTURA
        Dim NFX As New OleDbCommand("UPDATE IntestazioneFattura SET Nome='" & Nome & "',Via='" & ViaDest & "',N='" & CivicoDest & "',CAP='" & CapDest & "',Citta='" & comunedest & "',Stato='" & StatoDest & "',Piva='" & VatCodeDest & "',CF='" & CFdest & "',Reg='" & regioneDest & "',Logo='" & Logo & "' WHERE Fattura=" & IDFattura & "", objConnection)
        Dim DataIntestazione As OleDbDataAdapter
        DataIntestazione = NFX.ExecuteScalar

        ' With no customer selected the lookup uses ID 0; otherwise CLIENTE maps the combo
        ' position to the Anagrafica ID.
        ControlloIncasso = New OleDbCommand("SELECT count(*) FROM Anagrafica WHERE ID=" + If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)).ToString + "", objConnection)
        Dim ReaderD As OleDbDataReader
        ReaderD = ControlloIncasso.ExecuteReader()
        ReaderD.Read()

        ' The customer record is copied only when exactly one row matches and CheckBox2 is
        ' checked; every other case saves the values typed on the form.
        If ReaderD(0) = 1 And CheckBox2.Checked = True Then


            ControlloIncasso = New OleDbCommand("SELECT * FROM Anagrafica WHERE ID=" + CLIENTE(ComboBox8.SelectedIndex).ToString + "", objConnection)
            Dim Reader3 As OleDbDataReader
            Reader3 = ControlloIncasso.ExecuteReader()

            Dim testoprovvisorio As OleDbCommand
            Dim aggiorna1 As OleDbDataAdapter
            Dim Gigi As Object
            Reader3.Read()

            ' Anagrafica columns are read by position, including city from 7, tax code from 4, VAT
            ' from 17 and province from 31, so their order in the table matters.
            RagSoc = Reader3(1).ToString
            Cognome = Reader3(2).ToString
            Nome = Reader3(3).ToString
            ViaDest = Reader3(8).ToString
            CivicoDest = Reader3(9).ToString
            CapDest = Reader3(10).ToString
            comunedest = Reader3(7).ToString
            VatCodeDest = Reader3(17).ToString
            CFdest = Reader3(4).ToString
            ostefu = Reader3(31).ToString
            StatoDest = Reader3(11).ToString


            'PER EVITARE PROBLEMI CON INSERIMENTO DATI CONTENENTI APOSTROFI
            RagSoc = RagSoc.Replace("'", "''")
            Cognome = Cognome.Replace("'", "''")
            Nome = Nome.Replace("'", "''")
            ViaDest = ViaDest.Replace("'", "''")
            CivicoDest = CivicoDest.Replace("'", "''")
            CapDest = CapDest.Replace("'", "''")
            comunedest = comunedest.Replace("'", "''")
            VatCodeDest = VatCodeDest.Replace("'", "''")
            CFdest = CFdest.Replace("'", "''")
            ostefu = ostefu.Replace("'", "''")
            StatoDest = StatoDest.Replace("'", "''")
            Reader3.Close()


            'DIVIDI I RISULTATI SE COPIA INTESTAZIONEE O NO
            Gigi = ""
            ' The Intestazione column records "R" when RadioButton1 is checked and "CN" otherwise.
            If RadioButton1.Checked = True Then
                Gigi = "R"
            Else

                Gigi = "CN"
            End If

            ' Rewrites the invoice's own copy of the customer, keyed by Fattura.
            testoprovvisorio = New OleDb.OleDbCommand("UPDATE ClienteFattura SET RagSociale='" + "" + RagSoc + "',Cognome='" + Cognome + "',Nome='" + Nome + "',Via='" + ViaDest + "',N='" + CivicoDest + "',CAP='" + CapDest + "',Città='" + comunedest + "',Piva='" + VatCodeDest + "',CF='" + CFdest + "',Stato='" + StatoDest + "',Provincia='" + ostefu + "',Intestazione='" & Gigi & "' WHERE Fattura=" & IDFattura, objConnection)
            aggiorna1 = testoprovvisorio.ExecuteScalar
        Else

            'SE NON COPIA L'INTESTAZIONE,MA SELEZIONA ALTRO, INSERISCI TUTTO
            MsgBox("La fattura sarà emessa con i dati visualizzati del destinatario.", MsgBoxStyle.Exclamation)
            Dim testoprovvisorio As OleDb.OleDbCommand
            Dim aggiorna1s As OleDbDataAdapter

            Dim Gigi As Object

            ' Apostrophes are doubled inside the controls themselves so their text can be placed
            ' in the SQL; the block after the UPDATE halves them again, and if the UPDATE throws,
            ' that step is skipped and the boxes keep the doubled text.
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

            RagSoc = TextBox20.Text
            Cognome = TextBox19.Text
            Nome = TextBox21.Text


            ViaDest = TextBox4.Text

            CivicoDest = TextBox5.Text
            CapDest = TextBox7.Text
            comunedest = TextBox3.Text

            VatCodeDest = TextBox8.Text
            CFdest = TextBox9.Text
            ostefu = TextBox22.Text
            StatoDest = TextBox18.Text


            Gigi = ""
            If RadioButton1.Checked = True Then
                Gigi = "R"
            Else

                Gigi = "CN"
            End If

            testoprovvisorio = New OleDb.OleDbCommand("UPDATE ClienteFattura SET RagSociale='" + "" + RagSoc + "',Cognome='" + Cognome + "',Nome='" + Nome + "',Via='" + ViaDest + "',N='" + CivicoDest + "',CAP='" + CapDest + "',Città='" + comunedest + "',Piva='" + VatCodeDest + "',CF='" + CFdest + "',Stato='" + StatoDest + "',Provincia='" + ostefu + "',Intestazione='" & Gigi & "' WHERE Fattura=" & IDFattura, objConnection)
            aggiorna1s = testoprovvisorio.ExecuteScalar

            ' Halving pairs restores the typed text exactly: one typed apostrophe became two and
            ' returns to one, and two became four and return to two.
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

        '   CANCELLA TUTTO DAL DETTAGLIO FATTURA
        Dim cancella As New OleDbCommand("DELETE FROM ContenutoFattura WHERE Fattura=" & IDFattura & "", objConnection)
        Dim aggiornare As OleDbDataAdapter
        aggiornare = cancella.ExecuteScalar

        For r = 0 To (DataGridView1.RowCount - 1)

            Dim Prez As Double
            ' Cell 3 is the description; the grid's columns are read by position.
            Dim gigino As String = DataGridView1.Rows(r).Cells(3).Value
            Dim Codice As String = DataGridView1.Rows(r).Cells(0).Value
            Dim UN As String = DataGridView1.Rows(r).Cells(1).Value
            Dim Quantita As String = DataGridView1.Rows(r).Cells(2).Value
            Dim PrezzoU As String = DataGridView1.Rows(r).Cells(4).Value
            Dim Sconto As String = DataGridView1.Rows(r).Cells(9).Value
            Dim CodConto As String = DataGridView1.Rows(r).Cells(6).Value
            Dim aliquoteIVA As String = DataGridView1.Rows(r).Cells(7).Value
            Dim prezz As String = DataGridView1.Rows(r).Cells(2).Value

            gigino = gigino.Replace("'", "''")
            ' Cell 6 is divided by 100, so 22 becomes 0.22; the result is then placed in the SQL
            ' as text using the current culture's decimal separator.
            Prez = DataGridView1.Rows(r).Cells(6).Value / 100
            Codice = Codice.Replace("'", "''")
            UN = Replace(UN, "'", "''")
            PrezzoU = Replace(PrezzoU, "'", "''")
            aliquoteIVA = Replace(aliquoteIVA, "'", "''")
            prezz = Replace(prezz, "'", "''")
            Sconto = Replace(Sconto, "'", "''")


            ' Values map by position to the column list: Descrizione from cell 3, Un from cell 0,
            ' Quantità from cell 1, PrezzoUni from cell 4, AliquotaIVA from Prez, Sconto from cell
            ' 7, CODICE from cell 2 and Prez3 from cell 9.
            Dim cl As New OleDbCommand("INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDFattura & ",'" & gigino & "','" & Codice & "','" & UN & "','" & PrezzoU & "','" & Prez & "','" & aliquoteIVA & "','" & prezz & "','" & Sconto & "')", objConnection)
            Dim aggiornare4 As OleDbDataAdapter
            aggiornare4 = cl.ExecuteScalar

        Next

        ' Table01 keys its rows by the invoice ID stored as text in CampoA1; the count decides
        ' between UPDATE and INSERT.
        Dim testoSMP As New OleDbCommand("SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & IDFattura & "'", objConnection)
        Dim reader4 As OleDbDataReader
        reader4 = testoSMP.ExecuteReader()
        Dim Idfatturaesistente As Integer
        reader4.Read()
        Idfatturaesistente = reader4(0)
        reader4.Close()
        ' An existing row has its CampoA2 replaced with TextBox23, and a missing one is inserted,
        ' so this step keeps at most one row per invoice.
        If Idfatturaesistente > 0 Then
            Dim gigino1 As String = TextBox23.Text
            gigino1 = gigino1.Replace("'", "''")
            Dim testodefinito As New OleDbCommand("UPDATE Table01 SET CampoA2='" & gigino1 & "' WHERE CampoA1='" & IDFattura & "'", objConnection)

            Dim aggiornare2 As OleDbDataAdapter
            aggiornare2 = testodefinito.ExecuteScalar
        Else

            Dim gigino2 As String = TextBox23.Text
            gigino2 = gigino2.ToString.Replace("'", "''")
            Dim testodefinito2 As New OleDbCommand("INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & IDFattura & "','" & gigino2 & "')", objConnection)

            Dim aggiornare6 As OleDbDataAdapter
            aggiornare6 = testodefinito2.ExecuteScalar
        End If


        'INSERIMENTO CODICI PERSONALIZZATI SU NOTE 1
        If ComboBox6.Visible = True Then


            Dim NReadCodPers As String = ""
            Dim Note1 As String = ""

            NReadCodPers = ComboBox6.Text.Replace("'", "''")
            Note1 = TextBox13.Text.Replace("'", "''")
            Dim CodPers As New OleDbCommand("UPDATE Table03 SET CampoA1='" & NReadCodPers & "', Note1='" & Note1 & "' WHERE CODICE='" & IDFattura & "'", objConnection)
            Dim AggiornaFattura As OleDbDataAdapter
            AggiornaFattura = CodPers.ExecuteScalar

        Else

            Dim NReadCodPers As String = ""
            Dim Note1 As String = ""

            Dim CodPers As New OleDbCommand("UPDATE Table03 SET CampoA1='" & NReadCodPers & "', Note1='" & Note1 & "' WHERE CODICE='" & IDFattura & "'", objConnection)
            Dim AggiornaFattura As OleDbDataAdapter
            AggiornaFattura = CodPers.ExecuteScalar


        End If

        ' Opens the connection only if an earlier step has closed it, so the log insert always has
        ' a connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Utente As String = Principale.TextBox6.Text

        ' Data and Ora are placed in the SQL as text; the minute is not padded, so 9:05 is stored
        ' as "9:5".
        Dim INTA As New OleDb.OleDbCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);", objConnection)
        ' The log text names the invoice by number and year; the two "?" take Testo and then
        ' Utente in that order.
        INTA.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        INTA.Parameters.AddWithValue("@Utente", Utente)
        Dim aggiorInt As OleDbDataAdapter
        aggiorInt = INTA.ExecuteScalar



        ' The connection is closed before the customer reader opened above is closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        'CHIUDI IL READER DEI CLIENTI
        ReaderD.Close()
        'Chiude la connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Catch

        '    ERRORI
        If Err.Number <> 0 Then
            ' The Err object carries the number and description of the caught exception.
            MsgBox("Unexpected error" + Err.Number.ToString() + " in Form " + Name.ToString() + ControlChars.NewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' ERRORI
            Dim pat As String = Application.StartupPath + "\Error.log"
            ' Each failure adds one line to Error.log in the startup folder; Err.Erl is 0 unless
            ' the failing statement has a numbered line label.
            File.AppendAllText(pat, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & ControlChars.NewLine)

        End If
        Finally
            ' Runs on both paths, so the shared connection is never left open by this method.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try

    End Sub


    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress

        ' Only digits, backspace (code 8) and comma (code 44) get through; pasted text does not
        ' raise KeyPress and is not filtered.
        If Not (IsNumeric(e.KeyChar) Or Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so the user does not have to delete it before
        ' typing.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Uses the same key filter as TextBox15.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress

        If Not (IsNumeric(e.KeyChar) Or Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same placeholder clearing as TextBox15.
    ''' </summary>
    Private Sub TextBox16_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key filter as TextBox15.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress

        If Not (IsNumeric(e.KeyChar) Or Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same placeholder clearing as TextBox15.
    ''' </summary>
    Private Sub TextBox17_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Every key is swallowed, so the year can only be chosen from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Choosing any entry except the "Selezionare" prompt turns on the month picker and resets the
    ''' invoice number.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True


            ' The month list is refilled for the new year, the number picker is emptied and
            ' disabled, and cancellafattura runs last.
            Call riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""

            Call cancellafattura()
        End If

    End Sub
End Class
