' Records a receipt in the Access database and drives its issue from the form. Button2_Click
' checks the grid and the client fields, sets Immediata to 1 and calls emettifattura.
' emettifattura runs every write in one OleDbTransaction on the shared objConnection: the
' RicevuteFiscali row, the VAT rates, the company heading, the client data, one content row per
' grid row, a Table01 row, an optional Table03RF row and an Operazioni log entry. It reports the
' outcome through emissioneRiuscita, and Button2_Click prints and resets the form only when that
' is True. The other handlers limit TextBox15–17 to digits, backspace and comma, clear their
' "0,00" text on click, and take the VAT out of the price in TextBox12.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Drawing.Printing.PrintDocument
Imports System.Windows.Forms.DataGridViewCell
Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to False at the start of each emettifattura run and to True only after the commit.
    ''' Button2_Click reads it to skip printing and resetting when the issue failed.
    ''' </summary>
    Private emissioneRiuscita As Boolean

    ''' <summary>
    ''' Every command after BeginTransaction gets tx, because OleDb requires commands on a
    ''' connection with a pending transaction to be enlisted in it. Any runtime error jumps to
    ''' errore, which closes the connection without calling Commit.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo errore
        ' Cleared before anything else, so a failure at any step, even before the first insert,
        ' leaves it False.
        emissioneRiuscita = False
        Dim PrezzoUni, Quantita As String
        Dim PrezzoIVA As String
        Dim Un, Descrizione, Importo As String
        Dim creacomandofatturaricl As OleDbCommand
        Dim creacomandos As OleDbCommand
        Dim stampaok As String
        Dim datastring As String

        Dim trovaidricf As OleDbCommand
        Dim IDNumro As OleDbDataReader
        Dim datadiOggi As Date = Date.Today

        ' Keeps the first ten characters of today's date string, which is the date part without
        ' the time.
        datastring = datadiOggi.Date.ToString.Substring(0, 10)
        ' When CheckBox4 is checked, Pagata is "SI" and DataPag comes from DateTimePicker1 as
        ' day/month/year without zero padding. Otherwise Pagata is "NO" and DataPag is today's
        ' date.
        If CheckBox4.Checked Then
            stampaok = "SI"
            datastring = DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Year
        Else
            stampaok = "NO"
        End If

        ' These default to empty strings, so the heading insert still runs when DatiFatture does
        ' not hold exactly one row.
        Dim NomeAzz, ViaAz, NAz, CapAz, CittàAz, StatoAz, PivaAz, reggAz, CFAz, CodFiscaleAz As String
        NomeAzz = ""
        ViaAz = ""
        NAz = ""
        CapAz = ""
        CittàAz = ""
        StatoAz = ""
        PivaAz = ""
        reggAz = ""
        CFAz = ""
        CodFiscaleAz = ""
        ''// << Verifica Numero di Ricevuta Fiscale Già Presente  >>
        creacomandos = New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim tx As OleDbTransaction = objConnection.BeginTransaction()
        creacomandos.Connection = objConnection
        ' Starts as the typed receipt number and is replaced by the ID the database gives the new
        ' RicevuteFiscali row.
        Dim IDR As Integer = CInt(TextBox1.Text)
        Dim Giorno, Mese, Anno, Numero As Integer
        ' The text of TextBox2 is converted to Date implicitly. Text that cannot be parsed raises
        ' an error and jumps to errore before any insert.
        Dim data1 As Date = TextBox2.Text
        Giorno = data1.Day
        Mese = data1.Month
        Anno = data1.Year


        ''// << Inserimento Ricevuta Fiscale nel DB >>

        ComboBox4.Text = ComboBox4.Text.Replace("'", "''")
        ' Numeric fields go in unquoted. Text fields go between single quotes with each quote
        ' doubled, so the text stays inside its SQL literal. ComboBox4 is escaped in place and
        ' restored right after the insert.
        Dim query As String = "INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Pagata,DataPag) VALUES (" & TextBox1.Text & "," & Giorno & "," & Mese & "," & Anno & ",'" & ComboBox4.Text & "','" & TextBox15.Text.Replace("'", "''") & "','" & TextBox16.Text.Replace("'", "''") & "','" & TextBox17.Text.Replace("'", "''") & "','" & ComboBox6.Text.Replace("'", "''") & "','" & stampaok & "','" & datastring & "')"

        creacomandofatturaricl = New OleDbCommand(query, objConnection, tx)
        Dim leggireggrel As OleDbDataAdapter = creacomandofatturaricl.ExecuteScalar
        ComboBox4.Text = ComboBox4.Text.Replace("''", "'")

        ' The new row is found by Numero and Anno together, and Read takes the first match.
        trovaidricf = New OleDbCommand("SELECT ID FROM RicevuteFiscali WHERE Numero=" & TextBox1.Text & " AND Anno=" & Anno & "", objConnection, tx)
        IDNumro = trovaidricf.ExecuteReader

        IDNumro.Read()
        IDR = IDNumro.Item(0)
        IDNumro.Close()

        ''// << Verifica ed Inserisce i Dati dell"Azienda Visualizzati nel Documento
        Dim quantefatture As OleDbCommand
        Dim leggifatture As OleDbDataReader
        query = "SELECT count(*) FROM DatiFatture"
        quantefatture = New OleDbCommand(query, objConnection, tx)
        leggifatture = quantefatture.ExecuteReader
        leggifatture.Read()
        Dim disponibilitàfatture As Object = leggifatture.Item(0)
        leggifatture.Close()

        ' Company data is copied only when DatiFatture holds exactly one row. With zero or several
        ' rows the heading is stored with empty fields.
        If disponibilitàfatture = 1 Then
            query = "SELECT * FROM DatiFatture"
            Dim datifatture As OleDbCommand
            Dim leggidatifatture As OleDbDataReader
            datifatture = New OleDbCommand(query, objConnection, tx)
            leggidatifatture = datifatture.ExecuteReader
            leggidatifatture.Read()
            NomeAzz = leggidatifatture.Item(1).ToString
            ViaAz = leggidatifatture.Item(2).ToString
            NAz = leggidatifatture.Item(3).ToString
            CapAz = leggidatifatture.Item(4).ToString
            CittàAz = leggidatifatture.Item(5).ToString
            StatoAz = leggidatifatture.Item(6).ToString
            PivaAz = leggidatifatture.Item(7).ToString
            reggAz = leggidatifatture.Item(8).ToString
            CFAz = leggidatifatture.Item(9).ToString
            CodFiscaleAz = leggidatifatture.Item(10).ToString
            NomeAzz = NomeAzz.Replace("'", "''")
            ViaAz = ViaAz.Replace("'", "''")
            NAz = NAz.Replace("'", "''")
            CapAz = CapAz.Replace("'", "''")
            CittàAz = CittàAz.Replace("'", "''")
            StatoAz = StatoAz.Replace("'", "''")
            PivaAz = PivaAz.Replace("'", "''")
            reggAz = reggAz.Replace("'", "''")
            CFAz = CFAz.Replace("'", "''")
            CodFiscaleAz = CodFiscaleAz.Replace("'", "''")
            leggidatifatture.Close()
        End If

        ' The four rates from Principale are pasted unquoted, so each must be text that the SQL
        ' parses as a number.
        query = "INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (" & IDR & "," & Principale.IVA1.Text & "," & Principale.IVA2.Text & "," & Principale.IVA3.Text & "," & Principale.IVA4.Text & ")"

        Dim datiiva As OleDbCommand = New OleDbCommand(query, objConnection, tx)
        Dim leggidatiiva As OleDbDataAdapter = datiiva.ExecuteScalar

        ''// << Inserisce Dati Numero della Ricevuta Fiscale nella Tabella "IntestazioneRicevutaFiscale con Collegamento Dati Già Trovati ed Inseriti >>
        query = "INSERT INTO IntestazioneRicevutaFiscale(Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & IDR & ",'" & NomeAzz & "','" & ViaAz & "','" & NAz & "','" & CapAz & "','" & CittàAz & "','" & StatoAz & "','" & PivaAz & "','" & reggAz & "','" & CFAz & "','" & CodFiscaleAz & "')"
        Dim IntestRic As OleDbCommand = New OleDbCommand(query, objConnection, tx)
        Dim leggiIntRic As OleDbDataAdapter = IntestRic.ExecuteScalar

        Dim CLuse As String = ""


        ' With Immediata at 0 the client is the one picked in ComboBox1, through CLIENTE.
        ' Otherwise the lookup uses ID 0, and when no Anagrafica row has that ID the form-field
        ' branch below runs.
        If Immediata = 0 Then
            CLuse = CLIENTE(ComboBox1.SelectedIndex)
        Else : CLuse = 0
        End If

        query = "SELECT count(*) FROM Anagrafica WHERE ID=" & CLuse & ""

        Dim comandominimoric As OleDbCommand = New OleDbCommand(query, objConnection, tx)
        Dim readerminimoric As OleDbDataReader = comandominimoric.ExecuteReader

        readerminimoric.Read()
        ' With exactly one matching Anagrafica row, the client data is copied from the database.
        ' Otherwise it comes from the form fields.
        If readerminimoric.Item(0) = 1 Then

            query = "SELECT * FROM Anagrafica WHERE ID=" & CLuse & ""

            Dim clientericf As OleDbCommand = New OleDbCommand(query, objConnection, tx)
            Dim leggiclientericf As OleDbDataReader = clientericf.ExecuteReader
            leggiclientericf.Read()

            Dim RagSociale, Nome, Cognome, Via, N, CAP, Città, Stato, Provincia, Piva As String
            Dim Eu As Object

            ' Columns are read by position, using the same positions that riempidaticlienti reads
            ' for the form fields.
            RagSociale = leggiclientericf.Item(1).ToString
            Cognome = leggiclientericf.Item(2).ToString
            Nome = leggiclientericf.Item(3).ToString
            Via = leggiclientericf.Item(8).ToString
            N = leggiclientericf.Item(9).ToString
            CAP = leggiclientericf.Item(10).ToString
            Città = leggiclientericf.Item(7).ToString
            Stato = leggiclientericf.Item(17).ToString
            Provincia = leggiclientericf.Item(4).ToString
            Eu = leggiclientericf.Item(31).ToString
            Piva = leggiclientericf.Item(11).ToString

            Nome = Nome.Replace("'", "''")
            RagSociale = RagSociale.Replace("'", "''")
            Cognome = Cognome.Replace("'", "''")
            Via = Via.Replace("'", "''")
            N = N.Replace("'", "''")
            CAP = CAP.Replace("'", "''")
            Città = Città.Replace("'", "''")
            Stato = Stato.Replace("'", "''")
            Provincia = Provincia.Replace("'", "''")
            Eu = Eu.Replace("'", "''")
            Piva = Piva.Replace("'", "''")

            leggiclientericf.Close()
            ' Intestazione is "R" when RadioButton1 is checked and "CN" otherwise. The exception
            ' is Immediata = 1 with TextBox20 filled, which also gives "R". In this branch the
            ' visibility of RadioButton1 is not checked.
            Dim tipocliente As Object = ""
            If RadioButton1.Checked Then
                tipocliente = "R"
            Else
                tipocliente = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then : tipocliente = "R"
                End If
            End If
            query = "INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IDR & ",'" & RagSociale & "','" & Cognome & "','" & Nome & "','" & Via & "','" & N & "','" & CAP & "','" & Città & "','" & Stato & "','" & Provincia & "','" & Piva & "','" & Eu & "','" & tipocliente & "')"
            Dim InserisciclientericF As OleDbCommand = New OleDbCommand(query, objConnection, tx)

            Dim leggiInserisciclientericF As OleDbDataAdapter = InserisciclientericF.ExecuteScalar

            ''// << Inserimento Dati Cliente nella Tabella "ClienteRicevutaFiscale"
        Else
            ' The warning appears only when the client was picked from the list and its Anagrafica
            ' row is missing.
            If Immediata = 0 Then
                MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La Ricevuta Fiscale sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If
            ' The form fields are escaped in place, inserted, and then un-escaped by the reverse
            ' Replace. Any pair of quotes typed by the user also ends up as a single quote.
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

            Dim tipocliente As Object = ""

            If RadioButton1.Checked Then
                tipocliente = "R"
            Else
                tipocliente = "CN"
                ' Unlike the branch above, "R" here also requires RadioButton1 to be hidden.
                ' riempidaticlienti hides it unless TextBox20, TextBox19 and TextBox21 are all
                ' filled.
                If Immediata = 1 And TextBox20.Text <> "" And Not RadioButton1.Visible Then tipocliente = "R"
            End If

            query = "INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IDR & ",'" & TextBox20.Text & "','" & TextBox19.Text & "','" & TextBox21.Text & "','" & TextBox4.Text & "','" & TextBox5.Text & "','" & TextBox7.Text & "','" & TextBox3.Text & "','" & TextBox8.Text & "','" & TextBox9.Text & "','" & TextBox18.Text & "','" & TextBox22.Text & "','" & tipocliente & "')"
            Dim InserisciclientericF As OleDbCommand = New OleDbCommand(query, objConnection, tx)
            Dim leggiInserisciclientericF As OleDbDataAdapter = InserisciclientericF.ExecuteScalar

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
        Dim ImportoEuro As Double

        ' Adds one ContenutoRicevutaFiscale row per grid row, reading the cells by column
        ' position. All rows share the receipt ID IDR.
        For i As Integer = 0 To (DataGridView1.RowCount - 1)
            Importo = DataGridView1.Rows(i).Cells(3).Value
            Descrizione = DataGridView1.Rows(i).Cells(0).Value
            Un = DataGridView1.Rows(i).Cells(1).Value
            PrezzoUni = DataGridView1.Rows(i).Cells(2).Value
            Quantita = DataGridView1.Rows(i).Cells(4).Value
            PrezzoIVA = DataGridView1.Rows(i).Cells(9).Value
            Dim IVAric As String = DataGridView1.Rows(i).Cells(6).Value
            Dim Prez3 As String = DataGridView1.Rows(i).Cells(7).Value

            Importo = Importo.Replace("'", "''")
            ' The rate in cell 6 is turned into a fraction, so 22 gives 0.22. The cell value is
            ' converted to Double implicitly.
            ImportoEuro = DataGridView1.Rows(i).Cells(6).Value / 100
            Descrizione = Descrizione.Replace("'", "''")


            ''// << Inserimento Dei dati che compongono il corpo della Ricevuta Fiscale >>
            query = "INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDR & ",'" & Importo & "','" & Descrizione & "','" & Un & "','" & Quantita & "','" & ImportoEuro & "','" & Prez3 & "','" & PrezzoUni & "','" & PrezzoIVA & "')"
            Dim contenutorf As OleDbCommand = New OleDbCommand(query, objConnection, tx)
            Dim rfrf As OleDbDataAdapter = contenutorf.ExecuteScalar
        Next

        ' Numero takes the largest ID in RicevuteFiscali, read inside the same transaction. From
        ' here on it keys the Table01 and Table03RF rows and the ARTIVA update, not the printed
        ' receipt number.
        query = "SELECT max(ID) FROM RicevuteFiscali"
        Dim datincf As OleDbCommand = New OleDbCommand(query, objConnection, tx)
        Dim IDRRF As OleDbDataReader = datincf.ExecuteReader
        IDRRF.Read()

        Numero = IDRRF.Item(0)
        IDRRF.Close()

        Dim arDA As String = TextBox23.Text
        arDA = arDA.ToString.Replace("'", "''")

        query = "INSERT INTO Table01 (CampoA7,CampoA8) VALUES ('" & Numero & "','" & arDA & "')"

        Dim logicarf As OleDbCommand = New OleDbCommand(query, objConnection, tx)
        Dim ridrf As OleDbDataAdapter = logicarf.ExecuteScalar

        ''// << PARTE INSERIMENTO ARTICOLI IVA ESENTE >>
        If ComboBox6.Visible = True Then
            Dim CODARESE As String = ""
            CODARESE = ComboBox6.Text.Replace("'", "''")
            TextBox13.Text = TextBox13.Text.Replace("'", "''")
            ' The typographic apostrophe is also turned into two straight quotes. The restore only
            ' folds straight pairs, so a typed ’ comes back in TextBox13 as '.
            TextBox13.Text = TextBox13.Text.Replace("’", "''")
            Dim NoteArtIvaA As String = TextBox13.Text
            TextBox13.Text = TextBox13.Text.Replace("''", "'")
            query = "INSERT INTO Table03RF (Codice,CampoA1,Note1) VALUES ('" & Numero.ToString & "','" & CODARESE & "','" & NoteArtIvaA & "')"
            Dim inserisciarticoloesente As OleDbCommand = New OleDbCommand(query, objConnection, tx)
            Dim leggiinserisciarticoloesente As OleDbDataAdapter = inserisciarticoloesente.ExecuteScalar
            query = "SELECT ID FROM Table03RF WHERE Codice='" & Numero & "'"
            Dim IDRicercaArticolo As OleDbCommand = New OleDbCommand(query, objConnection, tx)
            Dim leggiIDRicercaArticolo As OleDbDataReader = IDRicercaArticolo.ExecuteReader
            leggiIDRicercaArticolo.Read()
            Dim ValoreID As Object = leggiIDRicercaArticolo.Item(0)
            leggiIDRicercaArticolo.Close()
            Dim link As OleDbCommand = New OleDbCommand("UPDATE RicevuteFiscali SET ARTIVA='" & ValoreID.ToString & "' WHERE ID=" & Numero & "", objConnection, tx)
            Dim leggilink As OleDbDataAdapter = link.ExecuteScalar
        End If
        ''// << FINE PARTE INSERIMENTO ARTICOLI IVA ESENTE >>

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Op As String = Principale.TextBox6.Text
        Op = Op.Replace("'", "''")

        ' Logs the issue with the current date and an unpadded hour:minute, so 09:05 is stored as
        ' 9:5. The user is taken from Principale.TextBox6.
        Dim comandoope As OleDbCommand = New OleDbCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Emessa la Ricevuta Fiscale N°" & TextBox1.Text & " del " & TextBox2.Text & "','" & Op & "');", objConnection, tx)
        Dim leggicomando As OleDbDataAdapter = comandoope.ExecuteScalar
        ' Commit comes only after the log entry, so all the inserts above are committed together.
        tx.Commit()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        readerminimoric.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Immediata goes back to 0 only on success. After a failure it stays at the value
        ' Button2_Click set.
        Immediata = 0
        emissioneRiuscita = True
        Exit Sub

' Closes the reader and the connection, then shows the error number and appends a line to
' Error.log in the startup folder. The log uses the same format as riempidaticlienti.
errore:
        If readerminimoric IsNot Nothing Then readerminimoric.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " " & "in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through only digits, backspace (8) and comma (44), the decimal separator the "0,00"
        ' text uses. Every other key is swallowed by setting Handled.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" text on click so typing starts in an empty box. Any other text is left
        ' as it is.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed, so controlloDS runs once per form
    ''' instance.
    ''' </summary>
    Private Sub InsRicevutaFiscale_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        controlloDS()

    End Sub

    ''' <summary>
    ''' Sets Immediata to 1 before the checks, so emettifattura takes the Immediata = 1 paths.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Immediata = 1
        ' Needs at least one grid row, a payment in ComboBox4, and either TextBox20 or both
        ' TextBox19 and TextBox21. For example, a surname alone with an empty name and empty
        ' TextBox20 is refused.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or (TextBox19.Text <> "" And TextBox21.Text <> "")) And ComboBox4.Text <> "" Then
            emettifattura()
            ' After a failure emettifattura has already shown the error, so nothing is printed or
            ' cleared and the form keeps its data.
            If Not emissioneRiuscita Then Exit Sub
            MsgBox("Rivevuta Fiscale emessa")
            ' Printing runs before cancellatutto clears the form. The list of clients and the next
            ' receipt number are then reloaded.
            richiedistampa()
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per emettere la Rivevuta Fiscale!!!", MsgBoxStyle.Critical)
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Takes the VAT out of the price in TextBox12, using the rate picked in ComboBox3. For
    ''' example, 122 at rate 22 gives 122 / 1.22 = 100.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim nuovoprezzo, valtxt15, nuovoiva, tenireddito As Double
        Dim Ivar As Integer
        Dim nIva As String
        valtxt15 = TextBox12.Text
        nIva = ComboBox3.Text


        ' The ComboBox3 text is compared with the four rates of Principale, and the first equal
        ' one wins. With no match Ivar stays 0, the divisor is 1 and the price is unchanged.
        Select Case nIva
            Case Principale.IVA1.Text
                Ivar = CInt(Principale.IVA1.Text)
            Case Principale.IVA2.Text
                Ivar = CInt(Principale.IVA2.Text)
            Case Principale.IVA3.Text
                Ivar = CInt(Principale.IVA3.Text)
            Case Principale.IVA4.Text
                Ivar = CInt(Principale.IVA4.Text)
        End Select

        tenireddito = 1 + (Ivar / 100)

        nuovoprezzo = valtxt15 / tenireddito
        Math.Round(nuovoprezzo, 2, MidpointRounding.AwayFromZero)

        ' The value written back to TextBox12 is rounded to three decimals, with midpoints away
        ' from zero.
        nuovoiva = Math.Round(nuovoprezzo, 3, MidpointRounding.AwayFromZero)

        TextBox12.Text = nuovoiva
        ' The button is disabled after use, so the same price cannot have its VAT taken out twice.
        Button4.Enabled = False
    End Sub

End Class
