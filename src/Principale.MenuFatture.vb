' Polls the local database for alarms due in the current minute and shows them once, and opens MDI
' child forms from the invoice, sales, VAT and fidelity menus. Most menu handlers share one
' pattern: Controlli() must return 0, a permission text box equal to "0" picks the unprefixed form
' and any other value picks the z-prefixed one, and ReFunControlli is reset to 0 afterwards. The
' SMS menu item is enabled or disabled by TextBoxSMS, and a missing SMS file sets that text box
' back to "0". Helper files are downloaded on BackgroundWorker threads. DataMySql and AdattaMySql
' turn date values and Jet-style SQL into MySQL-style text.
Imports System.Data.OleDb

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every Timer2 tick. An alarm is shown only when its row has OK=1 and its date and
    ''' minute match the current date and minute. Each shown alarm is then set to OK=0, so repeated
    ''' ticks within the same minute do not show it again.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Opens its own connection to Database.mdb in the startup folder instead of using
        ' objConnection, so it does not change the open or closed state the menu code expects of
        ' objConnection.
        Dim MyConnectionANT2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb;Persist Security Info=False")
        ' Setting the interval on each tick means every tick after the first comes one second
        ' later, whatever interval the timer started with.
        Timer2.Interval = 1000
        Dim MyData As Date = Date.Today
        Dim Ora As Integer = Date.Now.Hour
        Dim Min As Integer = Date.Now.Minute
        Dim MyOra(5) As Integer
        For q = 0 To 5
            MyOra(q) = 0
        Next

        Dim sqlINICOM1 As String
        Dim sqlINICOM2 As String
        ' Jet date literals are month first, so day 7 of month 3 becomes "Data1=#3/7/<year>#".
        Dim Data1 As String = "Data1=#" & Date.Today.Month & "/" & Date.Today.Day & "/" & Date.Today.Year & "#"
        Dim Ora1 As String = "Ora1=" & Date.Now.Hour
        Dim Min1 As String = "Min1=" & Date.Now.Minute
        ' The time is compared as minutes since midnight, so 14:30 gives "(Min1+(Ora1*60))=870". A
        ' row matches only during that exact minute.
        Dim MinOra As String = "(Min1+(Ora1*60))=" & (Date.Now.Minute + (Date.Now.Hour * 60))


        Try
        If MyConnectionANT2.State = ConnectionState.Closed Then
            MyConnectionANT2.Open()
        End If

        ' Data1 is repeated inside the nested condition, so the filter is OK=1, today's date and
        ' the current minute.
        sqlINICOM1 = "SELECT count(*) FROM Allarme WHERE (OK=1 AND ((" & Data1 & ") AND (" & Data1 & " AND " & MinOra & ")))"
        Dim InizioCom1 As New OleDbCommand(sqlINICOM1, MyConnectionANT2)
        Dim datareaderINIZIOCOM1 As OleDbDataReader = InizioCom1.ExecuteReader()
        datareaderINIZIOCOM1.Read()
        ' The count fixes how many rows the second reader reads below.
        Dim NrAllarmi As Integer = datareaderINIZIOCOM1(0)
        datareaderINIZIOCOM1.Close()

        If NrAllarmi > 0 Then

            Dim MyMess As String = ""
            ' Uses the same WHERE clause as the count query, so it returns the rows that were
            ' counted, unless the table changes between the two queries.
            sqlINICOM2 = "SELECT * FROM Allarme WHERE (OK=1 AND ((" & Data1 & ") AND (" & Data1 & " AND " & MinOra & ")))"
            Dim InizioCom2 As New OleDbCommand(sqlINICOM2, MyConnectionANT2)
            Dim datareaderINIZIOCOM2 As OleDbDataReader = InizioCom2.ExecuteReader()
            For x As Integer = 0 To NrAllarmi - 1
                datareaderINIZIOCOM2.Read()
                ' Each alarm is listed as column 0 plus 1, then column 4. A row with ID 4 (column
                ' 0, the value the UPDATE matches) is shown as "5) " followed by its text, with a
                ' blank line between entries.
                MyMess = MyMess & (datareaderINIZIOCOM2(0) + 1).ToString & ") " & datareaderINIZIOCOM2(4).ToString & vbCr & vbCr
                ' OleDb parameters are matched by position, not by name, so "@ID" only labels the
                ' single "?" placeholder.
                Dim sqlINICOM3 As String = "UPDATE Allarme SET OK=0 WHERE ID=?"
                Dim InizioCom3 As New OleDbCommand(sqlINICOM3, MyConnectionANT2)
                InizioCom3.Parameters.AddWithValue("@ID", datareaderINIZIOCOM2(0))
                ' The UPDATE is run through ExecuteScalar. The value it returns is not used
                ' anywhere.
                Dim datareaderINIZIOCOM3 As OleDbDataAdapter = InizioCom3.ExecuteScalar
            Next

            datareaderINIZIOCOM2.Close()
            ' The timer is stopped before MsgBox because the modal box keeps processing messages,
            ' and further ticks would otherwise run this handler again while it waits.
            Timer2.Stop()
            MsgBox(MyMess)
            ' ControlloAllarm runs only after the user has dismissed the message, and only when at
            ' least one alarm was shown.
            ControlloAllarm()

        End If

        Finally
        ' The connection is closed even when a query or a read throws, because this block always
        ' runs.
        If MyConnectionANT2.State <> ConnectionState.Closed Then
            MyConnectionANT2.Close()
        End If
        End Try

    End Sub

    ''' <summary>
    ''' Close is called on the default form instance before Show. An open instance is disposed, so
    ''' the next reference creates a fresh form with freshly loaded data instead of bringing the old
    ''' one to the front.
    ''' </summary>
    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        If Controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                Vendita.Close()
                Vendita.MdiParent = Me
                Vendita.Show()
            Else
                zVendita.Close()
                zVendita.MdiParent = Me
                zVendita.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        ' The "Menu" marker is written before the Controlli check, so it is set even when the
        ' database check fails and no form opens.
        FattureINS.Text = "Menu"
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                InsFattura.MdiParent = Me
                InsFattura.Show()
            Else
                zInsFattura.MdiParent = Me
                zInsFattura.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                ModFattura.MdiParent = Me
                ModFattura.Show()
            Else
                zModFattura.MdiParent = Me
                zModFattura.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                DelFattura.MdiParent = Me
                DelFattura.Show()
            Else
                zDelFattura.MdiParent = Me
                zDelFattura.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem15.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                VisualFattura.MdiParent = Me
                VisualFattura.Show()
            Else
                zVisualFattura.MdiParent = Me
                zVisualFattura.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                InsFatturaR.MdiParent = Me
                InsFatturaR.Show()
            Else
                zInsFatturaR.MdiParent = Me
                zInsFatturaR.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                ModFatturaR.MdiParent = Me
                ModFatturaR.Show()
            Else
                zModFatturaR.MdiParent = Me
                zModFatturaR.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem18.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                DelFatturaR.MdiParent = Me
                DelFatturaR.Show()
            Else
                zDelFatturaR.MdiParent = Me
                zDelFatturaR.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ToolStripMenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem19.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                VisualFatturaR.MdiParent = Me
                VisualFatturaR.Show()
            Else
                zVisualFatturaR.MdiParent = Me
                zVisualFatturaR.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Like the sales form, the situation form is closed first so that each menu click reopens it
    ''' fresh.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        If Controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                SituazioneVendite.Close()
                SituazioneVendite.MdiParent = Me
                SituazioneVendite.Show()
            Else
                zSituazioneVendite.Close()
                zSituazioneVendite.MdiParent = Me
                zSituazioneVendite.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub NumerazioniDateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumerazioniDateToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiContabilità.Text = "0" Then
                NumerazioniDateContabilità.Close()
                NumerazioniDateContabilità.MdiParent = Me
                NumerazioniDateContabilità.Show()
            Else
                zNumerazioniDateContabilità.Close()
                zNumerazioniDateContabilità.MdiParent = Me
                zNumerazioniDateContabilità.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub AliquoteIvaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliquoteIvaToolStripMenuItem.Click
        If Controlli() = 0 Then
            ' The choice between the VAT form variants depends on TextBoxiSystem, not on the
            ' accounting or goods flags used by the other handlers here.
            If TextBoxiSystem.Text = "0" Then
                GestIva.Close()
                GestIva.MdiParent = Me
                GestIva.Show()
            Else
                zGestIva.Close()
                zGestIva.MdiParent = Me
                zGestIva.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' CodiceModuli has no z-prefixed variant, so any user who passes Controlli opens the same
    ''' form.
    ''' </summary>
    Private Sub AttivazioneModuliToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttivazioneModuliToolStripMenuItem.Click
        If Controlli() = 0 Then
            CodiceModuli.MdiParent = Me
            CodiceModuli.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' Both branches call controlloMODULI, so any change to CheckBox3, checked or unchecked, reruns
    ''' the module check.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            controlloMODULI()
        Else
            controlloMODULI()
        End If
    End Sub

    Private Sub TextBoxSMS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSMS.TextChanged
        ' Exactly "0" disables the SMS menu item. Any other text, including empty text, enables
        ' it.
        If TextBoxSMS.Text = "0" Then
            SMSToolStripMenuItem.Enabled = False
        Else
            SMSToolStripMenuItem.Enabled = True

        End If
    End Sub

    Private Sub SMSToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMSToolStripMenuItem.Click
        ' When ControllaFileSMS returns False, the else branch sets TextBoxSMS to "0", which
        ' raises TextChanged and disables this menu item.
        If ControllaFileSMS() = True Then
            Dim AA1 As String
            ' The path is wrapped in double quotes so that a startup folder containing spaces is
            ' passed to Shell as a single program path.
            AA1 = """" & Application.StartupPath & "/Sms_Pub.exe"""
            ' Wait is False, so Shell returns as soon as the program starts and the main window
            ' stays usable.
            Dim ProcessID As Object = Shell(AA1, vbNormalFocus, False)
        Else
            TextBoxSMS.Text = "0"
        End If

    End Sub

#Region "Download SMS"

    ''' <summary>
    ''' Each SMS file has its own download routine and its own worker, so the three files download
    ''' independently, each saved in the startup folder under the remote file's name.
    ''' </summary>
    Private Sub downloadSMS1()
        Dim sj As String
        sj = "http://www.vendor-download.example/public/Software/Sms_Pub.exe"
        SMS001.DownloadFile(sj, Application.StartupPath + "\Sms_Pub.exe")
    End Sub

    Private Sub downloadSMS2()
        Dim sj As String
        sj = "http://www.vendor-download.example/public/Software/Sms_Pub.exe.config"
        SMS002.DownloadFile(sj, Application.StartupPath + "\Sms_Pub.exe.config")
    End Sub

    Private Sub downloadSMS3()
        Dim sj As String
        sj = "http://www.vendor-download.example/public/Software/Dati_SMS.mdb"
        SMS003.DownloadFile(sj, Application.StartupPath + "\Dati_SMS.mdb")
    End Sub

    ''' <summary>
    ''' DoWork runs on a background thread, so the download does not block the UI.
    ''' </summary>
    Private Sub BackgroundWorker4_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker4.DoWork
        downloadSMS1()
    End Sub

    Private Sub BackgroundWorker5_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker5.DoWork
        downloadSMS2()
    End Sub

    Private Sub BackgroundWorker6_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker6.DoWork
        downloadSMS3()
    End Sub

#End Region

    Private Sub StatisticheVenditeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatisticheVenditeToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                Marketing.MdiParent = Me
                Marketing.Show()
            Else
                zMarketing.MdiParent = Me
                zMarketing.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' This is the only handler in this file that opens its form without calling Controlli or
    ''' resetting ReFunControlli.
    ''' </summary>
    Private Sub InserisciCodiceValiditàToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InserisciCodiceValiditàToolStripMenuItem.Click
        InsRinnovoProdotto.MdiParent = Me
        InsRinnovoProdotto.Show()
    End Sub

    Private Sub StampaBarCodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StampaBarCodeToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                CodaStampaCodBar.Close()
                CodaStampaCodBar.MdiParent = Me
                CodaStampaCodBar.Show()
            Else
                zCodaStampaCodBar.Close()
                zCodaStampaCodBar.MdiParent = Me
                zCodaStampaCodBar.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub MerceOrdinataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MerceOrdinataToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                MerceOrdinata.MdiParent = Me
                MerceOrdinata.Show()
            Else
                zMerceOrdinata.MdiParent = Me
                zMerceOrdinata.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub StoricoVenditeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StoricoVenditeToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiMerce.Text = "0" Then
                StoricoListaVendite.MdiParent = Me
                StoricoListaVendite.Show()
            Else
                zStoricoListaVendite.MdiParent = Me
                zStoricoListaVendite.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub AnagraficaTessereToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnagraficaTessereToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                AnagraficaFidelity.MdiParent = Me
                AnagraficaFidelity.Show()
            Else
                zAnagraficaFidelity.MdiParent = Me
                zAnagraficaFidelity.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub GestioneCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneCardToolStripMenuItem.Click
        ' As with FattureINS, the "Menu" marker is set before the database check runs.
        BoxTessereFidelity.Text = "Menu"
        If Controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                TessereFidelity.MdiParent = Me
                TessereFidelity.Show()
            Else
                zTessereFidelity.MdiParent = Me
                zTessereFidelity.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ImpostazioniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpostazioniToolStripMenuItem.Click
        If Controlli() = 0 Then
            If TextBoxiAnagrafica.Text = "0" Then
                ImpostazioniFidelity.MdiParent = Me
                ImpostazioniFidelity.Show()
            Else
                zImpostazioniFidelity.MdiParent = Me
                zImpostazioniFidelity.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    Private Sub ServerRemotoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerRemotoToolStripMenuItem.Click
        ' The server-only form is refused when the window title contains "Clinet". In that case
        ' Controlli is not called and ReFunControlli is not reset.
        If Me.Text.Contains("Clinet") Then
            MsgBox("La funzione Server Remoto è accessibile solo da modalità Server.", MsgBoxStyle.Exclamation)
        Else
            If Controlli() = 0 Then
                ServerRemoto.MdiParent = Me
                ServerRemoto.Show()
            Else
                MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
            End If
            ReFunControlli = 0
        End If

    End Sub

#Region "Trasforma Date in MySql"

    ''' <summary>
    ''' Builds a "year-month-day hour:minute:second" string without zero padding, so 9:05:00 on day
    ''' 7 of month 3 gives "&lt;year&gt;-3-7 9:5:0".
    ''' </summary>
    Public Function DataMySql(ByVal Data1 As Date, ByVal Modalità As String) As String
        Dim DataFormattata As String = ""
        ' Only the exact mode "D" uses the Data1 argument. Any other mode ignores Data1 and
        ' formats the current moment, so a caller passing a time value with mode "" gets today's
        ' full timestamp.
        If Modalità = "D" Then
            DataFormattata = Data1.Year & "-" & Data1.Month & "-" & Data1.Day & " " & Data1.Hour & ":" & Data1.Minute & ":" & Data1.Second
        Else
            DataFormattata = Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & " " & Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second
        End If
        Return DataFormattata
    End Function
    ''' <summary>
    ''' Replaces every "#" with a single quote, which turns Jet date literals such as
    ''' #3/7/&lt;year&gt;# into quoted strings. A "#" inside a string value is replaced as well.
    ''' </summary>
    Public Function AdattaMySql(ByVal sql As String) As String
        Dim SQLADATTATO As String = ""
        SQLADATTATO = sql.Replace("#", "'")
        Return SQLADATTATO
    End Function

#End Region

    ''' <summary>
    ''' Like the SMS downloads, this runs on a background thread and saves the dump executable in
    ''' the startup folder.
    ''' </summary>
    Private Sub BackgroundWorker7_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker7.DoWork
        download7()
    End Sub

    Private Sub download7()
        Dim sj As String
        sj = "http://www.vendor-download.example/public/Software/mysqldump.exe"
        TCP00.DownloadFile(sj, Application.StartupPath + "\mysqldump.exe")
    End Sub

End Class
