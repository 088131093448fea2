' Runs the main form's startup sequence and asks about a backup when the form closes. Load reads
' the audio option, plays or fetches the welcome sound, then runs the checks in a fixed order
' while a splash form is shown. The order covers connectivity, the remote server, the background,
' the local database, the fiscal printer, the Word modules, then users and options. The
' InternetCheck flag set by ProvaInternet decides which later network steps run. The shared
' objConnection is opened and closed around each query, and the Rinnovo and AudioCH globals are
' filled here for use elsewhere.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Net
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Web.HttpUtility

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripMenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoleggioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProdottiPerNoleggioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneNoleggioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GestionePuntiDiNoleggioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TessereMasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FatturazioneElettRapidaV12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FattureElettronichePAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FattureElettronichePRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VecchieFtPAV11ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator47 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EcommerceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpzioniTipologieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRinnovo As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePickerOnLine As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents SaloneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SchedaAttivitàToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchivioSituazioniToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TipoContattoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaterialiToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StrumentiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator41 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSchedaCliente As System.Windows.Forms.TextBox

    Private Sub Principale_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim GG As Integer
        GG = 0
        ' The prompt appears only when OneSave equals 0. Either answer lets the form close,
        ' because the event is never cancelled.
        If OneSave = GG Then
            If MsgBox("Dopo l'ultimo utilizzo del software non hai esportato il database." & vbCrLf & vbCrLf & "Per evitare le accidentali perdite di dati dovute a guasti del PC, TORVALIO ti consiglia di esportare il database" & vbCrLf & "su un SUPPORTO ESTERNO (ex. penna USB), prima di chiudere il programma." & vbCrLf & vbCrLf & "Vuoi che venga salvata una copia dei dati nella cartella: " & vbCrLf & Application.StartupPath & "\AutoBackup" & vbCrLf & "adesso?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' A Yes answer saves the copy synchronously, before the form finishes closing.
                SalvataggioAUTOMATICO3()
            End If
        End If
    End Sub

    Private Sub ProvaInternet()
        Dim CheckError As Boolean
        ' The result is stored three ways: the global InternetCheck flag read by later startup
        ' steps, the menu icon, and a "1"/"0" copy in TextBoxInternetCheck.
        CheckError = ConnectionOn()
        If CheckError = True Then
            InternetCheck = 1
            AToolStripMenuItem.Image = ArcImg.PictureBox14.Image
            TextBoxInternetCheck.Text = "1"
        Else
            InternetCheck = 0
            AToolStripMenuItem.Image = ArcImg.PictureBox15.Image
            TextBoxInternetCheck.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' DownloadFile is synchronous and blocks the UI thread until the transfer ends. A failed
    ''' transfer leaves no sound file and the start goes on.
    ''' </summary>
    Private Sub downloadAudio()
        ' Any error here, such as a failed folder creation or download, is skipped silently and
        ' the method simply ends.
        On Error Resume Next
        If Not System.IO.Directory.Exists(Application.StartupPath & "\Sound\") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Sound\")
        End If
        ' The file is fetched only when it is absent, so an existing Welcome.wav is never
        ' replaced.
        If Not System.IO.File.Exists(Application.StartupPath & "\Sound\Welcome.wav") Then
            Dim urlDati As String = ("http://downloads.example/public/Software/Sound/Welcome.wav")
            TCP00A.DownloadFile(urlDati, Application.StartupPath & "\Sound\Welcome.wav")
        End If
    End Sub


    Private Sub Principale_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' TLS 1.2 is set before any network call in the sequence, so every later request uses it.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Me.WindowState = FormWindowState.Minimized
        ' This must run before the play check below, because it fills AudioCH from the database.
        CaricaOpzioniAudio()
        Dim k As Integer
        ' The sound plays only if it is already on disk. On a first start the download comes
        ' afterwards, so nothing plays then and the sound is heard from the next start on.
        If AudioCH = "SI" And System.IO.File.Exists(Application.StartupPath & "\Sound\Welcome.wav") Then
            My.Computer.Audio.Play(Application.StartupPath & "\Sound\Welcome.wav", AudioPlayMode.Background)
        End If
        If ConnectionOn() = True Then
            downloadAudio()
        End If


        Presentazione.Show()
        ' The loop exits only once Presentazione.Created is True; while it is False, k is put back
        ' to 1 so the loop keeps going.
        For k = 0 To 3
            If Presentazione.Created = True Then
                Exit For
            Else
                k = 1
            End If
        Next
        ' From here on, any error jumps to ErrH and skips the remaining steps.
        On Error GoTo ErrH
        '####################      PROVA INTERNET        ####################
        ProvaInternet()
        ' Timer3 starts with a 1 ms interval right after the connectivity test.
        Timer3.Interval = 1
        Timer3.Start()
        '####################      CONTROLLO MySQL        ####################
        TextBoxStep01.Text = "1"
        ' ControlloMySql can run twice: here when online, and again below when the local database
        ' exists.
        If InternetCheck = 1 Then
            ControlloMySql()
        End If
        '####################      CONTROLLO SFONDO        ####################
        TextBoxStep02.Text = "1"
        ControlloSfondo()
        '####################      CONTROLLO DB        ####################
        TextBox2.Text = NumCell.ToString
        TextBox3.Text = NumTel.ToString
        TextBox5.Text = Application.StartupPath & "\Database.mdb"
        TextBoxStep03.Text = "1"
        ' AggiornaDB runs unconditionally here. It runs a second time below when online but
        ' SystemINTERNET returns False.
        AggiornaDB()
        'CONTROLLO SE CREATO DB CLIENT ENTRATE USCITE
        controlloCLIENT()
        '####################      CONTROLLO E.Freedom        ####################
        TextBoxStep04.Text = "1"
        ControlloEFReedom()
        '###############   AGGIORNAMENTO FATTURE ETC. INTERNET #################################
        If InternetCheck = 1 Then
            If SystemINTERNET() = True Then
                INetToolStripMenuItem.Visible = True
                AggiornaDBINTERNET()
            Else
                INetToolStripMenuItem.Visible = False
                AggiornaDB()
            End If
        End If
        '####################   NUMERO VAGGIORNAMENTI PREVISTI ####################
        TextBoxStep05.Text = "1"
        NumeroVagg = VaggDB()
        '####################   CONTROLLO STAMPANTE FISCALE ####################
        TextBoxStep06.Text = "1"
        controlloRicevutaFiscale()
        '####################   CONTROLLO MODULI WORD  #########################   
        TextBoxStep07.Text = "1"
        controlloMODULI()
        '####################   CONTROLLO CONFORMITa' DATABASE CLIENTE #########################   
        TextBoxStep08.Text = "1"
        ' A missing Database.mdb switches the menus so that only importing data is possible, and
        ' sets IMPORT1 to 1. All the per-database checks are then skipped.
        If Not System.IO.File.Exists(Application.StartupPath & "\Database.mdb") Then
            MsgBox("Nessun Database rilevato! Per procedere importare un Database adeguato.", vbOKOnly + vbInformation)
            DatiInterniToolStripMenuItem.Enabled = True
            DatiInterniToolStripMenuItem1.Enabled = False
            EsportaToolStripMenuItem.Enabled = False
            IMPORT1 = 1
        Else
            ControlloDB()
            assegnaDatiHardware()
            controlloSecutityDEMO()
            controllaSECliente()
            ControlloUtenti()
            ' The PC date check runs only when PRIMO is 0.
            If PRIMO = 0 Then
                controllodataPC()
            End If
            If InternetCheck = 1 Then
                ControlloMySql()
                Controllomysqldump()
            End If
        End If
        'MODIFICA INTERFACCIA PER AMMINGISTRATORE
        TextBoxStep09.Text = "1"
        ' The server menus appear only when TextBox1 holds exactly "Amministratore". Any other
        ' value, including an empty one, hides them.
        If TextBox1.Text = "Amministratore" Then
            ServerClientToolStripMenuItem.Visible = True
            ServerRemotoToolStripMenuItem.Visible = True
        Else
            ServerClientToolStripMenuItem.Visible = False
            ServerRemotoToolStripMenuItem.Visible = False
        End If
        TextBoxStep10.Text = "1"
        CaricaOpzioni()
        ' Birthdays are checked only when the customers menu is enabled and the option reads "SI".
        ' TextBoxiSystem "0" selects compleanni; any other value selects icompleanni.
        If ClientiToolStripMenuItem.Enabled = True And TextOpzioneCompleanni.Text = "SI" Then
            If TextBoxiSystem.Text = "0" Then
                compleanni()
            Else
                icompleanni()
            End If
            TextCompleanni.Text = "1"
        End If
        TextBoxStep11.Text = "1"
        ' This keeps the normal path from falling into ErrH.
        Exit Sub
ErrH:
        ' On any error after the handler was set, including errors raised inside the called
        ' methods that have no handler of their own, the splash is closed and the form is
        ' maximized. Import is left available so data can still be loaded.
        Presentazione.Close()
        Me.WindowState = FormWindowState.Maximized
        DatiInterniToolStripMenuItem.Enabled = True
        Focus()
        Exit Sub
    End Sub

    Private Sub ControlloEFReedom()
        ' ConnectionState 0 is Closed and 1 is Open, so the connection is opened only when closed
        ' and closed only when open.
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim Elenco As String
        Dim ObjCommand As OleDbCommand
        Dim ObjReader As OleDbDataReader
        Dim count As Integer
        ' COUNT(*) always returns exactly one row, so a single Read without checking its result is
        ' enough.
        Elenco = "SELECT count(*) FROM AnagraficaDip"
        ObjCommand = New OleDbCommand(Elenco, objConnection)
        ObjReader = ObjCommand.ExecuteReader()
        ObjReader.Read()
        ' For example, a table with 3 rows gives count 3, so Rinnovo becomes True and
        ' TextBoxRinnovo reads "1". An empty table gives 0, so Rinnovo is False and the text is
        ' "0".
        count = CInt(ObjReader.Item(0))
        ' The method has no handler of its own: a missing table or a failed open is raised to
        ' Principale_Load, which jumps to ErrH.
        ObjReader.Close()
        If objConnection.State = 1 Then
            objConnection.Close()
        End If
        If count > 0 Then
            TextBoxRinnovo.Text = "1"
            Rinnovo = True
        Else
            TextBoxRinnovo.Text = "0"
            Rinnovo = False
        End If
    End Sub


    Private Sub CaricaOpzioniAudio()

        Dim CnWord As OleDbConnection
        ' A separate Jet connection is used here because this runs before the rest of startup, and
        ' it always points at Database.mdb in the startup folder.
        CnWord = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb;Persist Security Info=False")

        Try
            If CnWord.State = 0 Then
                CnWord.Open()
            End If
            Dim Elenco0 As String
            Dim ObjCommand0 As OleDbCommand
            Dim ObjReader0 As OleDbDataReader

            ' Only the first row whose Descrizione is 'Audio' is read.
            Elenco0 = "SELECT Stato1 FROM TORVALIOOpzioni WHERE Descrizione='Audio'"
            ObjCommand0 = New OleDbCommand(Elenco0, CnWord)
            ObjReader0 = ObjCommand0.ExecuteReader()
            ObjReader0.Read()

            ' If no row matches, Read returns False and reading Item(0) throws. The Catch then
            ' runs and AudioCH keeps its previous value.
            AudioCH = ObjReader0.Item(0)

            ObjReader0.Close()

            If CnWord.State = 1 Then
                CnWord.Close()
            End If

        Catch ex As Exception
            CnWord.Close()
            Exit Sub
        End Try

    End Sub

End Class
