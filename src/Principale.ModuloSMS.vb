' Adds to the main MDI form the start-up checks for expired alarms, the optional Marketing and SMS
' features, and the files the SMS feature needs, plus menu handlers that open data-entry forms.
' Most handlers call controlli(), open one of two form variants picked by flag text boxes, and
' reset ReFunControlli. controlloMODULI runs the feature checks one after another. The Marketing
' and SMS checks each read the Sblocco code from DatiSoftware, then count matching Table19 rows to
' enable or hide menus. The SMS check also ensures the SMS table and support files exist,
' downloading missing files when a modem or LAN connection is available.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Web
Imports System.Threading

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts alarms that came due while the program was closed, shows a warning and the Allarm
    ''' form if there are any, then sets the alarm menu icon and the blink timer from a wider count.
    ''' </summary>
    Private Sub ControlloAllarm()
        ' The MYERR label is also reached after normal completion; Err.Number is then 0, so
        ' nothing is shown or logged.
        On Error GoTo MYERR

        ' Uses its own Jet connection to Database.mdb in the startup folder rather than the form's
        ' shared objConnection.
        Dim objConnection As OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb;Persist Security Info=False")
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Data1_Ok As String
        Dim Ora1_Ok As String
        Dim Min1_Ok As String
        Dim controllo1_Ok As String
        Dim Data1_No As String
        Dim Ora1_No As String
        Dim Min1_No As String
        Dim controllo1_No As String
        Dim Data1_Oggi As String
        Dim Riga1 As String
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        ' Jet date literals are written as #month/day/year#; this one is tomorrow, so Data1 <
        ' tomorrow means any alarm dated today or earlier.
        Data1_Ok = "Data1<#" & Date.Today.AddDays(1).Month & "/" & Date.Today.AddDays(1).Day & "/" & Date.Today.AddDays(1).Year & "#"
        Ora1_Ok = "Ora1<" & DateTime.Now.AddHours(1).Hour
        Min1_Ok = "Min1<" & DateTime.Now.AddMinutes(1).Minute
        ' Compares minutes since midnight; at 14:30 the threshold is 30 + 1 + 14*60 = 871, so an
        ' alarm set for 14:30 (870) counts and one for 14:31 (871) does not.
        controllo1_Ok = "(Min1+(Ora1*60))<" & Int(Date.Now.Minute) + 1 + Int(Date.Now.Hour) * 60
        ' Counts active (OK=1) alarms dated before today, or dated today or earlier with a time
        ' already passed.
        Riga1 = "SELECT count(*) FROM Allarme WHERE (OK=1 AND ((Data1<#" & Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year & "#) OR (" & Data1_Ok & " AND " & controllo1_Ok & ")))"
        objCommand = New OleDbCommand(Riga1, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()

        ' Any positive count means at least one alarm expired while the software was closed.
        If (objReader.Item(0) > 0) Then
            MsgBox("ATTENZIONE!!!" & vbCr & "Ci sono degli allarmi che sono scaduti mentre il software non era attivo!", MsgBoxStyle.Information)
            Allarm.MdiParent = Me
            Allarm.Show()
        End If

        objReader.Close()

        Data1_No = "Data1>#" & Date.Today.Month & "/" & Date.Today.AddDays(-1).Day & "/" & Date.Today.Year & "#"
        Ora1_No = "Ora1>" & DateTime.Now.AddHours(-1).Hour
        Min1_No = "Min1>" & DateTime.Now.AddMinutes(-1).Minute
        controllo1_No = "(Min1+(Ora1*60))>" & Int(Date.Now.AddMinutes(-1).Minute) + Int(Date.Now.Hour) * 60
        Data1_Oggi = "Data1>#" & Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year & "#"

        ' Same overdue condition as the first query, widened by OR to any alarm dated after today
        ' whatever its OK value.
        Riga1 = "SELECT count(*) FROM Allarme WHERE ((OK=1 AND ((Data1<#" & Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year & "#) OR (" & Data1_Ok & " AND " & controllo1_Ok & "))) OR " & Data1_Oggi & " )"
        objCommand = New OleDbCommand(Riga1, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()

        ' A non-zero count switches to the PictureBox11 icon and starts Timer2 at one-second
        ' ticks; otherwise it uses PictureBox10 and stops the timer.
        If (objReader.Item(0) > 0) Then
            AllarmToolStripMenuItem.Image = ArcImg.PictureBox11.Image
            Timer2.Interval = 1000
            Timer2.Start()
        Else
            AllarmToolStripMenuItem.Image = ArcImg.PictureBox10.Image
            Timer2.Stop()
        End If

        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
MYERR:
        ' Appends one line per error to Error.log in the startup folder, dated day/month/year with
        ' hour:minute.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(LogFile, DateTime.Now.Day.ToString & "/" & _
                             DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & _
                             DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & _
                             Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing if the update program is already in the startup folder; otherwise it starts a
    ''' background download or disables the update menu.
    ''' </summary>
    Private Sub AggiornamentoPerAggiornamenti()

        If File.Exists(Application.StartupPath & "\TORVALIOAggiornamenti.exe") = True Then

        Else
            ' Called before Connessione and StatoInternet are tested.
            ConnessioneInternet()
            ' Only a modem or LAN connection allows the download, as in the SMS file checks.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                ' RunWorkerAsync throws if the worker is already running, so the IsBusy test
                ' prevents a second start.
                If Me.BackgroundWorker2.IsBusy <> True Then
                    Me.BackgroundWorker2.RunWorkerAsync()
                End If
            Else
                MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Aggiornamenti" & vbCr & "La funzione Aggiornamento sarà inattiva." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                AggiornamentoSoftwareToolStripMenuItem.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the goods-data form only when controlli() returns 0. TextBoxiSystem set to "0" selects
    ''' DatiMerce; any other value selects zDatiMerce.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        If controlli() = 0 Then

            If TextBoxiSystem.Text = "0" Then
                DatiMerce.MdiParent = Me
                DatiMerce.Show()
            Else
                zDatiMerce.MdiParent = Me
                zDatiMerce.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ' Reset after every click, whether or not the check passed, so the next handler starts
        ' from 0.
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Uses DatiFatt only when both TextBoxiAnagrafica and TextBoxiContabilità are "0"; if either
    ''' differs, zDatiFatt is opened.
    ''' </summary>
    Private Sub DatiFatturazioneToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatiFatturazioneToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" And TextBoxiContabilità.Text = "0" Then
                ' Close is called before MdiParent and Show, so an already open copy is closed
                ' before the form is shown again. Handlers without this call simply show the
                ' current instance.
                DatiFatt.Close()
                DatiFatt.MdiParent = Me
                DatiFatt.Show()
            Else
                zDatiFatt.Close()
                zDatiFatt.MdiParent = Me
                zDatiFatt.Show()

            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ProdottiToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProdottiToolStripMenuItem1.Click

    End Sub

    ''' <summary>
    ''' Same pattern as the other handlers, choosing GestMisura or zGestMisura by TextBoxiSystem.
    ''' </summary>
    Private Sub MisureToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MisureToolStripMenuItem1.Click
        If controlli() = 0 Then
            If TextBoxiSystem.Text = "0" Then
                GestMisura.Close()
                GestMisura.MdiParent = Me
                GestMisura.Show()
            Else
                zGestMisura.Close()
                zGestMisura.MdiParent = Me
                zGestMisura.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Same pattern, choosing GestPagamento or zGestPagamento by TextBoxiSystem.
    ''' </summary>
    Private Sub TipoPagamentoToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TipoPagamentoToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiSystem.Text = "0" Then
                GestPagamento.Close()
                GestPagamento.MdiParent = Me
                GestPagamento.Show()
            Else
                zGestPagamento.Close()
                zGestPagamento.MdiParent = Me
                zGestPagamento.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Same pattern, choosing GestArtIva or zGestArtIva by TextBoxiSystem.
    ''' </summary>
    Private Sub ArtIvaToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtIvaToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiSystem.Text = "0" Then
                GestArtIva.Close()
                GestArtIva.MdiParent = Me
                GestArtIva.Show()
            Else
                zGestArtIva.Close()
                zGestArtIva.MdiParent = Me
                zGestArtIva.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Here the choice depends on TextBoxiAnagrafica rather than TextBoxiSystem, and no Close
    ''' precedes Show.
    ''' </summary>
    Private Sub AnagraficaFornitoriToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnagraficaFornitoriToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                AnagraficaFornitori.MdiParent = Me
                AnagraficaFornitori.Show()
            Else
                zAnagraficaFornitori.MdiParent = Me
                zAnagraficaFornitori.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Same pattern as the supplier registry, choosing AnagraficaRappresentanti or
    ''' zAnagraficaRappresentanti by TextBoxiAnagrafica.
    ''' </summary>
    Private Sub AnagraficaRappresentatiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnagraficaRappresentatiToolStripMenuItem.Click
        If controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                AnagraficaRappresentanti.MdiParent = Me
                AnagraficaRappresentanti.Show()
            Else
                zAnagraficaRappresentanti.MdiParent = Me
                zAnagraficaRappresentanti.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub MenuStrip_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStrip.MouseEnter

    End Sub


    ''' <summary>
    ''' Runs each optional-module check in turn. ModuloSMS and ModuloMarketing each open and close
    ''' the shared objConnection, so neither leaves it open for the next check.
    ''' </summary>
    Private Sub controlloMODULI()
        ModuloFidelity()
        ModuloPrimaNota()
        ModuloFatturePlus()
        ModuloRicercaOnLine()
        ModuloSMS()
        ModuloMarketing()
    End Sub

    ''' <summary>
    ''' Enables sales statistics and shows ToolStripMenuItem3 when the Marketing unlock row is
    ''' found; otherwise it shows StatisticheMerceToolStripMenuItem instead.
    ''' </summary>
    Private Sub ModuloMarketing()
        ' With errors skipped, a failed query leaves sconto at its default 0, which leads to the
        ' disabled branch unless the other Or condition holds.
        On Error Resume Next
        Dim sconto As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sblocco As String
        Dim Riga As String

        ' Only the row with ID 0 is read; its Sblocco value becomes part of the key looked up
        ' next.
        Riga = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim objCommand2 As OleDbCommand = New OleDbCommand(Riga, objConnection)
        Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader()
        objReader2.Read()
        sblocco = objReader2.Item(0).ToString
        objReader2.Close()

        ' OleDb binds ? parameters by position, so the "@Note3" name is ignored; the value is
        ' Sblocco wrapped in "M", so for a code X the query looks for MXM.
        Riga = "SELECT Count(*) FROM Table19 WHERE (CODICE='MM' AND CampoA3='M') and Note3=?"
        Dim objCommand As OleDbCommand = New OleDbCommand(Riga, objConnection)
        objCommand.Parameters.AddWithValue("@Note3", "M" & sblocco & "M")
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        objReader.Read()
        sconto = objReader.Item(0)
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' Only a count of exactly 1 passes through sconto; a count of 0 or of 2 or more goes to
        ' Else unless the Sblocco comparison matches.
        If sconto = 1 Or (sblocco = "0000000000") Then
            StatisticheVenditeToolStripMenuItem.Enabled = True
            StatisticheMerceToolStripMenuItem.Visible = False
            ToolStripMenuItem3.Visible = True
        Else
            StatisticheVenditeToolStripMenuItem.Enabled = False
            StatisticheMerceToolStripMenuItem.Visible = True
            ToolStripMenuItem3.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Sets TextBoxSMS to "1" when exactly one SMS unlock row matches and the SMS support files
    ''' check succeeds, then records the path in the SMS table; in every other case it sets "0".
    ''' </summary>
    Private Sub ModuloSMS()
        On Error Resume Next
        Dim sconto As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sblocco As String
        ' Declared without a type, so Riga is an Object holding the query text.
        Dim Riga
        Riga = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim objCommand2 As OleDbCommand = New OleDbCommand(Riga, objConnection)
        Dim objReader2 As OleDbDataReader = objCommand2.ExecuteReader()
        objReader2.Read()
        sblocco = objReader2.Item(0)
        objReader2.Close()

        Riga = "SELECT Count(*) FROM Table19 WHERE (CODICE='6GR' AND CampoA2='5') and Note2=?"
        Dim objCommand As OleDbCommand = New OleDbCommand(Riga, objConnection)
        ' The positional parameter is Sblocco followed by the suffix "ZAK", matched against Note2.
        objCommand.Parameters.AddWithValue("@Note2", sblocco & "ZAK")
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
        objReader.Read()

        sconto = objReader.Item(0)
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If sconto = 1 Then
            ' Set to "1" before ControllaFileSMSIniziale runs, because that function shows its
            ' missing-file messages and returns False only while TextBoxSMS is "1".
            TextBoxSMS.Text = "1"
            If ControllaFileSMSIniziale = True Then
                ' TabSMS runs only after the file check returns True, and any exception it raises
                ' is skipped by this method's On Error Resume Next.
                TabSMS()
            Else
                TextBoxSMS.Text = "0"
            End If
        Else
            TextBoxSMS.Text = "0"
        End If
    End Sub


    ''' <summary>
    ''' Stores TextBox5.Text as Percorso in the SMS row with ID 0, creating the table and the row if
    ''' the table is not there yet.
    ''' </summary>
    Private Sub TabSMS()
        Dim objConnection1 As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb;Persist Security Info=False")
        Try

            If objConnection1.State = ConnectionState.Closed Then
                objConnection1.Open()
            End If
            Dim sql As String
            Dim command As System.Data.OleDb.OleDbCommand
            ' Used as an existence test: if the SMS table is missing this query throws, and
            ' control moves to the Catch block that builds it.
            sql = "SELECT count(*) FROM SMS"
            command = New System.Data.OleDb.OleDbCommand(sql, objConnection1)
            Dim objReader1 As OleDbDataReader
            objReader1 = command.ExecuteReader()
            objReader1.Read()
            Dim myScalar As Object = objReader1.Item(0)
            objReader1.Close()
            Dim dataadapter As System.Data.OleDb.OleDbDataAdapter
            ' Updates only the row with ID 0; when the table already exists, no row is inserted
            ' here.
            sql = "UPDATE SMS SET Percorso=? WHERE ID=0"
            command = New System.Data.OleDb.OleDbCommand(sql, objConnection1)
            command.Parameters.AddWithValue("@Percorso", TextBox5.Text)
            dataadapter = command.ExecuteScalar()


            If objConnection1.State = ConnectionState.Open Then
                objConnection1.Close()
            End If
        Catch ex As Exception
            ' The connection may still be open from the failed Try block, so it is opened only if
            ' closed.
            If objConnection1.State = ConnectionState.Closed Then
                objConnection1.Open()
            End If
            Dim sql As String
            Dim command As System.Data.OleDb.OleDbCommand
            Dim dataadapter As System.Data.OleDb.OleDbDataAdapter

            ' Creates the table with an integer key and a memo column, then inserts row 0 with the
            ' same TextBox5 value the Try path would have written.
            sql = "create table SMS (ID int primary key, Percorso memo)"
            command = New System.Data.OleDb.OleDbCommand(sql, objConnection1)
            dataadapter = command.ExecuteScalar()


            sql = "INSERT INTO SMS (ID, Percorso) VALUES (0,?)"
            command = New System.Data.OleDb.OleDbCommand(sql, objConnection1)
            command.Parameters.AddWithValue("@Percorso", TextBox5.Text)
            dataadapter = command.ExecuteScalar()


            If objConnection1.State = ConnectionState.Open Then
                objConnection1.Close()

            End If
        End Try

    End Sub

    ''' <summary>
    ''' Checks the three SMS support files in order and downloads each missing one synchronously
    ''' when a modem or LAN connection exists. It returns False only when a file is missing, no such
    ''' connection exists and TextBoxSMS is "1", or when an exception occurs.
    ''' </summary>
    Function ControllaFileSMS()
        Try

            If File.Exists(Application.StartupPath & "\Sms_Pub.exe") = True Then

            Else
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    downloadSMS1()
                Else
                    ' When TextBoxSMS is not "1" a missing file is passed over silently and the
                    ' remaining checks still run, so the function can return True.
                    If TextBoxSMS.Text = "1" Then
                        MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Sms_Pub.exe" & vbCr & "Il menu SMS sarà inattivo." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                        Return False
                    End If
                End If
            End If

            ' Checked even after a download attempt for the previous file, so each file gets its
            ' own connectivity test.
            If File.Exists(Application.StartupPath & "\Sms_Pub.exe.config") = True Then

            Else
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    downloadSMS2()
                Else
                    If TextBoxSMS.Text = "1" Then
                        MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Sms_Pub.exe.config" & vbCr & "Il menu SMS sarà inattivo." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                        Return False
                    End If
                End If
            End If

            If File.Exists(Application.StartupPath & "\Dati_SMS.mdb") = True Then

            Else
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    downloadSMS3()
                Else
                    If TextBoxSMS.Text = "1" Then
                        MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Dati_SMS.mdb" & vbCr & "Il menu SMS sarà inattivo." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                        Return False
                    End If

                End If
            End If
            ' Reached when each file is present, a download was attempted, or the SMS feature is
            ' off.
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same checks as ControllaFileSMS, but each missing file is fetched by its own background
    ''' worker (4, 5 and 6). The function therefore returns True without waiting for the downloads
    ''' to finish.
    ''' </summary>
    Function ControllaFileSMSIniziale()
        Try


            If File.Exists(Application.StartupPath & "\Sms_Pub.exe") = True Then

            Else
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    ' The IsBusy guard keeps a repeated call from starting the same worker twice,
                    ' which RunWorkerAsync would reject with an exception.
                    If Me.BackgroundWorker4.IsBusy <> True Then
                        Me.BackgroundWorker4.RunWorkerAsync()
                    End If
                Else
                    If TextBoxSMS.Text = "1" Then
                        MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Sms_Pub.exe" & vbCr & "Il menu SMS sarà inattivo." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                        Return False
                    End If
                End If
            End If

            If File.Exists(Application.StartupPath & "\Sms_Pub.exe.config") = True Then

            Else
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    If Me.BackgroundWorker5.IsBusy <> True Then
                        Me.BackgroundWorker5.RunWorkerAsync()
                    End If
                Else
                    If TextBoxSMS.Text = "1" Then
                        MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Sms_Pub.exe.config" & vbCr & "Il menu SMS sarà inattivo." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                        Return False
                    End If
                End If
            End If

            If File.Exists(Application.StartupPath & "\Dati_SMS.mdb") = True Then

            Else
                ConnessioneInternet()
                If Connessione = True And (StatoInternet And 3) <> 0 Then
                    ' BackgroundWorker6 handles the database file, just as 4 and 5 handle the
                    ' executable and its config.
                    If Me.BackgroundWorker6.IsBusy <> True Then
                        Me.BackgroundWorker6.RunWorkerAsync()
                    End If
                Else
                    If TextBoxSMS.Text = "1" Then
                        MsgBox("ATTENZIONE!!!" & vbCr & "Impossibile trovare il file Dati_SMS.mdb" & vbCr & "Il menu SMS sarà inattivo." & vbCr & vbCr & "Per risolvere il problema collegare i pc ad internet e riavviare il software." & vbCr & "oppure contattare il fornitore al numero 0123/456789", MsgBoxStyle.Critical)
                        Return False
                    End If

                End If
            End If
            Return True
        Catch ex As Exception
            ' Any exception during the checks makes the caller treat SMS as unavailable, and
            ' ModuloSMS then resets TextBoxSMS to "0".
            Return False
        End Try

    End Function

End Class
