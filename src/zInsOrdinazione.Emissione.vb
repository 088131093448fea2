' Saves the order shown on the form to MySQL through the shared objConnection and, when the order
' is marked confirmed, records its goods with an expected delivery date. emettifattura inserts the
' order row, reads back its database ID, and uses that ID as the key for the issuer heading, the
' VAT rates, the supplier data, one row per grid line, a Table01 row and an Operazioni log entry,
' in that order. controllaMerceOrdinata then writes one MerceOrdinata row per grid line that has
' an item code, using RicavaIDMerce to turn each code into a Merce ID. The database methods each
' open objConnection when it is closed and close it when done, so code running after one of them
' checks and reopens it. The remaining handlers limit three amount boxes to digits, comma and
' backspace.
Imports MySql.Data.MySqlClient

Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    Private Sub emettifattura()


        ' Any runtime error jumps to Fine, which reports and logs it. This includes errors raised
        ' inside controllaMerceOrdinata and RicavaIDMerce, which have no handler of their own.
        ' Statements already executed are not undone, so a failure midway leaves the rows written
        ' so far in the database.
        On Error GoTo Fine

        Dim CC As Double
        Dim Query, Query2, Query3, Query4, Query5 As String
        Dim Command, Command2, Command3, Command4, Command5 As MySqlCommand

        Dim reader, reader2 As MySqlDataReader
        Dim dAdapter, dAdapter2 As MySqlDataAdapter

        Dim IDFattura As Integer
        Dim Codice As String

        Dim RagSoc As String
        Dim Cognome As String
        Dim NomeM As String = ""
        Dim Via As String = ""
        Dim N As String = ""
        Dim CAPM As String
        Dim CittaM As String
        Dim StatoM As String
        Dim PIVAM As String
        Dim CFM As String
        Dim PAGAMENTOM As String
        Dim BANCAM As String
        ' The header fields start empty so that, when DatiOrdinazione does not hold exactly one
        ' row, the heading is stored with empty strings rather than failing.
        CAPM = ""
        CittaM = ""
        StatoM = ""
        PIVAM = ""
        CFM = ""
        PAGAMENTOM = ""
        BANCAM = ""
        Dim XML As Integer
        Dim reader3 As MySqlDataReader
        Dim QA As String

        Dim Query7 As String
        Dim INIZIALE As String
        Dim Command8 As MySqlCommand
        Dim INTESTAZIONESCELTA As String
        Dim DETRAZ As String
        Dim dAdapter3, dAdapter4, dAdapter5 As MySqlDataAdapter

        RagSoc = ""
        Dim Command10 As MySqlCommand
        Command10 = New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Command10.Connection = objConnection

        NumeroFattura()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' TextBox1 holds the typed order number, and the implicit conversion raises an error for
        ' non-numeric text, sending control to Fine before any insert in this method. The value is
        ' later overwritten with the database ID.
        IDFattura = TextBox1.Text
        ' TextBox2 is parsed with the current culture and split into day, month and year, because
        ' Ordinazioni keeps them in separate columns. The year is also part of the lookup that
        ' retrieves the new ID.
        Dim DataIns As Date = TextBox2.Text
        Dim GiornoInsV As Integer = DataIns.Day
        Dim MeseInsV As Integer = DataIns.Month
        Dim AnnoInsV As Integer = DataIns.Year
        Dim TXTSI As String = "NO"
        ' Confermato stores "SI" or "NO". The same checkbox decides at the end whether delivery
        ' rows are created.
        If CheckBox4.Checked = True Then
            TXTSI = "SI"
        End If
        Query4 = "INSERT INTO Ordinazioni (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato) VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Validita,@Confermato)"

        Command = New MySqlCommand(Query4, objConnection)
        Command.Parameters.AddWithValue("@Numero", TextBox1.Text)
        Command.Parameters.AddWithValue("@Giorno", GiornoInsV)
        Command.Parameters.AddWithValue("@Mese", MeseInsV)
        Command.Parameters.AddWithValue("@Anno", AnnoInsV)
        Command.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        Command.Parameters.AddWithValue("@ST", TextBox15.Text)
        Command.Parameters.AddWithValue("@SIN", TextBox16.Text)
        Command.Parameters.AddWithValue("@SIM", TextBox17.Text)
        Command.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        Command.Parameters.AddWithValue("@Validita", TextBox23.Text)
        Command.Parameters.AddWithValue("@Confermato", TXTSI)
        dAdapter5 = Command.ExecuteScalar

        ' The new row is found again by number and year. This relies on that pair identifying one
        ' order; with several matches, the first row returned is used.
        Query4 = "SELECT ID FROM Ordinazioni WHERE Numero=@Numero AND Anno=@Anno"
        Command2 = New MySqlCommand(Query4, objConnection)
        Command2.Parameters.AddWithValue("@Numero", TextBox1.Text)
        Command2.Parameters.AddWithValue("@Anno", AnnoInsV)

        reader2 = Command2.ExecuteReader
        reader2.Read()
        ' From here on IDFattura is the database ID, not the typed number, and every child insert
        ' below keys on it.
        IDFattura = reader2(0)
        reader2.Close()

        Query = "SELECT count(*) FROM DatiOrdinazione"
        Command = New MySqlCommand(Query, objConnection)

        reader = Command.ExecuteReader
        reader.Read()
        XML = reader(0)
        reader.Close()

        ' The issuer heading is copied only when DatiOrdinazione has exactly one row; with zero or
        ' several rows, the empty strings set above are stored. Columns 1 to 10 are read by
        ' position, so column 0 is skipped and reordering the table changes what is stored.
        If XML = 1 Then
            Query = "SELECT * FROM DatiOrdinazione"
            Dim Command3b As MySqlCommand
            Dim reader3b As MySqlDataReader
            Command3b = New MySqlCommand(Query, objConnection)
            reader3b = Command3b.ExecuteReader
            reader3b.Read()
            NomeM = reader3b(1).ToString
            Via = reader3b(2).ToString
            N = reader3b(3).ToString
            CAPM = reader3b(4).ToString
            CittaM = reader3b(5).ToString
            StatoM = reader3b(6).ToString
            PIVAM = reader3b(7).ToString
            CFM = reader3b(8).ToString
            PAGAMENTOM = reader3b(9).ToString
            BANCAM = reader3b(10).ToString
            reader3b.Close()
        End If

        Query2 = "INSERT INTO IntestazioneOrdinazione (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)"
        Command2 = New MySqlCommand(Query2, objConnection)
        Command2.Parameters.AddWithValue("@Fattura", IDFattura)
        Command2.Parameters.AddWithValue("@Nome", NomeM)
        Command2.Parameters.AddWithValue("@Via", Via)
        Command2.Parameters.AddWithValue("@N", N)
        Command2.Parameters.AddWithValue("@CAP", CAPM)
        Command2.Parameters.AddWithValue("@Citta", CittaM)
        Command2.Parameters.AddWithValue("@Stato", StatoM)
        Command2.Parameters.AddWithValue("@Piva", PIVAM)
        Command2.Parameters.AddWithValue("@CF", CFM)
        ' Column 9, held in PAGAMENTOM, goes into Reg, and column 10, held in BANCAM, goes into
        ' Logo.
        Command2.Parameters.AddWithValue("@Reg", PAGAMENTOM)
        Command2.Parameters.AddWithValue("@Logo", BANCAM)
        dAdapter = Command2.ExecuteScalar
        Query5 = "INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,@IVA1,@IVA2,@IVA3,@IVA4)"
        Command5 = New MySqlCommand(Query5, objConnection)
        Command5.Parameters.AddWithValue("@IDFattura", IDFattura)
        ' The four VAT rates are taken as text from the main form Principale, not from this form.
        Command5.Parameters.AddWithValue("@IVA1", Principale.IVA1.Text)
        Command5.Parameters.AddWithValue("@IVA2", Principale.IVA2.Text)
        Command5.Parameters.AddWithValue("@IVA3", Principale.IVA3.Text)
        Command5.Parameters.AddWithValue("@IVA4", Principale.IVA4.Text)
        dAdapter4 = Command5.ExecuteScalar

        'paramtro da passare
        INIZIALE = ""
        ' With Immediata = 0, the supplier ID comes from CLIENTE at the combo box's selected
        ' index; otherwise INIZIALE is set to "0".
        If Immediata = 0 Then
            INIZIALE = CLIENTE(ComboBox1.SelectedIndex)
        Else
            INIZIALE = 0
        End If
        Query7 = "SELECT count(*) FROM Fornitori WHERE ID=@ID"
        Command8 = New MySqlCommand(Query7, objConnection)
        Command8.Parameters.AddWithValue("@ID", INIZIALE)
        reader3 = Command8.ExecuteReader
        reader3.Read()
        ' QA is a string, and the comparison with 1 below converts it back to a number.
        QA = reader3(0)
        reader3.Close()

        ' Stored supplier data is used only when exactly one Fornitori row has this ID. Columns
        ' are read by position and out of order: the city comes from column 7, the VAT number from
        ' 17, and the value stored as Provincia from column 31.
        If QA = 1 Then
            Query7 = "SELECT * FROM Fornitori WHERE ID=@ID"
            Dim Command8b As MySqlCommand
            Dim reader3b As MySqlDataReader
            Command8b = New MySqlCommand(Query7, objConnection)
            Command8b.Parameters.AddWithValue("@ID", INIZIALE)
            reader3b = Command8b.ExecuteReader
            reader3b.Read()
            RagSoc = reader3b(1).ToString
            Cognome = reader3b(2).ToString
            NomeM = reader3b(3).ToString
            Via = reader3b(8).ToString
            N = reader3b(9).ToString
            CAPM = reader3b(10).ToString
            CittaM = reader3b(7).ToString
            PIVAM = reader3b(17).ToString
            CFM = reader3b(4).ToString
            INTESTAZIONESCELTA = reader3b(31).ToString
            StatoM = reader3b(11).ToString
            reader3b.Close()

            DETRAZ = ""
            ' The "CN" value is replaced when Immediata is 1 and TextBox20 has text: "R" is stored
            ' instead. The branch below does so only when no heading choice is shown.
            If RadioButton1.Checked = True Then
                DETRAZ = "R"
            Else
                DETRAZ = "CN"
                ' Unlike the fallback branch, this test does not look at whether RadioButton1 is
                ' visible.
                If Immediata = 1 And TextBox20.Text <> "" Then
                    DETRAZ = "R"
                End If
            End If



            Query7 = "INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            Command8 = New MySqlCommand(Query7, objConnection)
            Command8.Parameters.AddWithValue("@Fattura", IDFattura)
            Command8.Parameters.AddWithValue("@RagSociale", RagSoc)
            Command8.Parameters.AddWithValue("@Cognome", Cognome)
            Command8.Parameters.AddWithValue("@Nome", NomeM)
            Command8.Parameters.AddWithValue("@Via", Via)
            Command8.Parameters.AddWithValue("@N", N)
            Command8.Parameters.AddWithValue("@CAP", CAPM)
            Command8.Parameters.AddWithValue("@Citta", CittaM)
            Command8.Parameters.AddWithValue("@Piva", PIVAM)
            Command8.Parameters.AddWithValue("@CF", CFM)
            Command8.Parameters.AddWithValue("@Stato", StatoM)
            Command8.Parameters.AddWithValue("@Provincia", INTESTAZIONESCELTA)
            Command8.Parameters.AddWithValue("@Intestazione", DETRAZ)
            dAdapter2 = Command8.ExecuteScalar
        Else
            ' The warning appears only when a supplier ID was selected but its row is gone. For an
            ' immediate order INIZIALE is "0", and the typed fields are stored without a message.
            If INIZIALE <> 0 Then
                MsgBox("I Dati del Fornitore sono stati rimossi dal DataBase!" & vbCr & "L'Ordinazione sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
            End If
            DETRAZ = ""

            If RadioButton1.Checked = True Then
                DETRAZ = "R"
            Else
                DETRAZ = "CN"
                ' A company name typed by hand, with no heading choice shown, gives "R" here too.
                If Immediata = 1 And TextBox20.Text <> "" And Not RadioButton1.Visible Then
                    DETRAZ = "R"
                End If
            End If

            Query7 = "INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)"
            Command8 = New MySqlCommand(Query7, objConnection)
            Command8.Parameters.AddWithValue("@Fattura", IDFattura)
            ' Every field here comes from the form's text boxes, so the order records what was on
            ' screen even when the stored supplier is missing.
            Command8.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
            Command8.Parameters.AddWithValue("@Cognome", TextBox19.Text)
            Command8.Parameters.AddWithValue("@Nome", TextBox21.Text)
            Command8.Parameters.AddWithValue("@Via", TextBox4.Text)
            Command8.Parameters.AddWithValue("@N", TextBox5.Text)
            Command8.Parameters.AddWithValue("@CAP", TextBox7.Text)
            Command8.Parameters.AddWithValue("@Citta", TextBox3.Text)
            Command8.Parameters.AddWithValue("@Piva", TextBox8.Text)
            Command8.Parameters.AddWithValue("@CF", TextBox9.Text)
            Command8.Parameters.AddWithValue("@Stato", TextBox18.Text)
            Command8.Parameters.AddWithValue("@Provincia", TextBox22.Text)
            Command8.Parameters.AddWithValue("@Intestazione", DETRAZ)
            dAdapter2 = Command8.ExecuteScalar
        End If
        ' One ContenutoOrdinazione row is written per grid row. A cell read with ToString that
        ' holds Nothing raises an error, which jumps to Fine with the earlier lines already
        ' inserted.
        For X As Integer = 0 To DataGridView1.RowCount - 1 Step 1
            Dim DES As String
            Dim UNIM As String
            Dim QTA As String
            Dim PREZZO As String
            Dim ALIQ As String
            Dim SCON As String
            Dim PER3 As String
            Dim Sconto As String

            DES = DataGridView1.Rows(X).Cells(3).Value
            Codice = DataGridView1.Rows(X).Cells(0).Value
            ' Commas are turned into dots so decimals typed in Italian style reach MySQL with a
            ' dot separator: a quantity of "1,5" is sent as "1.5".
            QTA = DataGridView1.Rows(X).Cells(1).Value.ToString.Replace(",", ".")
            ALIQ = DataGridView1.Rows(X).Cells(2).Value
            PREZZO = DataGridView1.Rows(X).Cells(4).Value.ToString.Replace(",", ".")
            PER3 = DataGridView1.Rows(X).Cells(9).Value.ToString.Replace(",", ".")
            UNIM = DataGridView1.Rows(X).Cells(6).Value
            SCON = DataGridView1.Rows(X).Cells(7).Value.ToString.Replace(",", ".")
            ' Column 6 is divided by 100 and turned into text with the current culture before the
            ' comma swap. For example, a cell value of 22 gives 0.22, which under a comma culture
            ' becomes "0,22" and then "0.22".
            CC = DataGridView1.Rows(X).Cells(6).Value / 100
            Sconto = CC
            Sconto = Sconto.Replace(",", ".")

            Query3 = "INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)"
            Command3 = New MySqlCommand(Query3, objConnection)
            ' Grid columns map to parameters as follows: 0 to Un, 1 to Quantità, 2 to CODICE, 3 to
            ' Descrizione, 4 to PrezzoUni, 7 to Sconto, 9 to Prez3, and the divided column 6 to
            ' AliquotaIVA.
            Command3.Parameters.AddWithValue("@Fattura", IDFattura)
            Command3.Parameters.AddWithValue("@Descrizione", DES)
            Command3.Parameters.AddWithValue("@Un", Codice)
            Command3.Parameters.AddWithValue("@Quantita", QTA)
            Command3.Parameters.AddWithValue("@PrezzoUni", PREZZO)
            Command3.Parameters.AddWithValue("@AliquotaIVA", Sconto)
            Command3.Parameters.AddWithValue("@Sconto", SCON)
            Command3.Parameters.AddWithValue("@CODICE", ALIQ)
            Command3.Parameters.AddWithValue("@Prez3", PER3)
            dAdapter3 = Command3.ExecuteScalar


        Next


        ' Table01 and MerceOrdinata receive the ID of the order just inserted.
        Dim IDOrd As Integer = IDFattura

        Dim TESTOord As String = TextBox23.Text


        ' CampoA3 gets the ID as text, and CampoA4 gets the same TextBox23 value that was stored
        ' as Validita in Ordinazioni.
        Query4 = "INSERT INTO Table01 (CampoA3,CampoA4) VALUES (@CampoA3,@CampoA4)"
        Command4 = New MySqlCommand(Query4, objConnection)
        Command4.Parameters.AddWithValue("@CampoA3", IDOrd.ToString)
        Command4.Parameters.AddWithValue("@CampoA4", TESTOord)
        dAdapter2 = Command4.ExecuteScalar

        ' Runs only while ComboBox6 is visible. The TextBox13 steps double every apostrophe, turn
        ' a typographic ’ into a doubled one, then halve every doubled one, so the box ends with
        ' straight apostrophes only: "d’ora" becomes "d''ora" and then "d'ora".
        If ComboBox6.Visible = True Then
            Dim TipoTrasporto, TextCausaleTrasporto As String
            TipoTrasporto = ""
            TextCausaleTrasporto = ""
            TipoTrasporto = ComboBox6.Text.Replace("'", "''")

            TextBox13.Text = TextBox13.Text.Replace("'", "''")
            TextBox13.Text = TextBox13.Text.Replace("’", "''")
            TextCausaleTrasporto = TextBox13.Text
            TextBox13.Text = TextBox13.Text.Replace("''", "'")
        End If
        ' The connection is reopened if needed, because the log insert below also uses
        ' objConnection.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim NOTA As String = Principale.TextBox6.Text
        Dim Query10 As String
        Query10 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        Command10 = New MySqlCommand(Query10, objConnection)
        ' Ora joins the date text with the hour, minute and second without zero padding, so five
        ' past nine exactly is written as 9:5:0.
        Command10.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        Command10.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        Command10.Parameters.AddWithValue("@Testo", "Emessa Ordinazione N°" & TextBox1.Text & " del " & TextBox2.Text)
        ' Utente takes whatever text Principale.TextBox6 holds at this moment.
        Command10.Parameters.AddWithValue("@Utente", NOTA)
        dAdapter2 = Command10.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Immediata is reset, so the next emission takes the supplier from the combo box again
        ' unless something sets it back.
        Immediata = 0
        If CheckBox4.Checked = True Then
            ' Delivery rows are written only for confirmed orders. This runs after the connection
            ' has been closed, and controllaMerceOrdinata reopens it.
            controllaMerceOrdinata(IDOrd)
        End If


Fine:
        ' Fine is also reached on success, falling through with Err.Number 0, so the message and
        ' log run only after an error. The log entry uses unpadded day/month/year and hour:minute
        ' and is appended to Error.log in the application's startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogPath As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(LogPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

        ' Closes the connection on both the success and the error path.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Creates the expected-delivery records for a confirmed order: every grid row whose column 2
    ''' holds a code gets a MerceOrdinata row tied to IDOrd, with Consegnata fixed to 'NO'.
    ''' </summary>
    Private Sub controllaMerceOrdinata(IDOrd As Integer)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim DataIns As Date = TextBox2.Text
        Dim GiornoInsV As Integer = DataIns.Day
        Dim MeseInsV As Integer = DataIns.Month
        Dim AnnoInsV As Integer = DataIns.Year
        ' Dates are rebuilt as day/month/year text and parsed back with CDate, which uses the
        ' current culture, so they read back as the same date only where the day comes first.
        Dim DataOrdinazione As String = GiornoInsV & "/" & MeseInsV & "/" & AnnoInsV
        ' Delivery is set 30 days after the order date: an order on the 10th of a 31-day month is
        ' due on the 9th of the next month. DataConsegna and DataPrevista both receive this same
        ' date.
        Dim DataConsegna As Date = DataIns.AddDays(30)
        Dim GiornoInsC As Integer = DataConsegna.Day
        Dim AnnoInsC As Integer = DataConsegna.Year
        Dim MeseInsC As Integer = DataConsegna.Month
        Dim ConsegnaPrevista As String = GiornoInsC & "/" & MeseInsC & "/" & AnnoInsC

        Dim dataConsegnaReale As String = GiornoInsC & "/" & MeseInsC & "/" & AnnoInsC

        For X As Integer = 0 To DataGridView1.Rows.Count - 1
            Dim Articolo As String = DataGridView1(2, X).Value.ToString
            ' Rows with a blank code are skipped. The code is the same column 2 that emettifattura
            ' stores as CODICE in ContenutoOrdinazione.
            If Articolo.TrimEnd(" "c) <> "" Then


                Dim QueryStringVendita As String = "INSERT INTO MerceOrdinata (IDOrdinazione,DataOrdinazione,DataConsegna,DataPrevista,IDMerce,Qta,Consegnata) VALUES (@IDOrdinazione,@DataOrdinazione,@DataConsegna,@DataPrevista,@IDMerce,@Qta,'NO')"
                ' RicavaIDMerce returns 0 for an unknown code, and the row is still inserted with
                ' IDMerce 0. It also closes the connection, which is why the next line reopens it.
                Dim IDMerce As Integer = RicavaIDMerce(DataGridView1(2, X).Value)
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                Dim Command As New MySqlCommand(QueryStringVendita, objConnection)
                Command.Parameters.AddWithValue("@IDOrdinazione", IDOrd)
                Command.Parameters.AddWithValue("@DataOrdinazione", Principale.DataMySql(CDate(DataOrdinazione), "D"))
                Command.Parameters.AddWithValue("@DataConsegna", Principale.DataMySql(CDate(ConsegnaPrevista), "D"))
                Command.Parameters.AddWithValue("@DataPrevista", Principale.DataMySql(CDate(dataConsegnaReale), "D"))
                Command.Parameters.AddWithValue("@IDMerce", IDMerce)
                ' Qta is the raw column 1 value, without the comma-to-dot change made in
                ' emettifattura.
                Command.Parameters.AddWithValue("@Qta", DataGridView1(1, X).Value)
                Dim dAdapter As MySqlDataAdapter
                dAdapter = Command.ExecuteScalar


            End If
        Next
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Looks up a goods ID by internal code. It counts matching Merce rows first and runs the
    ''' second query only if at least one exists, returning 0 when none does; with several matches,
    ''' the first ID returned is used. The connection is closed on both returns, whatever its state
    ''' on entry.
    ''' </summary>
    Public Function RicavaIDMerce(ByVal CodInt As String) As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Query As String = "SELECT count(*) FROM Merce Where CODINT=@CodInt"

        Dim Command As New MySqlCommand(Query, objConnection)
        Command.Parameters.AddWithValue("@CodInt", CodInt)
        Dim reader As MySqlDataReader
        reader = Command.ExecuteReader
        reader.Read()
        Dim esisteMerce As Integer = reader(0)
        reader.Close()


        If esisteMerce > 0 Then
            Query = "SELECT ID FROM Merce Where CODINT=@CodInt"

            Dim commA As New MySqlCommand(Query, objConnection)
            commA.Parameters.AddWithValue("@CodInt", CodInt)
            Dim readerA As MySqlDataReader
            readerA = commA.ExecuteReader
            readerA.Read()
            Dim IDMERCE As Integer = readerA(0)
            readerA.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Return IDMERCE
        Else
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Return 0
        End If

    End Function

    Private Sub TextBox15_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Digits, backspace (8) and comma (44) pass, and every other character is dropped by
        ' setting Handled. The comma is the only decimal separator accepted, matching the "0,00"
        ' placeholder.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" placeholder so typing can start at once; any other text is
        ' left as it is.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, backspace and comma only.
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

    Private Sub TextBox17_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same digit, backspace and comma filter as the other two amount boxes.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

End Class
