' Loads stored options and remote-server settings from the local Access database at the path in
' TextBox5, backs that database up, shows a birthday notice and reports this installation to a
' remote MySQL server. SystemINTERNET fills the TextBoxi fields (address, database, user, password
' and the area flags). The backup, the birthday notice and the mysqldump command line read those
' fields, so SystemINTERNET has to run before them. The backup methods write into the AutoBackup
' folder under the startup path, either by running mysqldump.exe against the remote server or by
' copying the local .mdb file. Connectivity checks go through ConnessioneInternet, which sets
' Connessione and StatoInternet.
Imports System.Net.Mail
Imports System.IO
Imports System.Data.OleDb
Imports System.Net
Imports System.Threading
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Math
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office
Imports System.Drawing.Imaging
Imports IMAPI_CDBurner

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs five option queries in a fixed order on a private connection. Each result goes into its
    ''' own text box as soon as it is read, so a failure partway through leaves the earlier boxes
    ''' updated and the later ones untouched.
    ''' </summary>
    Private Sub CaricaOpzioni()
        ' This connection is separate from objConnection and is opened and closed inside this
        ' method. It points at whatever file path TextBox5 holds.
        Dim myConn2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If myConn2.State = ConnectionState.Closed Then myConn2.Open()

            Dim sSQL2 As String
            Dim command As OleDb.OleDbCommand
            Dim sqlQuery As String

            sSQL2 = "SELECT Stato1 FROM TORVALIOOpzioni WHERE Descrizione='AutoCodIntEst'"
            Dim myCommand2 As New OleDb.OleDbCommand(sSQL2, myConn2)
            Dim myReader2 As OleDbDataReader
            myReader2 = myCommand2.ExecuteReader
            ' The result of Read is ignored. If no option row has this Descrizione, Item(0) throws
            ' and control jumps to the Catch, so none of the later options are loaded.
            myReader2.Read()
            ' A DBNull field cannot convert to String, so a null Stato1 also ends the method in
            ' the Catch.
            Dim risp As String = myReader2.Item(0)
            myReader2.Close()
            TextBoxAutoCodEstInt.Text = risp

            sSQL2 = "SELECT Stato1 FROM TORVALIOOpzioni WHERE Descrizione='AvvisoCompleanni'"
            command = New OleDb.OleDbCommand(sSQL2, myConn2)
            Dim myReader12 As OleDbDataReader
            myReader12 = command.ExecuteReader
            myReader12.Read()
            risp = myReader12.Item(0)
            myReader12.Close()
            TextOpzioneCompleanni.Text = risp

            sSQL2 = "SELECT Stato1 FROM TORVALIOOpzioni WHERE Descrizione='AutoSaveDB'"
            command = New OleDb.OleDbCommand(sSQL2, myConn2)
            Dim myReader122 As OleDbDataReader
            myReader122 = command.ExecuteReader
            myReader122.Read()
            risp = myReader122.Item(0)
            myReader122.Close()
            TextAutoSaveDB.Text = risp

            ' Only the row with ID 0 is read. Columns 1 to 4 go to IVA1 to IVA4 in column order,
            ' and column 0 is not used.
            sqlQuery = "SELECT * FROM IvaOpzioni WHERE ID=0"
            command = New OleDb.OleDbCommand(sqlQuery, myConn2)

            Dim Reader2 As OleDbDataReader = command.ExecuteReader()
            Reader2.Read()
            IVA1.Text = Reader2.Item(1)
            IVA2.Text = Reader2.Item(2)
            IVA3.Text = Reader2.Item(3)
            IVA4.Text = Reader2.Item(4)
            Reader2.Close()

            sSQL2 = "SELECT Stato1 FROM TORVALIOOpzioni WHERE Descrizione='PrecedenzaListini'"
            Dim myCommand21 As New OleDb.OleDbCommand(sSQL2, myConn2)
            Dim myReader21 As OleDbDataReader
            myReader21 = myCommand21.ExecuteReader
            myReader21.Read()
            risp = myReader21.Item(0)
            myReader21.Close()
            TextBoxPListini.Text = risp

            If myConn2.State = ConnectionState.Open Then myConn2.Close()
        Catch ex As Exception
            If myConn2.State = ConnectionState.Open Then myConn2.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when Windows reports no network or when any probe throws. Otherwise a
    ''' successful ping returns True. If the ping fails without throwing, a plain HTTP request is
    ''' tried, and getting any response also returns True.
    ''' </summary>
    Public Function ConnectionOn() As Boolean
        Dim myUrl As New System.Uri("http://www.google.com/")
        Dim myWebRequest As System.Net.WebRequest
        ' The request object is created before the network check, but it is only sent in the
        ' fallback branch after a failed ping.
        myWebRequest = System.Net.WebRequest.Create(myUrl)
        Dim myWebResponse As System.Net.WebResponse

        If My.Computer.Network.IsAvailable Then
            Try
                ' A host that does not answer pings can still count as online, because the HTTP
                ' fallback decides in that case.
                If My.Computer.Network.Ping("www.google.com") Then
                    Return True
                Else
                    myWebResponse = myWebRequest.GetResponse()
                    myWebResponse.Close()
                    myWebRequest = Nothing
                    Return True
                End If
            Catch ex As Exception
                myWebRequest = Nothing
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes one backup per call unless NoCod is 1. In remote mode, after the user confirms, it
    ''' runs mysqldump and copies the .mdb file only if no dump file appears. In local mode it
    ''' copies the .mdb file. EsportaPics follows in both modes.
    ''' </summary>
    Private Sub SalvataggioAUTOMATICO3()
        If NoCod = 1 Then
            Exit Sub
        End If

        Try
            Dim nomemdb, nomesql As String
            Dim nomeStringaMDB(5), nomeStringaSQL(5) As String

            ' The stamp has no zero padding. Month 1, day 12 and month 11, day 2 both give the
            ' same date part, and the millisecond suffix (0 to 999) is what mostly keeps names
            ' apart.
            nomeStringaMDB(0) = DateTime.Today.Year.ToString
            nomeStringaMDB(1) = DateTime.Today.Month.ToString
            nomeStringaMDB(2) = DateTime.Today.Day.ToString
            nomeStringaMDB(3) = "-"
            nomeStringaMDB(4) = DateTime.Now.Millisecond.ToString
            nomeStringaMDB(5) = ".mdb"
            nomemdb = String.Concat(nomeStringaMDB)

            ' Millisecond is read again here, so the .sql name and the .mdb name can end in
            ' different numbers.
            nomeStringaSQL(0) = DateTime.Today.Year.ToString
            nomeStringaSQL(1) = DateTime.Today.Month.ToString
            nomeStringaSQL(2) = DateTime.Today.Day.ToString
            nomeStringaSQL(3) = "-"
            nomeStringaSQL(4) = DateTime.Now.Millisecond.ToString
            nomeStringaSQL(5) = ".sql"
            nomesql = String.Concat(nomeStringaSQL)

            ' The backup goes ahead only when controlli returns 0. Any other value shows the
            ' database-problem message instead.
            If controlli() = 0 Then
                ' TextBoxiSystem is "1" only after SystemINTERNET found an active iNET row. That
                ' selects the remote dump path. Any other value falls back to a plain file copy.
                If TextBoxiSystem.Text = "1" Then
                    If MsgBox("L'esportazione dei dati dal server remoto potrebbe richiedere molto tempo. Proseguire?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' The executable path and the -r output path are each wrapped in quotes,
                        ' so spaces in the startup path are fine. User, password, host and
                        ' database are appended unquoted. The -r option makes mysqldump write
                        ' straight to AutoBackup\nomesql.
                        Dim exportCommand As String = String.Concat(New String() {Chr(34) & Application.StartupPath, "\mysqldump.exe",
                                                                                  Chr(34) & " --user=" & TextBoxiUser.Text, " --password=" & TextBoxiPassword.Text, " --host=" & TextBoxiIndirizzo.Text, " " & TextBoxiDatabase.Text, " -r " & Chr(34) & Application.StartupPath, "\AutoBackup\", nomesql, Chr(34)})

                        ' With Wait set to True and a timeout of -1, the UI thread is blocked
                        ' until mysqldump exits.
                        Shell(exportCommand, AppWinStyle.Hide, True, -1)

                        ' If the dump produced the file, nothing else is copied. Otherwise the
                        ' local database is copied under the .mdb name and OneSave is set.
                        If File.Exists(Application.StartupPath & "\AutoBackup\" & nomesql) Then

                        Else
                            If Directory.Exists(Application.StartupPath & "\AutoBackup") Then
                            Else
                                Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                            End If

                            ' The third argument True lets File.Copy overwrite an existing file of
                            ' the same name.
                            File.Copy(TextBox5.Text, Application.StartupPath & "\AutoBackup\" & nomemdb, True)
                            ' OneSave is set only when the .mdb copy was made. A successful dump
                            ' leaves it unchanged.
                            OneSave = 1
                        End If

                        ' This runs whether the dump or the copy produced the backup, but only
                        ' when the user answered Yes.
                        EsportaPics()

                    End If
                Else
                    ' Because the name ends in the current millisecond, a file with this exact
                    ' name rarely exists already, so the copy almost always happens.
                    If File.Exists(Application.StartupPath & "\AutoBackup\" & nomemdb) Then

                    Else

                        If Directory.Exists(Application.StartupPath & "\AutoBackup") Then
                        Else
                            Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                        End If

                        File.Copy(TextBox5.Text, Application.StartupPath & "\AutoBackup\" & nomemdb, True)
                        OneSave = 1
                        MsgBox("Una copia del DataBase è stata esportata nella cartella:" & vbCrLf & Application.StartupPath & "\AutoBackup" & vbCrLf & "Nome file: " & nomemdb & vbCrLf & vbCrLf & "Per una maggiore sicurezza si consiglia di salvare le esportazioni del DataBase su un SUPPORTO ESTERNO (ex. penna USB)", vbInformation)
                    End If

                    ' EsportaPics runs here even when the copy was skipped because the file
                    ' already existed.
                    EsportaPics()
                End If
            Else
                ' ReFunControlli is still reset after this message, because the reset below sits
                ' outside the If.
                MsgBox("Problema al DataBase!", vbExclamation)
            End If

            ' Reset on every path that does not throw, including when controlli fails. An
            ' exception skips this reset and shows a message.
            ReFunControlli = 0

        Catch ex As Exception
            MsgBox("Salvataggio automatico del DataBase non riuscito:" & vbCrLf & ex.Message, vbExclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as SalvataggioAUTOMATICO3, with three differences: there is no NoCod
    ''' guard, EsportaPics is never called, and the Catch is empty, so a failed backup gives no
    ''' message.
    ''' </summary>
    Private Sub SalvataggioAUTOMATICO3_OLD()
        Try
            Dim nomemdb, nomesql As String
            Dim nomeStringaMDB(5), nomeStringaSQL(5) As String

            nomeStringaMDB(0) = DateTime.Today.Year.ToString
            nomeStringaMDB(1) = DateTime.Today.Month.ToString
            nomeStringaMDB(2) = DateTime.Today.Day.ToString
            nomeStringaMDB(3) = "-"
            nomeStringaMDB(4) = DateTime.Now.Millisecond.ToString
            nomeStringaMDB(5) = ".mdb"
            nomemdb = String.Concat(nomeStringaMDB)

            nomeStringaSQL(0) = DateTime.Today.Year.ToString
            nomeStringaSQL(1) = DateTime.Today.Month.ToString
            nomeStringaSQL(2) = DateTime.Today.Day.ToString
            nomeStringaSQL(3) = "-"
            nomeStringaSQL(4) = DateTime.Now.Millisecond.ToString
            nomeStringaSQL(5) = ".sql"
            nomesql = String.Concat(nomeStringaSQL)

            If controlli() = 0 Then
                If TextBoxiSystem.Text = "1" Then
                    If MsgBox("L'esportazione dei dati dal server remoto potrebbe richiedere molto tempo. Proseguire?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Here the dump is written under nomemdb, so the file has the .mdb
                        ' extension. The existence check that follows looks for that same name, so
                        ' a successful dump stops the local copy.
                        Dim exportCommand As String = String.Concat(New String() {Chr(34) & Application.StartupPath, "\mysqldump.exe",
                                                                                  Chr(34) & " --user=" & TextBoxiUser.Text, " --password=" & TextBoxiPassword.Text, " --host=" & TextBoxiIndirizzo.Text, " " & TextBoxiDatabase.Text, " -r " & Chr(34) & Application.StartupPath, "\AutoBackup\", nomemdb, Chr(34)})

                        Shell(exportCommand, AppWinStyle.Hide, True, -1)

                        If File.Exists(Application.StartupPath & "\AutoBackup\" & nomemdb) Then

                        Else
                            If Directory.Exists(Application.StartupPath & "\AutoBackup") Then
                            Else
                                Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                            End If

                            File.Copy(TextBox5.Text, Application.StartupPath & "\AutoBackup\" & nomemdb, True)
                            OneSave = 1
                        End If
                    End If
                Else
                    If File.Exists(Application.StartupPath & "\AutoBackup\" & nomemdb) Then

                    Else

                        If Directory.Exists(Application.StartupPath & "\AutoBackup") Then
                        Else
                            Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                        End If

                        File.Copy(TextBox5.Text, Application.StartupPath & "\AutoBackup\" & nomemdb, True)
                        OneSave = 1
                        MsgBox("Una copia del DataBase è stata esportata nella cartella:" & vbCrLf & Application.StartupPath & "\AutoBackup" & vbCrLf & "Nome file: " & nomemdb & vbCrLf & vbCrLf & "Per una maggiore sicurezza si consiglia di salvare le esportazioni del DataBase su un SUPPORTO ESTERNO (ex. penna USB)", vbInformation)
                    End If
                End If
            Else
                MsgBox("Problema al DataBase!", vbExclamation)
            End If

            ReFunControlli = 0

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when mysqldump.exe is in the startup folder. Otherwise it refreshes the
    ''' connection state through ConnessioneInternet. If the machine is online with one of the
    ''' listed StatoInternet codes, it starts BackgroundWorker7 unless that worker is already busy.
    ''' If not, it gives a critical warning and disables the Merce menu item.
    ''' </summary>
    Private Sub Controllomysqldump()
        If File.Exists(Application.StartupPath & "\mysqldump.exe") Then
        Else
            ConnessioneInternet()
            ' This list of accepted StatoInternet codes includes 86. The list in ControlloOnLine
            ' does not.
            If Connessione = True And (StatoInternet = 81 Or StatoInternet = 18 Or StatoInternet = 82 Or StatoInternet = 86) Then
                If BackgroundWorker7.IsBusy = False Then BackgroundWorker7.RunWorkerAsync()
            Else
                ' controlloMySqlN makes the warning and the menu disabling happen once, because it
                ' stays 1 after the first time.
                If controlloMySqlN = 0 Then
                    MsgBox("ATTENZIONE!!!" & Chr(13) & "Impossibile trovare il file mysqldump.exe" & Chr(13) & Chr(13) & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & Chr(13) & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                    MerceToolStripMenuItem.Enabled = False
                    controlloMySqlN = 1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Connects to the remote MySQL database using the TextBoxi fields and goes through every
    ''' Anagrafica row ordered by Cognome. It collects the rows whose stored birth month and day
    ''' match today's, and shows one message box only if at least one name was added. Any error
    ''' closes the connection and is ignored.
    ''' </summary>
    Private Sub icompleanni()
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try

            Dim OggiData As DateTime = DateTime.Now.Date

            Dim DataTemp, BirthdayDate As DateTime
            Dim MeseBirth, GiornoBirth As Integer
            ' The header uses the first ten characters of the culture-formatted current timestamp.
            ' A string shorter than ten characters throws and ends in the Catch.
            Dim NomiCompleanni As String = "Compleanni di oggi " & DateTime.Now.ToString.Substring(0, 10) & " :" & Chr(13) & Chr(13)
            ' The header length is kept so the code can tell later whether any name was appended.
            Dim lunghezzaIntestazione As Integer = NomiCompleanni.Length

            If conn.State = ConnectionState.Closed Then conn.Open()
            Dim sqlQuery As Object
            Dim command As MySql.Data.MySqlClient.MySqlCommand
            Dim Reader As MySql.Data.MySqlClient.MySqlDataReader
            Dim conto As Integer


            ' The row count is read first, and the loop below calls Read exactly that many times
            ' without checking its result. It therefore depends on the second query returning at
            ' least that many rows.
            sqlQuery = "SELECT Count(*) FROM Anagrafica"
            command = New MySql.Data.MySqlClient.MySqlCommand(sqlQuery, conn)

            Reader = command.ExecuteReader()
            Reader.Read()
            conto = Reader.Item(0)
            Reader.Close()


            ' When the table is empty, no message is shown and the connection is simply closed.
            If conto > 0 Then
                Dim command2 As MySql.Data.MySqlClient.MySqlCommand
                Dim Reader2 As MySql.Data.MySqlClient.MySqlDataReader
                sqlQuery = "SELECT * FROM Anagrafica ORDER BY Cognome"
                command2 = New MySql.Data.MySqlClient.MySqlCommand(sqlQuery, conn)

                Reader2 = command2.ExecuteReader()
                For i As Integer = 0 To conto - 1
                    Reader2.Read()
                    ' Column 5 must convert with CDate. A null or unparsable value throws and ends
                    ' the whole notice through the Catch.
                    DataTemp = CDate(Reader2.Item(5))
                    ' The month/day/year string is parsed with the current culture. When it
                    ' parses, the stored month and day are compared directly. When it fails (for
                    ' example 15 March gives "3/15/1980", which fails where the day is read
                    ' first), the stored month and day are also compared directly.
                    If Date.TryParse((DataTemp.Month.ToString & "/" & DataTemp.Day.ToString & "/" & DataTemp.Year.ToString), BirthdayDate) Then
                        MeseBirth = DataTemp.Day
                        GiornoBirth = DataTemp.Month
                    Else
                        GiornoBirth = DataTemp.Month
                        MeseBirth = DataTemp.Day
                    End If
                    ' GiornoBirth is compared with today's month and MeseBirth with today's day,
                    ' because both branches above store the month in GiornoBirth.
                    If (OggiData.Month = GiornoBirth And OggiData.Day = MeseBirth) Then
                        ' A non-blank column 1 is shown in parentheses before columns 2 and 3. For
                        ' values A, B and C the entry is "(A)B C; ". A blank column 1 gives "B C;
                        ' ".
                        If Reader2.Item(1).ToString().TrimEnd(" "c).Length > 0 Then
                            NomiCompleanni = NomiCompleanni & "(" & Reader2.Item(1).ToString() & ")" & Reader2.Item(2).ToString() & " " & Reader2.Item(3).ToString() & "; "
                        Else
                            NomiCompleanni = NomiCompleanni & Reader2.Item(2).ToString() & " " & Reader2.Item(3).ToString() & "; "
                        End If
                    End If
                Next
                ' The check happens before the closing greeting is appended, so the greeting alone
                ' never triggers the message.
                Dim conNomi As Boolean = NomiCompleanni.Length > lunghezzaIntestazione
                NomiCompleanni = NomiCompleanni & Chr(13) & "Tanti Auguri anche da TORVALIO!"
                If conNomi Then
                    MsgBox(NomiCompleanni, MsgBoxStyle.Information, "Avviso Compleanni")
                End If
                ' The reader stays open while the modal message box is showing and is closed only
                ' after the user dismisses it.
                Reader2.Close()
            End If

            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Works on the shared objConnection and has no Try, so exceptions reach the caller. When an
    ''' active iNET row exists, it fills the remote connection fields and the six area flags and
    ''' returns True. Otherwise it sets every flag box to "0" and returns False.
    ''' </summary>
    Public Function SystemINTERNET() As Boolean
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlQuery As Object
        Dim command As OleDb.OleDbCommand
        Dim Reader As OleDb.OleDbDataReader
        Dim conto As Integer = 0

        sqlQuery = "SELECT Count(*) FROM Table19 WHERE CODICE='iNET' AND CampoA1='ON'"
        command = New OleDb.OleDbCommand(sqlQuery, objConnection)
        Reader = command.ExecuteReader()
        Reader.Read()
        conto = Reader.Item(0)
        Reader.Close()

        If conto > 0 Then
            ' Only the first matching row is used. CampoA2 to A5 give address, database, user and
            ' password. CampoA6 to A11 give the flags for Anagrafica, Merce, Preventivi,
            ' Contabilità, Scadenzario and Account, in that order.
            sqlQuery = "SELECT CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,CampoA7,CampoA8,CampoA9,CampoA10,CampoA11 FROM Table19 WHERE CODICE='iNET' AND CampoA1='ON'"
            Dim command1 As OleDb.OleDbCommand = New OleDb.OleDbCommand(sqlQuery, objConnection)
            Dim Reader1 As OleDb.OleDbDataReader = command1.ExecuteReader()

            Reader1.Read()
            TextBoxiIndirizzo.Text = Reader1.Item(0).ToString
            TextBoxiDatabase.Text = Reader1.Item(1).ToString
            TextBoxiUser.Text = Reader1.Item(2).ToString
            TextBoxiPassword.Text = Reader1.Item(3).ToString
            TextBoxiSystem.Text = "1"
            ' Only the exact text "SI" turns a flag on. Any other value, including "si" or an
            ' empty field, gives "0".
            If Reader1.Item(4).ToString = "SI" Then
                TextBoxiAnagrafica.Text = "1"
            Else
                TextBoxiAnagrafica.Text = "0"
            End If
            If Reader1.Item(5).ToString = "SI" Then
                TextBoxiMerce.Text = "1"
            Else
                TextBoxiMerce.Text = "0"
            End If
            If Reader1.Item(6).ToString = "SI" Then
                TextBoxiPreventivi.Text = "1"
            Else
                TextBoxiPreventivi.Text = "0"
            End If
            If Reader1.Item(7).ToString = "SI" Then
                TextBoxiContabilità.Text = "1"
            Else
                TextBoxiContabilità.Text = "0"
            End If
            If Reader1.Item(8).ToString = "SI" Then
                TextBoxiScadenzario.Text = "1"
            Else
                TextBoxiScadenzario.Text = "0"
            End If
            If Reader1.Item(9).ToString = "SI" Then
                TextBoxiAccount.Text = "1"
            Else
                TextBoxiAccount.Text = "0"
            End If

            Reader1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            SystemINTERNET = True
        Else
            ' The address, database, user and password boxes are not cleared here, so they keep
            ' whatever they held before.
            TextBoxiSystem.Text = "0"
            TextBoxiAnagrafica.Text = "0"
            TextBoxiMerce.Text = "0"
            TextBoxiContabilità.Text = "0"
            TextBoxiPreventivi.Text = "0"
            TextBoxiScadenzario.Text = "0"
            TextBoxiAccount.Text = "0"

            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            SystemINTERNET = False
        End If

    End Function

    ''' <summary>
    ''' Returns the Numero of row 1 in AggiornamentiV as an Integer. A missing row, a null or a
    ''' non-numeric value all return 0, so callers cannot tell a stored 0 from a failed read.
    ''' </summary>
    Public Function VaggDB() As Integer
        Try
            Dim risp As String

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim sqlQuery As Object
            Dim command As OleDb.OleDbCommand
            Dim Reader As OleDb.OleDbDataReader

            sqlQuery = "SELECT Numero FROM AggiornamentiV WHERE ID=1"
            command = New OleDb.OleDbCommand(sqlQuery, objConnection)
            Reader = command.ExecuteReader()

            Reader.Read()
            risp = Reader.Item(0)
            Reader.Close()

            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            Return CInt(risp)
        Catch ex As Exception
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the serial number of volume C:\ and the local version number, then builds the version
    ''' string. When online, it updates this machine's row in Utenze on the remote server, or
    ''' inserts one if none matches the serial and product. The local read is outside the Try, while
    ''' remote errors are ignored.
    ''' </summary>
    Private Sub ControlloOnLine()
        Dim risp As Integer
        Dim NumSerie As Integer
        Dim myConn3 As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & DBHost_COL & ";Database=" & DBNome_COL & ";User=" & DBUser_COL & ";Password=" & DBPass_COL & ";Connect Timeout=5;")
        ' These 255-space buffers receive the volume name and file system name. Only NumSerie is
        ' used afterwards.
        Dim NumGnomine As String = Space(255)
        Dim NumSNomine As String = Space(255)

        risp = GetVolumeInformation("C:\", NumGnomine, 255, NumSerie, 0, 0, NumSNomine, 255)

        Dim Tipo As String = ""
        ' NDEMO equal to "-1" reports this installation as DEMO. Any other value reports LICENZA.
        If NDEMO = "-1" Then Tipo = "DEMO" Else Tipo = "LICENZA"

        Dim VersNumeroV As Object
        Dim VersNumeroV2 As String
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim sqlQuery, sqlQuery2 As String
        Dim command As OleDb.OleDbCommand
        Dim Reader As OleDb.OleDbDataReader
        sqlQuery = "SELECT NumeroV FROM TABNumeroV WHERE ID=0"
        command = New OleDb.OleDbCommand(sqlQuery, objConnection)
        Reader = command.ExecuteReader()

        Reader.Read()
        VersNumeroV = Reader.Item(0)
        Reader.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' The stored value needs at least seven characters. For NumeroV "1234567", character 3 is
        ' "4" and 6 + 4 gives 10, character 4 gives 5 and characters 5 to 6 give 67, so the result
        ' is SystemMSG_Ver & ".10.5.67".
        VersNumeroV2 = SystemMSG_Ver & "." & CDbl(6 + VersNumeroV.ToString.Substring(3, 1)) & "." & VersNumeroV.ToString.Substring(4, 1) & "." & VersNumeroV.ToString.Substring(5, 2) & ""

        Try
            ConnessioneInternet()
            ' Both the count and the write need Connessione to be True and StatoInternet to be 81,
            ' 18 or 82.
            If Connessione = True And (StatoInternet = 81 Or StatoInternet = 18 Or StatoInternet = 82) Then
                If myConn3.State = ConnectionState.Closed Then myConn3.Open()

                sqlQuery2 = "SELECT count(*) FROM `Utenze` WHERE `Numero`=@Numero AND `Prodotto`=@Prodotto"
                Dim command22 As New MySql.Data.MySqlClient.MySqlCommand(sqlQuery2, myConn3)
                command22.Parameters.AddWithValue("@Numero", CStr(NumSerie))
                command22.Parameters.AddWithValue("@Prodotto", NomeProdotto)
                Dim Reader22 As MySql.Data.MySqlClient.MySqlDataReader
                Reader22 = command22.ExecuteReader
                Reader22.Read()
                Dim cont As Integer = Reader22.Item(0)
                Reader22.Close()

                ' The date is an unpadded year-month-day string, for example month 3 and day 7 end
                ' in "-3-7". It is sent as a text parameter.
                Dim DataDB As Object = DateTime.Today.Year & "-" & DateTime.Today.Month & "-" & DateTime.Today.Day

                ' A count above zero means this serial number and product are already registered,
                ' so only Data, DEMO and Vers are refreshed.
                If cont > 0 Then
                    sqlQuery2 = "UPDATE `Utenze` SET `Data`=@Data,`DEMO`=@Demo,`Vers`=@Vers WHERE `Numero`=@Numero AND `Prodotto`=@Prodotto"
                Else
                    ' On insert, ID is passed as NULL, and the same @Data value fills both Data
                    ' and PrimaData.
                    sqlQuery2 = "INSERT INTO `Utenze` (ID,Numero,Prodotto,Data,DEMO,Vers,PrimaData) VALUES (NULL,@Numero,@Prodotto,@Data,@Demo,@Vers,@Data)"
                End If

                Dim command23 As New MySql.Data.MySqlClient.MySqlCommand(sqlQuery2, myConn3)
                command23.Parameters.AddWithValue("@Numero", CStr(NumSerie))
                command23.Parameters.AddWithValue("@Prodotto", NomeProdotto)
                command23.Parameters.AddWithValue("@Data", DataDB)
                command23.Parameters.AddWithValue("@Demo", Tipo)
                command23.Parameters.AddWithValue("@Vers", VersNumeroV2)
                Dim idRisp As MySql.Data.MySqlClient.MySqlDataAdapter
                idRisp = command23.ExecuteScalar

                If myConn3.State = ConnectionState.Open Then myConn3.Close()

            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
