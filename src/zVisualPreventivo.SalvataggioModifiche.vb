' Saves the edits made to an existing quote and fills the year → month → number pickers that
' choose which quote is edited. Picking a year in ComboBox1 runs riempimesi to list that year's
' months in ComboBox9. Picking a month runs riempinumeri to list the quote numbers in ComboBox7.
' emettifattura then uses year and number to find the quote's ID and rewrites its header, issuer
' block, customer block and line items from the form, then writes a row to Operazioni. The methods
' share the form-level objConnection and close it when they finish normally.
#Region "Imports"

Imports MySql.Data.MySqlClient
Imports System.IO

#End Region

Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

#Region "Creazione Preventivo"

    ''' <summary>
    ''' Rewrites every part of the quote chosen by ComboBox7 (number) and ComboBox1 (year). It runs
    ''' as a series of separate statements on objConnection with no transaction around them, so an
    ''' error jumps to Err_Form and leaves the statements already run in place.
    ''' </summary>
    Private Sub emettifattura()

        On Error GoTo Err_Form

        Dim mysqlcmd As New MySqlCommand
        ' Open is called unconditionally here, unlike the fill methods below, so the connection
        ' must be closed when this method starts.
        objConnection.Open()
        mysqlcmd.Connection = objConnection

        Dim cmdNumeroFatt As MySqlCommand
        Dim oMyDataNumeroFatt As MySqlDataReader
        Dim sqlstrNumeroFatt As String

        Dim sqlstrupdateHD As String
        Dim cmdupdateHD As MySqlCommand
        Dim bsdupdateHD As MySqlDataAdapter

        Dim cmddeleteCP As MySqlCommand
        Dim bsddeleteCP As MySqlDataAdapter
        Dim sqlstrdeleteCP As String

        Dim sqlstrinsertCP As String
        Dim cmdinsertCP As MySqlCommand
        Dim bsdinsertCP As MySqlDataAdapter

        Dim sqlstrCA As String
        Dim cmdCA As MySqlCommand
        Dim bsdCA As MySqlDataAdapter

        Dim iva_value As Double
        Dim giornoCorrente As Integer
        Dim mese As Integer
        Dim anno As Integer
        Dim tempo As DateTime = Date.Now.Date
        giornoCorrente = tempo.Day
        mese = tempo.Month
        anno = tempo.Year

        'PRENDO NUMERO FATTURA

        sqlstrNumeroFatt = "SELECT ID FROM Preventivi WHERE Numero=@numero AND Anno=@anno"
        cmdNumeroFatt = New MySqlCommand(sqlstrNumeroFatt, objConnection)
        cmdNumeroFatt.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmdNumeroFatt.Parameters.AddWithValue("@anno", ComboBox1.Text)
        oMyDataNumeroFatt = cmdNumeroFatt.ExecuteReader()
        ' Read is not checked. If no quote matches the number and year, reading column 0 raises an
        ' error and control goes to Err_Form before anything is written.
        oMyDataNumeroFatt.Read()
        Dim IDPREV As Integer
        IDPREV = oMyDataNumeroFatt(0)
        oMyDataNumeroFatt.Close()

        ' AGGIORNA INTESTAZIONE PREVENTIVO
        sqlstrupdateHD = "UPDATE Preventivi SET Numero=@numero,Giorno=@giorno,Mese=@mese,Anno=@anno,Pagamento=@pagamento,ST=@st,SIN=@sin,SIM=@sim WHERE ID=@id"
        ' Numero and Anno are written back with the same values used to find the row, so the quote
        ' keeps its identity. Month, payment and the ST, SIN and SIM amounts take the values now
        ' on the form.
        cmdupdateHD = New MySqlCommand(sqlstrupdateHD, objConnection)
        cmdupdateHD.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmdupdateHD.Parameters.AddWithValue("@giorno", GIORNO)
        cmdupdateHD.Parameters.AddWithValue("@mese", ComboBox9.Text)
        cmdupdateHD.Parameters.AddWithValue("@anno", ComboBox1.Text)
        cmdupdateHD.Parameters.AddWithValue("@pagamento", ComboBox4.Text)
        cmdupdateHD.Parameters.AddWithValue("@st", TextBox15.Text)
        cmdupdateHD.Parameters.AddWithValue("@sin", TextBox16.Text)
        cmdupdateHD.Parameters.AddWithValue("@sim", TextBox17.Text)
        cmdupdateHD.Parameters.AddWithValue("@id", IDPREV)
        ' ExecuteScalar only runs the statement here. An UPDATE returns no result set, so nothing
        ' useful lands in the variable.
        bsdupdateHD = cmdupdateHD.ExecuteScalar

        'INTESTAZIONE FATTURA

        Dim query As String
        Dim Cmd As MySqlCommand
        Dim MrD As MySqlDataReader
        Dim nomeeditore As String
        Dim viaeditore As String
        Dim numeroeditore As String
        Dim capeditore As String
        Dim città As String
        Dim pstate As String
        Dim phone As String
        Dim piva As String
        Dim cf As String
        Dim logo As String


        ' Only the first row of DatiPreventivi is used, and its columns are read by position from
        ' 1 to 10, skipping column 0. An empty table makes MrD(1) fail after the quote header has
        ' already been updated.
        query = "SELECT * FROM DatiPreventivi"
        Cmd = New MySqlCommand(query, objConnection)
        MrD = Cmd.ExecuteReader()
        MrD.Read()
        nomeeditore = MrD(1).ToString
        viaeditore = MrD(2).ToString
        numeroeditore = MrD(3).ToString
        capeditore = MrD(4).ToString
        città = MrD(5).ToString
        pstate = MrD(6).ToString
        piva = MrD(7).ToString
        cf = MrD(8).ToString
        phone = MrD(9).ToString
        logo = MrD(10).ToString

        MrD.Close()

        ' Copies the issuer data just read into the quote's own header row, so later changes to
        ' DatiPreventivi do not alter this quote. The Reg column receives the value read from
        ' column 9.
        sqlstrupdateHD = "UPDATE IntestazionePreventivi SET Nome=@nome," &
                    "Via=@via,N=@n,CAP=@cap,Citta=@citta,Stato=@stato,Piva=@piva,CF=@cf,Reg=@reg,Logo=@logo WHERE Fattura=@fattura"
        cmdupdateHD = New MySqlCommand(sqlstrupdateHD, objConnection)
        cmdupdateHD.Parameters.AddWithValue("@nome", nomeeditore)
        cmdupdateHD.Parameters.AddWithValue("@via", viaeditore)
        cmdupdateHD.Parameters.AddWithValue("@n", numeroeditore)
        cmdupdateHD.Parameters.AddWithValue("@cap", capeditore)
        cmdupdateHD.Parameters.AddWithValue("@citta", città)
        cmdupdateHD.Parameters.AddWithValue("@stato", pstate)
        cmdupdateHD.Parameters.AddWithValue("@piva", piva)
        cmdupdateHD.Parameters.AddWithValue("@cf", cf)
        cmdupdateHD.Parameters.AddWithValue("@reg", phone)
        cmdupdateHD.Parameters.AddWithValue("@logo", logo)
        cmdupdateHD.Parameters.AddWithValue("@fattura", IDPREV)
        bsdupdateHD = cmdupdateHD.ExecuteScalar

        ' Controllo Anagrafica ClientePreventivo
        Dim controlloanag As MySqlCommand
        controlloanag = New MySqlCommand("SELECT count(*) FROM Anagrafica WHERE ID=@id", objConnection)
        ' The ID is taken from CLIENTE at the position selected in ComboBox8, so CLIENTE must be
        ' kept in the same order as that combo's items. With no selection no customer is found.
        controlloanag.Parameters.AddWithValue("@id", If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)))
        Dim mycontroranag As MySqlDataReader
        mycontroranag = controlloanag.ExecuteReader()
        mycontroranag.Read()
        ' The customer counts as present only when exactly one Anagrafica row has that ID; a count
        ' of 0 takes the Else branch.
        Dim esisteCliente As Boolean = (mycontroranag(0) = 1)
        mycontroranag.Close()
        ' The customer block comes from one of two sources. If the customer is still in
        ' Anagrafica, it is refreshed from the stored record. Otherwise it is written from the
        ' text boxes on the form, so the quote keeps what the user sees.
        If esisteCliente Then
            ' query dell'anagrafica editore
            Dim queryanagEditore As MySqlCommand
            Dim myanagraficaEditore As MySqlDataReader
            Dim prov As Object
            queryanagEditore = New MySqlCommand("SELECT * FROM Anagrafica WHERE ID=@id", objConnection)
            queryanagEditore.Parameters.AddWithValue("@id", CLIENTE(ComboBox8.SelectedIndex))
            myanagraficaEditore = queryanagEditore.ExecuteReader()
            myanagraficaEditore.Read()
            ' Columns are read by position (3 Nome, 4 CodiceFiscale, 7 ResCitta, 8 ResVia, 9 ResN,
            ' 10 ResCap, 11 ResStato, 17 Piva, 31 ResProvincia), so Anagrafica must keep this order.
            nomeeditore = myanagraficaEditore(3).ToString
            viaeditore = myanagraficaEditore(8).ToString
            numeroeditore = myanagraficaEditore(9).ToString
            capeditore = myanagraficaEditore(10).ToString
            città = myanagraficaEditore(7).ToString
            piva = myanagraficaEditore(17).ToString
            cf = myanagraficaEditore(4).ToString
            prov = myanagraficaEditore(31).ToString
            pstate = myanagraficaEditore(11).ToString
            ' Columns 1 and 2 are also read by position and stored separately as RagSociale and
            ' Cognome, after the main update.
            Dim ragsociale As String = myanagraficaEditore(1).ToString
            Dim cognome As String = myanagraficaEditore(2).ToString

            myanagraficaEditore.Close()
            ' Intestazione stores "R" when RadioButton1 is checked and "CN" otherwise. The Else
            ' branch below applies the same rule.
            Dim cli As Object = ""
            If RadioButton1.Checked = True Then
                cli = "R"
            Else
                cli = "CN"
            End If

            sqlstrupdateHD = "UPDATE ClientePreventivo SET Nome=@nome,Via=@via,N=@n" &
                        ",CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Prov=@prov,Intestazione=@intestazione  WHERE Fattura=@fattura"
            cmdupdateHD = New MySqlCommand(sqlstrupdateHD, objConnection)
            cmdupdateHD.Parameters.AddWithValue("@nome", nomeeditore)
            cmdupdateHD.Parameters.AddWithValue("@via", viaeditore)
            cmdupdateHD.Parameters.AddWithValue("@n", numeroeditore)
            cmdupdateHD.Parameters.AddWithValue("@cap", capeditore)
            cmdupdateHD.Parameters.AddWithValue("@citta", città)
            cmdupdateHD.Parameters.AddWithValue("@piva", piva)
            cmdupdateHD.Parameters.AddWithValue("@cf", cf)
            cmdupdateHD.Parameters.AddWithValue("@stato", pstate)
            cmdupdateHD.Parameters.AddWithValue("@prov", prov)
            cmdupdateHD.Parameters.AddWithValue("@intestazione", cli)
            cmdupdateHD.Parameters.AddWithValue("@fattura", IDPREV)
            bsdupdateHD = cmdupdateHD.ExecuteScalar
            ' The quote takes the name of the customer picked in the list, so its reload selects that customer.
            cmdupdateHD = New MySqlCommand("UPDATE ClientePreventivo SET RagSociale=@ragsociale,Cognome=@cognome WHERE Fattura=@fattura", objConnection)
            cmdupdateHD.Parameters.AddWithValue("@ragsociale", ragsociale)
            cmdupdateHD.Parameters.AddWithValue("@cognome", cognome)
            cmdupdateHD.Parameters.AddWithValue("@fattura", IDPREV)
            bsdupdateHD = cmdupdateHD.ExecuteScalar

        Else

            ' The fallback warns the user and then carries on; it does not cancel the save.
            MsgBox("I Dati del Cliente sono stati rimossi dal DataBase!" & vbCr & "Il preventivo sarà emessa con i dati visualizzati.", vbExclamation)

            Dim cl As Object = ""
            If RadioButton1.Checked = True Then
                cl = "R"
            Else
                cl = "CN"
            End If

            sqlstrupdateHD = "UPDATE ClientePreventivo SET Nome=@nome,Via=@via,N=@n" &
                 ",CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Prov=@prov,Intestazione=@intestazione WHERE Fattura=@fattura"
            cmdupdateHD = New MySqlCommand(sqlstrupdateHD, objConnection)
            cmdupdateHD.Parameters.AddWithValue("@nome", TextBox21.Text)
            cmdupdateHD.Parameters.AddWithValue("@via", TextBox4.Text)
            cmdupdateHD.Parameters.AddWithValue("@n", TextBox5.Text)
            cmdupdateHD.Parameters.AddWithValue("@cap", TextBox7.Text)
            cmdupdateHD.Parameters.AddWithValue("@citta", TextBox3.Text)
            cmdupdateHD.Parameters.AddWithValue("@piva", TextBox8.Text)
            cmdupdateHD.Parameters.AddWithValue("@cf", TextBox9.Text)
            cmdupdateHD.Parameters.AddWithValue("@stato", TextBox18.Text)
            cmdupdateHD.Parameters.AddWithValue("@prov", TextBox22.Text)
            cmdupdateHD.Parameters.AddWithValue("@intestazione", cl)
            cmdupdateHD.Parameters.AddWithValue("@fattura", IDPREV)
            bsdupdateHD = cmdupdateHD.ExecuteScalar

        End If


        ' elimina contenuto fattura per aggiornare
        sqlstrdeleteCP = "DELETE FROM ContenutoPreventivo WHERE Fattura=" & IDPREV & ""
        cmddeleteCP = New MySqlCommand(sqlstrdeleteCP, objConnection)
        bsddeleteCP = cmddeleteCP.ExecuteScalar()


        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As Integer
        Dim piva_r As String
        Dim descrizione_r As String

        ' inserisce il contenuto fattura

        For d = 0 To DataGridView1.RowCount - 1

            ' If cell 1, 4 or 7 holds no value, calling ToString on it fails and jumps to
            ' Err_Form. By then the old lines are already deleted, so only the rows inserted
            ' before the failing one remain.
            piva_r = DataGridView1.Rows(d).Cells(3).Value
            descrizione_r = DataGridView1.Rows(d).Cells(0).Value
            ' Commas become dots, as in zInsPreventivo, so that MySQL reads "0,50" as 0.5 and not 0.
            a = DataGridView1.Rows(d).Cells(1).Value.ToString.Replace(",", ".")
            b = DataGridView1.Rows(d).Cells(2).Value
            ' The same converted unit price c is stored in both PrezzoUni and Prez3.
            c = DataGridView1.Rows(d).Cells(4).Value.ToString.Replace(",", ".")
            Dim piva_s As String = DataGridView1.Rows(d).Cells(6).Value
            Dim percconiva As String = DataGridView1.Rows(d).Cells(7).Value.ToString.Replace(",", ".")

            ' The rate text becomes a fraction, e.g. "22" becomes 0.22 and "Esente" 0.
            iva_value = Val(piva_s) / 100

            ' One INSERT runs per grid row. For example, a grid of three rows yields three
            ' ContenutoPreventivo rows, all with Fattura = IDPREV.
            sqlstrinsertCP = "INSERT INTO ContenutoPreventivo (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) " &
                       "VALUES (@fattura,@descrizione,@un,@quantita,@prezzouni,@aliquotaiva,@sconto,@codice,@prez3)"
            cmdinsertCP = New MySqlCommand(sqlstrinsertCP, objConnection)
            cmdinsertCP.Parameters.AddWithValue("@fattura", IDPREV)
            ' Grid cells map to columns by position: cell 3 goes to Descrizione, 0 to Un, 1 to
            ' Quantità, 4 to PrezzoUni and Prez3, 7 to Sconto and 2 to CODICE. Reordering grid
            ' columns changes what is stored.
            cmdinsertCP.Parameters.AddWithValue("@descrizione", piva_r)
            cmdinsertCP.Parameters.AddWithValue("@un", descrizione_r)
            cmdinsertCP.Parameters.AddWithValue("@quantita", a)
            cmdinsertCP.Parameters.AddWithValue("@prezzouni", c)
            cmdinsertCP.Parameters.AddWithValue("@aliquotaiva", iva_value)
            cmdinsertCP.Parameters.AddWithValue("@sconto", percconiva)
            cmdinsertCP.Parameters.AddWithValue("@codice", b)
            cmdinsertCP.Parameters.AddWithValue("@prez3", c)
            bsdinsertCP = cmdinsertCP.ExecuteScalar()

        Next

        ' The connection is reopened only if something closed it during the steps above, so the
        ' log insert always has an open connection.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        '###############scrive nell'operazione################################
        Dim autore As String

        ' The user name for the log is read from a text box on the Principale form.
        autore = Principale.TextBox6.Text

        sqlstrCA = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) " &
                       "VALUES (@data,@ora,@testo,@utente);"

        cmdCA = New MySqlCommand(sqlstrCA, objConnection)
        cmdCA.Parameters.AddWithValue("@data", Principale.DataMySql(Now.Date, "D"))
        ' Hour, minute and second are concatenated without padding, so 09:05:03 is stored after
        ' the date as "9:5:3".
        cmdCA.Parameters.AddWithValue("@ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        cmdCA.Parameters.AddWithValue("@testo", "Eliminata il preventivo N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        cmdCA.Parameters.AddWithValue("@utente", autore)
        bsdCA = cmdCA.ExecuteScalar()

        ' Closing here returns the shared connection to the closed state that the next call to
        ' this method needs.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub

Err_Form:

        ' On an error, the user sees the error number and one line is appended to Error.log in the
        ' application folder. The line holds day/month/year, hour:minute, the error number and the
        ' description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub

        End If

    End Sub

#Region "Localizzazione"

    ' Accetta solo numeri e virgola per i campi singoli
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress

        ' Only digits, backspace (code 8) and comma (code 44) get through; every other key is
        ' swallowed. The comma is the decimal separator this form expects.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick

        ' Clicking a field that still shows the "0,00" placeholder empties it, so the user types a
        ' fresh value instead of editing the placeholder.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress

        ' Same key filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick

        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress

        ' Same key filter as TextBox15: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick

        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        Else
            Exit Sub
        End If

    End Sub

#End Region

#Region "ComboBox"

    ''''''''''''''''''''''' CODICE PER COMBOBOX '''''''''''''''''''''''''''''

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' The "Selezionare" placeholder is ignored. A real year refills the months and clears the
        ' number picker, because a number chosen for the old year no longer applies.
        If ComboBox1.Text <> "Selezionare" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months that have quotes in the chosen year. A count query
    ''' runs first, and its result bounds the read loop.
    ''' </summary>
    Private Sub riempimesi()

        On Error GoTo Err_Form

        Dim mysqlcmd As New MySqlCommand
        ' The connection is opened only when closed, so this also works when called while it is
        ' already open. It is closed again at the end either way.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        mysqlcmd.Connection = objConnection

        'conta quanti mesi diversi ci sono nel database per l'anno scelto
        Dim query As String
        Dim Cmd As MySqlCommand
        Dim MrD As MySqlDataReader

        Dim count As Integer

        ' Counts the same DISTINCT set that the next query returns. For example, quotes in months
        ' 1, 1 and 3 give a count of 2.
        query = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=@anno) AS elenco"

        Cmd = New MySqlCommand(query, objConnection)
        Cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        MrD = Cmd.ExecuteReader()
        MrD.Read()
        count = MrD(0) ' Prende il numero di mesi e lo mette in count
        MrD.Close()
        ' The list is cleared before the count is checked, so a year with no quotes leaves the
        ' picker empty.
        ComboBox9.Items.Clear()

        If count <> 0 Then
            query = "SELECT Mese FROM (SELECT DISTINCT Mese FROM Preventivi WHERE Anno=@anno) AS elenco"
            Dim cmd2 = New MySqlCommand(query, objConnection)
            cmd2.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim Mry = cmd2.ExecuteReader

            ' Reads exactly count rows. In the example above, it adds the two months 1 and 3, in
            ' the order the database returns them.
            For i = 0 To count - 1
                Mry.Read()
                ComboBox9.Items.Add(Mry(0))
            Next

            Mry.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ' With no quotes, the placeholder text changes and the picker is disabled, so no month
            ' can be chosen.
            ComboBox9.Text = "Nessun Preventivo"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub

Err_Form:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox7 with the quote numbers for the chosen year and month, using the same
    ''' count-then-read pattern as riempimesi.
    ''' </summary>
    Private Sub riempinumeri()

        On Error GoTo Err_Form

        Dim mysqlcmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        mysqlcmd.Connection = objConnection

        Dim query As String
        Dim Cmd As MySqlCommand
        Dim MrD As MySqlDataReader
        Dim categoryID As Integer

        ' Counts every quote in that year and month, without DISTINCT, so it matches the row count
        ' of the Numero query below.
        query = "SELECT count(*) FROM Preventivi WHERE Anno=@anno AND Mese=@mese"
        Cmd = New MySqlCommand(query, objConnection)
        Cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Cmd.Parameters.AddWithValue("@mese", ComboBox9.Text)
        MrD = Cmd.ExecuteReader()
        MrD.Read()
        categoryID = MrD(0)
        MrD.Close()

        ComboBox7.Items.Clear()

        ' A month with no quotes skips the reader entirely and shows "Nessun Preventivo" instead.
        If categoryID <> 0 Then
            query = "SELECT Numero FROM Preventivi WHERE Anno=@anno AND Mese=@mese"
            Dim cmd2 = New MySqlCommand(query, objConnection)
            cmd2.Parameters.AddWithValue("@anno", ComboBox1.Text)
            cmd2.Parameters.AddWithValue("@mese", ComboBox9.Text)
            Dim Mry = cmd2.ExecuteReader

            ' One number is added per counted quote. For example, three quotes in the month give
            ' three entries.
            For i = 0 To categoryID - 1
                Mry.Read()
                ComboBox7.Items.Add(Mry(0))
            Next

            Mry.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ' The picker is disabled, so no quote can be chosen for saving until a month with
            ' quotes is selected.
            ComboBox7.Text = "Nessun Preventivo"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub

Err_Form:

        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub

        End If
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

        ' The placeholder is ignored. A real month enables the number picker and refills it for
        ' the selected year and month.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        Else
            Exit Sub
        End If
    End Sub

#End Region

#End Region

End Class
