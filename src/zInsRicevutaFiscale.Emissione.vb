' Issues a fiscal receipt from the form. emettifattura writes the receipt and its child rows in
' one transaction on the shared objConnection, and reports the outcome through emissioneRiuscita
' so that Button2_Click only prints and resets the form after a committed save. Button2_Click sets
' Immediata to 1 and checks the minimum data before calling it. The key and click handlers on
' TextBox15, TextBox16 and TextBox17 restrict those amount fields and clear their "0,00"
' placeholder. Button4_Click turns a VAT-inclusive price in TextBox12 into a net price using the
' rate chosen in ComboBox3.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO


Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only at the very end of a successful emettifattura, after Commit. Every path
    ''' through errprog leaves it False, and Button2_Click reads it straight after the call.
    ''' </summary>
    Private emissioneRiuscita As Boolean

    ''' <summary>
    ''' Saves the receipt in a fixed order: the header row first, then the row's ID, then the VAT
    ''' rates, issuer header, customer, line items, Table01 row, optional stamp duty and log entry.
    ''' Every child row is keyed on the ID read back after the first insert. On an error, control
    ''' jumps to errprog, which closes the connection and so rolls back the rows already written.
    ''' </summary>
    Private Sub emettifattura()
        On Error GoTo errprog
        ' Reset on every call, so a success from an earlier receipt cannot make a failed one look
        ' saved.
        emissioneRiuscita = False

        Dim imposta, x As Integer
        Dim x1, RagSocF, IntesC, qta, un, cfisc, FormaPag, tabella, note1, Note2, tipodoc As String
        Dim Cap, Citta, Provincia, Nazioine, Email, Tel, Fax, piva, C, descri, rg, tab, PrMovCP, mypass As String
        Dim x2 As String = ""
        Dim x3 As String = ""
        Dim x4 As String = ""
        Dim x5 As String = ""
        Dim x6 As String = ""
        Dim x7 As String = ""
        Dim x8 As String = ""
        Dim x9 As String = ""
        Dim native As String = ""
        Dim xnum As Integer
        Dim xultimo, invtab As Integer
        Dim datnum As MySqlCommand = New MySqlCommand

        ' The connection must be open before BeginTransaction, because every command below runs on
        ' this same connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim tx As MySqlTransaction = objConnection.BeginTransaction()
        datnum.Connection = objConnection


        ' TextBox1 and TextBox2 are converted implicitly. A non-numeric number or an unreadable
        ' date raises an error here, which jumps to errprog before any row is inserted.
        xnum = TextBox1.Text
        ' The date is parsed with the current culture and then stored as three separate integer
        ' columns: day, month and year.
        Dim ogginum As Date = TextBox2.Text
        Dim xg As Integer = ogginum.Day
        Dim xm As Integer = ogginum.Month
        Dim xa As Integer = ogginum.Year

        '*************************EMISSIONE FATTURA NEL DATABASE***********************************
        Dim cmd As MySqlCommand
        Dim mydata As MySqlDataReader
        Dim comcmd, comcmd2, comcmd3, comcmd4 As MySqlCommand
        Dim mydata2, mydata4 As MySqlDataReader
        Dim mydata3 As MySqlDataAdapter
        Dim ccount As Object
        Dim x1b As Integer

        'Aprire la connessione e inserire il record nella tabella Fatture
        '********************Insert Record***************************
        cmd = New MySqlCommand("INSERT INTO RicevuteFiscali (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA) VALUES (@Numero,@Giorno,@Mese,@Anno,@Pagamento,@ST,@SIN,@SIM,@ARTIVA)", objConnection)
        cmd.Parameters.AddWithValue("@Numero", xnum)
        cmd.Parameters.AddWithValue("@Giorno", xg)
        cmd.Parameters.AddWithValue("@Mese", xm)
        cmd.Parameters.AddWithValue("@Anno", xa)
        cmd.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        cmd.Parameters.AddWithValue("@ST", TextBox15.Text)
        cmd.Parameters.AddWithValue("@SIN", TextBox16.Text)
        cmd.Parameters.AddWithValue("@SIM", TextBox17.Text)
        cmd.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        mydata3 = cmd.ExecuteScalar


        '*************************Dati C.So*************************
        comcmd = New MySqlCommand("SELECT ID FROM RicevuteFiscali WHERE Numero=@Numero AND Anno=@Anno", objConnection)
        comcmd.Parameters.AddWithValue("@Numero", xnum)
        comcmd.Parameters.AddWithValue("@Anno", xa)

        mydata2 = comcmd.ExecuteReader

        mydata2.Read()
        Dim x6b As Integer = mydata2.Item(0)
        mydata2.Close()


        'Trovare il ******************ID della fattura appena emessa


        '****************************Controllo INTESTAZIONE**************************

        comcmd2 = New MySqlCommand("SELECT count(*) FROM DatiFatture", objConnection)
        mydata2 = comcmd2.ExecuteReader
        mydata2.Read()
        ccount = mydata2.Item(0)
        mydata2.Close()

        ' The issuer header is copied only when DatiFatture holds exactly one row. With zero or
        ' several rows, x2 to x9 and native stay empty strings, tipodoc is never assigned, and the
        ' header row is written with those values.
        If ccount = 1 Then
            '***********Controllo Dati Tabella Intestazione************************
            comcmd2 = New MySqlCommand("SELECT * FROM DatiFatture", objConnection)
            Dim mydata5 As MySqlDataReader
            mydata5 = comcmd2.ExecuteReader
            mydata5.Read()

            ' Columns are read by position, from 1 to 10, so the column order of DatiFatture
            ' decides which field lands where. Item(0) is skipped.
            x2 = mydata5.Item(1).ToString
            x3 = mydata5.Item(2).ToString
            x4 = mydata5.Item(3).ToString
            x5 = mydata5.Item(4).ToString
            x6 = mydata5.Item(5).ToString
            x7 = mydata5.Item(6).ToString
            x8 = mydata5.Item(7).ToString
            x9 = mydata5.Item(8).ToString
            native = mydata5.Item(9).ToString
            tipodoc = mydata5.Item(10).ToString


            mydata5.Close()
        End If

        '***************Aggiornamento Tabella IVA*********
        invtab = x6b
        cmd = New MySqlCommand("INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,@IVA1,@IVA2,@IVA3,@IVA4)", objConnection)
        cmd.Parameters.AddWithValue("@IDFattura", invtab)
        ' Stores the four VAT rates currently shown on Principale against this receipt's ID.
        cmd.Parameters.AddWithValue("@IVA1", Principale.IVA1.Text)
        cmd.Parameters.AddWithValue("@IVA2", Principale.IVA2.Text)
        cmd.Parameters.AddWithValue("@IVA3", Principale.IVA3.Text)
        cmd.Parameters.AddWithValue("@IVA4", Principale.IVA4.Text)
        mydata3 = cmd.ExecuteScalar
        cmd = New MySqlCommand("INSERT INTO IntestazioneRicevutaFiscale(Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (@Fattura,@Nome,@Via,@N,@CAP,@Citta,@Stato,@Piva,@CF,@Reg,@Logo)", objConnection)
        cmd.Parameters.AddWithValue("@Fattura", invtab)
        cmd.Parameters.AddWithValue("@Nome", x2)
        cmd.Parameters.AddWithValue("@Via", x3)
        cmd.Parameters.AddWithValue("@N", x4)
        cmd.Parameters.AddWithValue("@CAP", x5)
        cmd.Parameters.AddWithValue("@Citta", x6)
        cmd.Parameters.AddWithValue("@Stato", x7)
        cmd.Parameters.AddWithValue("@Piva", x8)
        cmd.Parameters.AddWithValue("@CF", x9)
        cmd.Parameters.AddWithValue("@Reg", native)
        ' tipodoc, column 10 of DatiFatture, goes into the Logo column.
        cmd.Parameters.AddWithValue("@Logo", tipodoc)
        mydata3 = cmd.ExecuteScalar

        Dim codelem As String = ""
        '*********************************Codice Immediata********************
        If Immediata = 0 Then
            codelem = CLIENTE(ComboBox1.SelectedIndex)
        Else
            codelem = 0
        End If

        '*********************************************************************

        comcmd3 = New MySqlCommand("SELECT count(*) FROM Anagrafica WHERE ID=@ID", objConnection)
        comcmd3.Parameters.AddWithValue("@ID", codelem)
        Dim mydata6 As MySqlDataReader
        mydata6 = comcmd3.ExecuteReader
        mydata6.Read()
        Dim xcount As Integer = mydata6.Item(0)
        mydata6.Close()
        ' Customer data is copied from Anagrafica only when exactly one row has that ID. Otherwise
        ' the Else branch saves the form fields.
        If xcount = 1 Then
            Dim xlog As String = ""
            comcmd3 = New MySqlCommand("SELECT * FROM Anagrafica WHERE ID=@ID", objConnection)
            comcmd3.Parameters.AddWithValue("@ID", codelem)
            Dim mydata7 As MySqlDataReader
            mydata7 = comcmd3.ExecuteReader
            mydata7.Read()
            ' This reuses x1 to x9 and native, which are safe to overwrite because the issuer
            ' header is already inserted. Columns are read by position: 17 goes to Piva, 4 to CF,
            ' 11 to Stato and 31 to Provincia.
            xlog = mydata7.Item(1).ToString
            x1 = mydata7.Item(2).ToString
            x2 = mydata7.Item(3).ToString
            x3 = mydata7.Item(8).ToString
            x4 = mydata7.Item(9).ToString
            x5 = mydata7.Item(10).ToString
            x6 = mydata7.Item(7).ToString
            x7 = mydata7.Item(17).ToString
            x8 = mydata7.Item(4).ToString
            x9 = mydata7.Item(31).ToString
            native = mydata7.Item(11).ToString

            mydata7.Close()


            '********************************************************************************
            '***************************Rettifica Cliente************************************
            Dim rettifica As Object = ""
            ' The Intestazione column receives "R" when RadioButton1 is checked, otherwise "CN".
            If RadioButton1.Checked = True Then
                rettifica = "R"
            Else
                rettifica = "CN"
                ' A company name typed on an Immediata receipt switches the type to "R" even when
                ' RadioButton1 is unchecked.
                If Immediata = 1 And TextBox20.Text <> "" Then rettifica = "R"
            End If
            '********************************************************************************
            Dim comcmd4b As MySqlCommand
            comcmd4b = New MySqlCommand("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)", objConnection)
            comcmd4b.Parameters.AddWithValue("@Fattura", invtab)
            comcmd4b.Parameters.AddWithValue("@RagSociale", xlog)
            comcmd4b.Parameters.AddWithValue("@Cognome", x1)
            comcmd4b.Parameters.AddWithValue("@Nome", x2)
            comcmd4b.Parameters.AddWithValue("@Via", x3)
            comcmd4b.Parameters.AddWithValue("@N", x4)
            comcmd4b.Parameters.AddWithValue("@CAP", x5)
            comcmd4b.Parameters.AddWithValue("@Citta", x6)
            comcmd4b.Parameters.AddWithValue("@Piva", x7)
            comcmd4b.Parameters.AddWithValue("@CF", x8)
            comcmd4b.Parameters.AddWithValue("@Stato", native)
            comcmd4b.Parameters.AddWithValue("@Provincia", x9)
            comcmd4b.Parameters.AddWithValue("@Intestazione", rettifica)
            Dim DMyData7 As MySqlDataAdapter = comcmd4b.ExecuteScalar
        Else
            ' The warning appears only for a stored customer no longer found. In both cases the
            ' customer is saved from the form fields below.
            If Immediata = 0 Then MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "La Ricevuta Fiscale sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            '********************************************************************************
            '***************************Rettifica Cliente************************************
            Dim rettifica As Object = ""
            ' This is the same choice as in the stored-customer branch, but here the Immediata
            ' override also requires RadioButton1 to be hidden.
            If RadioButton1.Checked = True Then
                rettifica = "R"
            Else
                rettifica = "CN"
                ' A company name typed on an Immediata receipt, with no heading choice shown,
                ' switches the type to "R" here too.
                If Immediata = 1 And TextBox20.Text <> "" And Not RadioButton1.Visible Then rettifica = "R"
            End If
            '********************************************************************************
            comcmd4 = New MySqlCommand("INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione)", objConnection)
            comcmd4.Parameters.AddWithValue("@Fattura", invtab)
            ' Each customer column is taken directly from the matching form field, so whatever is
            ' displayed is what gets stored.
            comcmd4.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
            comcmd4.Parameters.AddWithValue("@Cognome", TextBox19.Text)
            comcmd4.Parameters.AddWithValue("@Nome", TextBox21.Text)
            comcmd4.Parameters.AddWithValue("@Via", TextBox4.Text)
            comcmd4.Parameters.AddWithValue("@N", TextBox5.Text)
            comcmd4.Parameters.AddWithValue("@CAP", TextBox7.Text)
            comcmd4.Parameters.AddWithValue("@Citta", TextBox3.Text)
            comcmd4.Parameters.AddWithValue("@Piva", TextBox8.Text)
            comcmd4.Parameters.AddWithValue("@CF", TextBox9.Text)
            comcmd4.Parameters.AddWithValue("@Stato", TextBox18.Text)
            comcmd4.Parameters.AddWithValue("@Provincia", TextBox22.Text)
            comcmd4.Parameters.AddWithValue("@Intestazione", rettifica)
            Dim DMyData7 As MySqlDataAdapter
            DMyData7 = comcmd4.ExecuteScalar
        End If


        '******************Righe Fattura da inserire*************************
        Dim comcmd5 As MySqlCommand
        Dim comcmd7, comcmd10 As MySqlCommand


        Dim g As Integer
        Dim z As String
        Dim prcc As Double
        Dim prcv As String
        Dim con, prs, prc, sc As String
        Dim F1, F1b, F2, F3, f4, F5, F5b, F6, F7, f8, f9, code As String

        ' Each grid row becomes one ContenutoRicevutaFiscale row. If any insert fails, Commit is
        ' never reached.
        For g = 0 To DataGridView1.RowCount - 1
            descri = DataGridView1.Rows(g).Cells(3).Value
            code = DataGridView1.Rows(g).Cells(0).Value
            ' Decimal commas are turned into dots and the values are stored as text. An empty cell
            ' makes Value Nothing, so ToString raises an error and control goes to errprog.
            qta = DataGridView1.Rows(g).Cells(1).Value.ToString.Replace(",", ".")
            un = DataGridView1.Rows(g).Cells(2).Value
            con = DataGridView1.Rows(g).Cells(4).Value.ToString.Replace(",", ".")
            prs = DataGridView1.Rows(g).Cells(9).Value.ToString.Replace(",", ".")
            prc = DataGridView1.Rows(g).Cells(6).Value
            sc = DataGridView1.Rows(g).Cells(7).Value.ToString.Replace(",", ".")

            ' The rate is stored as a fraction. For example, a cell value of 22 gives 0.22. On a
            ' comma-decimal culture that becomes the string "0,22", and the Replace turns it into
            ' "0.22".
            prcc = DataGridView1.Rows(g).Cells(6).Value / 100
            prcv = prcc
            prcv = prcv.Replace(",", ".")

            comcmd5 = New MySqlCommand("INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (@Fattura,@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)", objConnection)
            ' Cell 0 is written to the Un column and cell 2 to CODICE. Cell 3 is the description,
            ' cell 4 the unit price and cell 9 goes to Prez3.
            comcmd5.Parameters.AddWithValue("@Fattura", invtab)
            comcmd5.Parameters.AddWithValue("@Descrizione", descri)
            comcmd5.Parameters.AddWithValue("@Un", code)
            comcmd5.Parameters.AddWithValue("@Quantita", qta)
            comcmd5.Parameters.AddWithValue("@PrezzoUni", con)
            comcmd5.Parameters.AddWithValue("@AliquotaIVA", prcv)
            comcmd5.Parameters.AddWithValue("@Sconto", sc)
            comcmd5.Parameters.AddWithValue("@CODICE", un)
            comcmd5.Parameters.AddWithValue("@Prez3", prs)
            Dim DMyData8 As MySqlDataAdapter = comcmd5.ExecuteScalar

        Next g

        '********************************************************************************

        ' The receipt saved above, not the newest one on the server, which may be another client's.
        Dim invtab4 As Integer = invtab
        ' TextBox23 is stored in Table01 together with the receipt ID written as text.
        native = TextBox23.Text
        cmd = New MySqlCommand("INSERT INTO Table01 (CampoA7,CampoA8) VALUES (@CampoA7,@CampoA8)", objConnection)
        cmd.Parameters.AddWithValue("@CampoA7", invtab4.ToString)
        cmd.Parameters.AddWithValue("@CampoA8", native)
        Dim ddmydata As MySqlDataAdapter
        ddmydata = cmd.ExecuteScalar
        '************************Emissione Bollo Virtuale di Fattura Fiscale*************************
        If ComboBox6.Visible = True Then
            Dim descr, e2 As String
            Dim bcmd5, bcmd6, bcmd7 As MySqlCommand
            Dim bmydata3 As MySqlDataAdapter
            Dim bdata3 As MySqlDataReader
            Dim bcode As Object
            Dim invtabb As String
            descr = ""
            e2 = ""
            descr = ComboBox6.Text
            ' Typographic apostrophes are replaced with straight ones, and the change is written
            ' back to TextBox13 as well as saved.
            TextBox13.Text = TextBox13.Text.Replace("’", "'")
            e2 = TextBox13.Text

            bcmd5 = New MySqlCommand("INSERT INTO Table03RF (Codice,CampoA1,Note1) VALUES (@Codice,@CampoA1,@Note1)", objConnection)
            bcmd5.Parameters.AddWithValue("@Codice", invtab4.ToString)
            bcmd5.Parameters.AddWithValue("@CampoA1", descr)
            bcmd5.Parameters.AddWithValue("@Note1", e2)
            bmydata3 = bcmd5.ExecuteScalar

            ' The new Table03RF row is found by Codice, which is the receipt ID as text. Its ID
            ' then replaces ARTIVA on the receipt row, linking the two.
            bcmd6 = New MySqlCommand("SELECT ID FROM Table03RF WHERE Codice=@Codice", objConnection)
            bcmd6.Parameters.AddWithValue("@Codice", invtab4.ToString)
            bdata3 = bcmd6.ExecuteReader
            bdata3.Read()
            bcode = bdata3.Item(0)
            bdata3.Close()

            bcmd5 = New MySqlCommand("UPDATE RicevuteFiscali SET ARTIVA=@ARTIVA WHERE ID=@ID", objConnection)
            bcmd5.Parameters.AddWithValue("@ARTIVA", bcode.ToString)
            bcmd5.Parameters.AddWithValue("@ID", invtab4)
            bmydata3 = bcmd5.ExecuteScalar
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim command As MySqlCommand
        Dim opdata As MySqlDataAdapter
        Dim Descrizione, user As String
        user = Principale.TextBox6.Text
        ' This log row is part of the same transaction, so a failure while writing it discards the
        ' whole receipt.
        command = New MySqlCommand("INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);", objConnection)
        command.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' The time is built without zero padding. For example, 9 hours, 5 minutes and 7 seconds is
        ' written as "9:5:7" after the date.
        command.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        command.Parameters.AddWithValue("@Testo", "Emessa la Ricevuta Fiscale N°" & TextBox1.Text & " del " & TextBox2.Text)
        command.Parameters.AddWithValue("@Utente", user)
        opdata = command.ExecuteScalar
        ' Commit is reached only when every insert and the update above have succeeded.
        tx.Commit()


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Immediata is reset to 0 only on success. After an error it keeps the value it had.
        Immediata = 0
        emissioneRiuscita = True
' A successful run also falls through to this label. Err.Number is then 0, so nothing below runs.
errprog:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + (Err.Number).ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            ' One line per error is appended to Error.log in the application's startup folder. The
            ' file is created if it does not exist.
            Dim filepath As String = Application.StartupPath & "\Error.log"
            Dim netline As String
            ' Day, month, hour and minute are written without zero padding, followed by the error
            ' number, Erl, the form name and the error description.
            netline = Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + Date.Now.Hour.ToString + ":" + Date.Now.Minute.ToString + " - Error Number: " + Err.Number.ToString + " Line:" + Err.Erl.ToString + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf
            System.IO.File.AppendAllText(filepath, netline)
        Else
        End If

    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only single digits, backspace (8) and comma (44) get through. Any other key is swallowed
        ' by setting Handled.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so typing starts from an empty field. Any other
        ' value is left untouched.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub
    Private Sub TextBox16_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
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
        ' Same filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If

    End Sub


    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub zInsRicevutaFiscale_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        controlloDS()
    End Sub


    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click
        ' Immediata is set before validation, so it is still 1 even when the data check fails.
        Immediata = 1
        ' And binds tighter than Or. A receipt therefore needs at least one line, a payment
        ' method, and either a company name or both surname and first name.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then
            ' emettifattura handles its own errors; after a failure the form is kept as it is.
            emettifattura()
            ' Printing, clearing the form, refilling the customer list and fetching the next
            ' number happen only after a committed save, in this order.
            If Not emissioneRiuscita Then Exit Sub
            MsgBox("Rivevuta Fiscale emessa")
            richiedistampa()
            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per emettere la Rivevuta Fiscale!!!", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub Button4_Click(sender As Object, e As System.EventArgs) Handles Button4.Click
        Dim imponibile, imposta, pp, prcc1 As Double
        Dim aliqcfr As Integer
        Dim Ccfr As String
        ' TextBox12 is treated as a VAT-inclusive amount and converted implicitly to Double.
        prcc1 = TextBox12.Text
        Ccfr = ComboBox3.Text

        ' The selected text is matched against the four rates shown on Principale. If none match,
        ' aliqcfr stays 0 and the price is left unchanged by the division.
        Select Case Ccfr
            Case Principale.IVA1.Text
                aliqcfr = Principale.IVA1.Text
            Case Principale.IVA2.Text
                aliqcfr = Principale.IVA2.Text
            Case Principale.IVA3.Text
                aliqcfr = Principale.IVA3.Text
            Case Principale.IVA4.Text
                aliqcfr = Principale.IVA4.Text
        End Select
        ' Removes VAT from the gross price. For example, 122 at rate 22 gives 122 / 1.22 = 100.
        pp = prcc1 / (1 + (aliqcfr / 100))
        imponibile = pp
        Math.Round(imponibile, 2, MidpointRounding.AwayFromZero)
        ' The net price is written back rounded to three decimals, with halves rounded away from
        ' zero.
        TextBox12.Text = Math.Round(imponibile, 3, MidpointRounding.AwayFromZero)
        ' The button is disabled after one use, so VAT cannot be removed from the same price
        ' twice.
        Button4.Enabled = False

    End Sub

End Class
