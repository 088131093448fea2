' Runs the main MDI form's menu commands and its startup sequence. Most menu handlers open a child
' window only when controlli() returns 0. They choose between a plain form and a z-prefixed form
' from a flag text box, and reset the shared ReFunControlli afterwards. The exit command keeps a
' rotating monthly copy of the database in AutoBackup, then exports pictures and closes. The
' remote-assistance command starts a helper program and records the event in the Operazioni table,
' while the Shown handler loads OpzioniIva values, runs a chain of checks marked one by one in
' TextBoxStep boxes, and falls back to a usable window on any error.
Imports System.IO
Imports System.Math
Imports MySql.Data.MySqlClient
Imports System.Data.DataRowView
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.PrintDialog
Imports System.Drawing.Printing
Imports System.EventArgs
Imports System.IO.Directory
Imports IMAPI_CDBurner.CDImage
Imports IMAPI_CDBurner.CDRecorder


Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every gated menu handler here has this shape: the window opens only when controlli() returns
    ''' 0, otherwise a database warning appears. On both paths ReFunControlli is put back to 0, so
    ''' the next handler starts from that value.
    ''' </summary>
    Private Sub ToolStripMenuItem50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem50.Click
        If controlli() = 0 Then
            ' Exactly "0" in TextBoxiAccount picks the plain form; any other text, empty included,
            ' picks the z-prefixed one. The same flag governs the next three user handlers.
            If TextBoxiAccount.Text = "0" Then
                ' MdiParent is set before Show so the window opens inside this main form. These
                ' are Visual Basic default instances, so a repeated click reuses the open window,
                ' and once it is closed a fresh instance is created.
                ModificaUtente.MdiParent = Me
                ModificaUtente.Show()
            Else
                zModificaUtente.MdiParent = Me
                zModificaUtente.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Uses the same TextBoxiAccount choice as the editing window, so both variants of the list
    ''' must be present for either flag value.
    ''' </summary>
    Private Sub ElencoUtentiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoUtentiToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                ElencoUtenti.MdiParent = Me
                ElencoUtenti.Show()
            Else
                zElencoUtenti.MdiParent = Me
                zElencoUtenti.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Deactivation and the reactivation handler below pick their form exactly as the editing
    ''' window does.
    ''' </summary>
    Private Sub ToolStripMenuItem51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem51.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                DisattivaUtente.MdiParent = Me
                DisattivaUtente.Show()
            Else
                zDisattivaUtente.MdiParent = Me
                zDisattivaUtente.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem52.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                RiattivaUtente.MdiParent = Me
                RiattivaUtente.Show()
            Else
                zRiattivaUtente.MdiParent = Me
                zRiattivaUtente.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' About has a single form, yet it is still gated by controlli().
    ''' </summary>
    Private Sub ToolStripMenuItem56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem56.Click
        If controlli() = 0 Then
            About.MdiParent = Me
            About.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem55.Click
        ' Unlike most handlers here, this one skips controlli(). The manual is looked for beside
        ' the executable, and Process.Start hands the PDF to whichever program the system
        ' associates with that file type.
        If File.Exists(Application.StartupPath + "\Manuale.pdf") = False Then
            MsgBox("Manuale non disponibile!", MsgBoxStyle.Critical)
        Else
            System.Diagnostics.Process.Start(Application.StartupPath + "\Manuale.pdf")
        End If
    End Sub

    Private Sub ClientiToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientiToolStripMenuItem1.Click
        If controlli() = 0 Then
            ' The customer, employee, phone-book and mail windows all switch on
            ' TextBoxiAnagrafica.
            If TextBoxiAnagrafica.Text = "0" Then
                ' Only the plain customer form gets this value set before it is shown; the
                ' z-prefixed variant opens without it.
                TextBoxSchedaCliente.Text = "Negozio"
                AnagraficaClienti.MdiParent = Me
                AnagraficaClienti.Show()
            Else
                zAnagraficaClienti.MdiParent = Me
                zAnagraficaClienti.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub AnagraficaDipendentiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnagraficaDipendentiToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                AnagraficaDipendenti.MdiParent = Me
                AnagraficaDipendenti.Show()
            Else
                zAnagraficaDipendenti.MdiParent = Me
                zAnagraficaDipendenti.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub RubricaTelefonicaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RubricaTelefonicaToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                RubricaTelefonica.MdiParent = Me
                RubricaTelefonica.Show()
            Else
                zRubricaTelefonica.MdiParent = Me
                zRubricaTelefonica.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ScadenzarioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScadenzarioToolStripMenuItem.Click
        If controlli() = 0 Then
            ' Here the text is compared with the number 0 instead of the string "0", so Visual
            ' Basic converts it numerically. Text such as "00" also picks the plain form, and
            ' non-numeric text raises a conversion error.
            If TextBoxiScadenzario.Text = 0 Then
                Scadenzario.MdiParent = Me
                Scadenzario.Show()
            Else
                zScadenzario.MdiParent = Me
                zScadenzario.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub InviaEmailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InviaEmailToolStripMenuItem.Click
        If controlli() = 0 Then
            ' The mail window has no flag of its own and follows TextBoxiAnagrafica like the
            ' contact windows.
            If TextBoxiAnagrafica.Text = "0" Then
                ScriviMailM.MdiParent = Me
                ScriviMailM.Show()
            Else
                zScriviMailM.MdiParent = Me
                zScriviMailM.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub CalendarioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalendarioToolStripMenuItem.Click
        ' Calendario has a single form, so only the controlli() gate applies.
        If controlli() = 0 Then
            Calendario.MdiParent = Me
            Calendario.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        If controlli() = 0 Then
            ' Declining the prompt keeps the program open and leaves the backups untouched;
            ' ReFunControlli is still reset below.
            If MsgBox("Uscire dal programma?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Backup names join year and month without zero padding: month 3 gives the
                ' four-digit year followed by "3", month 11 the year followed by "11". The file
                ' for the same month one year back is deleted first, so about twelve monthly
                ' copies stay in rotation.
                Dim percorso_file As String = Application.StartupPath & "\AutoBackup\" & DateTime.Today.Year - 1 & DateTime.Today.Month & ".mdb"
                If File.Exists(percorso_file) Then
                    Dim percorso_file_vecchio As String = Application.StartupPath & "\AutoBackup\" & DateTime.Today.Year - 1 & DateTime.Today.Month & ".mdb"
                    File.Delete(percorso_file_vecchio)
                End If

                Dim percorso_file1 As String = Application.StartupPath & "\AutoBackup\" & DateTime.Today.Year & DateTime.Today.Month & ".mdb"

                ' At most one backup is made per month. Only the first exit of a month, when no
                ' file for that month exists yet, copies the database.
                If File.Exists(percorso_file1) Then
                    GoTo AvantiC
                Else
                    ' CreateDirectory does nothing when the folder already exists, and the copy
                    ' below overwrites any file of the same name.
                    Directory.CreateDirectory(Application.StartupPath & "\AutoBackup")
                    ' The source is the Database.mdb beside the executable, not the path held in
                    ' TextBox5 that the logging code uses.
                    Dim stringa0 As String = Application.StartupPath & "\Database.mdb"
                    Dim json1 As String = Application.StartupPath & "\AutoBackup\" & DateTime.Today.Year & DateTime.Today.Month & ".mdb"
                    File.Copy(stringa0, json1, True)
                End If
' Both branches meet here, so EsportaPics runs and the form closes whether or not a backup was
' written in this session.
AvantiC:
                EsportaPics()
                Me.Close()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub InserisciMagazzinoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InserisciMagazzinoToolStripMenuItem.Click
        If controlli() = 0 Then
            ' The four Magazzino windows switch on TextBoxiMerce.
            If TextBoxiMerce.Text = "0" Then
                InsMagazzino.MdiParent = Me
                InsMagazzino.Show()
            Else
                zInsMagazzino.MdiParent = Me
                zInsMagazzino.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ModificaMagazzinoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaMagazzinoToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                ModMagazzino.MdiParent = Me
                ModMagazzino.Show()
            Else
                zModMagazzino.MdiParent = Me
                zModMagazzino.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub CancellaMagazzinoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellaMagazzinoToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                DelMagazzino.MdiParent = Me
                DelMagazzino.Show()
            Else
                zDelMagazzino.MdiParent = Me
                zDelMagazzino.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub InventarioMagazzinoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InventarioMagazzinoToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                InventarioMagazzini.MdiParent = Me
                InventarioMagazzini.Show()
            Else
                zInventarioMagazzini.MdiParent = Me
                zInventarioMagazzini.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub EmettiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmettiToolStripMenuItem.Click
        If controlli() = 0 Then
            ' The four DDT windows switch on TextBoxiContabilità.
            If TextBoxiContabilità.Text = "0" Then
                InsDDT.MdiParent = Me
                InsDDT.Show()
            Else
                zInsDDT.MdiParent = Me
                zInsDDT.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ModificaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                ModDDT.MdiParent = Me
                ModDDT.Show()
            Else
                zModDDT.MdiParent = Me
                zModDDT.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub CancellaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellaToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                DelDDT.MdiParent = Me
                DelDDT.Show()
            Else
                zDelDDT.MdiParent = Me
                zDelDDT.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ListaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                VisualDDT.MdiParent = Me
                VisualDDT.Show()
            Else
                zVisualDDT.MdiParent = Me
                zVisualDDT.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub AssistenzaRemotaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssistenzaRemotaToolStripMenuItem.Click
        ' Runs without the controlli() gate and leaves ReFunControlli alone. When the helper is
        ' missing beside the program, only a message is shown and nothing is logged.
        If File.Exists(Application.StartupPath + "/TORVALIOAssistenza.exe") = False Then
            MsgBox("Il supporto per l'assistenza remota non è stato installato." & Chr(13) & _
            Chr(13) & "Scaricare il supporto dal link http://supporto.example/servizi/assistenzaremota/TORVALIOAssistenza.exe" & Chr(13) & Chr(13) & _
            "Oppure contattare il fornitore al numero telefonico 0123/456789 o via e-mail all'indirizzo di posta elettronica info@supporto.example", _
            MsgBoxStyle.Critical)
        Else
            ' The helper is started before logging, so it runs even if the logging below fails;
            ' "open" is passed to it as its command-line argument.
            System.Diagnostics.Process.Start(Application.StartupPath + "/TORVALIOAssistenza.exe", "open")

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim objConnection202 As OleDbConnection = Nothing
            Try
            ' The log entry goes through a second connection opened on the database path held in
            ' TextBox5.
            Dim strConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
            objConnection202 = New OleDbConnection(strConnString)
            If objConnection202.State = ConnectionState.Closed Then objConnection202.Open()

            Dim sql As String
            Dim objCmd As OleDbCommand
            Dim objAdapter As OleDbDataAdapter
            Dim AcCoR As String = TextBox6.Text
            ' Single quotes in the user name are doubled so the SQL literal stays closed; a name
            ' written a'b goes into the query as a''b.
            AcCoR = AcCoR.Replace("'", "''")
            ' With TextBoxiSystem at "0", date and time are inserted as plain text, and the time
            ' is built from unpadded numbers, so 9:05 is stored as "9:5". Any other value sends
            ' both parts through DataMySql first.
            If TextBoxiSystem.Text = "0" Then
                sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & _
                "','" & Now.Hour & ":" & Now.Minute & "','" & "Avviato il procedimento per l''assistenza remota" & "','" & AcCoR & "');"
            Else
                sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & DataMySql(Now.Date, "D") & _
                "','" & DataMySql(Now.Hour & ":" & Now.Minute, "") & "','" & "Avviato il procedimento per l''assistenza remota" & "','" & AcCoR & "');"
            End If
            objCmd = New OleDbCommand(sql, objConnection202)
            ' ExecuteScalar runs the INSERT. Any error reaches the caller after the Finally block
            ' has closed the connections.
            objAdapter = objCmd.ExecuteScalar
            Finally
            ' Both connections are closed even when an earlier line throws.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnection202 IsNot Nothing AndAlso objConnection202.State = ConnectionState.Open Then objConnection202.Close()
            End Try

        End If
    End Sub

    Private Sub DatiEmailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatiEmailToolStripMenuItem.Click
        If controlli() = 0 Then
            ' DatiMail has a single form, so only the controlli() gate applies.
            DatiMail.MdiParent = Me
            DatiMail.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ImpostaIva()
        ' Uses the shared objConnection, opening it only when closed and closing it at the end, so
        ' callers do not manage it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim ObjCmd As OleDbCommand
        Dim objRead As OleDbDataReader
        Dim sql As String
        ' Reads the row with ID 0 and takes columns by position 1 to 4, skipping position 0. The
        ' column order of OpzioniIva therefore decides which box gets which value.
        sql = "SELECT * FROM OpzioniIva WHERE ID=0"
        ObjCmd = New OleDbCommand(sql, objConnection)
        objRead = ObjCmd.ExecuteReader()
        ' If no row has ID 0, the Item calls below raise an error; called from Principale_Shown,
        ' that error jumps to its recovery block.
        objRead.Read()
        IVA1.Text = objRead.Item(1).ToString
        IVA2.Text = objRead.Item(2).ToString
        IVA3.Text = objRead.Item(3).ToString
        IVA4.Text = objRead.Item(4).ToString
        objRead.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub Principale_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Any error in the startup sequence jumps straight to L0, skipping every remaining step.
        On Error GoTo L0

        ImpostaIva()

        ' Each TextBoxStep box is set to "1" as the sequence passes it, so after an error the
        ' boxes show how far startup got.
        TextBoxStep12.Text = "1"
        ' Steps that need the network run only when InternetCheck is 1; the others run regardless.
        If InternetCheck = 1 Then AggiornamentoPerCAP()

        TextBoxStep13.Text = "1"
        If InternetCheck = 1 Then CercaAGGxAGG()

        TextBoxStep14.Text = "1"
        ControlloAllarm()

        TextBoxStep15.Text = "1"
        ControlloNumeroV()

        TextBoxStep16.Text = "1"
        If InternetCheck = 1 Then ControlloOnLine()

        TextBoxStep17.Text = "1"
        LoadPointFidelity()

        ' AssistenzaRemota has no step marker of its own and runs between steps 17 and 18.
        If InternetCheck = 1 Then AssistenzaRemota()

        TextBoxStep18.Text = "1"

        ' The data folder is the database's folder, so "C:\Dati\Database.mdb" gives "C:\Dati".
        PercorsoDati = IO.Path.GetDirectoryName(TextBox5.Text)

        ' Presentazione is closed only after the checks above, so it stays up while they run.
        Presentazione.Close()

        WindowState = FormWindowState.Maximized
        Me.Focus()

        TextBoxStep19.Text = "1"
        ' An interval of 1 ms lets Timer4 tick almost at once.
        Timer4.Interval = 1
        Timer4.Start()

        controlloMODULI()

        ' Steps 20 to 23 are marked in a row with no work between them.
        TextBoxStep20.Text = "1"

        TextBoxStep21.Text = "1"

        TextBoxStep22.Text = "1"

        TextBoxStep23.Text = "1"

        ' This item ends hidden: it is made visible here and hidden again further down, and
        ' nothing in between reads it.
        RegaliToolStripMenuItem.Visible = True

        ' OrdinazioniToolStripMenuItem drops down only when today falls strictly between the two
        ' literals, which Visual Basic converts from strings using the current culture.
        If DateTime.Today.Date > "12/05/2020" And DateTime.Today.Date < "30/06/2020" Then OrdinazioniToolStripMenuItem.ShowDropDown()

        ' The renewal and licence checks run only when TextDEMO holds "0".
        If TextDEMO.Text = "0" Then controlloRinnovo()
        If TextDEMO.Text = "0" Then ControlloLicenze()

        TrovaNuoviClientiToolStripMenuItem.Visible = False

        RegaliToolStripMenuItem.Visible = False

        ' SaloneToolStripMenuItem is shown only for one exact value in SERIALC; every other value
        ' hides it.
        If SERIALC.Text = "543888983" Then
            SaloneToolStripMenuItem.Visible = True
        Else
            SaloneToolStripMenuItem.Visible = False
        End If

        ' ControlliCorruzioneDatabase runs last, so any earlier error skips it.
        ControlliCorruzioneDatabase()

' Normal completion also falls through to L0, but Err.Number is then 0, so the recovery block is
' skipped.
L0:
        If Err.Number <> 0 Then

            ' After an error the window is still made usable: Presentazione is closed, the form is
            ' maximized and DatiInterniToolStripMenuItem is enabled, which the normal path here
            ' leaves unchanged.
            Presentazione.Close()

            WindowState = FormWindowState.Maximized
            DatiInterniToolStripMenuItem.Enabled = True
            Me.Focus()
        End If


    End Sub

End Class
