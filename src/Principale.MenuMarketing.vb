' Menu handlers of the main MDI form open feature windows, monitor the internet connection, fetch
' support files in the background and play interface sounds. Most handlers call controlli(), open
' a child form only when it returns 0, and then reset ReFunControlli to 0 whatever the outcome. A
' text box flag equal to "0" picks the plain form, and any other value picks its z-prefixed
' counterpart. Timer3 starts BackgroundWorker9 to refresh the shared InternetCheck field, which
' the status icon, the connection message and the hourly update check in Timer4 all read. Audio
' plays a named WAV only when sounds are enabled and the file exists.
Imports MySql.Data.MySqlClient
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Web.HttpUtility
Imports System.Data.OleDb

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click

    End Sub

    ''' <summary>
    ''' Offers to copy the "Item" image folder that sits next to the database into a new timestamped
    ''' folder chosen by the user. It returns silently when that folder is absent or the dialog is
    ''' cancelled.
    ''' </summary>
    Sub EsportaPics()
        ' The image folder is the database path with "\Database.mdb" removed plus "\Item", so
        ' "C:\Dati\Database.mdb" gives "C:\Dati\Item". A path without that exact text keeps its
        ' full value with "\Item" appended.
        If Not IO.Directory.Exists(TextBox5.Text.Replace("\Database.mdb", "") & "\Item") Then Exit Sub
        If MsgBox("Si desidera esportare anche le immagini associate alla merce?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If FolderBrowserDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Dim OnPercorso As String
            Dim Mesi, Percorso As String
            ' Six slots (indexes 0 to 5) hold year, month, day, hour, minute and second. They are
            ' joined without separators or zero padding, so hour 9, minute 5 and second 3 add
            ' "953".
            Dim Datas(5) As String
            Datas(0) = Date.Today.Year.ToString
            Datas(1) = Date.Today.Month.ToString
            Datas(2) = Date.Today.Day.ToString
            Datas(3) = Date.Now.Hour.ToString
            Datas(4) = Date.Now.Minute.ToString
            Datas(5) = Date.Now.Second.ToString
            Mesi = String.Concat(Datas)
            ' The destination gets a fresh name on each export, "Item" followed by the timestamp
            ' digits, so earlier exports in the chosen folder are left in place.
            Percorso = FolderBrowserDialog1.SelectedPath & "\Item" & Mesi
            If Not IO.Directory.Exists(TextBox5.Text.Replace("\Database.mdb", "") & "\Item") Then Exit Sub
            Try
                OnPercorso = TextBox5.Text.Replace("\Database.mdb", "") & "\Item"
                ' The True argument overwrites files of the same name already in the target. Any
                ' IO failure is caught below and shown with the full exception text instead of
                ' ending the app.
                My.Computer.FileSystem.CopyDirectory(OnPercorso, Percorso, True)
                MsgBox("Esportazione delle immagini completata.", MsgBoxStyle.Information)
            Catch ex As Exception
                MsgBox("Exp ERROR: " & ex.ToString)
            End Try
        End If
    End Sub
    Private Sub FatturazioneElettronicaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FatturazioneElettronicaToolStripMenuItem.Click
        ' A database check result other than 0 blocks the window and shows a warning.
        ' ReFunControlli is reset afterwards on both paths so the next menu action starts from 0.
        If controlli() = 0 Then
            ' The accounting flag selects the form: "0" opens FatturePA, anything else opens
            ' zFatturePA.
            If TextBoxiContabilità.Text = "0" Then
                FatturePA.MdiParent = Me
                FatturePA.Show()
            Else
                zFatturePA.MdiParent = Me
                zFatturePA.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The interval is set on every tick, so the first tick fires after the designer interval and
    ''' later ticks fire every 60 seconds.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        Timer3.Interval = 60000
        ' The connection test runs on a worker thread so the UI is not blocked. It is skipped if
        ' the previous test is still running, which keeps to one RunWorkerAsync at a time and
        ' avoids InvalidOperationException.
        If Not BackgroundWorker9.IsBusy Then
            BackgroundWorker9.RunWorkerAsync()
        End If
        ' RunWorkerAsync returns at once, so the icon shows the result stored by the previous
        ' test, at most about one tick old, not the one just started.
        If InternetCheck = 1 Then
            TextBoxInternetCheck.Text = "1"
            AToolStripMenuItem.Image = ArcImg.PictureBox14.Image
        Else
            TextBoxInternetCheck.Text = "0"
            AToolStripMenuItem.Image = ArcImg.PictureBox15.Image
        End If


    End Sub

    ''' <summary>
    ''' Runs off the UI thread and only writes the shared InternetCheck field (1 = connected, 0 =
    ''' not). Timer3, Timer4 and the status menu item read that field later.
    ''' </summary>
    Private Sub BackgroundWorker9_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker9.DoWork
        If ConnectionOn() Then
            InternetCheck = 1
        Else
            InternetCheck = 0
        End If

    End Sub

    Private Sub AToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AToolStripMenuItem1.Click
        If MsgBox("Uscire da TORVALIO Negozio?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Downloads the assistance executable into the application folder on a worker thread.
    ''' Exceptions raised here are captured by the BackgroundWorker rather than thrown on the UI
    ''' thread.
    ''' </summary>
    Private Sub BackgroundWorker10_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker10.DoWork
        Dim sorgi_ As String = "http://www.software-house.example/public/Software/TORVALIOAssistenza.exe"
        TCP02.DownloadFile(sorgi_, Application.StartupPath & "\TORVALIOAssistenza.exe")
    End Sub

    Private Sub BackgroundWorker8_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker8.DoWork
        scaricaDBCAP()
    End Sub
    ''' <summary>
    ''' Also runs on a worker thread through BackgroundWorker8. The file is saved in the application
    ''' folder under the local name given here.
    ''' </summary>
    Private Sub scaricaDBCAP()
        Dim sorgi_ As String = "http://www.software-house.example/public/Software/DBCAP.mdb.zip"
        TCP01.DownloadFile(sorgi_, Application.StartupPath & "\DBCAP.mdb")
    End Sub
    ''' <summary>
    ''' Reports the cached InternetCheck value rather than testing again, so the answer can be up to
    ''' one Timer3 interval old.
    ''' </summary>
    Private Sub AToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AToolStripMenuItem.Click
        If InternetCheck = 1 Then
            MsgBox("Connesisone ad Internet Attiva.", MsgBoxStyle.Information)
        Else
            MsgBox("Connesisone ad Internet NON Attiva.", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub GestioneOfferteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestioneOfferteToolStripMenuItem.Click
        If controlli() = 0 Then
            ' The goods flag decides between GestioneOfferte and zGestioneOfferte. The same flag
            ' drives the flyer, cart and cart-list menus below.
            If TextBoxiMerce.Text = "0" Then
                GestioneOfferte.MdiParent = Me
                GestioneOfferte.Show()
            Else
                zGestioneOfferte.MdiParent = Me
                zGestioneOfferte.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub NuovoVolantinoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NuovoVolantinoToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                NuovoVolantino.MdiParent = Me
                NuovoVolantino.Show()
            Else
                zNuovoVolantino.MdiParent = Me
                zNuovoVolantino.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click
        Audio("Click")
        If controlli() = 0 Then
            ' Closing first disposes the default instance, so the next reference creates a new
            ' one. The options window therefore always opens fresh instead of bringing back an
            ' existing one with its old state.
            OpzioniAvvisi.Close()
            OpzioniAvvisi.MdiParent = Me
            OpzioniAvvisi.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub
    ''' <summary>
    ''' Maps an event name to Sound\&lt;name&gt;.wav in the application folder. Nothing plays unless
    ''' TextBoxAudio holds exactly "SI" and the file exists, and an unlisted name is silently
    ''' ignored.
    ''' </summary>
    Sub Audio(tipo As String)
        Select Case tipo
            Case "Click"
                ' VB's And evaluates both sides, so File.Exists runs even when audio is off.
                ' Background mode returns at once and the caller never waits for the sound.
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Click.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Click.wav", AudioPlayMode.Background)
                End If
            Case "Applausi"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Applausi.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Applausi.wav", AudioPlayMode.Background)
                End If
            Case "Close"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Close.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Close.wav", AudioPlayMode.Background)
                End If
            Case "Canc"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Canc.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Canc.wav", AudioPlayMode.Background)
                End If
            Case "Delete"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Delete.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Delete.wav", AudioPlayMode.Background)
                End If
            Case "Error"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Error.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Error.wav", AudioPlayMode.Background)
                End If
            Case "Inserito"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Inserito.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Inserito.wav", AudioPlayMode.Background)
                End If
            Case "Modificato"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Modificato.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Modificato.wav", AudioPlayMode.Background)
                End If
            Case "Open"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Open.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Open.wav", AudioPlayMode.Background)
                End If
            Case "Select"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Select.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Select.wav", AudioPlayMode.Background)
                End If
            Case "Welcome"
                If TextBoxAudio.Text = "SI" And IO.File.Exists(Application.StartupPath & "\Sound\Welcome.wav") Then
                    My.Computer.Audio.Play(Application.StartupPath & "\Sound\Welcome.wav", AudioPlayMode.Background)
                End If
        End Select
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        ' Like Timer3, the interval is reset on each tick to 3,600,000 ms (one hour). The update
        ' check runs only when the last Timer3 connection test succeeded.
        Timer4.Interval = 3600000 '1 ora
        If InternetCheck = 1 Then
            CercaAGG()
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the available modules through controlloMODULI and then always shows the success
    ''' message, since no result is returned to check.
    ''' </summary>
    Private Sub ToolStripMenuItem28_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem28.Click
        Audio("Click")
        controlloMODULI()
        MsgBox("Aggiornamento dei Moduli a disposizione avvenuto.", MsgBoxStyle.Information)
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        If controlli() = 0 Then
            ' The Close, MdiParent, Show sequence forces a new prima nota window in the MDI area.
            ' An already open instance is discarded with its unsaved state.
            If TextBoxiContabilità.Text = "0" Then
                PrimaNota.Close()
                PrimaNota.MdiParent = Me
                PrimaNota.Show()
            Else
                zPrimaNota.Close()
                zPrimaNota.MdiParent = Me
                zPrimaNota.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub


    ''' <summary>
    ''' Same pattern for the double-entry form: the accounting flag picks the variant, and it is
    ''' recreated on each open.
    ''' </summary>
    Private Sub ToolStripMenuItem20_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem20.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                PartitaDoppia.Close()
                PartitaDoppia.MdiParent = Me
                PartitaDoppia.Show()
            Else
                zPartitaDoppia.Close()
                zPartitaDoppia.MdiParent = Me
                zPartitaDoppia.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The protocol register follows the same accounting flag and close-then-reopen sequence.
    ''' </summary>
    Private Sub ProtocolloToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProtocolloToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                Protocollo.Close()
                Protocollo.MdiParent = Me
                Protocollo.Show()
            Else
                zProtocollo.Close()
                zProtocollo.MdiParent = Me
                zProtocollo.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The four quote menus (new, modify, delete, view) share the preventivi flag. They play the
    ''' click sound before the database check, so the sound plays even when the check fails.
    ''' </summary>
    Private Sub ToolStripMenuItem22_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem22.Click
        Audio("Click")
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                InsPreventivo.MdiParent = Me
                InsPreventivo.Show()
            Else
                zInsPreventivo.MdiParent = Me
                zInsPreventivo.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)

        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' No Close is called here, so an existing modify-quote window is shown again with its current
    ''' contents.
    ''' </summary>
    Private Sub ToolStripMenuItem23_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem23.Click
        Audio("Click")
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                ModPreventivo.MdiParent = Me
                ModPreventivo.Show()
            Else
                zModPreventivo.MdiParent = Me
                zModPreventivo.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem25_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem25.Click
        Audio("Click")
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                DelPreventivo.MdiParent = Me
                DelPreventivo.Show()
            Else
                zDelPreventivo.MdiParent = Me
                zDelPreventivo.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click
        Audio("Click")
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                VisualPreventivo.MdiParent = Me
                VisualPreventivo.Show()
            Else
                zVisualPreventivo.MdiParent = Me
                zVisualPreventivo.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub OrdinazioniToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OrdinazioniToolStripMenuItem.Click


    End Sub

    ''' <summary>
    ''' Keeps the quotes menu's enabled state in step with the orders menu. When orders is enabled
    ''' the method returns early after enabling quotes, and otherwise quotes is disabled.
    ''' </summary>
    Private Sub OrdinazioniToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OrdinazioniToolStripMenuItem.EnabledChanged
        If OrdinazioniToolStripMenuItem.Enabled = True Then
            PreventiviToolStripMenuItem.Enabled = True
            Exit Sub
        Else
            PreventiviToolStripMenuItem.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The rules window gets no MdiParent, so it opens as a separate top-level window rather than
    ''' inside the main form.
    ''' </summary>
    Private Sub Offerta03ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Offerta03ToolStripMenuItem.Click
        If controlli() = 0 Then
            Regolamento.Close()
            Regolamento.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The points-collection form opens without a flag check, so it has no z variant.
    ''' </summary>
    Private Sub Offerta01ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Offerta01ToolStripMenuItem.Click
        If controlli() = 0 Then
            RaccoltaPunti.MdiParent = Me
            RaccoltaPunti.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub
    ''' <summary>
    ''' Opens the shopping site in the default browser only after the user confirms, and makes no
    ''' database check.
    ''' </summary>
    Private Sub Offerta02ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Offerta02ToolStripMenuItem.Click
        If MsgBox("Potrai scegliere i tuoi Premi dal sito Amazon.it secondo le modalità indicate nel 'Regolamento'." & vbNewLine & "Aprire il sito Amazon?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            System.Diagnostics.Process.Start("https://www.amazon.it/")
        End If
    End Sub

    ''' <summary>
    ''' The bonus promotion opens directly inside the main form after the database check, like the
    ''' points form.
    ''' </summary>
    Private Sub PromozioneBonusToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PromozioneBonusToolStripMenuItem.Click
        If controlli() = 0 Then
            PromozioneBonus.MdiParent = Me
            PromozioneBonus.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Tests the connection live with ConnectionOn() instead of using the cached InternetCheck,
    ''' because the action needs the browser page reachable now. The SMS marketing page opens only
    ''' after the user confirms.
    ''' </summary>
    Private Sub TrovaNuoviClientiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TrovaNuoviClientiToolStripMenuItem.Click
        If ConnectionOn() Then
            If MsgBox("Questa Funzione ti permette di inviare la tua pubblicità nella tua zona a potenziali clienti di cui non hai i contatti." & vbNewLine & vbNewLine & "Un sistema molto rapido ed estremamente efficace per aumentare in tempi brevissimi la propria clientela." & vbNewLine & vbNewLine & "Proseguire con la campagna SMS Marketing?", vbYesNo) = vbYes Then
                System.Diagnostics.Process.Start("http://www.software-house.example/public/SMSmarketing/smsmarketing.html")
            End If
        Else
            MsgBox("Questa funzione è disponibile solamente se si dispone di un collegamento ad internet!", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Enter and leave together give a red hover highlight and restore black on exit. The item
    ''' starts black only if the designer sets it that way.
    ''' </summary>
    Private Sub TrovaNuoviClientiToolStripMenuItem_MouseEnter(sender As Object, e As EventArgs) Handles TrovaNuoviClientiToolStripMenuItem.MouseEnter
        TrovaNuoviClientiToolStripMenuItem.ForeColor = Color.Red
    End Sub
    Private Sub TrovaNuoviClientiToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles TrovaNuoviClientiToolStripMenuItem.MouseLeave
        TrovaNuoviClientiToolStripMenuItem.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' The cart form is closed and recreated each time. The goods flag selects Carrello or
    ''' zCarrello.
    ''' </summary>
    Private Sub CarrelloToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CarrelloToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                Carrello.Close()
                Carrello.MdiParent = Me
                Carrello.Show()
            Else
                zCarrello.Close()
                zCarrello.MdiParent = Me
                zCarrello.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The cart list follows the same goods flag and recreate-on-open sequence as the cart.
    ''' </summary>
    Private Sub ListaCarrelliToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaCarrelliToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                ListaCarrelli.Close()
                ListaCarrelli.MdiParent = Me
                ListaCarrelli.Show()
            Else
                zListaCarrelli.Close()
                zListaCarrelli.MdiParent = Me
                zListaCarrelli.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The account flag, not the goods or accounting flag, picks between the plain and z versions
    ''' of the operations viewer.
    ''' </summary>
    Private Sub VisualOperazioniToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisualOperazioniToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                VisualProOperazioni.Close()
                VisualProOperazioni.MdiParent = Me
                VisualProOperazioni.Show()
            Else
                zVisualProOperazioni.Close()
                zVisualProOperazioni.MdiParent = Me
                zVisualProOperazioni.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Makes the operations viewer menu visible exactly when ToolStripMenuItem53 is visible, so
    ''' hiding that item also hides this entry.
    ''' </summary>
    Private Sub ToolStripMenuItem53_VisibleChanged(sender As Object, e As EventArgs) Handles ToolStripMenuItem53.VisibleChanged
        If ToolStripMenuItem53.Visible = True Then
            VisualOperazioniToolStripMenuItem.Visible = True
        Else
            VisualOperazioniToolStripMenuItem.Visible = False
        End If
    End Sub

End Class
