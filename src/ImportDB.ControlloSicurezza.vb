' Reads the serial number of the C: volume, stores it in the Access database and checks a stored
' unlock code against a character-by-character substitution of that serial, enabling or disabling
' menu items on Principale and closing this form when a check fails. assegnaDatiHardware writes
' the serial into DatiHardware; controllaSECliente and controlloSecutityDEMO later read it back
' from there, so that row must exist first, or their Read finds no row and the indexer raises an
' error. ControlloDB only checks that Database.mdb is beside the executable. All database methods
' share objConnection, opening it when closed and closing it before normal returns, and each
' routes runtime errors to a handler that shows a message and appends a line to Error.log.
Imports System.Data.OleDb
Imports System.IO


Partial Public Class ImportDB
    Inherits Form

#Region "SubRoutine"

    ''' <summary>
    ''' Stores the current volume serial in the single DatiHardware row with ID 0: it inserts that
    ''' row when the table is empty and otherwise updates it, so repeated calls keep one row that
    ''' tracks the current volume.
    ''' </summary>
    Private Sub assegnaDatiHardware()
        On Error GoTo Err_Handler
        ' Declared as a signed 32-bit Integer, so a serial above 2147483647 reads as negative; for
        ' example, hex 80000001 becomes -2147483647, and its text then starts with "-", which is
        ' why the substitution chains below also map "-".
        Dim Serial As Integer

        Dim Buffer256 As String
        Dim VolumeName As String
        ' The Win32 call writes into caller-supplied buffers, so both strings are pre-filled with
        ' 255 spaces to match the 255 sizes passed alongside them.
        Buffer256 = Space$(255)
        VolumeName = Space$(255)
        Dim ret As Integer
        ' By Win32 parameter order, Buffer256 receives the volume label and VolumeName receives
        ' the file system name; neither string nor ret is read afterwards, and only Serial
        ' matters.
        ret = GetVolumeInformation("C:\", _
        Buffer256, _
        255, _
        Serial, _
        0&, _
        0&, _
        VolumeName, _
        255)

        Dim cmdHardware As OleDbCommand = New OleDbCommand()
        ' The connection is shared with the other methods, which close it when they finish, so it
        ' is opened here only if it is currently closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdHardware.Connection = objConnection

        ' per prima cosa verifichiamo se c'è il dato nel database.
        ' lo aggiungiamo solo una volta nel database per cui se nel database esistono già i codici sovrascriviamo, altrimenti li nuoviamo
        Dim sql As String
        ' The row count decides between INSERT and UPDATE.
        sql = "SELECT count(*) FROM DatiHardware"
        Dim cmdControlloHardware As OleDbCommand
        cmdControlloHardware = New OleDbCommand(sql, objConnection)
        Dim drHD As OleDbDataReader
        drHD = cmdControlloHardware.ExecuteReader()
        drHD.Read()
        Dim nret As Integer
        nret = drHD(0)
        drHD.Close()
        ' The UPDATE targets ID = 0, so it only changes a row created with that ID, which is the
        ' ID the INSERT branch uses.
        If nret = 0 Then
            ' inserisco il nuovo codice HD
            sql = "INSERT INTO DatiHardware (ID,CodiceHD) VALUES (0,'" & Serial & "')"
            Dim InstHD As OleDbCommand
            InstHD = New OleDbCommand(sql, objConnection)
            Dim InstHD_Dat As OleDbDataAdapter
            ' Runs the statement for its side effect; the returned value is not used.
            InstHD_Dat = InstHD.ExecuteScalar
        Else
            ' aggiorno il codice HD
            sql = "UPDATE DatiHardware SET CodiceHD=" & Serial & " WHERE ID = 0"
            Dim AggHD As New OleDbCommand(sql, objConnection)
            Dim AggHD_Dat As OleDbDataAdapter
            AggHD_Dat = AggHD.ExecuteScalar
        End If
        ' Closing here lets the next method open the connection fresh through its own Closed
        ' check.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

' Reached through On Error GoTo from any failing statement above; the log line writes
' day/month/year and hour:minute without zero padding, so 9:05 is logged as 9:5.
Err_Handler:

        If Err.Number <> 0 Then

            ' Intercepts an error that occurs outside the Try_BlockStructure
            ' Shows user the error and logs it

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " _
             & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
              Date.Now.Day.ToString & "/" & _
              Date.Now.Month.ToString & "/" & _
              Date.Now.Year.ToString & " Ora:" & _
              Date.Now.Hour & ":" & _
              Date.Now.Minute & " - Error Number: " & _
              Err.Number & " Line:" & Err.Erl & " in Form " & _
              Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Checks that Database.mdb exists in the startup folder; if it is missing, it shows an error
    ''' with numtel and closes this form, otherwise it enables two Principale menu items and resets
    ''' the file's attributes.
    ''' </summary>
    Private Sub ControlloDB()
        On Error GoTo Err_Handler

        If Not File.Exists(Application.StartupPath & "\Database.mdb") Then
            MsgBox("ERRORE 5059" & Chr(13) & "Contattare il fornitore al numero : " & numtel & Chr(13) & "per richiedere assistenza tecnica.")
            ' Close() closes this ImportDB form; execution then continues to Exit Sub.
            Close()
        Else
            Principale.DatiInterniToolStripMenuItem1.Enabled = True
            Principale.EsportaToolStripMenuItem.Enabled = True
            ' FileAttributes.Normal clears every other attribute, so read-only and archive flags
            ' are removed along with hidden.
            File.SetAttributes(Application.StartupPath & "\Database.mdb", FileAttributes.Normal) ' facendo così rimuovo l'attributo nascosto che viene applicato in fase di compilazione propio per non evidenziarlo.
        End If
        Exit Sub


Err_Handler:

        If Err.Number <> 0 Then

            ' Intercepts an error that occurs outside the Try_BlockStructure
            ' Shows user the error and logs it

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " _
             & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
              Date.Now.Day.ToString & "/" & _
              Date.Now.Month.ToString & "/" & _
              Date.Now.Year.ToString & " Ora:" & _
              Date.Now.Hour & ":" & _
              Date.Now.Minute & " - Error Number: " & _
              Err.Number & " Line:" & Err.Erl & " in Form " & _
              Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Compares the Sblocco code in DatiSoftware with the code derived from the serial in
    ''' DatiHardware: on a mismatch it enables ToolStripMenuItem57; on a match it disables that item
    ''' and calls Principale.controlloRinnovo.
    ''' </summary>
    Private Sub controllaSECliente()
        On Error GoTo Err_Handler

        Dim cmd As OleDbCommand = New OleDbCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        'verifichiamo le autorizzazioni
        'leggiamo l'ultimo codice di autorizazione inserito
        Dim sql As String
        sql = "SELECT Sblocco FROM DatiSoftware"
        Dim cmdSblocco As OleDbCommand
        cmdSblocco = New OleDbCommand(sql, objConnection)
        Dim drSblocco As OleDbDataReader
        drSblocco = cmdSblocco.ExecuteReader()
        ' Only the first row returned is read; if DatiSoftware is empty, the indexer on the next
        ' line raises an error and control jumps to Err_Handler.
        drSblocco.Read()
        Dim CodiceRic As String
        CodiceRic = drSblocco(0)
        drSblocco.Close()

        'leggiamo il codice HD
        sql = "SELECT CodiceHD FROM DatiHardware"
        Dim cmdHard As OleDbCommand
        cmdHard = New OleDbCommand(sql, objConnection)
        Dim drHard As OleDbDataReader
        drHard = cmdHard.ExecuteReader()
        drHard.Read()
        Dim CodiceHard As String
        CodiceHard = drHard(0)
        drHard.Close()

        'convertiamo il codice HD nel codice di sblocco
        Dim CodBloccoHD As String
        CodBloccoHD = CodiceHard
        ' Each digit and "-" is replaced by its codice0 counterpart, one pass per character, in
        ' this order; for "-12" the result is codice0M & codice0B & codice0C, provided the
        ' replacement values contain none of the characters still to be replaced (otherwise a
        ' later pass rewrites them too).
        CodBloccoHD = Replace(CodBloccoHD, "0", codice0A, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "1", codice0B, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "2", codice0C, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "3", codice0D, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "4", codice0E, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "5", codice0F, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "6", codice0G, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "7", codice0H, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "8", codice0I, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "9", codice0L, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodBloccoHD = Replace(CodBloccoHD, "-", codice0M, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)

        ' Only an exactly empty code is turned into nine zeros before the comparison; any other
        ' stored value is compared unchanged.
        If CodiceRic = "" Then CodiceRic = "000000000"

        ' The comparison is by whole string, so any difference in length or any character keeps
        ' the menu item enabled.
        If CodBloccoHD <> CodiceRic Then
            Principale.ToolStripMenuItem57.Enabled = True
        Else
            Principale.ToolStripMenuItem57.Enabled = False

            'controlliamo la scadenza del rinnovo
            Principale.controlloRinnovo()
        End If

        ' Reached on both branches, so the connection is closed whichever way the comparison went.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

Err_Handler:

        If Err.Number <> 0 Then

            ' Intercepts an error that occurs outside the Try_BlockStructure
            ' Shows user the error and logs it

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " _
             & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
              Date.Now.Day.ToString & "/" & _
              Date.Now.Month.ToString & "/" & _
              Date.Now.Year.ToString & " Ora:" & _
              Date.Now.Hour & ":" & _
              Date.Now.Minute & " - Error Number: " & _
              Err.Number & " Line:" & Err.Erl & " in Form " & _
              Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Runs the demo licence checks in order: first-run registration, serial consistency between
    ''' DatiSoftware and DatiHardware, install date versus the earliest operation, the durataDEMO
    ''' trial window, an optional unlock-code prompt and a final 60-day window. Each failing check
    ''' shows a message and closes this form.
    ''' </summary>
    Private Sub controlloSecutityDEMO()
        On Error GoTo Err_Handler

        Dim Serial As Integer

        Dim Buffer256 As String
        Dim VolumeName As String
        Buffer256 = Space$(255)
        VolumeName = Space$(255)
        Dim ret As Integer
        ' The serial read here is used only by the first-run INSERT below; later checks compare
        ' the values already stored in the two tables.
        ret = GetVolumeInformation("C:\", _
        Buffer256, _
        255, _
        Serial, _
        0&, _
        0&, _
        VolumeName, _
        255)

        Dim cmdHardware As OleDbCommand = New OleDbCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdHardware.Connection = objConnection

        'per prima cosa verifichiamo se c'è la data di installazione
        'e se c'è la data di installazione verifichiamo la scadenza del prodotto
        'se non ci sono i dati di installazione significa che è la prima apertura e allora li inseriamo.
        Dim sql As String
        sql = "SELECT count(*) FROM DatiSoftware"
        Dim cmdSec As OleDbCommand
        cmdSec = New OleDbCommand(sql, objConnection)
        Dim drSec As OleDbDataReader
        drSec = cmdSec.ExecuteReader()
        drSec.Read()
        Dim num As Integer
        num = drSec(0)
        drSec.Close()

        ' With no DatiSoftware row this is treated as the first run: the row is created with
        ' today's date, the serial, ten zeros as Sblocco and Licenza -1, and the method returns
        ' without any further check, so the trial counts from today.
        If num = 0 Then
            Dim instSW As OleDbCommand
            Dim insSW_Dat As OleDbDataAdapter
            Dim DataIns As Date
            DataIns = Date.Now
            ' The Date is turned into text with the current culture's short date format; because
            ' .Date has a midnight time, only the date part appears.
            sql = "INSERT INTO DatiSoftware (ID,DataInstall,CodiceHD,Sblocco,Licenza) VALUES (0,'" & DataIns.Date & "','" & Serial & "','0000000000',-1)"
            instSW = New OleDbCommand(sql, objConnection)
            insSW_Dat = instSW.ExecuteScalar
            objConnection.Close()
            Exit Sub
        End If

        'controlliamo che il codice HD nel database sia uguale a quello nel pc
        sql = "SELECT CodiceHD FROM DatiSoftware"
        Dim CodiceSW As OleDbCommand
        CodiceSW = New OleDbCommand(sql, objConnection)
        Dim CodSW As String
        Dim drCodiceSW As OleDbDataReader
        drCodiceSW = CodiceSW.ExecuteReader()
        drCodiceSW.Read()
        CodSW = drCodiceSW(0)
        drCodiceSW.Close()
        sql = "SELECT CodiceHD FROM DatiHardware"
        Dim CodiceHD As OleDbCommand
        CodiceHD = New OleDbCommand(sql, objConnection)
        Dim CodHD As String
        Dim drCodiceHD As OleDbDataReader
        drCodiceHD = CodiceHD.ExecuteReader()
        drCodiceHD.Read()
        CodHD = drCodiceHD(0)
        drCodiceHD.Close()

        ' The values differ when DatiHardware holds a serial other than the one copied into
        ' DatiSoftware at first run; answering No closes this form.
        If CodSW <> CodHD Then
            If MsgBox("Il Database in uso non ha un corretto Codice di Sblocco." & Chr(13) & "Si vuole inserire un nuovo Codice di Sblocco", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                sblocco()
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            Else
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Close()
                Exit Sub
            End If
        End If

        'verifichiamo prima che non sia stato modificato il database rispetto all'ultima volta .....
        sql = "SELECT Count(*) FROM Operazioni"
        Dim cmdConteggioTabellaOperazion As OleDbCommand
        cmdConteggioTabellaOperazion = New OleDbCommand(sql, objConnection)

        Dim drConteggioTabellaOperazion As OleDbDataReader
        drConteggioTabellaOperazion = cmdConteggioTabellaOperazion.ExecuteReader()
        drConteggioTabellaOperazion.Read()
        Dim nrec As Integer
        nrec = drConteggioTabellaOperazion(0)
        drConteggioTabellaOperazion.Close()
        ' Runs only when Operazioni has rows: ORDER BY Data ascending makes the first row read the
        ' earliest operation, and an operation dated even one day before DataInstall counts as
        ' damage.
        If nrec > 0 Then
            sql = "SELECT DataInstall FROM DatiSoftware"
            Dim cmdDataInstallDataBase As OleDbCommand
            cmdDataInstallDataBase = New OleDbCommand(sql, objConnection)
            Dim drDataIntallDatabase As OleDbDataReader
            drDataIntallDatabase = cmdDataInstallDataBase.ExecuteReader()
            drDataIntallDatabase.Read()
            Dim DataIstDB As Date
            DataIstDB = drDataIntallDatabase(0)
            drDataIntallDatabase.Close()
            sql = "SELECT Data FROM Operazioni ORDER BY Data"
            Dim cmdPrimaData As OleDbCommand
            cmdPrimaData = New OleDbCommand(sql, objConnection)
            Dim drData As OleDbDataReader
            Dim DataDB As Date
            drData = cmdPrimaData.ExecuteReader()
            drData.Read()
            DataDB = drData(0)
            drData.Close()
            'la data di installazione è la prima registrazione.....se si modifica manualmente il database con dateadd si puo modificare ma vale a poco
            If DataDB.Date < DataIstDB.Date Then
                MsgBox("Rilevato un grave danneggiamento del DataBase." & Chr(13) & "Contattare il fornitore al numero : " & numtel)
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Close()
                Exit Sub
            End If
        End If

        'leggiamo la data d'installazione del software
        sql = "SELECT DataInstall FROM DatiSoftware"
        Dim cmdDataInstall As OleDbCommand
        cmdDataInstall = New OleDbCommand(sql, objConnection)
        Dim drDataIntall As OleDbDataReader
        drDataIntall = cmdDataInstall.ExecuteReader()
        drDataIntall.Read()
        Dim DataInst As Date
        DataInst = drDataIntall(0)
        drDataIntall.Close()

        Dim Differenza As TimeSpan
        ' The subtraction uses today at midnight, and Days drops any partial day, so an install 45
        ' days and some hours ago yields 45.
        Differenza = Date.Now.Date.Subtract(DataInst)

        ' verifichiamo che il codice non sia ancora stato inserito
        sql = "SELECT Sblocco FROM DatiSoftware"
        Dim cmdCodice As OleDbCommand
        cmdCodice = New OleDbCommand(sql, objConnection)
        Dim Codice, CodiceCalc As String
        Dim drCodice As OleDbDataReader
        drCodice = cmdCodice.ExecuteReader()
        drCodice.Read()
        Codice = drCodice(0)
        drCodice.Close()
        CodiceCalc = CodHD
        CodiceCalc = Replace(CodiceCalc, "0", codice0A, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "1", codice0B, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "2", codice0C, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "3", codice0D, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "4", codice0E, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "5", codice0F, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "6", codice0G, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "7", codice0H, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "8", codice0I, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "9", codice0L, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceCalc = Replace(CodiceCalc, "-", codice0M, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        ' Only an exact "0" becomes nine zeros; the ten-zero value written at first run is left as
        ' is and compared unchanged.
        If Codice = "0" Then Codice = "000000000" ' serve quando è installata come prima installazione poi l'utente deve inserire sempre i dati di autorizzazione
        ' While inside the trial and not unlocked, the method returns early; the warning appears
        ' only in the last nine days, so with Days equal to durataDEMO - 4 it shows 4.
        If Differenza.Days < durataDEMO And Codice <> CodiceCalc Then
            If Differenza.Days > durataDEMO - 10 Then
                MsgBox("La versione Demo si bloccherà tra giorni  " & durataDEMO - Differenza.Days & Chr(13) & "Per acquistare il prodotto contattare il fornitore al numero : " & numtel)
            End If
            objConnection.Close()
            Exit Sub
        End If

        ' A matching code disables ToolStripMenuItem57 before the remaining checks run.
        If Codice = CodiceCalc Then Principale.ToolStripMenuItem57.Enabled = False

        'leggiamo i codici di sblocco
        sql = "SELECT Sblocco FROM DatiSoftware"
        Dim cmdSblocco As OleDbCommand
        cmdSblocco = New OleDbCommand(sql, objConnection)
        Dim drSblocco As OleDbDataReader
        drSblocco = cmdSblocco.ExecuteReader()
        drSblocco.Read()

        ' Sblocco is read again, and CodiceHDCalc is built by the same substitution chain as
        ' CodiceCalc.
        Codice = drSblocco(0)
        drSblocco.Close()
        Dim CodiceHDCalc As String
        CodiceHDCalc = CodHD
        CodiceHDCalc = Replace(CodiceHDCalc, "0", codice0A, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "1", codice0B, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "2", codice0C, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "3", codice0D, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "4", codice0E, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "5", codice0F, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "6", codice0G, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "7", codice0H, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "8", codice0I, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "9", codice0L, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)
        CodiceHDCalc = Replace(CodiceHDCalc, "-", codice0M, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary)

        If Codice = "0" Then Codice = "000000000" ' serve quando è installata come prima installazione poi l'utente deve inserire sempre i dati di autorizzazione

        ' This point is reached with a mismatch only when the trial has run out, since a mismatch
        ' within durataDEMO days already returned above.
        If CodiceHDCalc <> Codice Then

            If MsgBox("Richiesto codice di attivazione valido." & Chr(13) & "Si dispone del codice d'attivazione?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' The connection is closed while InsSbloccoDEMO is shown under Principale and is
                ' reopened afterwards for the verification read.
                objConnection.Close()

                InsSbloccoDEMO.MdiParent = Principale
                InsSbloccoDEMO.Show()
                InsSbloccoDEMO.Close()

                objConnection.Open()

                'verifichiamo se il codice è stato inserito
                sql = "SELECT Sblocco FROM DatiSoftware"
                Dim cmdSbloc As OleDbCommand
                cmdSbloc = New OleDbCommand(sql, objConnection)
                Dim drSbloc As OleDbDataReader
                drSbloc = cmdSbloc.ExecuteReader()
                drSbloc.Read()
                Dim CodSblocco As String
                CodSblocco = drSbloc(0)
                drSbloc.Close()
                ' A correct code sets Licenza to -2 in row ID 0 and disables ToolStripMenuItem57;
                ' a wrong code enables the item and closes this form.
                If CodSblocco = CodiceHDCalc Then
                    MsgBox("Codice Corretto." & Chr(13) & "Demo sbloccata!")
                    Dim updSW As OleDbCommand
                    sql = "UPDATE DatiSoftware SET Licenza=-2 WHERE ID=0"
                    updSW = New OleDbCommand(sql, objConnection)
                    Dim updSW_Dat As OleDbDataAdapter
                    updSW_Dat = updSW.ExecuteScalar
                    Principale.ToolStripMenuItem57.Enabled = False
                Else
                    MsgBox("Codice Errato")
                    Principale.ToolStripMenuItem57.Enabled = True
                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If
                    Me.Close()
                    Exit Sub
                End If
            Else
                ' Declining the prompt shows the number to call, closes the connection and closes
                ' this form.
                MsgBox("Per ottenere il codice di accesso," & Chr(13) & "contattare il fornitore" & Chr(13) & "al numero telefonico : " & numtel)
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Me.Close()
                Exit Sub
            End If

        End If

        'se è successo tutto questo é perché alla fine hanno digitato il codice corretto o gia era corretto
        'ora leggiamo la data di installazione

        CodHD = CodiceHDCalc
        ' DataInstall is read again for a second window that uses the fixed values 60 and 50
        ' instead of durataDEMO.
        sql = "SELECT DataInstall FROM DatiSoftware"
        Dim cmdDataIntallaz As OleDbCommand
        cmdDataIntallaz = New OleDbCommand(sql, objConnection)
        Dim drDatIstall As OleDbDataReader
        Dim DatIstall As Date

        drDatIstall = cmdDataIntallaz.ExecuteReader
        drDatIstall.Read()
        DatIstall = drDatIstall(0)
        drDatIstall.Close()

        Dim DifferenzaS As TimeSpan
        DifferenzaS = Date.Now.Date.Subtract(DatIstall)

        'se abbiamo inserito l'activation code evitiamo di fare gli altri controlli.

        If DifferenzaS.Days < 60 And CodiceHDCalc <> Codice Then
            ' The warning covers Days from 51 to 59; at 55 it reports 60 - 55 = 5 days.
            If DifferenzaS.Days > 50 Then
                MsgBox("La versione Demo si bloccherà tra giorni  " & 60 - DifferenzaS.Days & Chr(13) & "Per acquistare il prodotto contattare il fornitore al numero : " & numtel)
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' On this early return ToolStripMenuItem57 is disabled after the connection is closed.
            Principale.ToolStripMenuItem57.Enabled = False

            Exit Sub
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub


' Same reporting as the other handlers: a message box with Err.Number and a line appended to
' Error.log in the startup folder.
Err_Handler:

        If Err.Number <> 0 Then

            ' Intercepts an error that occurs outside the Try_BlockStructure
            ' Shows user the error and logs it

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " _
             & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
              Date.Now.Day.ToString & "/" & _
              Date.Now.Month.ToString & "/" & _
              Date.Now.Year.ToString & " Ora:" & _
              Date.Now.Hour & ":" & _
              Date.Now.Minute & " - Error Number: " & _
              Err.Number & " Line:" & Err.Erl & " in Form " & _
              Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If
    End Sub

#End Region

End Class
