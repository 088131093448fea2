' Saves the edits to an existing fiscal receipt back to MySQL and drives the form's year/month
' pickers and numeric input boxes. emettifattura finds the receipt's ID from the number in
' ComboBox7 and the year in ComboBox1. It then rewrites, in order: the receipt row, the sender
' header from DatiFatture, and the customer block from Anagrafica or the text boxes. Next it
' replaces the line items from DataGridView1 in a transaction, then writes Table01 and Table03RF
' and logs to Operazioni. All steps share the form-level objConnection, which is opened on demand
' and closed at the end. Choosing a year runs riempimesi, which fills the month list.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports Microsoft.Office.Interop

Partial Public Class zModRicevutaFiscale
    Inherits Form

    ''' <summary>
    ''' The receipt identified by ComboBox7 and ComboBox1 must already exist; every statement below
    ''' is keyed on its ID rather than creating rows.
    ''' </summary>
    Private Sub emettifattura()
        Dim IVA As Double
        Dim Cliditt As String = ""
        Dim Descriz12 As String = Nothing
        Dim Descriz As String = Nothing
        Dim UnMis As String = Nothing
        Dim Codice As String = Nothing
        Dim VATPerc As String = Nothing
        Dim Sconto As String = Nothing
        Dim Prezzo As String
        Dim Quantità As String
        Dim Prezzo3 As String = Nothing

        Dim compd As New MySqlCommand
        Try
        'open the connction  
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        compd.Connection = objConnection
        Dim giorno1, mese1, Anno1 As Integer

        Dim dataEmi As Date = Date.Now.Date

        giorno1 = dataEmi.Day
        mese1 = dataEmi.Month
        Anno1 = dataEmi.Year

        ''*********************** CERCO L'ID DELLA RIC  FISC********************************
        Dim myVarNumspec As String = "SELECT ID FROM RicevuteFiscali WHERE Numero=@numero AND Anno=@anno"
        Dim Myquerynumspec As New MySqlCommand(myVarNumspec, objConnection)
        Myquerynumspec.Parameters.AddWithValue("@numero", ComboBox7.Text)
        Myquerynumspec.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim ReaderNumSpec As MySqlDataReader
        ReaderNumSpec = Myquerynumspec.ExecuteReader
        ReaderNumSpec.Read()
        ' Read's result is not checked, so if no receipt matches the number and year, Item(0)
        ' throws and the Finally closes the connection before anything is written.
        Dim IDspec As Integer = ReaderNumSpec.Item(0)
        ReaderNumSpec.Close()
        ''**********************************************************************************

        If TextBox1.Text <> "" Then
            ' GIORNO is a form field, so an empty TextBox1 keeps whatever day it already held;
            ' CInt throws on text such as "3a".
            GIORNO = CInt(TextBox1.Text)
        End If


        ' Giorno and the ID are concatenated into the SQL as integers, while the other values go
        ' in as parameters; ST, SIN and SIM receive the comma-decimal text of TextBox15 to
        ' TextBox17, e.g. "12,50".
        myVarNumspec = "UPDATE RicevuteFiscali SET Numero=@numero,Giorno=" & GIORNO & ",Mese=@mese,Anno=@anno,Pagamento=@pagamento,ST=@st,SIN=@sin,SIM=@sim WHERE ID=" & IDspec & ""
        Myquerynumspec = New MySqlCommand(myVarNumspec, objConnection)
        Myquerynumspec.Parameters.AddWithValue("@numero", ComboBox7.Text)
        Myquerynumspec.Parameters.AddWithValue("@mese", ComboBox9.Text)
        Myquerynumspec.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Myquerynumspec.Parameters.AddWithValue("@pagamento", ComboBox4.Text)
        Myquerynumspec.Parameters.AddWithValue("@st", TextBox15.Text)
        Myquerynumspec.Parameters.AddWithValue("@sin", TextBox16.Text)
        Myquerynumspec.Parameters.AddWithValue("@sim", TextBox17.Text)
        ' ExecuteScalar runs the UPDATE; with no result set it returns Nothing, which is what the
        ' adapter variable receives, and the same pattern is used for every later write.
        Dim MySqlAdap As MySqlDataAdapter = Myquerynumspec.ExecuteScalar

        '**********************************************************
        '*******************PRENDO I DATI DELL'INTESTAZIONE DEL MITTENTE
        '********************************************************************


        Dim myVar As String = "SELECT count(*) FROM DatiFatture"
        Dim query As New MySqlCommand(myVar, objConnection)

        Dim Reader As MySqlDataReader
        Dim SpargiAQ, SpargiN, SpargiCap, SpargiCitta, SpargiStato, SpargiPIva, SpargiCF, SpargiPROV, SpargiLogo As String
        SpargiAQ = ""
        SpargiN = ""
        SpargiCap = ""
        SpargiCitta = ""
        SpargiStato = ""
        SpargiPIva = ""
        SpargiCF = ""
        SpargiPROV = ""
        SpargiLogo = ""
        Reader = query.ExecuteReader
        Reader.Read()

        Dim veces1 As Object
        veces1 = Reader.Item(0)
        Reader.Close()

        ' Sender data is copied only when DatiFatture holds exactly one row; with 0 or 2 rows all
        ' ten values stay empty strings and the UPDATE below blanks the header.
        If veces1 = 1 Then
            myVar = "SELECT * FROM DatiFatture"
            Dim command As New MySqlCommand(myVar, objConnection)
            Dim mysqlreader As MySqlDataReader
            mysqlreader = command.ExecuteReader
            mysqlreader.Read()
            ' Columns 1 to 10 are read by position, so what lands in each header field depends on
            ' the table's column order; column 0 is not read.
            Cliditt = mysqlreader.Item(1).ToString
            SpargiAQ = mysqlreader.Item(2).ToString
            SpargiN = mysqlreader.Item(3).ToString
            SpargiCap = mysqlreader.Item(4).ToString
            SpargiCitta = mysqlreader.Item(5).ToString
            SpargiStato = mysqlreader.Item(6).ToString
            SpargiPIva = mysqlreader.Item(7).ToString
            SpargiCF = mysqlreader.Item(8).ToString
            SpargiPROV = mysqlreader.Item(9).ToString
            SpargiLogo = mysqlreader.Item(10).ToString
            mysqlreader.Close()
        End If

        ' Only the header row whose Fattura equals this receipt's ID changes; if there is none the
        ' UPDATE affects nothing and no row is created.
        myVar = "UPDATE IntestazioneRicevutaFiscale SET Nome=@nome,Via=@via,N=@n,CAP=@cap,Citta=@citta,Stato=@stato,Piva=@piva,CF=@cf,Reg=@reg,Logo=@logo WHERE Fattura=" & IDspec & ""
        Dim com2 As New MySqlCommand(myVar, objConnection)
        com2.Parameters.AddWithValue("@nome", Cliditt)
        com2.Parameters.AddWithValue("@via", SpargiAQ)
        com2.Parameters.AddWithValue("@n", SpargiN)
        com2.Parameters.AddWithValue("@cap", SpargiCap)
        com2.Parameters.AddWithValue("@citta", SpargiCitta)
        com2.Parameters.AddWithValue("@stato", SpargiStato)
        com2.Parameters.AddWithValue("@piva", SpargiPIva)
        com2.Parameters.AddWithValue("@cf", SpargiCF)
        com2.Parameters.AddWithValue("@reg", SpargiPROV)
        com2.Parameters.AddWithValue("@logo", SpargiLogo)
        Dim CustMySqlUpd2 As MySqlDataAdapter = com2.ExecuteScalar

        myVar = "SELECT count(*) FROM Anagrafica WHERE ID=@id"
        Dim coml As New MySqlCommand(myVar, objConnection)
        ' With no customer picked from the list, ID 0 matches no row and the data shown is saved.
        coml.Parameters.AddWithValue("@id", If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)))
        Dim reader44 As MySqlDataReader
        Dim Contatore7 As Integer
        reader44 = coml.ExecuteReader
        reader44.Read()
        Contatore7 = reader44.Item(0)
        reader44.Close()
        ' Anagrafica is used only when exactly one customer row matches and CheckBox2 is ticked; a
        ' picked customer with CheckBox2 unticked also takes the Else branch, shows the message
        ' and saves the text boxes.
        If Contatore7 = 1 And CheckBox2.Checked = True Then

            myVar = "SELECT * FROM Anagrafica WHERE ID=@id"
            Dim Command As New MySqlCommand(myVar, objConnection)
            Command.Parameters.AddWithValue("@id", CLIENTE(ComboBox8.SelectedIndex))
            Dim Rag230, NaN230, Pro4, Citt5, Cap230, Web230, Fz230, Pag230, Col230, CodCF, Prof230 As String
            Dim cod As Object
            Dim mysqlreader2samita As MySqlDataReader
            mysqlreader2samita = Command.ExecuteReader
            mysqlreader2samita.Read()
            ' Columns are read by position and bound to parameters by position, e.g. @via gets
            ' column 8 and @piva column 17, so a change in Anagrafica's column order changes what
            ' is saved.
            Rag230 = mysqlreader2samita.Item(1).ToString
            NaN230 = mysqlreader2samita.Item(3).ToString
            Pro4 = mysqlreader2samita.Item(2).ToString
            Citt5 = mysqlreader2samita.Item(8).ToString
            Cap230 = mysqlreader2samita.Item(9).ToString
            Web230 = mysqlreader2samita.Item(10).ToString
            Fz230 = mysqlreader2samita.Item(7).ToString
            Pag230 = mysqlreader2samita.Item(17).ToString
            CodCF = mysqlreader2samita.Item(4).ToString
            Col230 = mysqlreader2samita.Item(31).ToString
            Prof230 = mysqlreader2samita.Item(11).ToString
            mysqlreader2samita.Close()
            'prende il flag
            cod = ""
            ' The Intestazione flag is "R" when RadioButton1 is checked and "CN" in every other
            ' case.
            If RadioButton1.Checked = True Then
                cod = "R"
            Else
                cod = "CN"
            End If

            myVar = "UPDATE ClienteRicevutaFiscale SET RagSociale=@ragsociale,Cognome=@cognome,Nome=@nome,Via=@via,N=@n,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@provincia,Intestazione=@intestazione WHERE Fattura=" & IDspec
            Dim MycomSamita As New MySqlCommand(myVar, objConnection)
            MycomSamita.Parameters.AddWithValue("@ragsociale", Rag230)
            MycomSamita.Parameters.AddWithValue("@cognome", NaN230)
            MycomSamita.Parameters.AddWithValue("@nome", Pro4)
            MycomSamita.Parameters.AddWithValue("@via", Citt5)
            MycomSamita.Parameters.AddWithValue("@n", Cap230)
            MycomSamita.Parameters.AddWithValue("@cap", Web230)
            MycomSamita.Parameters.AddWithValue("@citta", Fz230)
            MycomSamita.Parameters.AddWithValue("@piva", Pag230)
            MycomSamita.Parameters.AddWithValue("@cf", CodCF)
            MycomSamita.Parameters.AddWithValue("@stato", Prof230)
            MycomSamita.Parameters.AddWithValue("@provincia", Col230)
            MycomSamita.Parameters.AddWithValue("@intestazione", cod)
            Dim mySqladap2 As MySqlDataAdapter = MycomSamita.ExecuteScalar
        Else

            MsgBox("La Ricevuta Fiscale sarà emessa con i dati visualizzati del destinatario.", MsgBoxStyle.Exclamation)

            Dim Rag230, NaN230, Pro4, Citt5, Cap230, Web230, Fz230, Pag230, Col230, CodCF, Prof230 As String
            ' The text boxes feed the same parameters as the Anagrafica columns in the other
            ' branch, e.g. TextBox4 goes to @via and TextBox8 to @piva.
            Rag230 = TextBox20.Text
            NaN230 = TextBox19.Text
            Pro4 = TextBox21.Text
            Citt5 = TextBox4.Text
            Cap230 = TextBox5.Text
            Web230 = TextBox7.Text
            Fz230 = TextBox3.Text
            Pag230 = TextBox8.Text
            CodCF = TextBox9.Text
            Col230 = TextBox22.Text
            Prof230 = TextBox18.Text

            'prende il flag
            Dim cod As Object
            cod = ""
            If RadioButton1.Checked = True Then
                cod = "R"
            Else
                cod = "CN"
            End If

            myVar = "UPDATE ClienteRicevutaFiscale SET RagSociale=@ragsociale,Cognome=@cognome,Nome=@nome,Via=@via,N=@n,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@provincia,Intestazione=@intestazione WHERE Fattura=" & IDspec
            Dim MycomSamita As New MySqlCommand(myVar, objConnection)
            MycomSamita.Parameters.AddWithValue("@ragsociale", Rag230)
            MycomSamita.Parameters.AddWithValue("@cognome", NaN230)
            MycomSamita.Parameters.AddWithValue("@nome", Pro4)
            MycomSamita.Parameters.AddWithValue("@via", Citt5)
            MycomSamita.Parameters.AddWithValue("@n", Cap230)
            MycomSamita.Parameters.AddWithValue("@cap", Web230)
            MycomSamita.Parameters.AddWithValue("@citta", Fz230)
            MycomSamita.Parameters.AddWithValue("@piva", Pag230)
            MycomSamita.Parameters.AddWithValue("@cf", CodCF)
            MycomSamita.Parameters.AddWithValue("@stato", Prof230)
            MycomSamita.Parameters.AddWithValue("@provincia", Col230)
            MycomSamita.Parameters.AddWithValue("@intestazione", cod)
            Dim mySqladap2 As MySqlDataAdapter = MycomSamita.ExecuteScalar

        End If


        'PROcediamo con la cancellazione dei contenuti della Ric Fis modificata

        ' The lines are deleted and inserted again in one transaction, so a failure midway keeps
        ' the saved lines.
        Dim trans As MySqlTransaction = objConnection.BeginTransaction()
        ' Every existing line of this receipt is removed before the grid is written back.
        myVar = "DELETE FROM ContenutoRicevutaFiscale WHERE Fattura=" & IDspec & ""
        Dim commpp As New MySqlCommand(myVar, objConnection)
        commpp.Transaction = trans
        Dim MyDati As MySqlDataAdapter = commpp.ExecuteScalar
        '********************************************************
        '*************EMISSIONE DEL DOCUMENTO
        '********************************************************

        Dim y As Integer
        ' Each grid row becomes one ContenutoRicevutaFiscale row, so an empty grid leaves the
        ' receipt with no lines.
        For y = 0 To DataGridView1.RowCount - 1
            Codice = DataGridView1.Rows(y).Cells(3).Value
            Descriz12 = DataGridView1.Rows(y).Cells(0).Value
            ' Comma decimals become points so MySQL reads them as numbers, e.g. "2,5" becomes
            ' "2.5"; a cell with no value makes ToString throw, and the transaction is then never
            ' committed.
            Quantità = DataGridView1.Rows(y).Cells(1).Value.ToString.Replace(",", ".")
            UnMis = DataGridView1.Rows(y).Cells(2).Value
            Sconto = DataGridView1.Rows(y).Cells(4).Value.ToString.Replace(",", ".")
            Prezzo3 = DataGridView1.Rows(y).Cells(9).Value.ToString.Replace(",", ".")
            Prezzo = DataGridView1.Rows(y).Cells(6).Value
            VATPerc = DataGridView1.Rows(y).Cells(7).Value.ToString.Replace(",", ".")
            Descriz = DataGridView1.Rows(y).Cells(2).Value


            ''''''''''''''''''''inseriamo gli articoli venduti nel contenuto ricevuta fiscale''''''''''''''''''''''''
            IVA = DataGridView1.Rows(y).Cells(6).Value / 100
            ' Cell 6 is divided by 100 as a number; under a comma-decimal culture 22 gives 0.22,
            ' whose string "0,22" is turned into "0.22" for @aliquotaiva.
            Dim TotaleIVA As String = IVA
            TotaleIVA = TotaleIVA.Replace(",", ".")

            myVar = "INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & IDspec & ",@descrizione,@un,@quantita,@prezzouni,@aliquotaiva,@sconto,@codice,@prez3)"
            Dim comRic As New MySqlCommand(myVar, objConnection)
            comRic.Transaction = trans
            ' Parameters follow grid cells by position, not by name: @descrizione gets cell 3, @un
            ' cell 0, @prezzouni cell 4, @sconto cell 7, @codice cell 2 and @prez3 cell 9.
            comRic.Parameters.AddWithValue("@descrizione", Codice)
            comRic.Parameters.AddWithValue("@un", Descriz12)
            comRic.Parameters.AddWithValue("@quantita", Quantità)
            comRic.Parameters.AddWithValue("@prezzouni", Sconto)
            comRic.Parameters.AddWithValue("@aliquotaiva", TotaleIVA)
            comRic.Parameters.AddWithValue("@sconto", VATPerc)
            comRic.Parameters.AddWithValue("@codice", Descriz)
            comRic.Parameters.AddWithValue("@prez3", Prezzo3)
            Dim MyDatiRic As MySqlDataAdapter = comRic.ExecuteScalar

        Next
        ' The commit comes only after every row is inserted; the Table01, Table03RF and Operazioni
        ' statements that follow are outside the transaction and stay applied even if a later one
        ' fails.
        trans.Commit()

        '*************************Ripristino Sollecitazione Pagamento
        myVar = "SELECT count(CampoA8) FROM Table01 WHERE CampoA7=" & "'" & IDspec & "'"
        ' CampoA7 holds the receipt ID as quoted text; count(CampoA8) counts only rows whose
        ' CampoA8 is not NULL, so a matching row with NULL CampoA8 gives 0 and the Else branch
        ' inserts another row.
        Dim com9 As New MySqlCommand(myVar, objConnection)

        Dim countA8 As Integer
        Dim mysqlreader4A8 As MySqlDataReader
        mysqlreader4A8 = com9.ExecuteReader
        mysqlreader4A8.Read()
        countA8 = mysqlreader4A8.Item(0)
        mysqlreader4A8.Close()

        ' The reminder text from TextBox23 is updated in place when a row exists and inserted
        ' otherwise, keeping one row per receipt in the normal case.
        If countA8 > 0 Then
            Dim MySoll As String = TextBox23.Text


            'update nella tabella Table01

            myVar = "UPDATE Table01 SET CampoA8=@soll WHERE CampoA7=" & "'" & IDspec & "'"
            Dim comm11 As New MySqlCommand(myVar, objConnection)
            comm11.Parameters.AddWithValue("@soll", MySoll)
            Dim myregtab4 As MySqlDataAdapter = comm11.ExecuteScalar
        Else

            'inserimento nella tabella Table01
            Dim MySoll As String = TextBox23.Text

            'CampoA7 = Fattura
            'CampoA8 = SOLLECITAZIONE
            myVar = "INSERT INTO Table01 (CampoA7,CampoA8) VALUES (" & "'" & IDspec & "',@soll)"
            Dim comm10 As New MySqlCommand(myVar, objConnection)
            comm10.Parameters.AddWithValue("@soll", MySoll)
            Dim mysqlreg2 As MySqlDataAdapter = comm10.ExecuteScalar

        End If


        '******inseriamo lo sconto sotto costo in tabella 03 RF

        If ComboBox6.Visible = True Then


            ' With ComboBox6 visible, its text and TextBox13 are saved; when it is hidden both
            ' fields are set to empty strings. Either way only an existing Table03RF row with
            ' CODICE equal to the ID changes.
            Dim ISP As String = ""
            Dim ISP2 As String = ""
            ISP = ComboBox6.Text
            ISP2 = TextBox13.Text


            'update nella tabella Table03RF

            myVar = "UPDATE Table03RF SET CampoA1=@campoa1, Note1=@note1 WHERE CODICE=" & "'" & IDspec & "'"
            Dim comm11 As New MySqlCommand(myVar, objConnection)
            comm11.Parameters.AddWithValue("@campoa1", ISP)
            comm11.Parameters.AddWithValue("@note1", ISP2)
            Dim myregtab5 As MySqlDataAdapter = comm11.ExecuteScalar
        Else
            Dim ISP As String = ""
            Dim ISP2 As String = ""


            'update nella tabella Table03RF

            myVar = "UPDATE Table03RF SET CampoA1=@campoa1, Note1=@note1 WHERE CODICE=" & "'" & IDspec & "'"
            Dim comm11 As New MySqlCommand(myVar, objConnection)
            comm11.Parameters.AddWithValue("@campoa1", ISP)
            comm11.Parameters.AddWithValue("@note1", ISP2)
            Dim myregtab5 As MySqlDataAdapter = comm11.ExecuteScalar


        End If
        ''*************************************************



        If objConnection.State = ConnectionState.Closed Then
            ' On a normal run the connection is still open here; the check only reopens it if
            ' something closed it.
            objConnection.Open()
        End If
        Dim ContDesc As String = Principale.TextBox6.Text
        ' Ora joins the date with hour, minute and second without zero padding, e.g. 9:05:03 is
        ' written as "9:5:3".
        myVar = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (" & "'" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@testo,@utente);"
        Dim comm20 As New MySqlCommand(myVar, objConnection)
        ' The log names the receipt by the number and year in ComboBox7 and ComboBox1, and the
        ' user by Principale.TextBox6.
        comm20.Parameters.AddWithValue("@testo", "Modificata la Ricevuta Fiscale N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        comm20.Parameters.AddWithValue("@utente", ContDesc)
        Dim myinsert20 As MySqlDataAdapter = comm20.ExecuteScalar

        ''''''****'''****'''******'''
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        '**********************************************************
        '*********PULIZIA
        '********************

        ''''''****'''****'''******'''
        Finally
        ' Also on an error: closing the connection closes an open reader and rolls back the
        ' lines' transaction if it was not committed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.") 'We tell the user what went wrong
            ' AppendAllText creates Error.log in the startup folder if it is missing and adds one
            ' line per logged error.
            Dim FILE_NAME As String = Application.StartupPath & "\Error.log"
            Dim TextLine As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(FILE_NAME, TextLine)
        End If

    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Setting Handled to True drops the key before it reaches the box; only single keystrokes
        ' are checked, and the box's text is later saved as ST.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            'permettiamo solo cifre da 0 a 9, virgola (44) e backspace (8).
            'Aggiungere qui i numeri ascii per i caratteri che si vogliono permettere
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" default on click so typing starts from an empty box; any other text,
        ' "0" included, is left as is, and focus by Tab does not raise MouseClick.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same keystroke filter as TextBox15; this box's text is saved as SIN.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            'permettiamo solo cifre da 0 a 9, virgola (44) e backspace (8).
            'Aggiungere qui i numeri ascii per i caratteri che si vogliono permettere
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15, for the exact text "0,00" only.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same keystroke filter as TextBox15; this box's text is saved as SIM.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            'permettiamo solo cifre da 0 a 9, virgola (44) e backspace (8).
            'Aggiungere qui i numeri ascii per i caratteri che si vogliono permettere
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15, for the exact text "0,00" only.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Every key is swallowed, so the year changes only by picking from the list, which raises
    ''' SelectedIndexChanged below.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        'codice per fare in modo che il controllo tastiera numerica non sia digitabile
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Picking a real year refills the months and clears the receipt number, so a number chosen for
    ''' a previous year is not paired with the new one.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        'Carichiamo i mesi in cui sono state emesse ricevute fiscali nell'anno scelto
        If ComboBox1.Text <> "Selezionare" Then
            ' Enabled is set before riempimesi, which disables ComboBox9 again when the year has
            ' no receipts.
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have receipts in ComboBox1's year, counting
    ''' them first and then reading that many rows.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo ErrorHandler
        Dim mycomm As New MySqlCommand
        Dim mysqlreader As MySqlDataReader
        Dim Contatore As Integer
        'open the connction  
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        mycomm.Connection = objConnection
        Dim myVar As String
        ' The count decides between listing months and the "Nessuna Ricevuta Fiscale" state, e.g.
        ' receipts only in March and May give 2.
        myVar = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=@anno) as T1"
        Dim myCommand As New MySqlCommand(myVar, objConnection)
        myCommand.Parameters.AddWithValue("@anno", ComboBox1.Text)
        mysqlreader = myCommand.ExecuteReader
        mysqlreader.Read()
        Contatore = mysqlreader.Item(0)
        mysqlreader.Close()
        ' The list is cleared before either branch, so months of a previously chosen year never
        ' remain.
        ComboBox9.Items.Clear()
        If Contatore <> 0 Then

            ' There is no ORDER BY, so months appear in the order the server returns them.
            myVar = "SELECT Mese FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=@anno) as T1"
            Dim Commando As New MySqlCommand(myVar, objConnection)
            Commando.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim Reader3 As MySqlDataReader
            Reader3 = Commando.ExecuteReader

            ' At most Contatore rows are read; reading stops early if the second query returns
            ' fewer rows than the first one counted.
            For i As Integer = 0 To Contatore - 1
                If Not Reader3.Read() Then Exit For
                ComboBox9.Items.Add(Reader3.Item(0))
            Next
            Reader3.Close()
            ' The "Selezionare" text is what ComboBox1's handler also treats as "nothing chosen".
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True

        Else
            ComboBox9.Text = "Nessuna Ricevuta Fiscale"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ErrorHandler:
        ' Control also reaches this label after a normal run, because nothing exits before it.
        ' Err.Number is then zero and nothing is shown. An error jumps here past the Close above,
        ' so the connection is closed here.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.") 'We tell the user what went wrong
            Dim FILE_NAME As String = Application.StartupPath & "\Error.log"
            Dim TextLine As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(FILE_NAME, TextLine)
        End If
    End Sub

End Class
