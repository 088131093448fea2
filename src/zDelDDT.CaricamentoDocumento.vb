' Loads a saved DDT into this form in two steps, with all data read from MySQL through the shared
' objConnection. Changing the month in ComboBox9 calls riempinumeri, which fills ComboBox7 with
' the DDT numbers for the chosen year and month. Choosing a number runs caricadatifattura, which
' calls riempifattura to read the DDT, ClienteDDT and Table02 rows into the form's controls, then
' sizes the page count from the grid. Each database routine opens the connection if it is closed
' and closes it at the end. On any runtime error it jumps to Err_Form, which closes the
' connection, shows a message and appends a line to Error.log beside the executable.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' riempifattura fills these controls: TextBox25 from CampoA4, TextBox24 from CampoA5,
    ''' TextBox26 from CampoA3 and DateTimePicker1 from Data01, all read from Table02.
    ''' </summary>
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox

    '------------------------------------------
    '|Cariamento Automatico Numero DDT e Date|
    '------------------------------------------
    Private Sub riempinumeri()
        ' Any failure in the queries below goes to Err_Form, so a caller never sees an exception
        ' from this routine.
        On Error GoTo Err_Form
        'Preleviamo Il numero di Ddt
        Dim cmd As New MySqlCommand
        Dim conta As Integer
        Dim datas As MySqlDataReader
        Dim devo As String
        Dim cmddt As MySqlCommand
        Dim datasddt As MySqlDataReader
        Dim contaddt As Integer

        ' The connection is opened here and closed at the end, or at Err_Form on an error.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        devo = "SELECT count(*) FROM DDT WHERE Anno=@Anno AND Mese=@Mese"
        Dim cmdAnno As New MySqlCommand(devo, objConnection)
        cmdAnno.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdAnno.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        ' The count is read first because the loop below reads exactly that many rows from the
        ' second query.
        datas = cmdAnno.ExecuteReader
        datas.Read()
        conta = datas(0)
        datas.Close()
        ' The old numbers are cleared in both branches, so a month with no DDT leaves ComboBox7
        ' empty.
        ComboBox7.Items.Clear()

        If conta = 0 Then
            ComboBox7.Text = "Nessun DDT"
            ' The list is disabled when the month has no DDT, so ComboBox7_SelectedIndexChanged
            ' cannot load anything.
            ComboBox7.Enabled = False
        Else
            'Dobbiamo inserire in ComboBox 7 tutti i numeri
            devo = "SELECT Numero FROM DDT WHERE Anno=@Anno AND Mese=@Mese"
            cmddt = New MySqlCommand(devo, objConnection)
            cmddt.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            cmddt.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            datasddt = cmddt.ExecuteReader
            For contaddt = 0 To conta - 1 Step 1
                datasddt.Read()
                ComboBox7.Items.Add(datasddt(0))
            Next
            datasddt.Close()
            If ComboBox9.Enabled = True Then
                ' After Items.Clear the index is -1, so setting it to 0 raises
                ' ComboBox7_SelectedIndexChanged and loads the first DDT straight away.
                ComboBox7.SelectedIndex = 0
            Else
                ' With the month box disabled, nothing is selected and the user must pick a
                ' number.
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Err_Form:
    ' Err_Form is reached only by a jump from On Error, so this check guards against arriving with
    ' no error set.
    If Err.Number = 0 Then
        Exit Sub
    Else
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err().Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        ' The log line reads as day/month/year, then "Ora:" hour:minute, then the error number,
        ' Erl, form name and description.
        File.AppendAllText(Application.StartupPath & "\Error.log", DateAndTime.Day(Date.Now).ToString & "/" & Month(Date.Now).ToString & "/" & Year(Date.Now).ToString & " Ora:" & Hour(Date.Now) & ":" & Minute(Date.Now) & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
    End If
    End Sub
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' Marking every key press as handled blocks typing, so the month can change only by
        ' choosing a list item and its text always matches an item such as "Selezionare".
        e.Handled = True
    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            ' A DDT may already be shown when the month changes, so the form is cleared first
            ' while a number list is active.
            Call cancellafattura()
        End If
        'Se il campo Mese non è impostato su Selezionare
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            Call cancellafattura()
            ' The numbers are refilled only for a real month. Choosing "Selezionare" leaves the
            ' list as it was.
            Call riempinumeri()
        End If
    End Sub
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        ' Typing is blocked here too, so ComboBox7.Text is always one of the numbers read by
        ' riempinumeri.
        e.Handled = True
    End Sub
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Call caricadatifattura()
        ' The form is enabled only after the load, so ComboBox8 is not used before the DDT fields
        ' are filled.
        ComboBox8.Enabled = True     'Laa Form diventa Pronta all'Utilizzo
        Call controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        ' riempifattura traps its own errors, so the lines below run even when loading failed.
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' This is a ceiling division by 20 rows per page. 20 rows gives Int(1 + 0.99) = 1 page, 21
        ' rows gives Int(1 + 1.04) = 2 pages, and an empty grid gives Int(0.99) = 0.
        NumPagine = CInt(Int(1 + (DataGridView1.RowCount / 20 - 0.01)))
        Button6.Enabled = True
    End Sub

    Private Sub riempifattura()
        On Error GoTo Err_Form
        ' The form is cleared before every load, so fields that are not found in this DDT's rows
        ' keep no values from the previous one.
        Call cancellafattura()
        Dim cmdpagamento As MySqlCommand
        Dim cmd1 As MySqlCommand
        Dim data As MySqlDataReader
        Dim devi As String
        Dim dataadapter As MySqlDataAdapter
        Dim cmdAnno As MySqlCommand
        Dim datas As MySqlDataReader
        Dim fattura As Integer
        Dim conta As Integer
        Dim cmdClienteDDT As MySqlCommand
        Dim datasclienteDDT As MySqlDataReader
        Dim Clientiddt As Integer
        Dim variabile As String
        Dim datavariabile As DateTime
        Dim sommanotaddt As Integer
        Dim cmdtrasportoaspettoddt As MySqlCommand
        Dim datatrasportoaspetto As MySqlDataReader
        Dim sommatrasportoaspetto As Integer
        Dim cmdmezzoddt As MySqlCommand
        Dim datamezzo As MySqlDataReader
        Dim sommamezzo As Integer
        Dim cmdunitaddt As MySqlCommand
        Dim dataunita As MySqlDataReader
        Dim da As DateTime
        Dim cmdDatasicuro As MySqlCommand
        Dim datasicuro As MySqlDataReader

        Dim cmdsicuro As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdsicuro.Connection = objConnection
        ComboBox1.Enabled = True

        'Preleviamo Il campo Pagamento dalla tabella DDT
        devi = "SELECT Pagamento,ST,SIN,SIM,nota01 FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        cmdpagamento = New MySqlCommand(devi, objConnection)
        cmdpagamento.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdpagamento.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        data = cmdpagamento.ExecuteReader
        data.Read()
        ComboBox4.Text = data(0).ToString
        TextBox15.Text = data(1).ToString
        TextBox16.Text = data(2).ToString
        TextBox17.Text = data(3).ToString
        ' TextBox23 gets nota01 here, but the Table02 block further down overwrites it when
        ' Table02 has a row for this DDT.
        TextBox23.Text = data(4).ToString
        data.Close()

        'Preleviamo Il Numero di DDT dalla tabella DDT
        devi = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        cmdAnno = New MySqlCommand(devi, objConnection)
        cmdAnno.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdAnno.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        datas = cmdAnno.ExecuteReader
        datas.Read()
        ' The DDT's ID is the key that links it to its ClienteDDT and Table02 rows.
        fattura = CInt(datas(0))
        datas.Close()

        'Forziamo la data Nel DateTimePicker
        devi = "SELECT Giorno FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        cmdDatasicuro = New MySqlCommand(devi, objConnection)
        cmdDatasicuro.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdDatasicuro.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        datasicuro = cmdDatasicuro.ExecuteReader
        datasicuro.Read()
        ' GIORNO holds the day stored with the DDT, for use outside this routine.
        GIORNO = CInt(datasicuro(0))
        datasicuro.Close()

        'Carichiamo i dati del cliente secondo quella fattura
        conta = 0
        devi = "SELECT count(*) FROM ClienteDDT WHERE Fattura = " & fattura & ""
        cmdClienteDDT = New MySqlCommand(devi, objConnection)
        datasclienteDDT = cmdClienteDDT.ExecuteReader
        datasclienteDDT.Read()
        Clientiddt = datasclienteDDT(0)
        datasclienteDDT.Close()
        ' When the DDT has a customer row, only the ComboBox8 selection is set here. The text
        ' fields are filled from the same row below.
        If Clientiddt > 0 Then  'Se I dati ci Sono allora li aggiorniamo
            devi = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & fattura & ""
            Dim cmdClienteDDTpaginaprossima As New MySqlCommand(devi, objConnection)
            Dim dataclienteadattprossima As MySqlDataReader
            dataclienteadattprossima = cmdClienteDDTpaginaprossima.ExecuteReader
            dataclienteadattprossima.Read()
            ' The list text depends on which names are filled. RagSociale plus Cognome gives
            ' "RagSociale (Cognome Nome)", Cognome alone gives "Cognome Nome", and otherwise
            ' RagSociale alone is used. The string must equal an item in ComboBox8 to select it.
            If dataclienteadattprossima(0).ToString <> "" And dataclienteadattprossima(1).ToString <> "" Then
                ComboBox8.SelectedItem = dataclienteadattprossima(0).ToString & " (" & dataclienteadattprossima(1).ToString & " " & dataclienteadattprossima(2).ToString & ")"
            ElseIf dataclienteadattprossima(0).ToString = "" And dataclienteadattprossima(1).ToString <> "" Then
                ComboBox8.SelectedItem = dataclienteadattprossima(1).ToString & " " & dataclienteadattprossima(2).ToString
            Else
                ComboBox8.SelectedItem = dataclienteadattprossima(0).ToString
            End If
            dataclienteadattprossima.Close()
        Else
            ' A DDT with no customer row gets a placeholder row with RagSociale 'Nessun Dato' and
            ' Intestazione 'R'. This keeps the SELECT below from coming back empty.
            devi = "INSERT INTO ClienteDDT (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & fattura & ",'Nessun Dato','','','','','','','','','','','R')"
            cmd1 = New MySqlCommand(devi, objConnection)
            dataadapter = cmd1.ExecuteScalar
        End If

        ' The connection is checked again so the queries below run whatever state it was left in.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        devi = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & fattura & ""
        Dim cmdcliente As New MySqlCommand(devi, objConnection)
        Dim dataCliente As MySqlDataReader
        dataCliente = cmdcliente.ExecuteReader
        dataCliente.Read()
        ' The reader columns follow the SELECT order: 0 RagSociale, 3 Via, 4 N, 5 CAP, 6 Città, 7
        ' Piva, 8 CF, 9 Stato, 10 Provincia. Intestazione (11) is not copied into any box.
        TextBox20.Text = dataCliente(0).ToString
        TextBox19.Text = dataCliente(1).ToString
        TextBox21.Text = dataCliente(2).ToString
        TextBox3.Text = dataCliente(6).ToString
        TextBox4.Text = dataCliente(3).ToString
        TextBox5.Text = dataCliente(4).ToString
        TextBox7.Text = dataCliente(5).ToString
        TextBox18.Text = dataCliente(9).ToString
        TextBox8.Text = dataCliente(7).ToString
        TextBox9.Text = dataCliente(8).ToString
        TextBox22.Text = dataCliente(10).ToString
        dataCliente.Close()

        ' conta is set to 1 just before the test, so riempicampicliente runs on every load.
        conta = 1
        If conta = 1 Then
            Call riempicampicliente()
        End If

        'Riempiamo la Griglia
        Call riempirighefattura()

        ' The checks and reopening happen after riempicampicliente and riempirighefattura because
        ' the Table02 reads below still need an open connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        '|||||DATI CLIENTE|||||

        'Riempiamo Il Campo Annotazioni
        devi = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & fattura & "'"
        cmdunitaddt = New MySqlCommand(devi, objConnection)
        dataunita = cmdunitaddt.ExecuteReader
        dataunita.Read()
        sommanotaddt = dataunita(0)
        dataunita.Close()
        If sommanotaddt > 0 Then
            devi = "SELECT CampoA2 FROM Table02 WHERE CampoA1='" & fattura & "'"
            Dim cmdcausale As New MySqlCommand(devi, objConnection)
            Dim datacausale As MySqlDataReader
            datacausale = cmdcausale.ExecuteReader
            ' Only the first matching row is read. Any further Table02 rows for the same DDT are
            ' ignored.
            datacausale.Read()
            TextBox23.Text = datacausale(0).ToString
            datacausale.Close()
        End If

        'Riempiamo Il Campo trasportoaspetto
        devi = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & fattura & "'"
        cmdtrasportoaspettoddt = New MySqlCommand(devi, objConnection)
        datatrasportoaspetto = cmdtrasportoaspettoddt.ExecuteReader
        datatrasportoaspetto.Read()
        sommatrasportoaspetto = datatrasportoaspetto(0)
        datatrasportoaspetto.Close()
        If sommatrasportoaspetto > 0 Then
            devi = "SELECT CampoA3 FROM Table02 WHERE CampoA1='" & fattura & "'"
            Dim cmdtr As New MySqlCommand(devi, objConnection)
            Dim datatr As MySqlDataReader
            datatr = cmdtr.ExecuteReader
            datatr.Read()
            TextBox26.Text = datatr(0).ToString
            datatr.Close()
        End If

        'Riempiamo Il Campo mezzo
        devi = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & fattura & "'"
        cmdmezzoddt = New MySqlCommand(devi, objConnection)
        datamezzo = cmdmezzoddt.ExecuteReader
        datamezzo.Read()
        sommamezzo = datamezzo(0)
        datamezzo.Close()
        If sommamezzo > 0 Then
            devi = "SELECT CampoA4 FROM Table02 WHERE CampoA1='" & fattura & "'"
            Dim cmdmezzo As New MySqlCommand(devi, objConnection)
            Dim datamezzodb As MySqlDataReader
            datamezzodb = cmdmezzo.ExecuteReader
            datamezzodb.Read()
            TextBox25.Text = datamezzodb(0).ToString
            datamezzodb.Close()
        End If

        'Riempiamo Il Campo Unità
        devi = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & fattura & "'"
        cmdunitaddt = New MySqlCommand(devi, objConnection)
        dataunita = cmdunitaddt.ExecuteReader
        dataunita.Read()
        sommanotaddt = dataunita(0)
        dataunita.Close()
        If sommanotaddt > 0 Then
            devi = "SELECT CampoA5 FROM Table02 WHERE CampoA1='" & fattura & "'"
            Dim cmdunita As New MySqlCommand(devi, objConnection)
            Dim dataunitadb As MySqlDataReader
            dataunitadb = cmdunita.ExecuteReader
            dataunitadb.Read()
            TextBox24.Text = dataunitadb(0).ToString
            dataunitadb.Close()
        End If

        'Riempiamo Il Campo della Data
        devi = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & fattura & "'"
        cmdunitaddt = New MySqlCommand(devi, objConnection)
        dataunita = cmdunitaddt.ExecuteReader
        dataunita.Read()
        sommanotaddt = dataunita(0)
        dataunita.Close()
        If sommanotaddt > 0 Then
            devi = "SELECT Data01 FROM Table02 WHERE CampoA1='" & fattura & "'"
            Dim cmdData As New MySqlCommand(devi, objConnection)
            Dim dataData As MySqlDataReader
            dataData = cmdData.ExecuteReader
            dataData.Read()
            variabile = dataData(0).ToString
            ' Data01 is converted to text first, so a NULL or unreadable value fails TryParse and
            ' the picker falls back to today. For example, an empty Data01 gives "" and shows
            ' today's date.
            If DateTime.TryParse(variabile, datavariabile) Then
                datavariabile = CDate(variabile)
            Else
                da = Today
                datavariabile = da
            End If
            DateTimePicker1.Value = datavariabile
            dataData.Close()
        End If

        ' The connection is closed on success, just as in riempinumeri, so each routine leaves it
        ' closed when it finishes.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
Err_Form:
    If Err.Number = 0 Then
        Exit Sub
    Else
        ' The connection is closed before the message box, so it is not left open while the dialog
        ' waits for the user.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Err().Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateAndTime.Day(Date.Now).ToString & "/" & Month(Date.Now).ToString & "/" & Year(Date.Now).ToString & " Ora:" & Hour(Date.Now) & ":" & Minute(Date.Now) & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
    End If
    End Sub
End Class
