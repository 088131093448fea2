' Sends one e-mail to every contact in the checked category tables, and exports contact addresses
' to a text file. On load, the form fills the sender boxes from the DatiMail table and reads the
' SMTP host from the SMTP table. Each database step opens the shared OleDb connection only if it
' is closed, and closes it again when done. Button1 starts BackgroundWorker1, whose DoWork calls
' inviamail; inviamail checks the sender and the wininet connected state, walks each checked table
' and calls invia_messaggio once per recipient. Failures gather in two form fields that inviamail
' reports and then resets.
Imports System.Net.Mail
Imports System.Data.OleDb

Public Class ScriviMailM

#Region "Controllo Connessione internet"

    ''' <summary>
    ''' Win32 wininet call. The return value says whether any connection is present, and the flags
    ''' written through Description are kept in StatoInternet for the checks in inviamail.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean

    ''' <summary>
    ''' StatoInternet and Connessione are refreshed only by ConnessioneInternet, and inviamail reads
    ''' them right after calling it.
    ''' </summary>
    Dim StatoInternet As Integer
    Dim Connessione As Boolean

    Private Sub ConnessioneInternet()
        ' The reserved argument is passed as zero.
        Connessione = InternetGetConnectedState(StatoInternet, 0)
    End Sub

#End Region

#Region "Variabili"

    ''' <summary>
    ''' Failed-send count and the list of failed addresses. Both are added to by invia_messaggio and
    ''' cleared by inviamail only after it reports failures, so a run without failures leaves them
    ''' at their starting values.
    ''' </summary>
    Dim ImpossibileMail As Integer = 0
    Dim DestimatariImpossibili As String = ""
    ''' <summary>
    ''' Host name for every SmtpClient. It is set by caricaSMTP during Load, so invia_messaggio
    ''' depends on Load having run first.
    ''' </summary>
    Dim SMTP As String
    ''' <summary>
    ''' Built once when the form object is created, so the database path is the text of
    ''' Principale.TextBox5 at that moment. A later edit there does not reach this form until it is
    ''' recreated.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

#End Region

#Region "ESPORTA dati in file"

    ''' <summary>
    ''' Export goes ahead only when SelectedPath is non-empty after the dialog. The ShowDialog
    ''' result itself is not examined.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        FolderBrowserDialog1.ShowDialog()
        If Not FolderBrowserDialog1.SelectedPath = "" Then
            esportafilemail()
        Else
            MsgBox("Operazione Annullata!" & Chr(13) & "Il file non è stato esportato.", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Writes the first non-blank address of each Anagrafica row (mail1, else mail2) to
    ''' Newsletter.txt as "address; ". It then reports the number of rows, addresses written and
    ''' rows without any address.
    ''' </summary>
    Private Sub esportafilemail()
        Dim conteggio1 As Integer = 0
        Dim conteggio As Integer = 0
        Dim mail As String = ""
        Dim contemail As Integer = 0
        Dim contUtenti As Integer = 0
        Dim contNOMAIL As Integer = 0

        ' Every write below appends, so deleting first makes each export start from an empty file.
        If System.IO.File.Exists(FolderBrowserDialog1.SelectedPath & "\Newsletter.txt") Then
            System.IO.File.Delete(FolderBrowserDialog1.SelectedPath & "\Newsletter.txt")
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim conta As Integer
        Dim commandoconta As OleDbCommand
        Dim sqlconta As String
        Dim datareaderconta As OleDbDataReader

#Region "Prendo gli indirizzi dell'anagrafica"

        ' The row count sets how many Reads the loop performs, and it is reported as the contact
        ' total.
        sqlconta = "SELECT count(*) FROM Anagrafica"
        commandoconta = New OleDbCommand(sqlconta, objConnection)
        datareaderconta = commandoconta.ExecuteReader
        datareaderconta.Read()

        conta = datareaderconta(0)
        datareaderconta.Close()

        contUtenti = conta

        ' With zero rows nothing is appended, so this method does not create Newsletter.txt.
        If conta > 0 Then
            Dim sq As String = "SELECT ID,mail1 FROM Anagrafica"
            Dim comando As OleDbCommand = New OleDbCommand(sq, objConnection)
            Dim dati As OleDbDataReader = comando.ExecuteReader
            Dim comando2 As OleDbCommand
            Dim dati2 As OleDbDataReader
            Dim controlloID As Integer

            ' One Read per counted row. The count and this select are two separate queries.
            For f = 0 To conta - 1
                dati.Read()

                controlloID = dati(0)
                ' Only spaces are trimmed from both ends. A null field becomes an empty string
                ' through ToString, so it falls through to the mail2 lookup.
                mail = dati(1).ToString().TrimEnd(" ").TrimStart(" ")

                If mail = "" Then
                    ' mail2 is fetched by a second query on the row's ID while the outer reader
                    ' stays open. The ID is an Integer, so it is concatenated into the SQL
                    ' directly.
                    sq = "SELECT mail2 FROM Anagrafica WHERE ID=" & controlloID & ""
                    comando2 = New OleDbCommand(sq, objConnection)
                    dati2 = comando2.ExecuteReader

                    dati2.Read()

                    mail = dati2(0).ToString.TrimEnd(" ").TrimStart(" ")

                    dati2.Close()
                End If

                If mail = "" Then
                    contNOMAIL = contNOMAIL + 1
                Else
                    ' Every address is followed by "; ", including the last one in a line.
                    System.IO.File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\Newsletter.txt", mail & "; ")
                    conteggio = conteggio + 1
                    conteggio1 = conteggio1 + 1
                    ' conteggio counts the addresses on the current line, and a line break follows
                    ' every 4th one. Example: addresses 1 to 4 form the first line and 5 to 8 the
                    ' second.
                    If conteggio = 4 Then
                        System.IO.File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\Newsletter.txt", vbNewLine)
                        conteggio = 0
                    End If
                    ' conteggio1 runs on its own and adds another break after every 20th address.
                    ' Because 20 is a multiple of 4, the 20th address gets two breaks, which
                    ' leaves a blank line after each block of five lines.
                    If conteggio1 = 20 Then
                        System.IO.File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\Newsletter.txt", vbNewLine)
                        conteggio1 = 0
                    End If
                    ' contemail ends equal to the number of addresses written to the file.
                    contemail = contemail + 1
                End If

            Next
            dati.Close()
        End If
        'LINEA FINALE!

        'Chiudo connessioni database.
        If objConnection.State = ConnectionState.Open Then
            ' Closed here so the next database step can open the connection again.
            objConnection.Close()
        End If
        ' Each row adds to exactly one of contemail and contNOMAIL, so contUtenti equals their
        ' sum. Example: 50 rows with 6 lacking both fields reports 44 addresses and 6 without.
        MsgBox("File esportato!" & Chr(13) & "Totale contatti:" & contUtenti & ". totoale mail:" & contemail & ". totale privi di mail:" & contNOMAIL & ".", MsgBoxStyle.Information)

        ' Opens the finished file in Notepad so the addresses can be copied.
        System.Diagnostics.Process.Start("notepad.exe", FolderBrowserDialog1.SelectedPath & "\Newsletter.txt")

#End Region
    End Sub

#End Region

#Region "CaricaSMTP"

    ''' <summary>
    ''' Loads the host from the SMTP table row with ID 0 into the SMTP field. When that row is
    ''' missing, a fixed default host is used instead.
    ''' </summary>
    Private Sub caricaSMTP()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'VERIFICA SE SONO PRESENTI DATI!
        Dim conta As Integer
        Dim sql As String = "SELECT count(*) FROM SMTP WHERE ID=0"
        Dim comando As OleDbCommand = New OleDbCommand(sql, objConnection)
        Dim dati As OleDbDataReader = comando.ExecuteReader

        dati.Read()
        conta = dati(0)
        dati.Close()

        ' Any matching row counts as present; the single-row select below uses whichever row the
        ' reader returns first.
        If conta > 0 Then
            'se sono presenti dati li carica!
            sql = "SELECT SMTP FROM SMTP WHERE ID=0"
            Dim comando2 As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim dati2 As OleDbDataReader = comando2.ExecuteReader
            dati2.Read()
            SMTP = dati2(0)
            dati2.Close()
        Else
            SMTP = "out.alice.it"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Fills the two sender boxes from DatiMail row ID 0: column 2 goes into TextBox1 and column 1
    ''' into TextBox2, which inviamail uses as the sender address. Called on Load and on every
    ''' CheckBox1 change.
    ''' </summary>
    Private Sub riempicampimittente()
#Region "Carica Dati Mittente"

        'APRO CONNESSIONE DATABASE.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'VERIFICA SE SONO PRESENTI DATI!
        Dim conta As Integer
        Dim sql As String = "SELECT count(*) FROM DatiMail WHERE ID=0"
        Dim comando As OleDbCommand = New OleDbCommand(sql, objConnection)
        Dim dati As OleDbDataReader = comando.ExecuteReader

        dati.Read()
        conta = dati(0)
        dati.Close()

        ' Data loads only when exactly one row matches. Zero or several rows give the placeholder
        ' text.
        If conta = 1 Then
            'se sono presenti dati li carica!
            sql = "SELECT * FROM DatiMail WHERE ID=0"
            Dim comando2 As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim dati2 As OleDbDataReader = comando2.ExecuteReader
            dati2.Read()

            ' Columns are read by position from SELECT *, so the column order of the DatiMail
            ' table decides which value lands in which box.
            TextBox1.Text = dati2(2).ToString
            TextBox2.Text = dati2(1).ToString

            dati2.Close()
        Else
            'altrimenti emette un messaggio di informazione.
            TextBox1.Text = "Non Specificato"
            ' The placeholder contains no "@", so inviamail refuses to send until a sender address
            ' is saved in DatiMail.
            TextBox2.Text = "Non Specificato"
        End If
        'CHIUDO CONNESSIONE
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

#End Region
    End Sub

#Region "Load"

    ''' <summary>
    ''' Order on Load: sender boxes, then the priority selection, then the SMTP host. Focus then
    ''' goes to the subject box.
    ''' </summary>
    Private Sub ScriviMailM_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        riempicampimittente()

        ' Index 1 is the second item of ComboBox1. invia_messaggio matches the chosen text against
        ' Alta, Normale and Bassa; any other text leaves the message at its default priority.
        ComboBox1.SelectedIndex = 1
        caricaSMTP()

        'IMPOSTO IL FOCUS!
        TextBox6.Focus()

    End Sub

#End Region

    ''' <summary>
    ''' Clears only the message body; subject and attachment keep their values.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        'CANCELLA CAMPO TESTO!
        TextBox3.Text = ""
    End Sub

#Region "INVIA E-MAIL"

    ''' <summary>
    ''' Sending runs on BackgroundWorker1 so the form stays responsive. A click while it is busy
    ''' only shows a message and does not start a second pass.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        'INVIO MAIL
        Dim r As Integer
        If BackgroundWorker1.IsBusy <> True Then
            BackgroundWorker1.RunWorkerAsync()
        Else
            r = MsgBox("Il processo di invio e-mail è in esecuzione.", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It reads the form fields once at the start, then for each checked
    ''' category table sends to every row's Mail1, falling back to Mail2. It logs one row in
    ''' Operazioni and reports how many messages were sent.
    ''' </summary>
    Private Sub inviamail()
        Dim ind_dest As String = ""

        'PRENDO I VALORI DALLE CELLE
        Dim ind_mitt As String = TextBox2.Text
        Dim file_allegato As String = TextBox7.Text
        Dim mail_oggetto As String = TextBox6.Text
        Dim mail_corpo As String = TextBox3.Text
        Dim x As Integer
        Dim conteggiomail As Integer = 0

        ' At least one of the four category boxes must be checked, otherwise only the closing
        ' message is shown.
        If CheckBox2.Checked = True Or CheckBox3.Checked = True Or CheckBox4.Checked = True Or CheckBox5.Checked = True Then

#Region "Controllo Correttezza mail"

            ' Collects the names of the checked categories, each followed by a space, for the log
            ' text.
            Dim nomecategoria As Object = ""

            ' The only check on the sender here is the presence of "@". Further validation happens
            ' when invia_messaggio builds a MailAddress, where a failure counts against that
            ' recipient.
            If ind_mitt.ToString.IndexOf("@") = -1 Then
                MsgBox("La mail specificata per il mittente" & Chr(13) & "non è conforme al formato degli indirizzi di posta elettronica." & Chr(13) & "Impossibile procedere!", MsgBoxStyle.Exclamation)
                Return
            Else

                ' Refreshes Connessione and StatoInternet just before they are tested.
                ConnessioneInternet()

                ' A connection through modem or LAN proceeds to sending. Any other connected
                ' state falls to the local-network message further down.
                If Connessione = True And (StatoInternet And 3) <> 0 Then
#Region "CLIENTI"

                    ' Clienti are read from the Anagrafica table.
                    If CheckBox2.Checked = True Then

                        nomecategoria = "Clienti "

                        If objConnection.State = ConnectionState.Closed Then
                            objConnection.Open()
                        End If

                        Dim contabilari As String
                        Dim sql As String
                        Dim commando As OleDbCommand
                        Dim datareader As OleDbDataReader

                        'prendo il conteggio delle mail clienti da inviare...
                        sql = "SELECT count(*) FROM Anagrafica WHERE 1"
                        commando = New OleDbCommand(sql, objConnection)
                        datareader = commando.ExecuteReader
                        datareader.Read()

                        ' The count is stored in a String variable and converted implicitly when
                        ' it is added and compared below.
                        contabilari = datareader(0)
                        datareader.Close() 'chiudo connessione

                        ' conteggiomail first counts every row and is reduced below for rows with
                        ' no address. Example: 10 rows, 2 with both fields empty, leaves 8.
                        conteggiomail = conteggiomail + contabilari

                        If contabilari > 0 Then

                            sql = "SELECT Mail1,Mail2 FROM Anagrafica WHERE 1"
                            commando = New OleDbCommand(sql, objConnection)
                            datareader = commando.ExecuteReader

                            For x = 0 To contabilari - 1

                                datareader.Read()
                                ind_dest = datareader(0).ToString

                                ' Addresses are not trimmed here, unlike in the export, so a field
                                ' holding only spaces counts as an address and is passed to
                                ' invia_messaggio.
                                If ind_dest = "" Then
                                    ind_dest = datareader(1).ToString
                                End If

                                If ind_dest <> "" Then
                                    ' Each call sends one message and waits for it to finish.
                                    ' Failures are recorded in the form fields and do not stop the
                                    ' loop.
                                    invia_messaggio(ind_dest, ind_mitt, file_allegato, mail_oggetto, mail_corpo)
                                Else
                                    conteggiomail = conteggiomail - 1
                                End If

                            Next

                            datareader.Close() 'chiudo connessione

                        End If

                        ' The connection is closed after each category, and the next block reopens
                        ' it.
                        If objConnection.State = ConnectionState.Open Then
                            objConnection.Close()
                        End If

                    End If

#End Region
#Region "DIPENDENTI"

                    ' Same pattern as the Clienti block, on the Dipendenti table.
                    If CheckBox3.Checked = True Then

                        ' Appends to the names collected so far, so the log lists every checked
                        ' category.
                        nomecategoria = nomecategoria & "Dipendenti "

                        If objConnection.State = ConnectionState.Closed Then
                            objConnection.Open()
                        End If

                        Dim contabilari2 As String
                        Dim sql2
                        Dim commando2 As OleDbCommand
                        Dim datareader2 As OleDbDataReader

                        'prendo il conteggio delle mail da inviare...
                        sql2 = "SELECT count(*) FROM Dipendenti WHERE 1"
                        commando2 = New OleDbCommand(sql2, objConnection)
                        datareader2 = commando2.ExecuteReader
                        datareader2.Read()

                        contabilari2 = datareader2(0)
                        datareader2.Close() 'chiudo connessione

                        ' Adds this table's rows to the running total across categories.
                        conteggiomail = conteggiomail + contabilari2 'PER DATI RIEPILOGATIVI.

                        If contabilari2 > 0 Then

                            sql2 = "SELECT Mail1,Mail2 FROM Dipendenti WHERE 1"
                            commando2 = New OleDbCommand(sql2, objConnection)
                            datareader2 = commando2.ExecuteReader

                            For x = 0 To contabilari2 - 1

                                datareader2.Read()
                                ind_dest = datareader2(0).ToString

                                If ind_dest = "" Then
                                    ind_dest = datareader2(1).ToString
                                End If

                                If ind_dest <> "" Then
                                    invia_messaggio(ind_dest, ind_mitt, file_allegato, mail_oggetto, mail_corpo)
                                Else
                                    conteggiomail = conteggiomail - 1
                                End If

                            Next

                            datareader2.Close() 'chiudo connessione

                        End If

                        If objConnection.State = ConnectionState.Open Then
                            objConnection.Close()
                        End If

                    End If

#End Region
#Region "FORNITORI"

                    ' Same pattern as the Clienti block, on the Fornitori table.
                    If CheckBox4.Checked = True Then

                        nomecategoria = nomecategoria & "Fornitori "

                        If objConnection.State = ConnectionState.Closed Then
                            objConnection.Open()
                        End If

                        Dim contabilari3 As String
                        Dim sql3
                        Dim commando3 As OleDbCommand
                        Dim datareader3 As OleDbDataReader

                        'prendo il conteggio delle mail da inviare...
                        sql3 = "SELECT count(*) FROM Fornitori WHERE 1"
                        commando3 = New OleDbCommand(sql3, objConnection)
                        datareader3 = commando3.ExecuteReader
                        datareader3.Read()

                        contabilari3 = datareader3(0)
                        datareader3.Close() 'chiudo connessione

                        conteggiomail = conteggiomail + contabilari3

                        If contabilari3 > 0 Then

                            sql3 = "SELECT Mail1,Mail2 FROM Fornitori WHERE 1"
                            commando3 = New OleDbCommand(sql3, objConnection)
                            datareader3 = commando3.ExecuteReader

                            For x = 0 To contabilari3 - 1

                                datareader3.Read()
                                ind_dest = datareader3(0).ToString

                                If ind_dest = "" Then
                                    ind_dest = datareader3(1).ToString
                                End If

                                If ind_dest <> "" Then
                                    invia_messaggio(ind_dest, ind_mitt, file_allegato, mail_oggetto, mail_corpo)
                                Else
                                    conteggiomail = conteggiomail - 1
                                End If

                            Next

                            datareader3.Close() 'chiudo connessione

                        End If

                        'Chiudo connessione database.
                        If objConnection.State = ConnectionState.Open Then
                            objConnection.Close()
                        End If

                    End If

#End Region
#Region "Rappresentanti"

                    ' Same pattern as the Clienti block, on the Rappresentanti table.
                    If CheckBox5.Checked = True Then

                        nomecategoria = nomecategoria & "Rappresentanti "

                        If objConnection.State = ConnectionState.Closed Then
                            objConnection.Open()
                        End If

                        Dim contabilari4 As String
                        Dim sql4
                        Dim commando4 As OleDbCommand
                        Dim datareader4 As OleDbDataReader

                        'prendo il conteggio delle mail da inviare...
                        sql4 = "SELECT count(*) FROM Rappresentanti WHERE 1"
                        commando4 = New OleDbCommand(sql4, objConnection)
                        datareader4 = commando4.ExecuteReader
                        datareader4.Read()

                        contabilari4 = datareader4(0)
                        datareader4.Close() 'chiudo connessione

                        conteggiomail = conteggiomail + contabilari4

                        If contabilari4 > 0 Then

                            sql4 = "SELECT Mail1,Mail2 FROM Rappresentanti WHERE 1"
                            commando4 = New OleDbCommand(sql4, objConnection)
                            datareader4 = commando4.ExecuteReader

                            For x = 0 To contabilari4 - 1

                                datareader4.Read()
                                ind_dest = datareader4(0).ToString

                                If ind_dest = "" Then
                                    ind_dest = datareader4(1).ToString
                                End If

                                If ind_dest <> "" Then
                                    invia_messaggio(ind_dest, ind_mitt, file_allegato, mail_oggetto, mail_corpo)
                                Else
                                    conteggiomail = conteggiomail - 1
                                End If

                            Next

                            datareader4.Close() 'chiudo connessione

                        End If

                        'Chiudo connessione database.
                        If objConnection.State = ConnectionState.Open Then
                            objConnection.Close()
                        End If

                    End If

#End Region

                    'Apro la connessione al database.
                    If objConnection.State = ConnectionState.Closed Then
                        ' Reopened for the single log insert after all categories are done.
                        objConnection.Open()
                    End If

                    Dim sql5 As String
                    Dim commando5 As OleDbCommand
                    Dim datareader5 As OleDbDataAdapter

                    'se non ci sono errori procede nella compilazione della mail a tutti!

                    Dim allegatoChiaro As String = Principale.TextBox6.Text

                    ' Form controls are reached through Invoke because this code runs on the
                    ' worker thread. Quotes in the two sender boxes are doubled here and restored
                    ' by the matching Invoke after the insert.
                    Me.Invoke(New MethodInvoker(Sub()
                                                    TextBox1.Text = TextBox1.Text.Replace("'", "''")
                                                    TextBox2.Text = TextBox2.Text.Replace("'", "''")
                                                End Sub))

                    ' Date, time and category names are concatenated into the SQL, while the user
                    ' comes from Principale.TextBox6 through the single "?" marker, which OleDb
                    ' binds by position. Example: at 9:05, Now.Minute gives 5, so the stored time
                    ' reads 9:5.
                    sql5 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Inviata Mail a Tutti i" & nomecategoria & "',?);"
                    commando5 = New OleDbCommand(sql5, objConnection)
                    commando5.Parameters.AddWithValue("@Utente", allegatoChiaro)
                    datareader5 = commando5.ExecuteScalar

                    Me.Invoke(New MethodInvoker(Sub()
                                                    TextBox1.Text = TextBox1.Text.Replace("''", "'")
                                                    TextBox2.Text = TextBox2.Text.Replace("''", "'")
                                                End Sub))

                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If
                    ' Example: 8 attempted and 2 failed reports 6 of 8 with the failed addresses.
                    ' Both failure fields are then cleared so the next run starts from zero.
                    If ImpossibileMail > 0 Then
                        MsgBox("Inviate " & conteggiomail - ImpossibileMail & " su " & conteggiomail & " e-mail." & Chr(13) & "Impossibile inoltrare l'e-mail a " & DestimatariImpossibili & "." & Chr(13) & "Riprovare in seguito.", MsgBoxStyle.Critical)
                        ImpossibileMail = 0
                        DestimatariImpossibili = ""
                    Else
                        ' Without failures, every attempted address is reported as sent.
                        MsgBox("Inviate Correttamente tutte le " & conteggiomail & " e-mail.", MsgBoxStyle.Information)
                    End If

                ElseIf Connessione = True And (Not StatoInternet = 81) And (Not StatoInternet = 18) Then
                    'Stato Internet = connesso alla rete, ma non ad internet.
                    MsgBox("Impossibile inoltrare l'e-mail al server." & Chr(13) & "Il computer è collegato ad una rete locale" & Chr(13) & "ma non ha acesso ad Internet." & Chr(13) & Chr(13) & "Stato Rete: " & StatoInternet, MsgBoxStyle.Critical)
                Else
                    'Stato Internet = Non connesso alla rete.
                    MsgBox("Impossibile inoltrare l'e-mail al server." & Chr(13) & "Il computer non risulta collegato ad Internet." & Chr(13) & Chr(13) & "Stato rete: " & StatoInternet, MsgBoxStyle.Critical)
                End If

#End Region

            End If

        Else

            ' Reached when no category is checked; nothing is read or sent.
            MsgBox("Selezionare almeno una delle categorie a cui inviare le mail", MsgBoxStyle.Exclamation)

        End If

    End Sub

    ''' <summary>
    ''' Builds and sends one message. Building and sending are inside the Try, so an invalid
    ''' address is counted as a failure like a failed send.
    ''' </summary>
    Private Sub invia_messaggio(ByVal indirizzoDestinatario, ByVal indirizzoMittente, ByVal fileAllegato, ByVal mailOggetto, ByVal mailCorpo)

        Dim e_mail As New MailMessage()
        ' A new client is created per message, using the host loaded at startup. It is disposed in
        ' Finally together with the message, and disposing the message also releases any
        ' attachment it holds.
        Dim clientSmtp As New SmtpClient(SMTP)
        Try
            e_mail.From = New MailAddress(indirizzoMittente)
            e_mail.To.Add(indirizzoDestinatario)
            ' Texts other than the three listed leave the message at its default priority.
            Select Case ComboBox1.Text
                Case "Alta"
                    e_mail.Priority = MailPriority.High
                Case "Normale"
                    e_mail.Priority = MailPriority.Normal
                Case "Bassa"
                    e_mail.Priority = MailPriority.Low
            End Select

            e_mail.Subject = mailOggetto
            e_mail.Body = mailCorpo

            Dim allegato As System.Net.Mail.Attachment
            ' A missing attachment file is skipped, and the message is sent without it.
            If Not (fileAllegato = "") Then
                If IO.File.Exists(fileAllegato) Then
                    allegato = New System.Net.Mail.Attachment(fileAllegato)
                    e_mail.Attachments.Add(allegato)
                End If
            End If

            clientSmtp.Send(e_mail)
        Catch ex As Exception
            ' Any exception from building or sending lands here. The address is appended as "
            ' address;", which is the form inviamail shows in its failure message.
            ImpossibileMail = ImpossibileMail + 1
            DestimatariImpossibili = DestimatariImpossibili & " " & indirizzoDestinatario & ";"
        Finally
            e_mail.Dispose()
            clientSmtp.Dispose()
        End Try

    End Sub


#End Region

#Region "CANCELLA ALLEGATO"

    ''' <summary>
    ''' Clearing the path means invia_messaggio skips the attachment.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        TextBox7.Text = ""
    End Sub

#End Region

    ''' <summary>
    ''' FileName is cleared so the dialog opens without the previous choice. Only OK updates
    ''' TextBox7.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Tutti(*.*)|*.*"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox7.Text = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Every key press is swallowed, so the priority can be changed only by picking from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' At exactly 30000 characters, any key except Backspace (code 8) is rejected and the
        ' counter turns red. Only key presses are checked here.
        If TextBox3.TextLength = 30000 And Not Asc(e.KeyChar) = 8 Then
            Label8.ForeColor = Color.Red
            Label8.Text = "(" & TextBox3.TextLength & "/30000) Limite massimo!!!"
            Beep()
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox3_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox3.TextChanged
        ' Orange marks reaching the limit. The label text is rebuilt on every change, which
        ' replaces the red warning set in KeyPress.
        If TextBox3.TextLength = 30000 Then
            Label8.ForeColor = Color.Orange
        Else
            Label8.ForeColor = Color.Black
        End If
        Label8.Text = "(" & TextBox3.TextLength & "/30000)"
    End Sub

    ''' <summary>
    ''' Closing before Show and setting Principale as MDI parent makes the DatiMail window reopen
    ''' inside the main window.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        DatiMail.Close()
        DatiMail.MdiParent = Principale
        DatiMail.Show()
    End Sub

#Region "CheckBox"

    ''' <summary>
    ''' Each toggle reloads the sender boxes from DatiMail row ID 0, picking up anything saved there
    ''' since Load.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempicampimittente()
    End Sub

#End Region

    ''' <summary>
    ''' Runs inviamail on the worker thread, so every message box it raises is also shown from that
    ''' thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        inviamail()
    End Sub

End Class
