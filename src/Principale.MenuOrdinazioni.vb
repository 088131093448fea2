' Opens the order, receipt, network, alarm and updater screens from menu items, each as an MDI
' child of this form after controlli() returns 0, and shows a database warning otherwise. A flag
' text box chooses between the plain form and its z-prefixed variant. The background handlers
' write a single 'Sfondo' row in Table19 through objConnection, set the form image, and log the
' action to Operazioni through a second connection built from the path in TextBox5. The update
' handler compares NumeroV with a downloaded version number, backs up the database once per month,
' and starts the updater executable that BackgroundWorker2 downloads.
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.ComponentModel


Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A TextBoxiPreventivi text of "0" opens InsOrdinazione and any other text opens
    ''' zInsOrdinazione. The three order handlers below use the same flag.
    ''' </summary>
    Private Sub NuovaOrdinazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NuovaOrdinazioneToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                InsOrdinazione.MdiParent = Me
                InsOrdinazione.Show()
            Else
                zInsOrdinazione.MdiParent = Me
                zInsOrdinazione.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ' ReFunControlli is reset to 0 after every check, whether the form opened or the warning
        ' appeared.
        ReFunControlli = 0
    End Sub

    Private Sub ModificaOrdinazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModificaOrdinazioneToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                RevOrdinazione.MdiParent = Me
                RevOrdinazione.Show()
            Else
                zRevOrdinazione.MdiParent = Me
                zRevOrdinazione.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub CancellaOrdinazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CancellaOrdinazioneToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                DelOrdinazione.MdiParent = Me
                DelOrdinazione.Show()
            Else
                zDelOrdinazione.MdiParent = Me
                zDelOrdinazione.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ListaOrdinazioniToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaOrdinazioniToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiPreventivi.Text = "0" Then
                VisualOrdinazione.MdiParent = Me
                VisualOrdinazione.Show()
            Else
                zVisualOrdinazione.MdiParent = Me
                zVisualOrdinazione.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' The receipt handlers choose their form from TextBoxiContabilità instead of the orders flag.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                InsRicevutaFiscale.MdiParent = Me
                InsRicevutaFiscale.Show()
            Else
                zInsRicevutaFiscale.MdiParent = Me
                zInsRicevutaFiscale.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                ModRicevutaFiscale.MdiParent = Me
                ModRicevutaFiscale.Show()
            Else
                zModRicevutaFiscale.MdiParent = Me
                zModRicevutaFiscale.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                DelRicevutaFiscale.MdiParent = Me
                DelRicevutaFiscale.Show()
            Else
                zDelRicevutaFiscale.MdiParent = Me
                zDelRicevutaFiscale.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                VisualRicevutaFiscale.MdiParent = Me
                VisualRicevutaFiscale.Show()
            Else
                zVisualRicevutaFiscale.MdiParent = Me
                zVisualRicevutaFiscale.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub OpsioniDiStampaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpsioniDiStampaToolStripMenuItem.Click
        ' A new dialog is built on each click. The printer last chosen is kept only as the name in
        ' TextBox8.
        PrintDialog1 = New PrintDialog()
        If TextBox8.Text <> "" Then
            PrintDialog1.PrinterSettings.PrinterName = TextBox8.Text
        End If
        PrintDialog1.ShowDialog()
        ' The name is read back without checking the dialog result, so TextBox8 always holds the
        ' name the dialog's settings end with.
        TextBox8.Text = PrintDialog1.PrinterSettings.PrinterName
    End Sub

    ''' <summary>
    ''' Writes CampoA1='SfondoBase' and an empty extension into the 'Sfondo' row, shows the built-in
    ''' image from ArcImg.PictureBox8, then logs the change.
    ''' </summary>
    Private Sub PredefinitoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PredefinitoToolStripMenuItem.Click
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql, statusrecord
        ' The count decides between UPDATE and INSERT, so repeated clicks rewrite the row instead
        ' of adding another one.
        sql = "SELECT count(*) FROM Table19 WHERE CODICE='Sfondo'"
        Dim cmd1 As New OleDb.OleDbCommand(sql, objConnection)
        Dim reader As OleDb.OleDbDataReader = cmd1.ExecuteReader()
        reader.Read()
        statusrecord = reader(0)
        ' The reader must be closed before another command runs on objConnection, which holds one
        ' open reader at a time.
        reader.Close()
        If (statusrecord > 0) Then
            sql = "UPDATE Table19 SET CampoA1='SfondoBase',CampoA2='' WHERE CODICE='Sfondo'"
            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, objConnection)
            Dim dar As System.Data.OleDb.OleDbDataAdapter
            dar = cmd.ExecuteScalar
        Else
            sql = "INSERT INTO Table19 (CODICE,CampoA1,CampoA2) VALUES ('Sfondo','SfondoBase','')"
            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, objConnection)
            Dim dar As System.Data.OleDb.OleDbDataAdapter
            dar = cmd.ExecuteScalar
        End If
        Me.BackgroundImage = ArcImg.PictureBox8.Image
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'INSERT LOG
        Using objConnection1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        ' The log uses its own connection to the file in TextBox5, opened after objConnection has
        ' been closed.
        If objConnection1.State = ConnectionState.Closed Then
            objConnection1.Open()
        End If
        Dim aca As String = TextBox6.Text
        ' The user name is joined straight into the SQL text, so single quotes are doubled: O'Neil
        ' becomes O''Neil and stays inside the literal.
        aca = aca.Replace("'", "''")
        ' With TextBoxiSystem "0", Now.Date and the time go in as plain text; otherwise both pass
        ' through DataMySql first. The time has no padding, so 9:05 is written as "9:5".
        If TextBoxiSystem.Text = "0" Then
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (" & "'" & Now.Date & "'" & ",'" & Now.Hour & ":" & Now.Minute & "'" & ",'" & "Selezionato lo Sfodno Predefinito" & "','" & aca & "');"
        Else
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (" & "'" & DataMySql(Now.Date, "D") & "'" & ",'" & DataMySql(Now.Hour & ":" & Now.Minute, "") & "'" & ",'" & "Selezionato lo Sfodno Predefinito" & "','" & aca & "');"
        End If
        Dim cmd2 As New System.Data.OleDb.OleDbCommand(sql, objConnection1)
        Dim dar2 As System.Data.OleDb.OleDbDataAdapter
        dar2 = cmd2.ExecuteScalar
        If objConnection1.State = ConnectionState.Open Then
            objConnection1.Close()
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Copies a chosen image into the startup folder as Sfondo.&lt;extension&gt;, records that
    ''' extension in the 'Sfondo' row, and shows the copy as the background.
    ''' </summary>
    Private Sub PersonalizzaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PersonalizzaToolStripMenuItem.Click
        Dim apreFile As OpenFileDialog
        Dim fileSelez As String
        Dim pos As Integer
        Dim estensione As String
        apreFile = New OpenFileDialog
        apreFile.ShowReadOnly = True
        apreFile.Title = "Seleziona Sfondo"
        apreFile.Filter = "Bitmap(*.bmp)|*.bmp|Jpeg(*.jpg)|*.jpg|Png(*.png)|*.png"
        If apreFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            ' Cancelling the dialog jumps to the end, so the file, database and log stay
            ' unchanged.
            GoTo letscope
        End If
        fileSelez = apreFile.FileName
        ' Each Remove keeps the text after the last separator. For C:\img\foto.jpg the name is
        ' "foto.jpg" and the extension is "jpg".
        pos = fileSelez.LastIndexOf("\")
        Dim FileName As String = fileSelez.Remove(0, pos + 1)
        pos = fileSelez.LastIndexOf(".")
        estensione = fileSelez.Remove(0, pos + 1)
        ' The copy overwrites an earlier Sfondo file with the same extension. A file with a
        ' different extension stays in the folder.
        File.Copy(fileSelez, IO.Path.Combine(Application.StartupPath, "Sfondo." & estensione), True)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql, statusrecord
        sql = "SELECT count(*) FROM Table19 WHERE CODICE='Sfondo'"
        Dim cmd1 As New OleDb.OleDbCommand(sql, objConnection)
        Dim reader As OleDb.OleDbDataReader = cmd1.ExecuteReader()
        reader.Read()
        statusrecord = reader(0)
        reader.Close()
        If (statusrecord > 0) Then
            ' CampoA2 receives the extension as a positional parameter. Together with "Sfondo." it
            ' names the copied file.
            sql = "UPDATE Table19 SET CampoA1='SfondoPersonalizzato',CampoA2=? WHERE CODICE='Sfondo'"
            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, objConnection)
            cmd.Parameters.AddWithValue("?", estensione)
            Dim dar As System.Data.OleDb.OleDbDataAdapter
            dar = cmd.ExecuteScalar
        Else
            sql = "INSERT INTO Table19 (CODICE,CampoA1,CampoA2) VALUES ('Sfondo','SfondoPersonalizzato',?)"
            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, objConnection)
            cmd.Parameters.AddWithValue("?", estensione)
            Dim dar As System.Data.OleDb.OleDbDataAdapter
            dar = cmd.ExecuteScalar
        End If
        ' The image is loaded from the copy in the startup folder, not from the original file the
        ' user picked.
        ArcImg.PictureBox9.Load(IO.Path.Combine(Application.StartupPath, "Sfondo." & estensione))
        Me.BackgroundImage = ArcImg.PictureBox9.Image
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'INSERT LOG
        Using objConnection1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        If objConnection1.State = ConnectionState.Closed Then
            objConnection1.Open()
        End If
        Dim aca As String = TextBox6.Text
        aca = aca.Replace("'", "''")
        If TextBoxiSystem.Text = "0" Then
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (" & "'" & Now.Date & "'" & ",'" & Now.Hour & ":" & Now.Minute & "'" & ",'" & "Selezionato uno Sfodno Personalizzato" & "','" & aca & "');"
        Else
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (" & "'" & DataMySql(Now.Date, "D") & "'" & ",'" & DataMySql(Now.Hour & ":" & Now.Minute, "") & "'" & ",'" & "Selezionato uno Sfodno Personalizzato" & "','" & aca & "');"
        End If
        Dim cmd2 As New System.Data.OleDb.OleDbCommand(sql, objConnection1)
        Dim dar2 As System.Data.OleDb.OleDbDataAdapter
        dar2 = cmd2.ExecuteScalar
        If objConnection1.State = ConnectionState.Open Then
            objConnection1.Close()
        End If
        End Using
letscope:
    End Sub

    ''' <summary>
    ''' Closing the default instance first makes SelROL open fresh on each click. The two network
    ''' handlers below do the same.
    ''' </summary>
    Private Sub SelReteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelReteToolStripMenuItem.Click
        If controlli() = 0 Then
            SelROL.Close()
            SelROL.MdiParent = Me
            SelROL.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub CercaNellaReteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CercaNellaReteToolStripMenuItem.Click
        If controlli() = 0 Then
            CercaROL.Close()
            CercaROL.MdiParent = Me
            CercaROL.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub SincronizzaReteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SincronizzaReteToolStripMenuItem.Click
        If controlli() = 0 Then
            SincronizzaROL.Close()
            SincronizzaROL.MdiParent = Me
            SincronizzaROL.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub AggiornamentoSoftwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AggiornamentoSoftwareToolStripMenuItem.Click
        ' The remote file's first non-empty line is read as the latest version number.
        Dim link As String
        link = "http://www.updates.example/public/Software/Negozio/V.txt"
        Dim objWeb As New System.Net.WebClient
        Dim LeggiVersione As String
        Dim arrayVersione() As String
        Try
            ' The bytes are decoded as ASCII and split on CRLF. Empty entries are dropped, so
            ' blank lines before the number are skipped.
            LeggiVersione = System.Text.Encoding.ASCII.GetString(objWeb.DownloadData(New Uri(link)))
            arrayVersione = LeggiVersione.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            ' A remote number above NumeroV leads to the update steps. For example, with NumeroV
            ' 41 a first line of "42" updates, while "41" or less shows the up-to-date message.
            If NumeroV < Int(arrayVersione(0).ToString) Then GoTo letscope
            MsgBox("Si dispone già dell'ultimo aggiornamento disponibile.", MsgBoxStyle.Information)
        Catch ex As Exception
            ' Any exception here, such as a failed download, no lines or a non-numeric line, also
            ' leads to the update steps.
            GoTo letscope
        End Try
        ' The up-to-date path skips everything after the label.
        GoTo exitter
letscope:
        ' The update cannot run unless the updater executable is in the startup folder.
        If File.Exists(Application.StartupPath & "/" & "TORVALIOAggiornamenti.exe") = False Then
            MsgBox("Il supporto per l'aggiornamento automatico non è stato installato.")
            GoTo exitter
        End If
        ' Any answer other than Yes ends the handler before a backup is taken or the form closes.
        If MsgBox("Tutti i dati non salvati andranno perduti." & vbCr _
                & vbCr & "Procedere con l'aggiornamento?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            GoTo exitter
        End If
        ' Backup names are the year followed by the month without padding, so month 5 ends in "5".
        ' Deleting the file from the same month of last year keeps about a year of monthly copies.
        Dim FilterBack As String = Application.StartupPath & "\AutoBackup\" & Date.Today.Year - 1 & Date.Today.Month & ".mdb"
        If File.Exists(FilterBack) Then
            File.Delete(FilterBack)
        End If
        ' A copy is made only when this month's file is missing, so each month keeps its first
        ' backup taken before an update.
        FilterBack = Application.StartupPath & "\AutoBackup\" & Date.Today.Year & Date.Today.Month & ".mdb"
        'Conto se esiste
        If File.Exists(FilterBack) Then
        Else
            ' CreateDirectory does nothing when the folder already exists.
            Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
            Dim dbFile As String = TextBox5.Text
            File.Copy(dbFile, Application.StartupPath & "\AutoBackup\" & Date.Today.Year & Date.Today.Month & ".mdb", True)
        End If
        ' The form closes before the updater process starts, so the update runs with this window
        ' gone.
        Me.Close()
        System.Diagnostics.Process.Start(Application.StartupPath & "/" & "TORVALIOAggiornamenti.exe", "open")
        Me.Close()
exitter:
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' DoWork runs on a pool thread, so the download does not block the interface.
        download1()
    End Sub
    Private Sub download1()
        Dim file1 As String = "http://www.updates.example/public/Software/MySql.Data.dll"
        ' The library is saved in the startup folder, next to the executable.
        TCP00.DownloadFile(file1, Application.StartupPath & "\MySql.Data.dll")
    End Sub

    Private Sub BackgroundWorker2_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        download2()
    End Sub
    Private Sub download2()
        Dim file2 As String = "http://www.updates.example/public/Software/Aggiornamenti.exe"
        ' The updater is saved under the same name that the update handler checks for and starts.
        TCP00.DownloadFile(file2, Application.StartupPath & "\TORVALIOAggiornamenti.exe")
    End Sub

    Private Sub AllarmToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllarmToolStripMenuItem.Click
        ' No flag is checked here, so Allarm opens whenever controlli() returns 0.
        If controlli() = 0 Then
            Allarm.MdiParent = Me
            Allarm.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

End Class
