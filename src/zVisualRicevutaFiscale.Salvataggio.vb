' Saves changes to an existing fiscal receipt and fills the year, month and number pickers used to
' choose one. emettifattura finds the receipt's ID from the number and year, then rewrites several
' tables keyed by that ID in order: the receipt row, the issuer header, the customer snapshot and
' the content lines. It finishes by logging the save in Operazioni. Choosing a year runs
' riempimesi, which fills the months. riempinumeri fills the receipt numbers for the chosen year
' and month. All methods share objConnection, open it for their own work and close it at the end,
' so none of them leaves it open for a caller.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop

Partial Public Class zVisualRicevutaFiscale
    Inherits Form

    Private Sub emettifattura()

        On Error GoTo ErrHandler

        Dim idinter As Integer
        Dim q1 As New MySqlCommand    'Creazione del Command
        ' Open is called without checking the state, so the connection must be closed on entry; if
        ' it is already open, the handler below reports the error.
        objConnection.Open()
        q1.Connection = objConnection
        Dim intdt As Integer, intdm As Integer, intda As Integer

        Dim data As Date = Date.Now
        intdt = data.Date.Day
        intdm = data.Date.Month
        intda = data.Date.Year

        'Leggo l'ID della Ricevuta Fiscale
        Dim queryi As String = "SELECT ID FROM RicevuteFiscali WHERE Numero=@numero AND Anno=@anno"
        Dim comandoi As New MySqlCommand(queryi, objConnection)   'Metto il Query e la Connessione nel Command
        comandoi.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comandoi.Parameters.AddWithValue("@anno", ComboBox1.Text)
        ' If no receipt has this number and year, Read returns False and reading column 0 raises,
        ' so control jumps to ErrHandler before any table is changed.
        Dim letturai As MySqlDataReader = comandoi.ExecuteReader
        letturai.Read()    'primo record
        idinter = letturai(0)
        letturai.Close() 'Chiudo il Reader

        '----------------------------------------Aggiorno la RicevutaFiscali---------------------------------------------
        Dim queryRic As String = "UPDATE RicevuteFiscali SET Numero=@numero,Giorno=@giorno,Mese=@mese,Anno=@anno,Pagamento=@pagamento,ST=@st,SIN=@sin,SIM=@sim WHERE ID=" & idinter & ""
        ' The row is keyed by the ID found above, and Numero and Anno are written back with the
        ' same values used for the lookup. In practice only the day, month, payment and the three
        ' total boxes change.
        Dim cmdRic As New MySqlCommand(queryRic, objConnection)
        cmdRic.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmdRic.Parameters.AddWithValue("@giorno", CStr(GIORNO))
        cmdRic.Parameters.AddWithValue("@mese", ComboBox9.Text)
        cmdRic.Parameters.AddWithValue("@anno", ComboBox1.Text)
        cmdRic.Parameters.AddWithValue("@pagamento", ComboBox4.Text)
        cmdRic.Parameters.AddWithValue("@st", TextBox15.Text)
        cmdRic.Parameters.AddWithValue("@sin", TextBox16.Text)
        cmdRic.Parameters.AddWithValue("@sim", TextBox17.Text)
        Dim dr33 As MySqlDataAdapter = cmdRic.ExecuteScalar

        '----------------------------------------Aggiorno la Intestazione della Fattura----------------------------------
        Dim query As String = "SELECT * FROM DatiFatture"
        ' There is no WHERE, so only the first row DatiFatture returns is used as the issuer data;
        ' any further rows are ignored.
        Dim cmd3 As New MySqlCommand(query, objConnection)
        Dim lettura As MySqlDataReader = cmd3.ExecuteReader
        Dim nome As String
        Dim via As String
        Dim civico As String
        Dim cap As String
        Dim citta As String
        Dim stato As String
        Dim piva As String
        Dim cf As String
        Dim foto As String
        Dim regimefisc As String

        ' Column 0 is skipped and columns 1 to 10 are read by position, so reordering the
        ' DatiFatture columns would shift every value written to the header.
        lettura.Read()    'primo record
        nome = lettura(1).ToString
        via = lettura(2).ToString
        civico = lettura(3).ToString
        cap = lettura(4).ToString
        citta = lettura(5).ToString
        stato = lettura(6).ToString
        piva = lettura(7).ToString
        cf = lettura(8).ToString
        regimefisc = lettura(9).ToString
        foto = lettura(10).ToString

        lettura.Close() 'Chiudo il Reader

        ' Copies the issuer data into this receipt's own header row, so the receipt keeps the
        ' issuer data as it stood at this save.
        Dim query2 As String = "UPDATE IntestazioneRicevutaFiscale SET Nome=@nome,Via=@via,N=@civico,CAP=@cap,Citta=@citta,Stato=@stato,Piva=@piva,CF=@cf,Reg=@reg,Logo=@logo WHERE Fattura=" & idinter & ""
        Dim cmd4 As New MySqlCommand(query2, objConnection)
        cmd4.Parameters.AddWithValue("@nome", nome)
        cmd4.Parameters.AddWithValue("@via", via)
        cmd4.Parameters.AddWithValue("@civico", civico)
        cmd4.Parameters.AddWithValue("@cap", cap)
        cmd4.Parameters.AddWithValue("@citta", citta)
        cmd4.Parameters.AddWithValue("@stato", stato)
        cmd4.Parameters.AddWithValue("@piva", piva)
        cmd4.Parameters.AddWithValue("@cf", cf)
        cmd4.Parameters.AddWithValue("@reg", regimefisc)
        cmd4.Parameters.AddWithValue("@logo", foto)
        Dim dr3 As MySqlDataAdapter = cmd4.ExecuteScalar

        Dim query3 As String = "SELECT count(*) FROM Anagrafica WHERE ID=@id"
        Dim cmd1 As New MySqlCommand(query3, objConnection)
        ' CLIENTE is indexed by the position selected in ComboBox8 to get the Anagrafica ID; if
        ' nothing is selected the index is -1 and the lookup raises into ErrHandler.
        cmd1.Parameters.AddWithValue("@id", CStr(CLIENTE(ComboBox8.SelectedIndex)))
        Dim readerC As MySqlDataReader = cmd1.ExecuteReader 'reader della lista di clienti
        readerC.Read() 'primo record
        Dim clienti As Integer = readerC(0)
        readerC.Close() 'Chiudo il Reader

        ' Only an exact count of 1 uses the stored customer. A deleted customer gives 0, and any
        ' count other than 1 falls to the branch that saves what the form shows.
        If clienti = 1 Then

            '----------------------------------------Aggiorno la CLIENTE------------------------------------------------
            Dim query4 As String = "SELECT * FROM Anagrafica WHERE ID=@id"
            Dim cmd5 As New MySqlCommand(query4, objConnection)
            cmd5.Parameters.AddWithValue("@id", CStr(CLIENTE(ComboBox8.SelectedIndex)))
            Dim lettura1 As MySqlDataReader = cmd5.ExecuteReader
            Dim nome1 As String
            Dim via1 As String
            Dim civico1 As String
            Dim cap1 As String
            Dim citta1 As String
            Dim piva1 As String
            Dim cf1 As String
            Dim forn1 As String
            Dim stato1 As String

            ' Positional reads of the Anagrafica layout, as zInsRicevutaFiscale stores the customer:
            ' 1 RagioneSociale, 2 Cognome, 3 Nome, 4 CodiceFiscale, 7 ResCitta, 8 ResVia, 9 ResN,
            ' 10 ResCap, 11 ResStato, 17 Piva, 31 ResProvincia.
            lettura1.Read()    'primo record
            Dim ragsoc1 As String = lettura1(1).ToString
            Dim cognome1 As String = lettura1(2).ToString
            nome1 = lettura1(3).ToString
            via1 = lettura1(8).ToString
            civico1 = lettura1(9).ToString
            cap1 = lettura1(10).ToString
            citta1 = lettura1(7).ToString
            piva1 = lettura1(17).ToString
            cf1 = lettura1(4).ToString
            forn1 = lettura1(31).ToString
            stato1 = lettura1(11).ToString

            lettura1.Close() 'Chiudo il Reader

            Dim intestazioneR As String = ""
            ' The heading type saved with the customer is "R" when RadioButton1 is checked and
            ' "CN" in every other case.
            If RadioButton1.Checked = True Then
                intestazioneR = "R"
            Else
                intestazioneR = "CN"
            End If

            ' RagSociale and Cognome are written too, so the receipt keeps the customer picked in the
            ' list and its reload selects that customer.
            Dim query6 As String = "UPDATE ClienteRicevutaFiscale SET RagSociale=@ragsociale,Cognome=@cognome,Nome=@nome,Via=@via,N=@civico,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@prov,Intestazione=@intestazione  WHERE Fattura=" & idinter & ""
            Dim cmd6 As New MySqlCommand(query6, objConnection)
            cmd6.Parameters.AddWithValue("@ragsociale", ragsoc1)
            cmd6.Parameters.AddWithValue("@cognome", cognome1)
            cmd6.Parameters.AddWithValue("@nome", nome1)
            cmd6.Parameters.AddWithValue("@via", via1)
            cmd6.Parameters.AddWithValue("@civico", civico1)
            cmd6.Parameters.AddWithValue("@cap", cap1)
            cmd6.Parameters.AddWithValue("@citta", citta1)
            cmd6.Parameters.AddWithValue("@piva", piva1)
            cmd6.Parameters.AddWithValue("@cf", cf1)
            cmd6.Parameters.AddWithValue("@stato", stato1)
            cmd6.Parameters.AddWithValue("@prov", forn1)
            cmd6.Parameters.AddWithValue("@intestazione", intestazioneR)
            Dim dr4 As MySqlDataAdapter = cmd6.ExecuteScalar

        Else ' Dato del cliente mancante

            ' Chr(13) breaks the warning onto two lines; the save goes on after the user closes
            ' it.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & Chr(13) & "La ricevuta fiscale sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            Dim intestazioneR1 As String = ""
            If RadioButton1.Checked = True Then
                intestazioneR1 = "R"
            Else
                intestazioneR1 = "CN"
            End If

            ' This update leaves RagSociale and Cognome as they were and takes every other field
            ' from the controls on screen, because no Anagrafica row can be read.
            Dim query6 As String = "UPDATE ClienteRicevutaFiscale SET Nome=@nome,Via=@via,N=@civico,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@prov,Intestazione=@intestazione WHERE Fattura=" & idinter & ""
            Dim cmd6 As New MySqlCommand(query6, objConnection)
            cmd6.Parameters.AddWithValue("@nome", ComboBox1.Text)
            cmd6.Parameters.AddWithValue("@via", TextBox8.Text)
            cmd6.Parameters.AddWithValue("@civico", TextBox3.Text)
            cmd6.Parameters.AddWithValue("@cap", TextBox4.Text)
            cmd6.Parameters.AddWithValue("@citta", TextBox5.Text)
            cmd6.Parameters.AddWithValue("@piva", TextBox7.Text)
            cmd6.Parameters.AddWithValue("@cf", TextBox9.Text)
            cmd6.Parameters.AddWithValue("@stato", TextBox18.Text)
            cmd6.Parameters.AddWithValue("@prov", TextBox22.Text)
            cmd6.Parameters.AddWithValue("@intestazione", intestazioneR1)
            Dim dr4 As MySqlDataAdapter = cmd6.ExecuteScalar

        End If

        '----------------------------------------Aggiorno il Contenuto della Fattura-----------------------------------------

        Dim query7 As String = "DELETE FROM ContenutoRicevutaFiscale WHERE Fattura=" & idinter & ""
        ' Every existing content line is deleted first and the grid rows are inserted again, so
        ' rows removed in the grid disappear. No transaction wraps this, so an error inside the
        ' loop leaves only the rows inserted up to that point.
        Dim cmd7 As New MySqlCommand(query7, objConnection)
        Dim dr5 As MySqlDataAdapter = cmd7.ExecuteScalar

        ' Holds the VAT rate as a fraction, for example "22" becomes 0.22 and "0" or "Esente" 0.
        Dim somma As Double

        ' Runs once per grid row. With an empty grid, the receipt is left with no content lines.
        For z = 0 To DataGridView1.RowCount - 1 Step 1

            ' Grid cells map as riempirighefattura fills them: 3 goes to Descrizione, 0 to Un, 1 to
            ' Quantità, 2 to CODICE, 4 to PrezzoUni and Prez3 (the price the load reads back), 6
            ' to the rate and 7 to Sconto. Commas become dots, as in zInsRicevutaFiscale, so that
            ' MySQL reads "2,50" as 2.5 and not 2.
            Dim id1 As String = DataGridView1.Rows(z).Cells(3).Value
            Dim prezzo2 As String = DataGridView1.Rows(z).Cells(0).Value
            Dim qta As String = DataGridView1.Rows(z).Cells(1).Value
            Dim cod As String = DataGridView1.Rows(z).Cells(2).Value
            ' If the cell's Value is Nothing, ToString raises and the save stops in ErrHandler;
            ' the same holds for the discount cell below.
            Dim prezzo3 As String = DataGridView1.Rows(z).Cells(4).Value.ToString.Replace(",", ".")
            Dim aliquota1 As String = DataGridView1.Rows(z).Cells(6).Value
            Dim sconto1 As String = DataGridView1.Rows(z).Cells(7).Value.ToString.Replace(",", ".")

            ' Val stops at the first character it cannot read as part of a number. "10,5"
            ' therefore gives 10 and a stored rate of 0.10, and text such as "N.I." gives 0.
            somma = Val(aliquota1) / 100

            ' The same @prezzouni parameter is bound twice in VALUES, so PrezzoUni and Prez3
            ' always receive the same string.
            Dim query8 As String = "INSERT INTO ContenutoRicevutaFiscale (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & idinter & ",@descrizione,@un,@quantita,@prezzouni,@aliquota,@sconto,@codice,@prezzouni)"
            Dim cmd8 As New MySqlCommand(query8, objConnection)
            cmd8.Parameters.AddWithValue("@descrizione", id1)
            cmd8.Parameters.AddWithValue("@un", prezzo2)
            cmd8.Parameters.AddWithValue("@quantita", qta)
            cmd8.Parameters.AddWithValue("@prezzouni", prezzo3)
            cmd8.Parameters.AddWithValue("@aliquota", somma)
            cmd8.Parameters.AddWithValue("@sconto", sconto1)
            cmd8.Parameters.AddWithValue("@codice", cod)
            Dim dr7 As MySqlDataAdapter = cmd8.ExecuteScalar

        Next

        ' On the normal path the connection is still open here, so this only reopens it if
        ' something has closed it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim nomeutente As String = Principale.TextBox6.Text
        Dim sqlo As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@data,@ora,@testo,@utente);"
        Dim comandoo As New MySqlCommand(sqlo, objConnection)
        comandoo.Parameters.AddWithValue("@data", Principale.DataMySql(Now.Date, "D"))
        ' The time is built from Hour, Minute and Second without zero padding, so 9:05:03 is sent
        ' as "9:5:3" after the formatted date.
        comandoo.Parameters.AddWithValue("@ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        comandoo.Parameters.AddWithValue("@testo", "Visualizzata la Ricevuta Fiscale N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        comandoo.Parameters.AddWithValue("@utente", nomeutente)
        Dim reader3 As MySqlDataAdapter = comandoo.ExecuteScalar
        ' After this close, execution falls through into ErrHandler, where Err.Number is 0 and
        ' nothing else runs.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

ErrHandler:
        ' ErrHandler is reached on success as well as on error, and only a nonzero Err.Number
        ' means a failure.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim w As String = Application.StartupPath & "\Error.log"
            ' Appends one line to Error.log in the program folder, creating the file if it does
            ' not exist. The line holds an unpadded date, the hour and minute, the error number,
            ' the Erl value, the form name and the description.
            IO.File.AppendAllText(w, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If

    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (8) and the comma (44) reach the box. Dots, minus signs and
        ' letters are dropped, which keeps the value in the comma form used for these totals.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears only the exact placeholder "0,00", so a value already typed is kept.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Picking the "Selezionare" prompt does nothing. Any real year refills the months, and the
        ' number picker is emptied and disabled until a month is chosen again.
        If ComboBox1.Text = "Selezionare" Then Exit Sub
        ComboBox9.Enabled = True
        riempimesi()
        ComboBox7.Enabled = False
        ComboBox7.Text = ""
        cancellafattura()
    End Sub

    Private Sub riempimesi()

        On Error GoTo ErrHandler
        Dim q As New MySqlCommand      'Creazione del Command

        ' Opens only when the connection is closed, but it is closed again at the end even if the
        ' caller had opened it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        q.Connection = objConnection

        Dim num As Integer
        ' The distinct months are counted first, so the loop below knows exactly how many rows to
        ' read from the second query.
        Dim q1 As String = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=@anno) AS M" 'Metto il codice SQL per il counter nel Command
        Dim c As MySqlCommand = New MySqlCommand(q1, objConnection)    'Metto il Query e la Connessione nel Command
        c.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim countT As MySqlDataReader = c.ExecuteReader 'reader della lista
        countT.Read()    'primo record
        num = countT(0)    'numero dei record nella tabella
        countT.Close() 'Chiudo il Reader
        ComboBox9.Items.Clear()

        ' With no receipts in the year, the month picker shows a message and stays disabled, so no
        ' month can be chosen.
        If num <> 0 Then
            ' There is no ORDER BY, so the months appear in whatever order MySQL returns them.
            q1 = "SELECT Mese FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=@anno) AS M"
            Dim c2 As MySqlCommand = New MySqlCommand(q1, objConnection)    'Metto il Query e la Connessione nel Command
            c2.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim lettura2 As MySqlDataReader = c2.ExecuteReader 'reader della lista

            ' Reads exactly num rows. For example, a year with receipts in two months gives num =
            ' 2 and two items in ComboBox9.
            For a = 0 To num - 1    'Ciclo per il riempimento
                lettura2.Read()    'lettura nuovo record
                ComboBox9.Items.Add(lettura2(0))
            Next
            lettura2.Close()

            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna Ricevuta Fiscale"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'Chiudo il Database

ErrHandler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim w As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(w, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If

    End Sub

    ''' <summary>
    ''' Fills ComboBox7 with the receipt numbers for the chosen year and month, using the same
    ''' count-then-read steps as riempimesi.
    ''' </summary>
    Private Sub riempinumeri()

        On Error GoTo ErrHandler
        Dim q As New MySqlCommand      'Creazione del Command

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        q.Connection = objConnection

        Dim num As Integer
        ' Matches both Anno and Mese as text taken from the pickers, so Mese must be stored in the
        ' same form in which riempimesi listed it.
        Dim q1 As String = "SELECT count(*) FROM RicevuteFiscali WHERE Anno=@anno AND Mese=@mese" 'Metto il codice SQL per il counter nel Command
        Dim c As MySqlCommand = New MySqlCommand(q1, objConnection)    'Metto il Query e la Connessione nel Command
        c.Parameters.AddWithValue("@anno", ComboBox1.Text)
        c.Parameters.AddWithValue("@mese", ComboBox9.Text)
        Dim countT As MySqlDataReader = c.ExecuteReader 'reader della lista
        countT.Read()    'primo record
        num = countT(0)    'numero dei record nella tabella
        countT.Close() 'Chiudo il Reader
        ComboBox7.Items.Clear()

        If num <> 0 Then
            ' There is no ORDER BY here either, so the numbers are listed in the order the
            ' database returns them.
            q1 = "SELECT Numero FROM RicevuteFiscali WHERE Anno=@anno AND Mese=@mese"
            Dim c2 As MySqlCommand = New MySqlCommand(q1, objConnection)    'Metto il Query e la Connessione nel Command
            c2.Parameters.AddWithValue("@anno", ComboBox1.Text)
            c2.Parameters.AddWithValue("@mese", ComboBox9.Text)
            Dim lettura2 As MySqlDataReader = c2.ExecuteReader 'reader della lista

            ' For example, three receipts in the month give num = 3 and three numbers added to
            ' ComboBox7.
            For a = 0 To num - 1    'Ciclo per il riempimento
                lettura2.Read()    'lettura nuovo record
                ComboBox7.Items.Add(lettura2(0))
            Next
            lettura2.Close()

            ' The picker shows the prompt and is enabled only when at least one number was found.
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ' With no receipts for that month, the number picker stays disabled, so no receipt can
            ' be chosen for saving.
            ComboBox7.Text = "Nessuna Ricevuta Fiscale"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'Chiudo il Database

ErrHandler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim w As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(w, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If

    End Sub

End Class
