' Runs the main form's startup checks and brings the MySQL and Access schemas up to date. Each
' MySQL helper builds its own connection from the four address, database, user and password text
' boxes. It probes a table or column with a SELECT, and if that probe throws, the Catch block
' creates the missing table or columns. The Access code shares objConnection, opening it when
' closed and closing it at the end. controlli runs a fixed chain of checks and returns 0 or
' ReFunControlli. ControlloMySql either starts BackgroundWorker1 or disables the Merce menu when
' MySql.Data.dll is absent from the startup folder.
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing
Imports IMAPI_CDBurner
Imports System.Data.OleDb
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports MySql.Data.MySqlClient
Imports System.ComponentModel
Imports System.Threading

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    '===========connessione al database access 

    Private StatoInternet As Integer
    ''' <summary>
    ''' Result of the last ConnessioneInternet call; ControlloMySql only reads it right after
    ''' refreshing it.
    ''' </summary>
    Private Connessione As Boolean

    ''' <summary>
    ''' Treats the SELECT on MaterialeD as a probe: any exception, such as an unknown column, sends
    ''' control to the Catch, which adds MaterialeD and MaterialeS with an empty-string default. An
    ''' exception raised inside the Catch is not handled here and reaches the caller.
    ''' </summary>
    Private Sub iTabLentineScheda()
        ' Each helper builds its own connection string, with a 30-second connect timeout, from the
        ' current text box contents, so those boxes must be filled before these helpers run.
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL2 As String = ""
            strSQL2 = "SELECT count(MaterialeD) FROM LentineScheda"
            Dim commandx As MySqlCommand = New MySqlCommand(strSQL2, connection)
            Dim dataReaderX As MySqlDataReader = commandx.ExecuteReader()
            ' Only whether the query succeeds matters here; nothing decides on the count itself.
            dataReaderX.Read()
            Dim cod = dataReaderX.Item(0)
            dataReaderX.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            ' The connection may still be open if the failure came after Open, for example on the
            ' reader; the state check avoids opening it twice.
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL As String = ""
            strSQL = "alter table LentineScheda add column MaterialeD VARCHAR(255) DEFAULT ''"
            Dim command As MySqlCommand = New MySqlCommand(strSQL, connection)
            Dim dataReader As MySqlDataAdapter = command.ExecuteScalar()

            ' MaterialeS is never probed on its own, so its absence is assumed whenever MaterialeD
            ' is missing.
            strSQL = "alter table LentineScheda add column MaterialeS VARCHAR(255) DEFAULT ''"
            command = New MySqlCommand(strSQL, connection)
            command.ExecuteScalar()

            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same probe pattern with count(*): any failure on Scheda21Punti, such as the table not
    ''' existing, creates it with an auto-increment ID and 27 VARCHAR(50) columns CampoA1 to
    ''' CampoA27.
    ''' </summary>
    Private Sub iTab21Punti()
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL2 As String = ""
            strSQL2 = "SELECT count(*) FROM Scheda21Punti"
            Dim commandx As MySqlCommand = New MySqlCommand(strSQL2, connection)
            Dim dataReaderX As MySqlDataReader = commandx.ExecuteReader()
            dataReaderX.Read()
            Dim cod = dataReaderX.Item(0)
            dataReaderX.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL As String = ""
            ' The CREATE statement is assembled across several lines; the column list ends with
            ' the closing parenthesis on the last append.
            strSQL = "create table Scheda21Punti (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,CampoA1 VARCHAR(50), CampoA2 VARCHAR(50),"
            strSQL &= " CampoA3 VARCHAR(50), CampoA4 VARCHAR(50), CampoA5 VARCHAR(50), CampoA6 VARCHAR(50), CampoA7 VARCHAR(50),"
            strSQL &= " CampoA8 VARCHAR(50), CampoA9 VARCHAR(50), CampoA10 VARCHAR(50), CampoA11 VARCHAR(50), CampoA12 VARCHAR(50),"
            strSQL &= " CampoA13 VARCHAR(50), CampoA14 VARCHAR(50), CampoA15 VARCHAR(50), CampoA16 VARCHAR(50), CampoA17 VARCHAR(50),"
            strSQL &= " CampoA18 VARCHAR(50), CampoA19 VARCHAR(50), CampoA20 VARCHAR(50), CampoA21 VARCHAR(50), CampoA22 VARCHAR(50),"
            strSQL &= " CampoA23 VARCHAR(50), CampoA24 VARCHAR(50), CampoA25 VARCHAR(50), CampoA26 VARCHAR(50), CampoA27 VARCHAR(50))"
            Dim command As MySqlCommand = New MySqlCommand(strSQL, connection)
            Dim dataReader As MySqlDataAdapter = command.ExecuteScalar()

            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Probes Merce for MultiBC; on failure adds MultiBC to both Merce and Table20 and seeds each
    ''' from an existing column.
    ''' </summary>
    Private Sub iTabMerceMultiBarCode()
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL2 As String = ""
            strSQL2 = "SELECT count(MultiBC) FROM Merce"
            Dim commandx As MySqlCommand = New MySqlCommand(strSQL2, connection)
            Dim dataReaderX As MySqlDataReader = commandx.ExecuteReader()
            dataReaderX.Read()
            Dim cod = dataReaderX.Item(0)
            dataReaderX.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL As String = ""
            strSQL = "alter table Merce add column MultiBC VARCHAR(255) DEFAULT ''"
            Dim command As MySqlCommand = New MySqlCommand(strSQL, connection)
            Dim dataReader As MySqlDataAdapter = command.ExecuteScalar()

            ' The UPDATE runs after the ALTER so the new column exists; each existing Merce row
            ' gets its Campo1 value copied into MultiBC.
            strSQL = "UPDATE Merce SET MultiBC=Campo1"
            command = New MySqlCommand(strSQL, connection)
            command.ExecuteScalar()


            ' Table20 is altered only in this branch, so its schema change is decided by the Merce
            ' probe alone.
            strSQL = "alter table Table20 add column MultiBC VARCHAR(255) DEFAULT ''"
            command = New MySqlCommand(strSQL, connection)
            command.ExecuteScalar()

            ' Seeds Table20.MultiBC from CampoA3 in every row, mirroring the Merce step above.
            strSQL = "UPDATE Table20 SET MultiBC=CampoA3"
            command = New MySqlCommand(strSQL, connection)
            command.ExecuteScalar()


            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Probes TessereFidelity with count(*); on failure creates it with Codice, IDCliente, a DataIN
    ''' date, ten integer point columns defaulting to 0 and four VARCHAR(255) notes.
    ''' </summary>
    Private Sub iTabFidelity()
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL2 As String = ""
            strSQL2 = "SELECT count(*) FROM TessereFidelity"
            Dim commandx As MySqlCommand = New MySqlCommand(strSQL2, connection)
            Dim dataReaderX As MySqlDataReader = commandx.ExecuteReader()
            dataReaderX.Read()
            Dim cod = dataReaderX.Item(0)
            dataReaderX.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim strSQL As String = ""
            strSQL = "create table TessereFidelity (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Codice VARCHAR(50), IDCliente VARCHAR(50),"
            strSQL &= "DataIN date,PuntiA1 int DEFAULT 0,PuntiA2 int DEFAULT 0,PuntiA3 int DEFAULT 0,PuntiA4 int DEFAULT 0,PuntiA5 int DEFAULT 0,"
            strSQL &= "PuntiA6 int DEFAULT 0,PuntiA7 int DEFAULT 0,PuntiA8 int DEFAULT 0,PuntiA9 int DEFAULT 0,PuntiA10 int DEFAULT 0,"
            strSQL &= "Note1 VARCHAR(255),Note2 VARCHAR(255),Note3 VARCHAR(255),Note4 VARCHAR(255))"
            Dim command As MySqlCommand = New MySqlCommand(strSQL, connection)
            Dim dataReader As MySqlDataAdapter = command.ExecuteScalar()

            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the form background from the Table19 row whose CODICE is 'Sfondo', falling back to
    ''' the built-in image in ArcImg.PictureBox8. Runtime errors jump to error_handler through On
    ''' Error.
    ''' </summary>
    Private Sub ControlloSfondo()
        On Error GoTo error_handler

        ' Uses the shared Access connection rather than a MySQL one.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim strSQL As String = "SELECT count(*) FROM Table19 WHERE CODICE='Sfondo'"
        Dim commandx As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
        Dim dataReaderX As System.Data.OleDb.OleDbDataReader = commandx.ExecuteReader()
        dataReaderX.Read()
        Dim codstr = dataReaderX.Item(0)
        dataReaderX.Close()

        ' A count above 0 means the setting row exists; with no row the built-in background is
        ' used.
        If codstr > 0 Then


            strSQL = "SELECT CampoA1,CampoA2 FROM Table19 WHERE CODICE='Sfondo'"
            Dim command As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
            Dim dataReader As System.Data.OleDb.OleDbDataReader = command.ExecuteReader()

            dataReader.Read()
            ' CampoA1 selects the mode and CampoA2 holds a file extension: with CampoA1 other than
            ' "SfondoBase" and CampoA2 = "jpg", the code looks for Sfondo.jpg in the startup
            ' folder.
            Dim codstrprimo As String = dataReader.Item(0)
            Dim codstrprimoE As String = dataReader.Item(1)
            dataReader.Close()

            If codstrprimo = "SfondoBase" Then

                Me.BackgroundImage = ArcImg.PictureBox8.Image

            Else
                If System.IO.File.Exists(IO.Path.Combine(Application.StartupPath, "Sfondo." & codstrprimoE)) Then
                    ' The file is loaded into PictureBox9 first, and that control's Image becomes
                    ' the form background.
                    ArcImg.PictureBox9.Load(IO.Path.Combine(Application.StartupPath, "Sfondo." & codstrprimoE))
                    Me.BackgroundImage = ArcImg.PictureBox9.Image
                Else
                    ' A custom setting whose file is missing falls back to the built-in image
                    ' instead of failing.
                    Me.BackgroundImage = ArcImg.PictureBox8.Image
                End If
            End If
        Else
            Me.BackgroundImage = ArcImg.PictureBox8.Image
        End If
        ' When an error jumps to error_handler this line is skipped, so the shared connection is
        ' left in whatever state it was in.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
error_handler:
        ' The normal path also falls through the label; Err.Number is 0 then, so nothing is shown
        ' or logged.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)

            Dim File As String = Application.StartupPath & "\" & "Error.log"

            ' Appends one line to Error.log in the startup folder, with day/month/year and
            ' hour:minute without zero padding; for example, 9:07 is written as "Ora:9:7".
            System.IO.File.AppendAllText(File, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If


    End Sub

    ''' <summary>
    ''' Runs the startup checks in a fixed order and returns an untyped value. Me.Close in
    ''' ControlloDB does not return from here, so the later checks still run. ReFunControlli carries
    ''' any failure flag set along the way.
    ''' </summary>
    Public Function controlli()
        ControlloDB()
        assegnaDatiHardware()
        controlloSecutityDEMO()
        controllaSECliente()
        ' The PC date check runs only while PRIMO is 0.
        If PRIMO = 0 Then
            controllodataPC()
        End If
        ControlloMySql()
        ' SERIALC.Text was set by assegnaDatiHardware to the C: volume serial; when it equals this
        ' fixed value the function returns 0 whatever ReFunControlli holds.
        If SERIALC.Text = "543888983" Then
            Return 0
        Else
            Return ReFunControlli
        End If
    End Function

    ''' <summary>
    ''' InternetGetConnectedState returns whether a connection exists and writes its flag bits into
    ''' StatoInternet; the second argument is passed as 0.
    ''' </summary>
    Private Sub ConnessioneInternet()

        Connessione = InternetGetConnectedState(StatoInternet, 0)
    End Sub

    ''' <summary>
    ''' Nothing happens when MySql.Data.dll is in the startup folder; otherwise the current
    ''' connection state decides between starting BackgroundWorker1 and disabling the Merce menu.
    ''' </summary>
    Private Sub ControlloMySql()
        If System.IO.File.Exists(Application.StartupPath & "\" & "MySql.Data.dll") Then

        Else
            '''''Condizione Connessione
            ConnessioneInternet()

            ' A connection alone is not enough; only a modem or LAN connection starts the worker.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                ' RunWorkerAsync throws if the worker is already running, so the IsBusy check lets
                ' repeated calls pass harmlessly.
                If BackgroundWorker1.IsBusy <> True Then

                    ' Start the asynchronous operation.
                    BackgroundWorker1.RunWorkerAsync()

                End If
            Else
                ' controlloMySqlN makes the warning and the menu disabling happen once, as long as
                ' the flag stays at 1.
                If controlloMySqlN = 0 Then
                    MsgBox("ATTENZIONE!!!" & Chr(13) & "Impossibile trovare il file MySql.Data.dll" & Chr(13) & "Il menu merce sarà inattivo." & Chr(13) & Chr(13) & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & Chr(13) & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                    MerceToolStripMenuItem.Enabled = False
                    controlloMySqlN = 1
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires Database.mdb in the startup folder and resets its attributes to Normal, clearing a
    ''' read-only flag before the Access code writes to it.
    ''' </summary>
    Private Sub ControlloDB()
        If System.IO.File.Exists(Application.StartupPath & "\" & "Database.mdb") Then
            System.IO.File.SetAttributes(Application.StartupPath & "\" & "Database.mdb", FileAttributes.Normal)
        Else
            MsgBox("ERRORE 5059" & vbCr & "Contattare il fornitore al numero : " & numtel & vbCr & "per richiedere assistenza tecnica.")
            ' A 1 here becomes controlli's return value unless the serial check in controlli
            ' returns 0 first.
            ReFunControlli = 1
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Reads the C: volume serial through GetVolumeInformation, shows it in SERIALC and records it
    ''' in DatiHardware. An empty DatiHardware table is taken as the first start: row ID 0 is
    ''' inserted, a demo employee is added and Anagrafica is reset to a single demo client. Later
    ''' starts only update row 0.
    ''' </summary>
    Private Sub assegnaDatiHardware()

        Dim strSQL2 As String = ""
        Dim serialvue As String
        Dim disco As String
        Dim Code As Integer
        Dim Result As Integer
        ' The API writes into these strings, so they are pre-filled to 255 characters to match the
        ' sizes passed in the call.
        disco = Space(255)
        serialvue = Space(255)
        Result = GetVolumeInformation("C:\", _
                  disco, 255, Code, 0, 0, serialvue, 255)
        SERIALC.Text = Code

        Dim command2x As OleDb.OleDbCommand = New OleDb.OleDbCommand
        If Me.objConnection.State = ConnectionState.Closed Then
            Me.objConnection.Open()
        End If
        command2x.Connection = Me.objConnection

        ''''''''controllo
        strSQL2 = "SELECT count(*) FROM DatiHardware"
        Dim commandx As OleDbCommand = New OleDbCommand(strSQL2, objConnection)
        Dim dataReaderX As OleDbDataReader = commandx.ExecuteReader()
        dataReaderX.Read()
        Dim cod As Integer = dataReaderX.Item(0)
        dataReaderX.Close()

        ' A count of 0 marks the first start.
        If cod = 0 Then
            strSQL2 = "INSERT INTO DatiHardware (ID,CodiceHD) VALUES (0,'" & Code & "')"
            Dim command2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL2, objConnection)
            Dim dataReader2 As OleDb.OleDbDataAdapter = command2.ExecuteScalar


            strSQL2 = "INSERT INTO Dipendenti (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,"
            strSQL2 &= "Sesso,ResCitta,ResVia,ResN,ResCap,"
            strSQL2 &= "ResStato,DomCitta,DomVia,DomN,DomCap,"
            strSQL2 &= "DomStato,Piva,Mail1,Mail2,Tel1,"
            strSQL2 &= "Tel2,Fax1,Fax2,Cell1,Cell2,"
            strSQL2 &= "Nota1,Nota2,Nota3,Nota4,Data,"
            strSQL2 &= "ResProvincia,DomProvincia) VALUES "
            ' Dates are turned into text in the current culture's format and wrapped in # as
            ' Access date literals.
            strSQL2 &= "('','OPERATORE','DEMO','',#" & Date.Today.Date & "#,"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'Operatore DEMO inserito dal sistema al primo avvio. (può essere rimosso)','','','',#" & Date.Now.Date & "#,"
            strSQL2 &= "'','')"
            Dim command6 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL2, objConnection)
            Dim dataReader6 As OleDb.OleDbDataAdapter = command6.ExecuteScalar

            ' Every existing Anagrafica row is deleted before the demo client is inserted, so
            ' after the first start the table holds just that client.
            strSQL2 = "DELETE * FROM Anagrafica"
            Dim command6d As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL2, objConnection)
            Dim dataReader6d As OleDb.OleDbDataAdapter = command6d.ExecuteScalar

            strSQL2 = "INSERT INTO Anagrafica (RagioneSociale,Cognome,Nome,CodiceFiscale,DataNascita,"
            strSQL2 &= "Sesso,ResCitta,ResVia,ResN,ResCap,"
            strSQL2 &= "ResStato,DomCitta,DomVia,DomN,DomCap,"
            strSQL2 &= "DomStato,Piva,Mail1,Mail2,Tel1,"
            strSQL2 &= "Tel2,Fax1,Fax2,Cell1,Cell2,"
            strSQL2 &= "Nota1,Nota2,Nota3,Nota4,Data,"
            strSQL2 &= "ResProvincia,DomProvincia) VALUES "
            strSQL2 &= "('','CLIENTE','DEMO','',#" & Date.Today.Date & "#,"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'','','','','',"
            strSQL2 &= "'Cliente DEMO inserito dal sistema al primo avvio. (può essere rimosso)','','','',#" & Date.Now.Date & "#,"
            strSQL2 &= "'','')"
            Dim command7 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL2, objConnection)
            Dim dataReader7 As OleDb.OleDbDataAdapter = command7.ExecuteScalar
        Else
            ' Overwrites row 0 with the serial just read, so the stored value always follows the
            ' disk the program is running from.
            strSQL2 = "UPDATE DatiHardware SET CodiceHD=" & Code & " WHERE ID = 0"
            Dim command2d As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL2, objConnection)
            Dim dataReader2d As OleDb.OleDbDataAdapter = command2d.ExecuteScalar
        End If


        ' Closes the shared connection that was opened at the start of this method.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

End Class
