' Lists stored electronic invoices in a grid, filtered by year, numbering, recipient fields,
' creation date and archived state, and acts on the selected row. It can mail the invoice's file
' by PEC or change the invoice's generated and signed flags. filtroanno fills the year combo,
' optionally limited to the numbering in ComboBox69. riempiGRIGLIAfatture reads the joined invoice
' and recipient rows, runs two extra lookups per row, and checks the file on disk to colour cells.
' Every routine shares objConnection and opens it only when it is closed; filtroanno and
' ImpostaGenerata close it again, while riempiGRIGLIAfatture leaves it open.
Imports System.Web.Mail
Imports System.IO

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ComboBox70 with distinct Anno values, newest first. It counts first and then reads
    ''' exactly that many rows, so the count query and the list query must keep the same filter and
    ''' the same parameter.
    ''' </summary>
    Private Sub filtroanno()

        ComboBox70.Items.Clear()
        ' The connection is opened only when closed, so a caller that left it open does not get an
        ' error; it is closed again at the end of this routine.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Conta As Integer
        Dim stringa_sql As String = ""

        If CheckBox53.Checked = True Then
            ' Counting over a subquery of distinct years gives the number of items the list query
            ' returns. With CheckBox53 ticked, the ? placeholder is bound to ComboBox69.Text;
            ' OleDb binds parameters by position, so "@Numerazione" only labels it.
            stringa_sql = "SELECT count(*) FROM (SELECT distinct(Anno) FROM FattureElettronichePA12 WHERE Numerazione = ?)"
        Else
            stringa_sql = "SELECT count(*) FROM (SELECT distinct(Anno) FROM FattureElettronichePA12)"
        End If

        Dim objCommand As New OleDb.OleDbCommand(stringa_sql, objConnection)
        If CheckBox53.Checked = True Then objCommand.Parameters.AddWithValue("@Numerazione", ComboBox69.Text)
        Dim objReader As OleDb.OleDbDataReader = objCommand.ExecuteReader
        objReader.Read()
        Conta = CInt(objReader.Item(0))
        objReader.Close()

        ' With no matching years the combo stays empty and nothing is selected.
        If Conta <> 0 Then

            If CheckBox53.Checked = True Then
                stringa_sql = "SELECT distinct(Anno) FROM FattureElettronichePA12 WHERE Numerazione = ? ORDER BY ANNO DESC"
            Else
                stringa_sql = "SELECT distinct(Anno) FROM FattureElettronichePA12 ORDER BY ANNO DESC"
            End If

            Dim objCommand2 As New OleDb.OleDbCommand(stringa_sql, objConnection)
            If CheckBox53.Checked = True Then objCommand2.Parameters.AddWithValue("@Numerazione", ComboBox69.Text)
            Dim objReader2 As OleDb.OleDbDataReader = objCommand2.ExecuteReader

            Dim cont2 As Integer
            ' The loop reads exactly Conta rows, one combo item per distinct year, in descending
            ' order as sorted by the query.
            For cont2 = 0 To Conta - 1
                objReader2.Read()

                ComboBox70.Items.Add(objReader2.Item(0).ToString)
            Next

            objReader2.Close()

            ' Selecting index 0 picks the newest year; any exception raised by the selection is
            ' ignored.
            Try
                ComboBox70.SelectedIndex = 0

            Catch ex As Exception

            End Try

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Years are reloaded on a numbering change only while the numbering filter is ticked;
    ''' unticking CheckBox53 leaves the list as it was last built.
    ''' </summary>
    Private Sub ComboBox69_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox69.SelectedIndexChanged
        If CheckBox53.Checked = True Then
            filtroanno()
        End If
    End Sub

    Private Sub CheckBox53_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox53.CheckedChanged
        If CheckBox53.Checked = True Then
            filtroanno()
        End If
    End Sub

    Private Sub Button59_Click(sender As System.Object, e As System.EventArgs) Handles Button59.Click
        riempiGRIGLIAfatture()
    End Sub

    ''' <summary>
    ''' Clears and refills DataGridView23. It builds one WHERE clause, counts the matching joined
    ''' rows, then reads that many rows from SELECT *. Each row is copied into the grid by column
    ''' ordinal, and each row gets two per-invoice lookups plus a file-existence check that colours
    ''' cells. Finally the label shows the row count.
    ''' </summary>
    Public Sub riempiGRIGLIAfatture()

        DataGridView23.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim stringa_sql As String, stringa_sql2 As Object

        ' Each condition starts as "1", a constant true term, so the WHERE clause is always a
        ' well-formed chain of ANDs and an unticked filter has no effect.
        Dim Condizione_Anno As String = "1"

        Dim Condizione_NumerazioneIF As String = "1"
        Dim Condizione_COGNOMECC As String = "1"
        Dim Condizione_NOMECC As String = "1"
        Dim Condizione_DenominazioneCC As String = "1"
        Dim Condizione_CFCC As String = "1"
        Dim Condizione_IDCC As String = "1"
        Dim Condizione_DataCreazione As String = "1"
        Dim Condizione_Archiviate As String = "1"

        If CheckBox52.Checked = True Then Condizione_Anno = " ANNO=" & ComboBox70.SelectedItem & " "
        ' SelectedItem is an Object; a missing selection (Nothing) compares equal to "" in Visual
        ' Basic, so with no year selected the year filter is dropped even when CheckBox52 is
        ' ticked.
        If ComboBox70.SelectedItem = "" Then Condizione_Anno = "1"

        ' This is the only placeholder in the query, so the same single parameter is added to both
        ' the count and the select commands.
        If CheckBox53.Checked = True Then Condizione_NumerazioneIF = " Numerazione=? "


        ' Example: with year Y selected and numbering ticked, this gives " WHERE  ANNO=Y  AND
        ' Numerazione=? ". Seven more AND terms follow, each "1" when its box is unticked.
        stringa_sql = " WHERE " & Condizione_Anno & " AND " & Condizione_NumerazioneIF & " "

        ' Recipient filters are exact matches, and each single quote in the typed text is doubled,
        ' so text like d'a is sent as 'd''a' inside the SQL literal.
        If CheckBox58.Checked = True Then Condizione_COGNOMECC = " FattureElettronichePA12IntestazioneSalvaCC.CognomeCC='" & TextBox358.Text.Replace("'", "''") & "' "
        If CheckBox59.Checked = True Then Condizione_NOMECC = " FattureElettronichePA12IntestazioneSalvaCC.NomeCC='" & TextBox359.Text.Replace("'", "''") & "' "
        If CheckBox60.Checked = True Then Condizione_DenominazioneCC = " FattureElettronichePA12IntestazioneSalvaCC.DenominazioneCC='" & TextBox360.Text.Replace("'", "''") & "' "
        If CheckBox63.Checked = True Then Condizione_CFCC = " FattureElettronichePA12IntestazioneSalvaCC.CodiceFicaleCC='" & TextBox363.Text.Replace("'", "''") & "' "
        If CheckBox62.Checked = True Then Condizione_IDCC = " FattureElettronichePA12IntestazioneSalvaCC.IDCodiceCC='" & TextBox362.Text.Replace("'", "''") & "' "
        ' The creation-date filter matches the stored Giorno, Mese and Anno columns against
        ' DateTimePicker21. When the year filter is also on, both must agree or no rows match.
        If CheckBox61.Checked = True Then Condizione_DataCreazione = " (Giorno=" & DateTimePicker21.Value.Day & " AND Mese=" & DateTimePicker21.Value.Month & " AND Anno=" & DateTimePicker21.Value.Year & ") "
        If CheckBox64.Checked = True Then Condizione_Archiviate = " Archiviata='SI' "

        stringa_sql = stringa_sql & " AND " & Condizione_COGNOMECC & " AND " & Condizione_NOMECC & " AND " & Condizione_DenominazioneCC & " AND " & Condizione_CFCC & " AND " & Condizione_IDCC & " AND " & Condizione_DataCreazione & " AND " & Condizione_Archiviate & " "

        ' The count runs over the same join and WHERE clause as the select below, so Conta equals
        ' the number of rows the loop reads.
        stringa_sql2 = "SELECT Count(*) FROM (FattureElettronichePA12 INNER JOIN FattureElettronichePA12IntestazioneSalvaCC ON FattureElettronichePA12.ID=FattureElettronichePA12IntestazioneSalvaCC.IDFattura) " & stringa_sql
        Dim objCommand As New OleDb.OleDbCommand(stringa_sql2, objConnection)
        ' Here the numbering comes from SelectedItem rather than Text; Convert.ToString turns a
        ' missing selection into an empty string.
        If CheckBox53.Checked = True Then objCommand.Parameters.AddWithValue("@Numerazione", Convert.ToString(ComboBox69.SelectedItem))
        Dim objReader As OleDb.OleDbDataReader = objCommand.ExecuteReader
        Dim Conta As Integer
        objReader.Read()
        Conta = CInt(objReader.Item(0))
        objReader.Close()

        If Conta > 0 Then

            ' With SELECT * over the join, the ordinals read below depend on the column order of
            ' both tables, with the invoice table's columns first.
            stringa_sql2 = "SELECT * FROM (FattureElettronichePA12 INNER JOIN FattureElettronichePA12IntestazioneSalvaCC ON FattureElettronichePA12.ID=FattureElettronichePA12IntestazioneSalvaCC.IDFattura)" & stringa_sql
            Dim objCommand2 As New OleDb.OleDbCommand(stringa_sql2, objConnection)
            If CheckBox53.Checked = True Then objCommand2.Parameters.AddWithValue("@Numerazione", Convert.ToString(ComboBox69.SelectedItem))
            Dim objReader2 As OleDb.OleDbDataReader = objCommand2.ExecuteReader

            Dim b As Integer

            ' The grid was cleared at the start and one row is added per iteration, so index b
            ' always addresses the row just added.
            For b = 0 To Conta - 1
                objReader2.Read()

                DataGridView23.Rows.Add(1)

                DataGridView23.Item(0, b).Value = objReader2.Item(0)

                DataGridView23.Item(1, b).Value = objReader2.Item(1)
                DataGridView23.Item(2, b).Value = objReader2.Item(2)
                ' Column 3 joins ordinals 5, 4 and 3 with slashes, in that order. CellClick later
                ' copies this text into TextBox346.
                DataGridView23.Item(3, b).Value = objReader2.Item(5) & "/" & objReader2.Item(4) & "/" & objReader2.Item(3)
                DataGridView23.Item(4, b).Value = objReader2.Item(6)

                ' Ordinal 11 fills grid column 6, out of sequence with the neighbouring columns.
                DataGridView23.Item(6, b).Value = objReader2.Item(11)
                DataGridView23.Item(7, b).Value = objReader2.Item(7)
                DataGridView23.Item(8, b).Value = objReader2.Item(8)

                'Modifico ID e Numerazione del DataGridView
                DataGridView23.Item(10, b).Value = objReader2.Item(9)
                DataGridView23.Item(11, b).Value = objReader2.Item(10)
                '-------------------------------------------------

                DataGridView23.Item(12, b).Value = objReader2.Item(12)
                DataGridView23.Item(13, b).Value = objReader2.Item(13)
                DataGridView23.Item(14, b).Value = objReader2.Item(14)
                DataGridView23.Item(15, b).Value = objReader2.Item(15)

                ' Column 15 holds a file name. The cell turns red when the file is not under
                ' PercorsoDati\ArchivioFtPA12\File and green-yellow when it is, and Button53
                ' attaches the file from this same folder.
                If Not File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & objReader2.Item(15)) Then
                    DataGridView23.Item(15, b).Style.BackColor = Color.Red
                Else
                    DataGridView23.Item(15, b).Style.BackColor = Color.GreenYellow
                End If


                DataGridView23.Item(16, b).Value = objReader2.Item(16) 'TIPO


                '----------PARTITA IVA-----------
                If objReader2.Item(16) <> "Esterna" Then
                    ' The literal value "100000000" is shown as "mai verificato" in red.
                    If objReader2.Item(17).ToString = "100000000" Then
                        DataGridView23.Item(17, b).Value = "mai verificato"
                        DataGridView23.Item(17, b).Style.BackColor = Color.Red
                    Else
                        ' Characters 7-8, 5-6 and 1-4 of the value are rearranged into dd/mm/yyyy,
                        ' and character 0 is skipped. For a value shaped like "xYYYYMMDD" this
                        ' gives "DD/MM/YYYY", which CDate parses with the current culture.
                        Dim datadiattivazione As String = objReader2.Item(17).ToString.Substring(7, 2) & "/" & objReader2.Item(17).ToString.Substring(5, 2) & "/" & objReader2.Item(17).ToString.Substring(1, 4)
                        Dim d4 As Date = CDate(datadiattivazione)

                        DataGridView23.Item(17, b).Value = objReader2.Item(17).ToString.Substring(7, 2) & "/" & objReader2.Item(17).ToString.Substring(5, 2) & "/" & objReader2.Item(17).ToString.Substring(1, 4)
                        ' A value older than six months before today is shown red; otherwise it is
                        ' shown green-yellow.
                        If d4 < Date.Today.AddMonths(-6) Then
                            DataGridView23.Item(17, b).Style.BackColor = Color.Red
                        Else
                            DataGridView23.Item(17, b).Style.BackColor = Color.GreenYellow
                        End If
                    End If
                Else
                    DataGridView23.Item(17, b).Value = " --- "
                End If
                '--------------------------------


                '------------------------ID CODICE-----------------------
                stringa_sql2 = "SELECT IDCodice FROM FattureElettronichePA12IntestazioneSalvaDT WHERE IDFattura=" & objReader2.Item(0)
                ' Only the first matching row is used; with none the cell stays empty.
                Dim objCommand4 As New OleDb.OleDbCommand(stringa_sql2, objConnection)
                Dim objReader4 As OleDb.OleDbDataReader = objCommand4.ExecuteReader
                If objReader4.Read() Then DataGridView23.Item(9, b).Value = objReader4.Item(0)
                objReader4.Close()
                '-------------------------------------------------------

                Dim objReader5 As OleDb.OleDbDataReader = Nothing
                ' The Try surrounds the recipient lookup. If no row matches, reading Item after a
                ' failed Read throws, and the cell then shows "Dato Mancante!" in white on red.
                Try
                    '------------------------ID CODICE CC-----------------------
                    stringa_sql2 = "SELECT IDCodiceCC,PGCC,DenominazioneCC,NomeCC,CognomeCC FROM FattureElettronichePA12IntestazioneSalvaCC WHERE IDFattura=" & objReader2.Item(0)
                    Dim objCommand5 As New OleDb.OleDbCommand(stringa_sql2, objConnection)
                    objReader5 = objCommand5.ExecuteReader
                    objReader5.Read()

                    ' When PGCC is "SI" the cell shows IDCodiceCC plus DenominazioneCC; otherwise
                    ' it shows IDCodiceCC plus NomeCC and CognomeCC, and its colours are set to
                    ' white and the default fore colour.
                    If objReader5.Item(1) = "SI" Then
                        DataGridView23.Item(5, b).Value = objReader5.Item(0) & " " & objReader5.Item(2)
                    Else
                        DataGridView23.Item(5, b).Value = objReader5.Item(0) & " " & objReader5.Item(3) & " " & objReader5.Item(4)
                        DataGridView23.Item(5, b).Style.BackColor = Color.White
                        DataGridView23.Item(5, b).Style.ForeColor = Control.DefaultForeColor

                    End If
                    objReader5.Close()
                    '------------------------------------------------------------
                Catch ex As Exception
                    ' The reader is closed on failure as well, so the next per-row query can run
                    ' on the same connection.
                    If objReader5 IsNot Nothing Then objReader5.Close()
                    DataGridView23.Item(5, b).Value = "Dato Mancante!"
                    DataGridView23.Item(5, b).Style.BackColor = Color.Red
                    DataGridView23.Item(5, b).Style.ForeColor = Color.White
                End Try

            Next

            objReader2.Close()
        End If

        Label427.Text = "Elementi trovati : " & DataGridView23.RowCount.ToString


    End Sub
    ''' <summary>
    ''' Assigns the typed text to SelectedItem, so text equal to an existing item selects it; any
    ''' exception is ignored. The next six handlers repeat this for their own combo boxes.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.TextChanged
        Try
            ComboBox1.SelectedItem = ComboBox1.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox2_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.TextChanged
        Try
            ComboBox2.SelectedItem = ComboBox2.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox3_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.TextChanged
        Try
            ComboBox3.SelectedItem = ComboBox3.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox6_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox6.TextChanged
        Try
            ComboBox6.SelectedItem = ComboBox6.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox7_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox7.TextChanged
        Try
            ComboBox7.SelectedItem = ComboBox7.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox8_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox8.TextChanged
        Try
            ComboBox8.SelectedItem = ComboBox8.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox9_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox9.TextChanged
        Try
            ComboBox9.SelectedItem = ComboBox9.Text
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sends one message with one attachment through System.Web.Mail. The server and port come from
    ''' TextBox347 and TextBox348, authentication and SSL are set through the message's
    ''' configuration fields, and the sender address is the username.
    ''' </summary>
    Function SendEmailPEC(ByVal Username As String, ByVal Password As String, ByVal MailTo As String, ByVal MailSubject As String, ByVal MailBody As String, ByVal MailFormat As MailFormat, ByVal Allegato As String) As Boolean
        Try
            Dim MsgMail As New MailMessage
            Dim allegato1 As MailAttachment
            'Login all'SMTP Server
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserver", TextBox347.Text) 'SMTP Server
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", TextBox348.Text) 'SMTP Port
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusing", "2") 'Just leave it to 2 
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1") 'Leave it to 1
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", Username) 'Username
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", Password) 'Password
            MsgMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", "true") 'Enable SSL for Security

            'Sender of the Mail
            MsgMail.From = Username
            'Recipient of the Mail
            MsgMail.To = MailTo
            'Subject of the Mail
            MsgMail.Subject = MailSubject
            'Body Format of the Mail (Text or HTML)
            MsgMail.BodyFormat = MailFormat.Text 'Text or Html
            'Body of the Mail
            MsgMail.Body = MailBody
            ' The attachment is built from the full path given; if that fails, the Catch turns the
            ' error into a False result.
            allegato1 = New MailAttachment(Allegato)
            MsgMail.Attachments.Add(allegato1)
            'SMTP Mailserver
            SmtpMail.SmtpServer = TextBox347.Text & ":" & TextBox348.Text 'Your Mail Server
            'Send Mail
            SmtpMail.Send(MsgMail)
            ' True is returned only after Send succeeds, False on any failure.
            SendEmailPEC = True
        Catch Ex As Exception
            SendEmailPEC = False
        End Try
    End Function

    ''' <summary>
    ''' Returns early unless Principale.TextBox7 holds "SI". It then requires non-placeholder PEC
    ''' credentials, a recipient containing "@", and a file name in the current row's column 15.
    ''' Only after a Yes and a successful send is ImpostaTrasmessa("SI") called.
    ''' </summary>
    Private Sub Button53_Click(sender As System.Object, e As System.EventArgs) Handles Button53.Click

        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The placeholder texts count as empty, so a field still showing "tuo indirizzo pec" or
        ' "tua password pec" fails the check. Plain And evaluates every test.
        If TextBox342.Text <> "" And TextBox342.Text <> "tuo indirizzo pec" And TextBox343.Text <> "" And TextBox343.Text <> "tua password pec" And TextBox341.Text <> "" And TextBox341.Text.Contains("@") = True Then

            ' An empty cell (Nothing) also compares equal to "", so a row with no file name
            ' reaches the warning message.
            If DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value <> "" Then
                ' The confirmation text uses TextBox344-346, which CellClick fills from the
                ' selected row.
                If MsgBox("Spedire la Fattura ID:" & TextBox344.Text & " N°" & TextBox345.Text & " Data:" & TextBox346.Text & " All'indirizzo di PEC " & TextBox341.Text & " ?", MsgBoxStyle.YesNo) = vbYes Then

                    ' The attachment path is the same folder and column-15 file name that
                    ' riempiGRIGLIAfatture checked to colour the cell. The subject is fixed and
                    ' the body is empty.
                    If SendEmailPEC(TextBox342.Text, TextBox343.Text, TextBox341.Text, "Fatturazione Elettronica XML", "", MailFormat.Text, Principale.PercorsoDati & "\ArchivioFtPA12\File\" & DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value) = True Then
                        'Spedito: Set a true, la fattura trasmessa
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

    Private Sub Button68_Click(sender As System.Object, e As System.EventArgs) Handles Button68.Click
        ' Fills the recipient box with a fixed preset address.
        TextBox341.Text = "sdi01@pec.fatturapa.it"
    End Sub

    ''' <summary>
    ''' The placeholder is cleared on entry and restored on leave when the box is empty; the
    ''' validation checks compare against these same literal strings.
    ''' </summary>
    Private Sub TextBox342_Enter(sender As System.Object, e As System.EventArgs) Handles TextBox342.Enter
        If TextBox342.Text = "tuo indirizzo pec" Then TextBox342.Text = ""
    End Sub

    Private Sub TextBox342_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox342.Leave
        If TextBox342.Text = "" Then TextBox342.Text = "tuo indirizzo pec"
    End Sub

    Private Sub TextBox342_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox342.TextChanged

    End Sub

    Private Sub TextBox343_Enter(sender As System.Object, e As System.EventArgs) Handles TextBox343.Enter
        If TextBox343.Text = "tua password pec" Then TextBox343.Text = ""
    End Sub

    Private Sub TextBox343_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox343.Leave
        If TextBox343.Text = "" Then TextBox343.Text = "tua password pec"
    End Sub

    ''' <summary>
    ''' The placeholder is shown in clear text; real input is masked unless CheckBox54 is ticked.
    ''' </summary>
    Private Sub TextBox343_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox343.TextChanged
        If TextBox343.Text = "tua password pec" Then
            TextBox343.UseSystemPasswordChar = False
        Else

            If CheckBox54.Checked = True Then
                TextBox343.UseSystemPasswordChar = False
            Else
                TextBox343.UseSystemPasswordChar = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking CheckBox54 reveals the password, and unticking it masks the box again.
    ''' </summary>
    Private Sub CheckBox54_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox54.CheckedChanged
        If CheckBox54.Checked = True Then
            TextBox343.UseSystemPasswordChar = False
        Else
            TextBox343.UseSystemPasswordChar = True
        End If
    End Sub

    ''' <summary>
    ''' Copies columns 1, 2 and 3 of the clicked row into the text boxes used by Button53's
    ''' confirmation prompt.
    ''' </summary>
    Private Sub DataGridView23_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView23.CellClick
        If DataGridView23.CurrentRow Is Nothing Then Exit Sub
        TextBox344.Text = DataGridView23.Item(1, DataGridView23.CurrentRow.Index).Value 'ID
        TextBox345.Text = DataGridView23.Item(2, DataGridView23.CurrentRow.Index).Value 'Numerazione
        TextBox346.Text = DataGridView23.Item(3, DataGridView23.CurrentRow.Index).Value 'Data
    End Sub

    Private Sub Button69_Click(sender As System.Object, e As System.EventArgs) Handles Button69.Click
        ' Uses the same credential and recipient checks as the send button before
        ' SaveCredenzialiPEC is called.
        If TextBox342.Text <> "" And TextBox342.Text <> "tuo indirizzo pec" And TextBox343.Text <> "" And TextBox343.Text <> "tua password pec" And TextBox341.Text <> "" And TextBox341.Text.Contains("@") = True Then
            SaveCredenzialiPEC()

        Else
            MsgBox("Le Credenziali indicate non sono valide! Controllare le credenziali e riprovare.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Button60_Click(sender As System.Object, e As System.EventArgs) Handles Button60.Click

        ' After the flag changes, the grid is refilled; ImpostaGenerata closes the connection, and
        ' riempiGRIGLIAfatture opens it again.
        If MsgBox("Impostare la fattura Selezionata come GENERATA?", MsgBoxStyle.YesNo) = vbYes Then
            ImpostaGenerata("SI")
            riempiGRIGLIAfatture()
        End If

    End Sub

    ''' <summary>
    ''' Sets the Generata column of the invoice whose ID is in column 0 of the current row. With
    ''' "SI" it first offers to write the row's XML to a chosen folder. Declining to overwrite an
    ''' existing file returns before the UPDATE, so the flag stays unchanged and the connection
    ''' stays open.
    ''' </summary>
    Private Sub ImpostaGenerata(ByVal Val As String)
        Dim ID As Integer = CInt(DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If Val = "SI" Then
            If MsgBox("Generare adesso il file .xml?", MsgBoxStyle.YesNo) = vbYes Then

                ' The folder dialog starts in the application's startup folder.
                FolderBrowserDialog1.SelectedPath = Application.StartupPath
                If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
                    ' Column 14 supplies the file name and column 13 the file content.
                    If File.Exists(FolderBrowserDialog1.SelectedPath & "\" & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value) Then
                        If MsgBox("Il file corrispondente esiste già. Sovrascrivere?", MsgBoxStyle.YesNo) = vbYes Then
                            File.Delete(FolderBrowserDialog1.SelectedPath & "\" & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value)
                        Else
                            MsgBox("Operazione Annullata. File XML non sovrascritto.", MsgBoxStyle.Information)
                            Exit Sub
                        End If
                    End If

                    ' AppendAllText creates the file; deleting any existing file first means the
                    ' result holds only this row's content instead of being appended to old text.
                    File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\" & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value, DataGridView23.Item(13, DataGridView23.CurrentRow.Index).Value)
                    ImpostaFattureComeGenerateXML()
                    MsgBox("File " & DataGridView23.Item(14, DataGridView23.CurrentRow.Index).Value & " Generato.", MsgBoxStyle.Information)
                End If
            End If
        End If

        Dim stringa_sql As Object
        ' Val comes from the callers as "SI" or "NO", and ID was converted with CInt, so both are
        ' concatenated directly into the statement.
        stringa_sql = "UPDATE FattureElettronichePA12 SET Generata='" & Val & "' WHERE ID=" & ID
        Dim objCommand3 As New OleDb.OleDbCommand(stringa_sql, objConnection)
        Dim objDataAdapter As OleDb.OleDbDataAdapter = objCommand3.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button61_Click(sender As System.Object, e As System.EventArgs) Handles Button61.Click

        ' Clears the generated flag by passing "NO", which skips the XML prompt, then refills the
        ' grid.
        If MsgBox("Impostare la fattura Selezionata come NON GENERATA?", MsgBoxStyle.YesNo) = vbYes Then
            ImpostaGenerata("NO")
            riempiGRIGLIAfatture()
        End If

    End Sub

    Private Sub Button62_Click(sender As System.Object, e As System.EventArgs) Handles Button62.Click

        ' Sets the signed flag through ImpostaFirma, then refills the grid so the change shows.
        If MsgBox("Impostare la fattura Selezionata come FIRMATA?", MsgBoxStyle.YesNo) = vbYes Then
            ImpostaFirma("SI")
            riempiGRIGLIAfatture()
        End If

    End Sub
End Class
