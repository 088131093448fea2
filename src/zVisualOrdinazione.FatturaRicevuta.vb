Imports MySql.Data.MySqlClient
Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    'Riferimento alla nostra connessione
    Private objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    'Procedura che riempe la finestra con i campi solo se il Numero e l'Anno ha il Cliente 
    Private Sub riempicampicliente()
        On Error GoTo ErrorHandler
        'Dichiaro due comandi che userò
        Dim objCommand1, objCommand2 As MySqlCommand
        Dim objReader1, objReader2 As MySqlDataReader
        'Variabile per riempire dati fissi con chiave primaria di una riga in FATTURE
        'Determinazione n. riga da leggere
        Dim idrow As Integer
        Dim strSQL As String

        'PRIMA di tutto Determino la chiave PRIORY della tabella ordinazione
        Dim objCommando As New MySqlCommand
        'apro la connessione
        If objConnection.State = ConnectionState.Closed Then  'Se la connessione è già aperta la uso (dalla finestra chiamante)
            objConnection.Open()
        End If
        objCommando.Connection = objConnection
        'Leggo il campo ID che è la chiave Primary dentro ordinazione
        strSQL = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        objCommand2 = New MySqlCommand(strSQL, objConnection)
        objCommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()
        'N.B. Il campo ID (Chiave primary potrebbe essere nella cella 0 o 1 della tabella) eventualmente cambiare il numero all'interno delle quadre 
        idrow = objReader2.Item(0)

        objReader2.Close()

        'Scrivo comando per LEGGERE la riga con ID in FATTURE
        strSQL = "SELECT * FROM ClienteOrdinazione WHERE Fattura=" & idrow & ""
        'Apro il comando a database
        objCommand1 = New MySqlCommand(strSQL, objConnection)
        'Leggo il comando e assegno riga di valori a objreader
        objReader1 = objCommand1.ExecuteReader
        objReader1.Read()
        'eseguo lo scarico (PORCA PUTTANA) I CAMPI DEL DB NON DEVONO AVERE LA STESSA VARIABILE 
        'PERCHE' ALTRIMENTI NON FUNZIONA NULLA (in inserimento a DB funzionano solo le info nella prima area 
        TextBox3.Text = objReader1.Item(4).ToString     'Piva
        TextBox4.Text = objReader1.Item(5).ToString     'CodF
        TextBox5.Text = objReader1.Item(6).ToString     'Provenienza
        TextBox7.Text = objReader1.Item(7).ToString     'Trasportatore
        TextBox18.Text = objReader1.Item(10).ToString   'Targa
        TextBox8.Text = objReader1.Item(8).ToString     'Ditta
        TextBox9.Text = objReader1.Item(9).ToString     'SCHEDA

        'CHIudo la connessione dbase e reader
        objReader1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrorHandler:
        'This is the error handling section
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString + " in Form " & Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        ' One line per error is appended next to the executable. It is stamped day/month/year and
        ' hour:minute without zero padding.
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number() & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        'Abilito pulsante inserimento Fatture ZINSFatture
        Button3.Enabled = True
        'Lancio funzione deposito che legge TABELLA DOC e aggiorna griglie per creazione FATTURE
        riempidaticlienti()
        'Abilito il pulsante per andare alla pagina FIVA solo se ci sono righe nella griglia DataGridView1 e ho scelto un conto corrente deposito
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub riempiGRIGLIAfatture()
        On Error GoTo ErrorHandler
        ' The grid is cleared first so a reload replaces the list instead of adding to it.
        DataGridView4.Rows.Clear()
        'apro la connessione
        If objConnection.State = ConnectionState.Closed Then  'Se la connessione è già aperta la uso
            objConnection.Open()
        End If

        Dim strComando As String    'Definisce il filtro di anno sulle fatture se combo filtro non vuota
        strComando = " WHERE ANNO=" & ComboBox10.SelectedItem & " "
        ' An empty selection or no selection means no year filter, so the count and the list cover
        ' every year.
        If ComboBox10.SelectedItem = "" Then        'Se ComboBox10 è vuoto allora non filtra per anno
            strComando = ""
        End If

        Dim objCommando As MySqlCommand                 'Dichiara due comandi oggetto
        Dim objReadero As MySqlDataReader                   'Dichiara due lettori oggetto
        Dim objCommando2 As MySqlCommand                 'Dichiara due comandi oggetto
        Dim objReadero2 As MySqlDataReader
        Dim strSQL As Object                            'Dichiaro stringa SQL
        Dim rows As Integer
        Dim Elementi As Integer

        'Se Vogliamo leggere tutto allora strComando è vuoto 
        strSQL = "SELECT Count(*) FROM Ordinazioni" & strComando
        objCommando = New MySqlCommand(strSQL, objConnection)
        objReadero = objCommando.ExecuteReader
        objReadero.Read()
        Elementi = objReadero.Item(0)
        objReadero.Close()

        'inserisco tante righe quante sono solo se Elementi è diverso da Zeri
        If Elementi <> 0 Then

            'Stoppo il sopraggiungere di comandi inserisco tante righe quante sono gli elementi nel database
            DataGridView4.Rows.Add(Elementi)

            If objConnectionbis.State = ConnectionState.Closed Then  'Se la connessione è già aperta la uso
                objConnectionbis.Open()
            End If
            strSQL = "SELECT * FROM Ordinazioni" & strComando & " ORDER BY Anno DESC,Numero DESC"    'SELEZIONO TUTTE LE RIGHE ANCHE QUELLE ELIMINATE
            Dim objCommand As New MySqlCommand(strSQL, objConnectionbis)
            ' This reader stays open for the whole loop, so it runs on objConnectionbis. MySQL
            ' Connector/NET allows one open reader per connection, and the per-row
            ' ClienteOrdinazione queries go through objConnection instead.
            Dim objReader As MySqlDataReader = objCommand.ExecuteReader()
            rows = 0
            ' Entro in un ciclo di lettura sui campi del database per inserire dentro la griglia
            For rows = 0 To (Elementi - 1)
                objReader.Read()
                'riempio ora una riga della griglia
                DataGridView4.Rows(rows).Cells(0).Value = objReader.Item(4).ToString      'Numero
                DataGridView4.Rows(rows).Cells(1).Value = objReader.Item(3).ToString      'Anno
                DataGridView4.Rows(rows).Cells(2).Value = objReader.Item(2).ToString     'Data
                DataGridView4.Rows(rows).Cells(3).Value = objReader.Item(1).ToString    'cliente
                'Ricevo ora l'ID cliente e lo decodifico 
                strSQL = "SELECT * FROM ClienteOrdinazione WHERE Fattura = " & objReader.Item(0) & ""
                objCommando2 = New MySqlCommand(strSQL, objConnection)
                objReadero2 = objCommando2.ExecuteReader
                objReadero2.Read()
                'Inserisco il cliente se è presente il referente e uguale al rif  - Si capisce che è un LAbOratorio
                If objReadero2.Item(12) = "R" Or (objReadero2.Item(2).ToString = "" And objReadero2.Item(3).ToString = "") Then
                    DataGridView4.Rows(rows).Cells(4).Value = objReadero2.Item(1).ToString 'Laboratorio
                Else 'Inserisco la ditta e basta definitivamente

                    DataGridView4.Rows(rows).Cells(4).Value = objReadero2.Item(2).ToString & " " & objReadero2.Item(3).ToString
                End If
                objReadero2.Close()
            Next
            'dentro lettore rimane creato un array di stringhe dove ho tutti i valori dentro
            objReader.Close()

            'chiudo la connessione
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If objConnectionbis.State = ConnectionState.Open Then
                objConnectionbis.Close()
            End If
        End If     'Fine del calcolo rows
        ' This also covers the case with no rows, where the block above that closes both
        ' connections is skipped.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrorHandler:
        'This is the error handling section
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        MsgBox("Unexpected error" & Err.Number.ToString + " in Form " & Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number() & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub

    Private Sub DataGridView4_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo ErrorHandler
        ' Se clicco una riga diversa dal Nome (Cell 0) allora carico il valore

        If e.Button = Windows.Forms.MouseButtons.Left And DataGridView4.Rows.Count > 0 Then

            ' Only a left click acts, and only when the grid has at least one row.
            ComboBox1.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(0).Value  'cella del no
            ComboBox9.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(1).Value  'cella dell'anno selezionato
            ' ComboBox7 is set last because its TextChanged handler calls caricadatifattura as
            ' soon as the text is non-empty. By then ComboBox1 and ComboBox9 already hold the
            ' clicked row's values.
            ComboBox7.Text = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells(3).Value  'cella del no
            caricadatifattura()  'faccio tutto II Lavoro di caricamento dati 
            ControllaMAIL()
        End If
        Exit Sub
ErrorHandler:
        'This is the error handling section
        MsgBox("Unexpected error" & Err.Number.ToString + " in Form " & Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number() & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub

    'quando cambio la mail all'interno del campo testo devo cambiare anche la combo e ricevere idcliente 
    Private Sub ControllaMAIL()
        If ComboBox11.Items.Contains(TextBox20.Text) Then
            ' Setting SelectedItem raises ComboBox11_SelectedIndexChanged, which copies the
            ' matching CLIENTE entry into TextBox1.
            ComboBox11.SelectedItem = TextBox20.Text
        End If

    End Sub

    Private Sub ComboBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        If ComboBox7.Text <> "" Then

            caricadatifattura()
        End If
    End Sub

    Private Sub Button19_Click(sender As System.Object, e As System.EventArgs) Handles Button19.Click
        'Tento la connessione a database se è chiusa e la utilizzerò per leggere le tabelle di controllo
        If objConnection.State = ConnectionState.Closed Then        'Se non ho già creato la connessione la creo ORA
            objConnection.Open()
        End If
        Try
            Dim objCommand As MySqlCommand
            Dim objReader As MySqlDataReader
            Dim strSQL As Object
            'Creo comando SQL
            strSQL = "SELECT * FROM Fornitori WHERE ID=@ID"
            objCommand = New MySqlCommand(strSQL, objConnection)
            objCommand.Parameters.AddWithValue("@ID", TextBox1.Text)
            objReader = objCommand.ExecuteReader
            objReader.Read()
            'Chiudo la form se già presente
            zScriviMail2.Close()
            zScriviMail2.MdiParent = My.Forms.Principale
            zScriviMail2.Show()

            objReader.Close()
        Catch ex As Exception
            'gestione degli errori
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try

        ' This sits outside the Try so the connection is closed whether or not the lookup failed.
        If objConnection.State = ConnectionState.Open Then  'Chiudo la connessione
            objConnection.Close()
        End If
    End Sub

    Private Sub ComboBox11_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox11.KeyPress
        ' Typing is swallowed so the combo can change only by choosing an existing item. This
        ' keeps its index aligned with CLIENTE.
        e.Handled = True
    End Sub

    Private Sub ComboBox11_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox11.SelectedIndexChanged
        ' CLIENTE is read by the combo's index, so it must stay parallel to ComboBox11.Items, with
        ' one entry per item in the same order.
        TextBox1.Text = CLIENTE(ComboBox11.SelectedIndex)
    End Sub


    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged
        ' TextBox1 holds a supplier ID. Only the exact text "0" counts as none chosen and keeps
        ' the mail button off.
        If TextBox1.Text <> "0" Then
            Button19.Enabled = True
        Else
            Button19.Enabled = False
        End If
    End Sub

    Private Sub PictureBox6_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox6.Click

    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub


    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        DaDDTaFattura()
    End Sub
    Private Sub DaDDTaFattura()
        'Analizzo al DDT e  trasporto tutte le fatture in un OUTPUT a video


        'Ora apro la finestra principale di inserimento nuova fattura 
        My.Forms.zInsFatturaR.MdiParent = My.Forms.Principale

        ' The form is shown before its fields are filled. Everything below writes into the same
        ' My.Forms default instance.
        My.Forms.zInsFatturaR.Show()


        'trasporto sostanzialmente piva mail e intestazione
        My.Forms.zInsFatturaR.TextBox20.Text = TextBox20.Text
        My.Forms.zInsFatturaR.TextBox19.Text = TextBox19.Text
        My.Forms.zInsFatturaR.TextBox21.Text = TextBox21.Text

        'importo i dati del cliente
        My.Forms.zInsFatturaR.TextBox3.Text = TextBox3.Text
        My.Forms.zInsFatturaR.TextBox4.Text = TextBox4.Text
        My.Forms.zInsFatturaR.TextBox5.Text = TextBox5.Text
        My.Forms.zInsFatturaR.TextBox7.Text = TextBox7.Text
        My.Forms.zInsFatturaR.TextBox18.Text = TextBox18.Text
        My.Forms.zInsFatturaR.TextBox8.Text = TextBox8.Text
        My.Forms.zInsFatturaR.TextBox9.Text = TextBox9.Text
        My.Forms.zInsFatturaR.TextBox22.Text = TextBox22.Text

        'Verifico quante righe sono presenti nella griglia OUTPUT
        Dim aaa As Integer
        ' RowCount sets how many detail rows the invoice form receives, and each one is copied
        ' cell by cell below.
        aaa = DataGridView1.RowCount

        'aggiungo tante righe quante sono quelle della griglia inviata in NOVA FATTURA
        My.Forms.zInsFatturaR.DataGridView1.Rows.Add(aaa)

        'Trasporto ora le righe di dettaglio  devo fare COPY MANUALE (NON RIESCO CON DATAGRIDVIEW.rows.ADDYpE IN QUANTO DI TIPI DIVERSI
        Dim J As Integer    'Gestione punto di riga d'inviio
        Dim i As Integer    'Gestione ciclo di riempimento delle colonne
        Dim IV As Integer  'Gestione FIVA

        ' - - GESTIONE BANALE , incolonno dati uguali e sommo dati differenti:
        'apro due variabili comuni con le stesse colonne della tredici tabelle finali
        For J = 0 To (aaa - 1)
            'Travaso i dati originali della fattura 
            For i = 0 To 8      'Copio le voci di costo
                My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(i).Value = DataGridView1.Rows(J).Cells(i).Value
            Next
            'Sommo l'imponibile nella cella dell'iva scelta
            My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(9).Value = DataGridView1.Rows(J).Cells(4).Value
            'Scelgo in base a qualche aliquota iva inserire i dati
            IV = 0
            Dim FIVA As Integer
            ' The line's rate is matched against the four rates to pick the DataGridView2 row. If
            ' none matches, IV stays 0 and the line is added to the first row.
            Select Case DataGridView1.Rows(J).Cells(6).Value.ToString
                Case FIVA1
                    IV = 0
                    FIVA = FIVA1
                Case FIVA2
                    IV = 1
                    FIVA = FIVA2
                Case FIVA3
                    IV = 2
                    FIVA = FIVA3
                Case FIVA4
                    IV = 3
                    FIVA = FIVA4
            End Select
            'Riempio con ciò che trovo la griglia della FIVA
            My.Forms.zInsFatturaR.DataGridView2.Rows.Item(IV).Cells(0).Value = (My.Forms.zInsFatturaR.DataGridView2.Rows.Item(IV).Cells(0).Value + My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(5).Value * 1)
            ' Multiplying by 1 turns the cell value into a number so + adds instead of joining
            ' text. For example, an empty cell plus "12" * 1 gives 12.
            My.Forms.zInsFatturaR.DataGridView2.Rows.Item(IV).Cells(2).Value = My.Forms.zInsFatturaR.DataGridView2.Rows.Item(IV).Cells(2).Value + (My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(7).Value * 1)
            My.Forms.zInsFatturaR.DataGridView2.Rows.Item(IV).Cells(3).Value = (My.Forms.zInsFatturaR.DataGridView2.Rows.Item(IV).Cells(3).Value + My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(8).Value * 1)
            'Riempio con la griglia del Totale
            My.Forms.zInsFatturaR.DataGridView3.Rows.Item(0).Cells(0).Value = My.Forms.zInsFatturaR.DataGridView3.Rows.Item(0).Cells(0).Value + (My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(7).Value * 1)
            My.Forms.zInsFatturaR.DataGridView3.Rows.Item(0).Cells(1).Value = My.Forms.zInsFatturaR.DataGridView3.Rows.Item(0).Cells(1).Value + (My.Forms.zInsFatturaR.DataGridView1.Rows(J).Cells(8).Value * 1)
        Next
        'Conclusione e informazione
        MsgBox("Dati trasportati da Ordinazione a FATTURA Ricevuta." & vbCr & "Modificare manualmente, se necessario, le singole righe" & vbCr & "ed inserire i dati relativi alla fatturazione.", MsgBoxStyle.Information)

    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' Another year lists that year's orders (riempiGRIGLIAfatture empties the grid first).
        riempiGRIGLIAfatture()
    End Sub

End Class
