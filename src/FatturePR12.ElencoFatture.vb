' Builds the invoice list for this form and drives the actions on the selected invoice. Year
' choices come from the stored electronic invoices. A filtered query over invoices joined with
' their FattureElettronichePR12IntestazioneSalvaCC rows fills DataGridView23, and per-row lookups
' add codes, file presence and verification age. The current grid row then feeds the rest: its
' cells fill the confirmation boxes, its file column names the PEC attachment, and its ID keys the
' status updates. Each database routine opens the shared objConnection when it is closed and
' counts matching rows before reading them, so each count and data query must use the same
' conditions.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports System.Data
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Web.Mail

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the year list in ComboBox70 from distinct Anno values, limited to the numbering in
    ''' ComboBox69 while CheckBox53 is checked. The count is taken first and the second reader is
    ''' read exactly that many times, so both queries must keep the same WHERE condition or the loop
    ''' reads past the last row.
    ''' </summary>
    Private Sub filtroanno()
        ComboBox70.Items.Clear()


        ' Opens the shared connection only when it is closed; the last line of the method closes
        ' it again if it is open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim query As String = ""
        If CheckBox53.Checked Then
            query = "SELECT count(*) FROM (SELECT distinct(Anno) FROM FattureElettronichePR12 WHERE Numerazione = ?)"
        Else
            query = "SELECT count(*) FROM (SELECT distinct(Anno) FROM FattureElettronichePR12)"
        End If
        Dim objCmd As New OleDbCommand(query, objConnection)
        ' OleDb placeholders are positional, so this single value binds to the one ? in the query.
        If CheckBox53.Checked Then objCmd.Parameters.AddWithValue("?", ComboBox69.Text)
        Dim objRead As OleDb.OleDbDataReader
        objRead = objCmd.ExecuteReader
        objRead.Read()
        Dim conta As Integer = objRead.Item(0)
        objRead.Close()

        If conta <> 0 Then
            If CheckBox53.Checked Then
                query = "SELECT distinct(Anno) FROM FattureElettronichePR12 WHERE Numerazione = ? ORDER BY ANNO DESC"
            Else
                query = "SELECT distinct(Anno) FROM FattureElettronichePR12 ORDER BY ANNO DESC"

            End If


            Dim objCmd1 As New OleDbCommand(query, objConnection)
            If CheckBox53.Checked Then objCmd1.Parameters.AddWithValue("?", ComboBox69.Text)
            Dim objRead1 As OleDb.OleDbDataReader
            objRead1 = objCmd1.ExecuteReader
            For i As Integer = 0 To conta - 1
                objRead1.Read()
                ComboBox70.Items.Add(objRead1.Item(0).ToString)
            Next
            objRead1.Close()

            ' Years arrive newest first, so index 0 selects the most recent one; the Try absorbs
            ' any failure of the selection.
            Try
                ComboBox70.SelectedIndex = 0
            Catch ex As Exception

            End Try

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Years are refreshed only while the numbering filter is active; otherwise changing the
    ''' numbering leaves the list as it was.
    ''' </summary>
    Private Sub ComboBox69_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox69.SelectedIndexChanged
        If CheckBox53.Checked Then
            filtroanno()
        End If

    End Sub

    ''' <summary>
    ''' Checking the box reloads years for the current numbering; unchecking it does not reload the
    ''' unfiltered list.
    ''' </summary>
    Private Sub CheckBox53_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox53.CheckedChanged
        If CheckBox53.Checked Then
            filtroanno()
        End If
    End Sub
    Private Sub Button59_Click(sender As Object, e As EventArgs) Handles Button59.Click
        riempiGRIGLIAfatture()
    End Sub

    ''' <summary>
    ''' Clears and refills DataGridView23. Each filter is held as text and defaults to "1", a
    ''' constant true condition, so every part can be joined with AND whether its box is checked or
    ''' not. For example, with only CheckBox52 checked the clause reads WHERE ANNO=&lt;year&gt; AND
    ''' 1 AND 1 ... AND 1.
    ''' </summary>
    Public Sub riempiGRIGLIAfatture()
        DataGridView23.Rows.Clear()
        ComboBox71.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim anno As String = "1"
        Dim numerazione As String = "1"
        Dim cognomeintestazione As String = "1"
        Dim nomeintestazione As String = "1"
        Dim denominazioneintestazione As String = "1"
        Dim CodiceFiscaleintestazione As String = "1"
        Dim IDCodiceintestazione As String = "1"
        Dim data As String = "1"
        Dim archiviata As String = "1"


        If CheckBox52.Checked Then anno = " ANNO=" & ComboBox70.SelectedItem & " "
        ' With no selected year, SelectedItem is Nothing, which VB compares equal to "", so the
        ' year filter falls back to "1" even when CheckBox52 is checked.
        If ComboBox70.SelectedItem = "" Then anno = "1"

        ' Single quotes in the text are doubled so the value stays inside the SQL string literal;
        ' the same is done for each text filter below.
        If CheckBox53.Checked Then numerazione = " Numerazione='" & Replace(CStr(ComboBox69.SelectedItem), "'", "''") & "' "

        Dim where As String = " WHERE " & anno & " AND " & numerazione & " "

        If CheckBox58.Checked Then cognomeintestazione = " FattureElettronichePR12IntestazioneSalvaCC.CognomeCC='" & TextBox358.Text.Replace("'", "''") & "' "
        If CheckBox59.Checked Then nomeintestazione = " FattureElettronichePR12IntestazioneSalvaCC.NomeCC='" & TextBox359.Text.Replace("'", "''") & "' "
        If CheckBox60.Checked Then denominazioneintestazione = " FattureElettronichePR12IntestazioneSalvaCC.DenominazioneCC='" & TextBox360.Text.Replace("'", "''") & "' "
        If CheckBox63.Checked Then CodiceFiscaleintestazione = " FattureElettronichePR12IntestazioneSalvaCC.CodiceFicaleCC='" & TextBox363.Text.Replace("'", "''") & "' "
        If CheckBox62.Checked Then IDCodiceintestazione = " FattureElettronichePR12IntestazioneSalvaCC.IDCodiceCC='" & TextBox362.Text.Replace("'", "''") & "' "

        ' The date filter matches the separate Giorno, Mese and Anno columns against the day,
        ' month and year of the picker.
        If CheckBox61.Checked Then data = " (Giorno=" & DateTimePicker21.Value.Day & " AND Mese=" & DateTimePicker21.Value.Month & " AND Anno=" & DateTimePicker21.Value.Year & ") "

        ' When unchecked, the condition stays "1", so archived and non-archived invoices both
        ' appear.
        If CheckBox64.Checked Then archiviata = " Archiviata='SI' "

        where = where & " AND " & cognomeintestazione & " AND " & nomeintestazione & " AND " & denominazioneintestazione & " AND " & CodiceFiscaleintestazione & " AND " & IDCodiceintestazione & " AND " & data & " AND " & archiviata & " "

        ' The count uses the same join and WHERE as the data query below, so the read loop matches
        ' the number of rows returned.
        Dim query = "SELECT Count(*) FROM (FattureElettronichePR12 INNER JOIN FattureElettronichePR12IntestazioneSalvaCC ON FattureElettronichePR12.ID=FattureElettronichePR12IntestazioneSalvaCC.IDFattura) " & where

        Dim objCmd As New OleDbCommand(query, objConnection)
        Dim objRead As OleDb.OleDbDataReader
        objRead = objCmd.ExecuteReader
        objRead.Read()
        Dim conta As Integer = objRead.Item(0)
        objRead.Close()

        If conta > 0 Then
            query = "SELECT * FROM (FattureElettronichePR12 INNER JOIN FattureElettronichePR12IntestazioneSalvaCC ON FattureElettronichePR12.ID=FattureElettronichePR12IntestazioneSalvaCC.IDFattura)" & where
            Dim objCmd2 As New OleDbCommand(query, objConnection)
            Dim objRead2 As OleDb.OleDbDataReader
            objRead2 = objCmd2.ExecuteReader
            ' Grid row i is filled from the i-th reader row. Column 5 and column 9 are then
            ' replaced by the extra lookups further down.
            For i As Integer = 0 To conta - 1
                objRead2.Read()
                DataGridView23.Rows.Add(1)
                DataGridView23.Item(0, i).Value = objRead2.Item(0) 'ID
                DataGridView23.Item(1, i).Value = objRead2.Item(1) 'Serie
                DataGridView23.Item(2, i).Value = objRead2.Item(2) 'Numero
                ' Shown as day/month/year, built from reader ordinals 5, 4 and 3 of the joined
                ' row.
                DataGridView23.Item(3, i).Value = objRead2.Item(5) & "/" & objRead2.Item(4) & "/" & objRead2.Item(3) 'Data
                DataGridView23.Item(4, i).Value = objRead2.Item(6) 'Causale
                DataGridView23.Item(5, i).Value = objRead2.Item(24) 'Destinazione
                DataGridView23.Item(6, i).Value = objRead2.Item(11) 'Destinazione
                DataGridView23.Item(7, i).Value = objRead2.Item(7) 'Imponibile
                DataGridView23.Item(8, i).Value = objRead2.Item(8) 'Iva
                DataGridView23.Item(10, i).Value = objRead2.Item(9) 'Iva %
                DataGridView23.Item(11, i).Value = objRead2.Item(10) 'Iva Descrizione
                DataGridView23.Item(12, i).Value = objRead2.Item(12) 'doppia iva
                DataGridView23.Item(13, i).Value = objRead2.Item(13) 'XML
                DataGridView23.Item(14, i).Value = objRead2.Item(14) 'NOME FILE
                DataGridView23.Item(15, i).Value = objRead2.Item(15) 'FILE

                ' Column 15 is looked up by name under ArchivioFtPR12\File in the data folder. Red
                ' marks a missing file, which is the file Button53 would attach.
                If Not File.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & objRead2.Item(15)) Then 'Se il file NON è stato trovato
                    DataGridView23.Item(15, i).Style.BackColor = Color.Red
                Else
                    DataGridView23.Item(15, i).Style.BackColor = Color.GreenYellow
                End If
                DataGridView23.Item(16, i).Value = objRead2.Item(16) 'TIPO doc

                ' Rows of type "Esterna" get " --- " instead of a verification date; for all
                ' others, column 17 is read as text.
                If objRead2.Item(16) <> "Esterna" Then
                    ' The value "100000000" is treated as "never verified" and shown in red.
                    If objRead2.Item(17).ToString = "100000000" Then 'se non è ancora stata verificata
                        DataGridView23.Item(17, i).Value = "mai verificato"
                        DataGridView23.Item(17, i).Style.BackColor = Color.Red
                    Else
                        ' Positions are fixed: characters 7-8 are the day, 5-6 the month and 1-4
                        ' the year, and the first character is skipped. The same text is shown in
                        ' column 17, and a date earlier than six months before today is coloured
                        ' red.
                        Dim DataUltimaVerifica As Date = objRead2.Item(17).ToString.Substring(7, 2) & "/" & objRead2.Item(17).ToString.Substring(5, 2) & "/" & objRead2.Item(17).ToString.Substring(1, 4)
                        DataGridView23.Item(17, i).Value = objRead2.Item(17).ToString.Substring(7, 2) & "/" & objRead2.Item(17).ToString.Substring(5, 2) & "/" & objRead2.Item(17).ToString.Substring(1, 4)
                        If DataUltimaVerifica < Date.Today.AddMonths(-6) Then
                            DataGridView23.Item(17, i).Style.BackColor = Color.Red
                        Else
                            DataGridView23.Item(17, i).Style.BackColor = Color.GreenYellow
                        End If
                    End If
                Else
                    DataGridView23.Item(17, i).Value = " --- "
                End If

                ' Concatenates the invoice ID into the query. If no DT row exists, column 9 stays
                ' empty.
                query = "SELECT IDCodice FROM FattureElettronichePR12IntestazioneSalvaDT WHERE IDFattura=" & objRead2.Item(0)
                Dim objCmd1 As New OleDbCommand(query, objConnection)
                Dim objRead1 As OleDb.OleDbDataReader
                objRead1 = objCmd1.ExecuteReader

                If objRead1.Read() Then DataGridView23.Item(9, i).Value = objRead1(0)
                objRead1.Close()


                ' Column 5 is rebuilt from the CC record as IDCodiceCC plus DenominazioneCC when
                ' PGCC is "SI", and otherwise as IDCodiceCC plus NomeCC and CognomeCC. Any
                ' failure, such as no row or a null field, goes to the Catch. There the reader is
                ' closed and the cell is marked "Dato Mancante!" in red.
                Dim objReadCC As OleDb.OleDbDataReader = Nothing
                Try
                    query = "SELECT IDCodiceCC,PGCC,DenominazioneCC,NomeCC,CognomeCC FROM FattureElettronichePR12IntestazioneSalvaCC WHERE IDFattura=" & objRead2.Item(0)
                    Dim objCmdCC As New OleDbCommand(query, objConnection)
                    objReadCC = objCmdCC.ExecuteReader
                    objReadCC.Read()
                    If objReadCC.Item(1) = "SI" Then
                        DataGridView23.Item(5, i).Value = objReadCC.Item(0) & " " & objReadCC.Item(2)
                    Else
                        DataGridView23.Item(5, i).Value = objReadCC.Item(0) & " " & objReadCC.Item(3) & " " & objReadCC.Item(4)
                    End If

                    DataGridView23.Item(5, i).Style.BackColor = Color.White
                    DataGridView23.Item(5, i).Style.ForeColor = Control.DefaultForeColor
                    objReadCC.Close()
                Catch ex As Exception
                    If objReadCC IsNot Nothing Then objReadCC.Close()
                    DataGridView23.Item(5, i).Value = "Dato Mancante!"
                    DataGridView23.Item(5, i).Style.BackColor = Color.Red
                    DataGridView23.Item(5, i).Style.ForeColor = Color.White
                End Try

            Next
            objRead2.Close()
        End If

        ' Shows the grid's row count after the fill; nothing is added when the count query found
        ' no rows.
        Label427.Text = "Elementi trovati : " & DataGridView23.RowCount.ToString
    End Sub

  
    ''' <summary>
    ''' Typing in the combo selects the item with the same text, and any exception from the
    ''' assignment is ignored. The handlers for ComboBox2, 3, 6, 7, 8 and 9 below repeat this
    ''' pattern.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ComboBox1.TextChanged
        Try
            ComboBox1.SelectedItem = ComboBox1.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox2_TextChanged(sender As Object, e As EventArgs) Handles ComboBox2.TextChanged
        Try
            ComboBox2.SelectedItem = ComboBox2.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox3_TextChanged(sender As Object, e As EventArgs) Handles ComboBox3.TextChanged
        Try
            ComboBox3.SelectedItem = ComboBox3.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox6_TextChanged(sender As Object, e As EventArgs) Handles ComboBox6.TextChanged
        Try
            ComboBox6.SelectedItem = ComboBox6.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox7_TextChanged(sender As Object, e As EventArgs) Handles ComboBox7.TextChanged
        Try
            ComboBox7.SelectedItem = ComboBox7.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox8_TextChanged(sender As Object, e As EventArgs) Handles ComboBox8.TextChanged
        Try
            ComboBox8.SelectedItem = ComboBox8.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox9_TextChanged(sender As Object, e As EventArgs) Handles ComboBox9.TextChanged
        Try
            ComboBox9.SelectedItem = ComboBox9.Text
        Catch ex As Exception

        End Try
    End Sub
#Region "PEC"
    ''' <summary>
    ''' Sends one message with one attachment through CDO settings taken from the server and port
    ''' boxes. True is returned only after Send completes, False on any exception.
    ''' </summary>
    Function SendEmailPEC(ByVal Username As String, ByVal Password As String, ByVal MailTo As String, ByVal MailSubject As String, ByVal MailBody As String, ByVal MailFormat As MailFormat, ByVal Allegato As String) As Boolean

        ' Any failure, including a missing attachment file or a refused login, ends in the Catch
        ' and becomes False, so callers never see the exception text.
        Try

            Dim allegatoMail As MailAttachment

            Dim MailConfig As New MailMessage

            ' Server and port come from TextBox347 and TextBox348; the same pair is joined again
            ' for SmtpMail.SmtpServer below.
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserver", TextBox347.Text)                    'Imposti l'indirizzo del server del mittente
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", TextBox348.Text)  'Imposti la porta del server del mittente (desumibile sempre dalla configurazione del tuo account di posta)
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusing", "2")                          'sendusing: cdoSendUsingPort, value 2, for sending the message using the network.
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1")                   'smtpauthenticate: Specifies the mechanism used when authenticating to an SMTP service over the network. Possible values are:
            'cdoAnonymous, value 0. Do not authenticate.
            'cdoBasic, value 1. Use basic clear-text authentication. When using this option you have to provide the user name and password
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", Username)                  'Inserisci l'indirizzo E-mail del mittente 
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", Password)                  'Inserisci la password del mittente
            MailConfig.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", "true")                     'Determina dall'utilizzo della comunicazione chiave pubblica-privata per l'autenticazione del mittente (se necessario)

            ' The sender address is the same value used as the login user name.
            MailConfig.From = Username                                                                                      'Imposti la mail del mittente
            MailConfig.To = MailTo                                                                                           'Imposti la mail del destinatario
            MailConfig.Subject = MailSubject                                                                                     'Imposti l'oggetto della mail da inviare
            MailConfig.BodyFormat = MailFormat.Text                                                                              'Imposti il formato della mail (html o text)
            MailConfig.Body = MailBody

            ' MailAttachment takes a file path; Button53 passes the full path inside the archive
            ' File folder.
            allegatoMail = New MailAttachment(Allegato)

            MailConfig.Attachments.Add(allegatoMail)

            ' The host and port are joined with ":" into a single server string.
            SmtpMail.SmtpServer = TextBox347.Text & ":" & TextBox348.Text                                                         'Imposti l'indirizzo e la porta del server del mittente

            SmtpMail.Send(MailConfig)                                                                                       'Invia la mail
            SendEmailPEC = True
        Catch ex As Exception

            SendEmailPEC = False

        End Try
    End Function

    ''' <summary>
    ''' Sends the file of the current grid row by PEC after the checks and the confirmation below.
    ''' </summary>
    Private Sub Button53_Click(sender As Object, e As EventArgs) Handles Button53.Click

        ' Sending is blocked unless Principale.TextBox7 holds "SI".
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Sender and password must be filled in and not the hint texts, the recipient must contain
        ' "@". The same test guards saving the credentials.
        If (TextBox342.Text <> "") And (TextBox342.Text <> "tuo indirizzo pec") And (TextBox343.Text <> "") And (TextBox343.Text <> "tua password pec") And (TextBox341.Text <> "") And (TextBox341.Text.Contains("@")) Then
            ' Column 15 holds the name of the file in the File folder that is attached.
            If DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value <> "" Then 'CONTROLLO se c'è un file I cui problemi e rispedisco.
                ' The message is built from TextBox344-346, which the CellClick handler fills from
                ' the current row, and from the recipient in TextBox341.
                If MsgBox("Spedire la Fattura ID:" & TextBox344.Text & " N°" & TextBox345.Text & " Data:" & TextBox346.Text & " All'indirizzo di PEC " & TextBox341.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    If SendEmailPEC(TextBox342.Text, TextBox343.Text, TextBox341.Text, "Fatturazione Elettronica XML", "", MailFormat.Text, Principale.PercorsoDati & "\ArchivioFtPR12\File\" & DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value) = True Then
                        ' ImpostaTrasmessa is called only after SendEmailPEC returns True; it is
                        ' not reached on failure.
                        ImpostaTrasmessa("SI")
                        MsgBox("PEC Inviata Correttamente.", MsgBoxStyle.Information)
                    Else
                        MsgBox("ERRORE! PEC NON Inviata.", MsgBoxStyle.Critical)
                    End If

                End If
            Else
                MsgBox("Associare un file XML Firmato per poter proseguire con l'invio.", MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Inserire i dati relativi alla PEC", MsgBoxStyle.Exclamation)
        End If


    End Sub

    ''' <summary>
    ''' Puts a fixed PEC recipient address into TextBox341.
    ''' </summary>
    Private Sub Button68_Click(sender As Object, e As EventArgs) Handles Button68.Click
        TextBox341.Text = "sdi01@pec.fatturapa.it"
    End Sub

    ''' <summary>
    ''' Enter clears the hint and Leave restores it when the box is empty. The credential tests
    ''' compare against this hint so an untouched box is rejected.
    ''' </summary>
    Private Sub TextBox342_Enter(sender As Object, e As EventArgs) Handles TextBox342.Enter
        If TextBox342.Text = "tuo indirizzo pec" Then TextBox342.Text = ""
    End Sub

    Private Sub TextBox342_Leave(sender As Object, e As EventArgs) Handles TextBox342.Leave
        If TextBox342.Text = "" Then TextBox342.Text = "tuo indirizzo pec"
    End Sub

    Private Sub TextBox342_TextChanged(sender As Object, e As EventArgs) Handles TextBox342.TextChanged

    End Sub

    Private Sub TextBox343_Enter(sender As Object, e As EventArgs) Handles TextBox343.Enter
        If TextBox343.Text = "tua password pec" Then TextBox343.Text = ""
    End Sub

    Private Sub TextBox343_Leave(sender As Object, e As EventArgs) Handles TextBox343.Leave
        If TextBox343.Text = "" Then TextBox343.Text = "tua password pec"
    End Sub

    ''' <summary>
    ''' The hint is shown in clear text. Real text is masked unless CheckBox54 is checked.
    ''' </summary>
    Private Sub TextBox343_TextChanged(sender As Object, e As EventArgs) Handles TextBox343.TextChanged
        If TextBox343.Text = "tua password pec" Then
            TextBox343.UseSystemPasswordChar = False
        Else
            If CheckBox54.Checked Then
                TextBox343.UseSystemPasswordChar = False
            Else
                TextBox343.UseSystemPasswordChar = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Toggles masking at once, even while the hint is shown, until the text next changes.
    ''' </summary>
    Private Sub CheckBox54_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox54.CheckedChanged
        If CheckBox54.Checked Then
            TextBox343.UseSystemPasswordChar = False
        Else
            TextBox343.UseSystemPasswordChar = True
        End If
    End Sub

    ''' <summary>
    ''' Exits when no row is current. Otherwise it copies Serie, Numero and Data into the boxes used
    ''' by Button53's confirmation message.
    ''' </summary>
    Private Sub DataGridView23_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView23.CellClick
        If DataGridView23.CurrentRow Is Nothing Then Exit Sub
        TextBox344.Text = DataGridView23.Item(1, DataGridView23.CurrentRow.Index).Value 'Serie
        TextBox345.Text = DataGridView23.Item(2, DataGridView23.CurrentRow.Index).Value 'Numero
        TextBox346.Text = DataGridView23.Item(3, DataGridView23.CurrentRow.Index).Value 'Data
    End Sub

    ''' <summary>
    ''' Applies the same credential test as Button53 before SaveCredenzialiPEC runs.
    ''' </summary>
    Private Sub Button69_Click(sender As Object, e As EventArgs) Handles Button69.Click
        If (TextBox342.Text <> "") And (TextBox342.Text <> "tuo indirizzo pec") And (TextBox343.Text <> "") And (TextBox343.Text <> "tua password pec") And (TextBox341.Text <> "") And (TextBox341.Text.Contains("@")) Then
            SaveCredenzialiPEC()
        Else
            MsgBox("Le Credenziali indicate non sono valide! Controllare le credenziali e riprovare.", MsgBoxStyle.Exclamation)
        End If

    End Sub
#End Region

#Region "Gestione Documenti"
    Private Sub Button60_Click(sender As Object, e As EventArgs) Handles Button60.Click
        ' After the update, the grid is refilled so the new status is shown.
        If MsgBox("Impostare la fattura Selezionata come GENERATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaGenerata("SI")
            riempiGRIGLIAfatture()
        End If

    End Sub
    ''' <summary>
    ''' The ID is read from the current row before any dialog. The XML is written only for "SI",
    ''' when the user confirms and picks a folder. The UPDATE runs whether or not the file was
    ''' written, except when the user declines overwriting, which exits before it.
    ''' </summary>
    Private Sub ImpostaGenerata(ByVal Val As String)
        Dim ID As Integer = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        If Val = "SI" Then
            If MsgBox("Generare adesso il file .xml?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                FolderBrowserDialog1.SelectedPath = Application.StartupPath
                If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    'Verifico l'esistenza del file
                    If File.Exists(FolderBrowserDialog1.SelectedPath & "\" & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value) Then
                        If MsgBox("Il file corrispondente esiste già. Sovrascrivere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            File.Delete(FolderBrowserDialog1.SelectedPath & "\" & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value)
                        Else
                            MsgBox("Operazione Annullata. File XML non sovrascritto.", MsgBoxStyle.Information)
                            Exit Sub
                        End If
                    End If

                    ' Column 13 holds the XML text and column 14 the file name, both taken from
                    ' the current row.
                    File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\" & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value, DataGridView23.Item(13, DataGridView23.CurrentRow.Index).Value)
                    ImpostaFattureComeGenerateXML()
                    MsgBox("File " & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value & " Generato.", MsgBoxStyle.Information)
                End If
            End If
        End If

        'Imposto lo stato Generata della fattura nel DataBase
        Dim query = "UPDATE FattureElettronichePR12 SET Generata='" & Val & "' WHERE ID=" & ID
        Dim objcmd As New OleDbCommand(query, objConnection)
        Dim objana As OleDbDataAdapter
        ' Val goes directly into the SQL literal; the buttons here pass only "SI" or "NO".
        ' ExecuteScalar is what runs the UPDATE.
        objana = objcmd.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then objConnection.Close()


    End Sub
    Private Sub Button61_Click(sender As Object, e As EventArgs) Handles Button61.Click
        ' "NO" skips the file step and only updates the Generata column.
        If MsgBox("Impostare la fattura Selezionata come NON GENERATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaGenerata("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button62_Click(sender As Object, e As EventArgs) Handles Button62.Click
        ' Marks the invoice as signed through ImpostaFirma, then refills the grid.
        If MsgBox("Impostare la fattura Selezionata come FIRMATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaFirma("SI")
            riempiGRIGLIAfatture()
        End If
    End Sub


#End Region

End Class
