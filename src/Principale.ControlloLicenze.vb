' Decides at startup whether the program may keep running by combining a status row in the local
' Access database with a license lookup in a remote MySQL table, and closes the form when the
' license is inactive or, when offline, when the local status is not "-3". Other routines compare
' version numbers published as text files on a web server with values stored locally, record them
' in the Access database and start background workers or an external updater. Most database
' routines open the form's shared objConnection, run their commands in sequence and close it
' again, so each call leaves it closed.
Imports System.IO
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Net
Imports System.Text
Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the local status into StatoAzienda, then asks the remote table whether this PC's
    ''' serial has an inactive or expired license for NomeProdotto. The answer sets
    ''' DateTimePickerOnLine and rewrites the local Tipologia to "-2" after a failed check or "-3"
    ''' after a passed one. When the server can't be reached, only a local "-3" keeps the form open,
    ''' so a PC whose last online check failed cannot start offline.
    ''' </summary>
    Private Sub ControlloLicenze()
        Dim currentdate As New Date
        currentdate = Date.Today.Date
        Dim Stringa As String = ""
        Dim StatoAzienda As String = "0"
        Dim objConnection As OleDbConnection
        ' The Access file path comes from TextBox5, so it must be filled before this runs. The
        ' open and close just below sit outside any Try, so a missing or locked file throws to the
        ' caller instead of reaching the table-recreation branch.
        objConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        'CONTROLLA ORA LO STATO DELLO SHOP TRAMITE DB VENDITA
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Any failure here, for example a missing AnagraficaFor table, lands in the Catch. The
        ' Catch creates the table and seeds it with Tipologia "-3", while StatoAzienda keeps its
        ' default "0".
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            'CERCA LA DITTA NEL DB
            Stringa = "SELECT count(*) FROM AnagraficaFor"
            Dim lsCmd As OleDbCommand = New OleDbCommand(Stringa, objConnection)
            Dim myReader As OleDbDataReader = lsCmd.ExecuteReader()
            myReader.Read()
            Dim lsCount As Integer = myReader.Item(0)
            myReader.Close()

            ' Only the first row's Tipologia is read. With an empty table StatoAzienda stays "0",
            ' which the online branches treat as a table that still has to be created and seeded.
            If lsCount > 0 Then
                'CERCA IL TIPO DI AZIENDA
                Stringa = "SELECT Tipologia FROM AnagraficaFor"
                Dim lsCmd2 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                Dim myReader2 As OleDbDataReader = lsCmd2.ExecuteReader()
                myReader2.Read()
                StatoAzienda = myReader2.Item(0)
                myReader2.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Catch ex As Exception
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            'RICREA IL DATABASE VECCHIO NON POTENDO AVVIARE IL SOTTOPROGRAMMA DI IMPORTAZIONE DA DB VENDITA
            Stringa = "create table AnagraficaFor (ID Counter primary key, Numero text, Tipologia text, Set1 text)"
            Dim lsCMND As OleDbCommand = New OleDbCommand(Stringa, objConnection)
            Dim lsDataAdapter As OleDbDataAdapter = lsCMND.ExecuteScalar()
            Stringa = ("INSERT INTO AnagraficaFor (Numero,Tipologia,Set1) VALUES (" & "'999'," & "'-3'," & "'Attivo')")
            Dim lsCMND1 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
            Dim lsDataAdapter1 As OleDbDataAdapter = lsCMND1.ExecuteScalar()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End Try

        'CONTROLLA ONLINE LO STATO DELLA LICENZA
        Dim objConnectionMy As MySqlConnection = New MySqlConnection("Data Source=" & DBHost_ATT & ";Database=" & DBNome_ATT & ";User=" & DBUser_ATT & ";Password=" & DBPass_ATT & ";Connect Timeout=5;")
        ' The connection string sets a 5-second connect timeout, so an offline PC falls into the
        ' Catch below quickly rather than waiting for the driver's default.
        Try
            If objConnectionMy.State = ConnectionState.Closed Then
                objConnectionMy.Open()
            End If
            'CERCA LA LICENZA NON PAGATA
            Stringa = "SELECT count(*) FROM ControlloLicenze WHERE NumeroPC=@NumeroPC AND Programma=@Programma AND (Attivazione='NO' OR DataValidita<@DataOggi)"
            Dim lsCmd As MySqlCommand = New MySqlCommand(Stringa, objConnectionMy)
            lsCmd.Parameters.AddWithValue("@NumeroPC", SERIALC.Text)
            lsCmd.Parameters.AddWithValue("@Programma", NomeProdotto)
            ' The date parameter is text built from unpadded parts, e.g. the fifth day of the
            ' third month becomes "year-3-5 00:00:00". The server compares it with DataValidita as
            ' midnight today.
            lsCmd.Parameters.AddWithValue("@DataOggi", currentdate.Year & "-" & currentdate.Month & "-" & currentdate.Day & " 00:00:00")
            Dim myReader As MySqlDataReader = lsCmd.ExecuteReader()
            myReader.Read()
            Dim lsCount As Integer = myReader.Item(0)
            myReader.Close()

            ' A non-zero count means at least one row for this PC and product has Attivazione 'NO'
            ' or a DataValidita earlier than today.
            If lsCount > 0 Then
                'HA UNA LICENZA SCADUTA/NON ATTIVA
                If objConnection.State = ConnectionState.Closed Then
                    ' This reopens the local Access connection, not the MySQL one, because the
                    ' status writes below go to AnagraficaFor.
                    objConnection.Open()
                End If
                'CERCA LA DATA PER VISUALIZZARE IL NUMERO GIORNI RIMASTI
                Stringa = "SELECT DataValidita FROM ControlloLicenze WHERE NumeroPC=@NumeroPC AND Programma=@Programma"
                ' This second query has no status filter, so the date shown is that of the first
                ' row returned for this PC and product, not necessarily the row that failed the
                ' check.
                Dim lsCmd1 As MySqlCommand = New MySqlCommand(Stringa, objConnectionMy)
                lsCmd1.Parameters.AddWithValue("@NumeroPC", SERIALC.Text)
                lsCmd1.Parameters.AddWithValue("@Programma", NomeProdotto)
                Dim myReader1 As MySqlDataReader = lsCmd1.ExecuteReader()
                myReader1.Read()
                Dim DataLicenza As DateTime = myReader1.Item(0)
                myReader1.Close()
                DateTimePickerOnLine.Value = DataLicenza

                ' With StatoAzienda "0" the table is created and seeded with "-2"; this branch's
                ' create statement has no Try of its own.
                If StatoAzienda = "0" Then
                    'RICREA IL DATABASE VECCHIO NON POTENDO AVVIARE IL SOTTOPROGRAMMA DI IMPORTAZIONE DA DB VENDITA
                    Stringa = "create table AnagraficaFor (ID Counter primary key, Numero text, Tipologia text, Set1 text)"
                    Dim lsCMND As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Dim lsDataAdapter As OleDbDataAdapter = lsCMND.ExecuteScalar()
                    Stringa = ("INSERT INTO AnagraficaFor (Numero,Tipologia,Set1) VALUES (" & "'999'," & "'-2'," & "'Attivo')")
                    Dim lsCMND1 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Dim lsDataAdapter1 As OleDbDataAdapter = lsCMND1.ExecuteScalar()

                End If

                'SE LO STATO E' -3 VUOL DIRE CHE HO GIA' FATTO SCADERE IL PRODOTTO E POI LO HO RIATTIVATO, QUINDI METTO STATUS A -2
                If StatoAzienda = "-3" Or StatoAzienda = "-2" Then
                    ' The UPDATE has no WHERE, so every row in AnagraficaFor gets "-2", a value
                    ' the offline path refuses.
                    Stringa = ("UPDATE AnagraficaFor SET Tipologia='-2'")
                    Dim lsCmd31 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Dim lsDataAdapter3 As OleDbDataAdapter
                    lsDataAdapter3 = lsCmd31.ExecuteScalar
                End If

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                ' Me.Close only starts closing the form. The method still runs to its end, so the
                ' MySQL connection is closed afterward.
                MsgBox("La licenza di questo prodotto risuta NON ATTIVA." & vbNewLine & "Contattare il formitore.")
                Me.Close()

            Else
                'NON HA UNA LICENZA SCADUTA/NON ATTIVA
                DateTimePickerOnLine.Value = "01/01/3000"

                ' The license passed, so DateTimePickerOnLine has just been set to a far-future
                ' value. The local marker is now brought to "-3", the only value the offline path
                ' accepts.
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                If StatoAzienda = "0" Then
                    'RICREA IL DATABASE VECCHIO NON POTENDO AVVIARE IL SOTTOPROGRAMMA DI IMPORTAZIONE DA DB VENDITA
                    Try
                        ' Here table creation is wrapped in its own Try, so an already existing
                        ' table is ignored and the seed INSERT still runs.
                        Stringa = "create table AnagraficaFor (ID Counter primary key, Numero text, Tipologia text, Set1 text)"
                        Dim lsCMND As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                        Dim lsDataAdapter As OleDbDataAdapter = lsCMND.ExecuteScalar()
                    Catch ex As Exception

                    End Try
                    Stringa = ("INSERT INTO AnagraficaFor (Numero,Tipologia,Set1) VALUES (" & "'999'," & "'-3'," & "'Attivo')")
                    Dim lsCMND1 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Dim lsDataAdapter1 As OleDbDataAdapter = lsCMND1.ExecuteScalar()

                End If

                'SE LO STATO E' -3 VUOL DIRE CHE HO GIA' FATTO SCADERE IL PRODOTTO E POI LO HO RIATTIVATO, QUINDI METTO STATUS A -2
                If StatoAzienda = "-3" Or StatoAzienda = "-2" Then
                    ' Every row is rewritten to "-3", so a PC previously marked "-2" can start
                    ' offline again after one successful online check.
                    Stringa = ("UPDATE AnagraficaFor SET Tipologia='-3'")
                    Dim lsCmd31 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                    Dim lsDataAdapter3 As OleDbDataAdapter
                    lsDataAdapter3 = lsCmd31.ExecuteScalar
                End If

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If

            End If
            If objConnectionMy.State = ConnectionState.Open Then
                objConnectionMy.Close()
            End If


        Catch ex As Exception
            'CERCA LO STATO DELLO SHOP TRAMITE DB LOCALE
            If objConnection.State = ConnectionState.Closed Then
                ' Reached when the MySQL server is unreachable or any step of the online block
                ' throws, including the local writes inside it. Errors in this Catch are not
                ' caught and propagate to the caller.
                objConnection.Open()
            End If
            'CERCA LA DITTA NEL DB
            Stringa = "SELECT count(*) FROM AnagraficaFor"
            Dim lsCmd As OleDbCommand = New OleDbCommand(Stringa, objConnection)
            Dim myReader As OleDbDataReader = lsCmd.ExecuteReader()
            myReader.Read()
            Dim lsCount As Integer = myReader.Item(0)
            myReader.Close()

            If lsCount > 0 Then
                'CERCA IL TIPO DI AZIENDA
                Stringa = "SELECT Tipologia FROM AnagraficaFor"
                Dim lsCmd2 As OleDbCommand = New OleDbCommand(Stringa, objConnection)
                Dim myReader2 As OleDbDataReader = lsCmd2.ExecuteReader()
                myReader2.Read()
                StatoAzienda = myReader2.Item(0)
                myReader2.Close()
            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' Example: the last online check passed and left "-3", so the empty Then keeps the
            ' form open. A "-2" from a failed check, or "0" from an empty table, shows the message
            ' and closes the form.
            If StatoAzienda = "-3" Then

            Else
                MsgBox("La licenza di questo prodotto risuta NON ATTIVA." & vbNewLine & "Contattare il formitore.")
                Me.Close()

            End If

        End Try
    End Sub

    ''' <summary>
    ''' Runs only when DBCAP.mdb is absent from the program folder and the connectivity check
    ''' passes. BackgroundWorker8 is started unless it is already running, so repeated calls don't
    ''' start a second run.
    ''' </summary>
    Private Sub AggiornamentoPerCAP()

        If System.IO.File.Exists(Application.StartupPath & "\DBCAP.mdb") = False Then


            ConnessioneInternet()
            ' Connessione and StatoInternet are read right after ConnessioneInternet runs. The And
            ' 3 mask requires at least one of the two lowest bits of StatoInternet to be set.
            If Connessione = True And (StatoInternet And 3) <> 0 Then


                If BackgroundWorker8.IsBusy = False Then
                    ' start bgw erp
                    BackgroundWorker8.RunWorkerAsync()
                Else

                End If

            End If

        End If
    End Sub

    Private Sub AssistenzaRemota()
        'CONTROLLO DATABASE
        Dim objConnection As OleDbConnection
        ' This local objConnection shadows the form-level field, so the update below uses its own
        ' connection to the file named in TextBox5.
        objConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        ConnessioneInternet()
        If Connessione = True And (StatoInternet And 3) <> 0 Then

            'CONTROLLO FILE
            Dim address As String = "http://www.downloads.example/public/Software/Assistenza.txt"
            Dim client As WebClient = New WebClient()
            ' Network, parsing and database failures inside this Try are all swallowed by the
            ' empty Catch, so they never stop the caller.
            Try
                ' The reply is decoded as ASCII and split on CRLF with empty entries dropped, so
                ' only the first non-empty line is used. Int converts that text to a number and
                ' truncates any fraction, e.g. "12" gives 12.
                Dim reply As String = Encoding.ASCII.GetString(client.DownloadData(New Uri(address)))
                Dim separators() As String = {"" & vbCrLf & ""}
                Dim words() As String = reply.Split(separators, StringSplitOptions.RemoveEmptyEntries)


                ' The worker starts when the published number is higher than NumeroAssistenza or
                ' when the helper executable is missing from the program folder. A deleted helper
                ' therefore triggers a new run even without a newer number.
                If NumeroAssistenza < Int(words(0).ToString()) Or File.Exists(Application.StartupPath & "\TORVALIOAssistenza.exe") = False Then
                    If objConnection.State = ConnectionState.Closed Then
                        objConnection.Open()
                    End If
                    'AGGIORNO IL DB
                    Dim Desc As Object = "UPDATE TABNumeroAssistenza SET NumeroAssistenza=" & Int(words(0).ToString()) & " WHERE ID=0"
                    ' The published number is stored in the TABNumeroAssistenza row with ID 0. The
                    ' SQL is built by concatenation, but only the numeric Int result enters it.
                    Dim lsCMND As OleDbCommand = New OleDbCommand(Desc, objConnection)
                    Dim lsDataAdapter As OleDbDataAdapter = lsCMND.ExecuteScalar()
                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If

                    ' start bgw erp
                    If Not BackgroundWorker10.IsBusy Then
                        BackgroundWorker10.RunWorkerAsync()

                    End If

                End If

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Fills the four fidelity text boxes from SetPointFidelity with one query per tier, in the
    ''' order GOLD, SILVER, IVORY, STAR. It uses the form's shared objConnection and closes it at
    ''' the end.
    ''' </summary>
    Private Sub LoadPointFidelity()
        'Carico gli importi per i punti fidelity

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'OTTENGO GLI DATI SULL'ENTOTA
        Dim Desc = "SELECT Valore FROM SetPointFidelity WHERE Tipo='GOLD'"
        Dim lsCmd = New OleDbCommand(Desc, objConnection)
        Dim myReader As OleDbDataReader = lsCmd.ExecuteReader()
        ' Each tier needs a row. If one is missing, Read returns False and reading column 0 throws
        ' out of the method before the remaining boxes are filled.
        myReader.Read()
        TextBoxGOLD.Text = myReader(0).ToString

        myReader.Close()

        Desc = "SELECT Valore FROM SetPointFidelity WHERE Tipo='SILVER'"
        Dim lsCmd2 = New OleDbCommand(Desc, objConnection)
        Dim myReader2 As OleDbDataReader = lsCmd2.ExecuteReader()
        myReader2.Read()
        TextBoxSILVER.Text = myReader2(0).ToString
        myReader2.Close()

        Desc = "SELECT Valore FROM SetPointFidelity WHERE Tipo='IVORY'"
        Dim lsCmd3 = New OleDbCommand(Desc, objConnection)
        Dim myReader3 As OleDbDataReader = lsCmd3.ExecuteReader()
        myReader3.Read()
        TextBoxIVORY.Text = myReader3(0).ToString
        myReader3.Close()

        Desc = "SELECT Valore FROM SetPointFidelity WHERE Tipo='STAR'"
        Dim lsCmd4 = New OleDbCommand(Desc, objConnection)
        Dim myReader4 As OleDbDataReader = lsCmd4.ExecuteReader()
        myReader4.Read()
        TextBoxSTAR.Text = myReader4(0).ToString
        myReader4.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Compares NumeroVagg with the first line of the published file, and acts only when the
    ''' published number is higher. Online, it starts BackgroundWorker2; offline, it warns and
    ''' disables the update menu item.
    ''' </summary>
    Private Sub CercaAGGxAGG()
        Dim address As String = "http://www.downloads.example/public/Software/Vagg.txt"
        Dim client As WebClient = New WebClient()
        Try
            Dim reply As String = Encoding.ASCII.GetString(client.DownloadData(New Uri(address)))
            Dim separators() As String = {"" & vbCrLf & ""}
            Dim words() As String = reply.Split(separators, StringSplitOptions.RemoveEmptyEntries)
            ' The nested Int calls give the same value as a single one would.
            If NumeroVagg < Int(Int(words(0).ToString())) Then

                'CONTROLLA CHE L'UTENTE SIA ONLINE
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    'E' ONLINE
                    'se non sta gia' scaricando fa un thread per eseguire gli aggiornamenti
                    If BackgroundWorker2.IsBusy = False Then
                        ' start bgw
                        BackgroundWorker2.RunWorkerAsync()
                    End If
                Else
                    'E' OFFLINE
                    MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Aggiornamenti" & vbCr & "La funzione Aggiornamento sarà inattiva." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                    AggiornamentoSoftwareToolStripMenuItem.Enabled = False
                End If
                ' The new number is stored whether the PC is online or offline. The next start
                ' then sees no difference and won't repeat the warning unless the published number
                ' rises again.
                MODVaggDB(Int(Int(words(0).ToString())))

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes NewNumV into the AggiornamentiV row with ID 1 through the shared objConnection. Any
    ''' failure is silently ignored, so callers get no signal that the value wasn't saved.
    ''' </summary>
    Private Sub MODVaggDB(ByVal NewNumV As Integer)
        Try

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim Desc As Object = "UPDATE AggiornamentiV SET Numero=" & NewNumV & " WHERE ID=1"
            Dim lsCMND As OleDbCommand = New OleDbCommand(Desc, objConnection)
            Dim lsDataAdapter As OleDbDataAdapter = lsCMND.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Offers an update when the first line of the published file is a higher number than NumeroV,
    ''' and calls AutoAGG only if the user answers Yes. Download and parsing errors are swallowed.
    ''' </summary>
    Private Sub CercaAGG()
        Dim address As String = "http://www.downloads.example/public/Software/TORVALIONegozio/V.txt"
        Dim client As WebClient = New WebClient()
        Try
            Dim reply As String = Encoding.ASCII.GetString(client.DownloadData(New Uri(address)))
            Dim separators() As String = {"" & vbCrLf & ""}
            Dim words() As String = reply.Split(separators, StringSplitOptions.RemoveEmptyEntries)
            If NumeroV < Int(words(0).ToString()) Then
                ' Each version is shown by slicing its digits: the fourth digit plus 6, then the
                ' fifth digit, then the sixth and seventh. For example, digits 1234567 print as
                ' 10.5.67. A number shorter than seven digits makes Substring throw into the empty
                ' Catch.
                If MsgBox("State utilizzando la versione " & 6 + NumeroV.ToString().Substring(3, 1) & "." & NumeroV.ToString().Substring(4, 1) & "." & NumeroV.ToString().Substring(5, 2) & " " & vbNewLine & "E' disponibile l'aggiornamento alla versione " & 6 + words(0).Substring(3, 1) & "." & words(0).Substring(4, 1) & "." & words(0).Substring(5, 2) & " " & vbNewLine & "Si desidera aggiornare il software ora?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    AutoAGG()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Requires the updater executable in the program folder. It makes at most one backup per
    ''' year-and-month name, launches the updater and closes this form.
    ''' </summary>
    Private Sub AutoAGG()
        If File.Exists(System.Windows.Forms.Application.StartupPath & "/TORVALIOAggiornamenti.exe") = False Then
            MsgBox("Il supporto per l'aggiornamento automatico non è stato installato.")
        Else
            'CREAZIONE DEL BACKUP
            If File.Exists(Application.StartupPath & "\AutoBackup\" & Date.Today.Year - 1 & Date.Today.Month & ".mdb") Then
                ' The backup name is the year followed by the unpadded month, so the file deleted
                ' here is the one from the same month a year earlier.
                File.Delete(Application.StartupPath & "\AutoBackup\" & Date.Today.Year - 1 & Date.Today.Month & ".mdb")
            End If
            ' An existing backup for the current month is left untouched, so only the first update
            ' of a month copies the database named in TextBox5.
            If File.Exists(Application.StartupPath & "\AutoBackup\" & Date.Today.Year & Date.Today.Month & ".mdb") Then
            Else
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                Dim fileName As String = TextBox5.Text 'Use the correct file name
                File.Copy(fileName, Application.StartupPath & "\AutoBackup\" & Date.Today.Year & Date.Today.Month & ".mdb", True)
            End If

            ' Starts the updater with the argument "open", then closes this form; the closing
            ' steps run after the process has been launched.
            System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath & "/TORVALIOAggiornamenti.exe", "open")
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Keeps one shared version number in TABNumeroV (row ID 0) for every PC using the same
    ''' database. The first run inserts NumeroV, a PC with a newer NumeroV raises the stored value,
    ''' and a PC older than the stored value is asked to update.
    ''' </summary>
    Private Sub ControlloNumeroV()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Desc As Object = "SELECT count(*) FROM TABNumeroV"
        Dim lsCmd As OleDbCommand = New OleDbCommand(Desc, objConnection)

        Dim myReader2 As OleDbDataReader = lsCmd.ExecuteReader()
        myReader2.Read()
        Dim lsCount = myReader2.Item(0)
        myReader2.Close()

        ' lsCount is untyped, so this comparison and the ones below rely on late binding of the
        ' values read from the reader.
        If lsCount = 0 Then
            Desc = "INSERT INTO TABNumeroV (ID,NumeroV ) VALUES (0," & NumeroV & ")"
            Dim lsCmd2 As OleDbCommand = New OleDbCommand(Desc, objConnection)
            Dim lsDataAdapter2 As OleDbDataAdapter = lsCmd2.ExecuteScalar

        Else

            Desc = "SELECT NumeroV FROM TABNumeroV WHERE ID=0"
            Dim lsCmd2 As OleDbCommand = New OleDbCommand(Desc, objConnection)
            Dim myReader As OleDbDataReader = lsCmd2.ExecuteReader()
            myReader.Read()
            Dim Vers = myReader.Item(0)
            myReader.Close()

            ' Example: stored 105 with NumeroV 104 prompts to update; stored 103 with NumeroV 104
            ' writes 104; equal values change nothing.
            If Vers > NumeroV Then
                If MsgBox("ATTENZIONE!!!" & vbCr & "Si consiglia di aggiornare la versione del software prima di continuare." & vbCr & vbCr & "Aggiornare automaticamente ora?", MsgBoxStyle.YesNo, "Sincronizzazione Agfgionramenti per uso di rete") = MsgBoxResult.Yes Then

                    ' If the user declines or the updater is missing, the method falls through and
                    ' closes the connection, and the program keeps running on the older version.
                    If File.Exists(Application.StartupPath & "/TORVALIOAggiornamenti.exe") = False Then
                        MsgBox("Il supporto per l'aggiornamento automatico non è stato installato." & vbCr & "Procedere manualmente dal sito www.vendor-site.example")

                    Else
                        'CREAZIONE DEL BACKUP
                        If File.Exists(Application.StartupPath & "\AutoBackup\" & Date.Today.Year - 1 & Date.Today.Month & ".mdb") Then
                            ' The same monthly backup steps as in AutoAGG run here before the
                            ' updater starts.
                            File.Delete(Application.StartupPath & "\AutoBackup\" & Date.Today.Year - 1 & Date.Today.Month & ".mdb")
                        End If
                        If File.Exists(Application.StartupPath & "\AutoBackup\" & Date.Today.Year & Date.Today.Month & ".mdb") Then
                        Else
                            System.IO.Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                            Dim fileName As String = TextBox5.Text 'Use the correct file name
                            File.Copy(fileName, Application.StartupPath & "\AutoBackup\" & Date.Today.Year & Date.Today.Month & ".mdb", True)
                        End If

                        System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath & "/TORVALIOAggiornamenti.exe", "open")
                        Me.Close()
                    End If


                End If
            ElseIf Vers < NumeroV Then
                Desc = "UPDATE TABNumeroV SET NumeroV=" & NumeroV & " WHERE ID=0"
                Dim lsCmd4 As OleDbCommand = New OleDbCommand(Desc, objConnection)
                Dim lsDataAdapter4 As OleDbDataAdapter = lsCmd4.ExecuteScalar

            End If

        End If

        ' Every branch that doesn't throw reaches this close, leaving the shared connection closed
        ' for the next routine that checks its state.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


End Class
