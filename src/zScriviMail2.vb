' Composes an email to a supplier and sends it over SMTP in the background. On load, the sender
' fields come from row ID 0 of DatiMail and the recipient from the Fornitori row whose ID is shown
' on either zSchedaFornitore or zVisualOrdinazione. When the order view has rows, the body is also
' filled with the order's header, lines and totals. Sending checks the sender address and
' connectivity, sends through the host loaded by caricaSMTP, logs the action in Operazioni and
' closes the form. Every query method shares objConnection, opening it when closed and closing it
' when done.
Imports System.Data.OleDb
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports email = System.Net.Mail
Imports System.ComponentModel

Public Class zScriviMail2
    ''' <summary>
    ''' Host name for SmtpClient, set by caricaSMTP during Load and read by invia_messaggio.
    ''' </summary>
    Dim SMTP As String
    ''' <summary>
    ''' Flags written through the ByRef argument of InternetGetConnectedState; together with
    ''' Connessione they are refreshed by ConnessioneInternet right before each send attempt.
    ''' </summary>
    Dim StatoInternet As Integer
    Dim Connessione As Boolean
    ''' <summary>
    ''' Jet connection string built from the path in Principale.TextBox5 when the form instance is
    ''' created.
    ''' </summary>
    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The connection string is read from Principale's text boxes once, when this form instance is
    ''' created, so later edits there do not affect this instance.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    Private Sub ConnessioneInternet()
        Connessione = InternetGetConnectedState(StatoInternet, 0)
    End Sub

    ''' <summary>
    ''' The sender fields are filled first because riempiDAordinazione builds the subject from
    ''' TextBox1. The recipient source depends on whether the supplier sheet form is visible.
    ''' </summary>
    Private Sub zScriviMail2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        riempicampimittente()
        If zSchedaFornitore.Visible = True Then
            riempicampidestinatario()
        Else
            riempiDAordinazione()
        End If

        ' Picks the second priority entry; invia_messaggio maps only the texts Alta, Normale and
        ' Bassa, so any other text keeps the message's default priority.
        ComboBox1.SelectedIndex = 1
        caricaSMTP()

        TextBox6.Focus()
    End Sub
    ''' <summary>
    ''' A count query runs first, and the fields are read only when exactly one row has ID 0. With
    ''' zero or several rows, both boxes get "Non Specificato". That text has no "@", so InvioAsync
    ''' then refuses to send.
    ''' </summary>
    Private Sub riempicampimittente()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim MyQuery As String = "SELECT count(*) FROM DatiMail WHERE ID=0"
        Dim MyCommand As New MySqlCommand(MyQuery, objConnection)
        Dim MyReader As MySqlDataReader = MyCommand.ExecuteReader()
        MyReader.Read()
        Dim valore As Integer
        valore = CInt(MyReader(0))
        MyReader.Close()

        If valore = 1 Then
            MyQuery = "SELECT * FROM DatiMail WHERE ID=0"
            Dim MyCommand2 As MySqlCommand
            Dim MyReader2 As MySqlDataReader
            MyCommand2 = New MySqlCommand(MyQuery, objConnection)
            MyReader2 = MyCommand2.ExecuteReader()
            MyReader2.Read()

            ' Column 2 becomes the displayed sender and column 1 the From address that
            ' invia_messaggio uses.
            TextBox1.Text = MyReader2(2).ToString
            TextBox2.Text = MyReader2(1).ToString
            MyReader2.Close()
        Else
            TextBox1.Text = "Non Specificato"
            TextBox2.Text = "Non Specificato"
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' The supplier ID comes from zSchedaFornitore.TextBox35. The recipient is column 18, or column
    ''' 19 when 18 is empty. TextBox5 shows column 1 followed by columns 2 and 3 in parentheses,
    ''' e.g. "Name(A B)".
    ''' </summary>
    Private Sub riempicampidestinatario()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim MyQuery As String = "SELECT * FROM Fornitori WHERE ID=@ID"
        Dim MyCommand As MySqlCommand
        Dim MyReader As MySqlDataReader
        MyCommand = New MySqlCommand(MyQuery, objConnection)
        MyCommand.Parameters.AddWithValue("@ID", zSchedaFornitore.TextBox35.Text)
        MyReader = MyCommand.ExecuteReader()
        MyReader.Read()

        TextBox4.Text = MyReader(18).ToString
        If TextBox4.Text = "" Then
            TextBox4.Text = MyReader(19).ToString
        End If

        TextBox5.Text = MyReader(1).ToString & "(" & MyReader(2).ToString & " " & MyReader(3).ToString & ")"
        MyReader.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    ''' <summary>
    ''' Same supplier lookup, but the ID comes from zVisualOrdinazione.TextBox1 and TextBox5 gets
    ''' only column 1. The body is generated only when the order grid has at least one row.
    ''' </summary>
    Private Sub riempiDAordinazione()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim MyQuery As String = "SELECT * FROM Fornitori WHERE ID=@ID"
        Dim MyCommand As MySqlCommand
        Dim MyReader As MySqlDataReader
        MyCommand = New MySqlCommand(MyQuery, objConnection)
        MyCommand.Parameters.AddWithValue("@ID", zVisualOrdinazione.TextBox1.Text)
        MyReader = MyCommand.ExecuteReader()
        MyReader.Read()

        TextBox4.Text = MyReader(18).ToString
        If TextBox4.Text = "" Then
            TextBox4.Text = MyReader(19).ToString
        End If

        TextBox5.Text = MyReader(1).ToString
        MyReader.Close()

        '18 email
        '19 email pec

        If zVisualOrdinazione.DataGridView1.RowCount > 0 Then
            Dim MyCommand1 As MySqlCommand
            Dim MyReader3 As MySqlDataReader
            ' The order's day is read by number and year. It is joined with ComboBox9 and the year
            ' combo to form the date in the heading, e.g. day 5 becomes "5/<ComboBox9>/<year>".
            Dim MyQuery3 As String = "SELECT Giorno FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
            Dim MyCommand3 As MySqlCommand
            Dim MyReader4 As MySqlDataReader
            MyCommand3 = New MySqlCommand(MyQuery3, objConnection)
            MyCommand3.Parameters.AddWithValue("@Numero", zVisualOrdinazione.ComboBox7.Text)
            MyCommand3.Parameters.AddWithValue("@Anno", zVisualOrdinazione.ComboBox1.Text)
            MyReader4 = MyCommand3.ExecuteReader()
            MyReader4.Read()
            Dim GiornoOrdine As Integer = CInt(MyReader4(0))
            MyReader4.Close()

            ' Subject is the sender name from TextBox1 plus " - Ordinazione", which is why
            ' riempicampimittente must run before this method.
            TextBox6.Text = "" & TextBox1.Text & " - Ordinazione"

            ' Only the first DatiOrdinazione row is read. Its columns 1 to 9 become the header
            ' lines above the order heading.
            MyQuery = "Select * FROM DatiOrdinazione"
            MyCommand1 = New MySqlCommand(MyQuery, objConnection)
            MyReader3 = MyCommand1.ExecuteReader()
            MyReader3.Read()

            TextBox3.Text = MyReader3(1).ToString & vbNewLine
            TextBox3.Text = TextBox3.Text & MyReader3(2).ToString & "   N° " & MyReader3(3).ToString & vbNewLine
            TextBox3.Text = TextBox3.Text & "CAP " & MyReader3(4).ToString & " - " & MyReader3(5).ToString & " - " & MyReader3(6).ToString & vbNewLine
            TextBox3.Text = TextBox3.Text & "Piva " & MyReader3(7).ToString & " - CF " & MyReader3(8).ToString & vbNewLine
            TextBox3.Text = TextBox3.Text & MyReader3(9).ToString & vbNewLine & vbNewLine
            TextBox3.Text = TextBox3.Text & "            ORDINAZIONE DEL " & GiornoOrdine & "/" & zVisualOrdinazione.ComboBox9.Text & "/" & zVisualOrdinazione.ComboBox1.Text & vbNewLine & vbNewLine


            MyReader3.Close()

            Dim x As Integer
            ' One body line per grid row, built from columns 0 to 8. Columns 0 and 1 are joined
            ' with no separator. The code (column 2) is added only when non-empty, and the
            ' discount (column 7) only when it differs from the text "0,00".
            For x = 0 To zVisualOrdinazione.DataGridView1.RowCount - 1 Step 1
                TextBox3.Text = TextBox3.Text & zVisualOrdinazione.DataGridView1(0, x).Value
                TextBox3.Text = TextBox3.Text & zVisualOrdinazione.DataGridView1(1, x).Value & " "
                If zVisualOrdinazione.DataGridView1(2, x).Value <> "" Then
                    TextBox3.Text = TextBox3.Text & "COD:" & zVisualOrdinazione.DataGridView1(2, x).Value & " - "
                End If
                TextBox3.Text = TextBox3.Text & zVisualOrdinazione.DataGridView1(3, x).Value & " - "
                TextBox3.Text = TextBox3.Text & "Prezzo Un. €" & zVisualOrdinazione.DataGridView1(4, x).Value & " "
                TextBox3.Text = TextBox3.Text & "Imponibile €" & zVisualOrdinazione.DataGridView1(5, x).Value & " "
                TextBox3.Text = TextBox3.Text & "iva al " & zVisualOrdinazione.DataGridView1(6, x).Value & "% "
                If zVisualOrdinazione.DataGridView1(7, x).Value <> "0,00" Then
                    TextBox3.Text = TextBox3.Text & "Sconto €" & zVisualOrdinazione.DataGridView1(7, x).Value & " "
                End If
                TextBox3.Text = TextBox3.Text & "Totale €" & zVisualOrdinazione.DataGridView1(8, x).Value & vbNewLine
            Next

            TextBox3.Text = TextBox3.Text & vbNewLine

            Dim y As Integer
            ' Reads exactly rows 0 to 3 of DataGridView2, one summary line per row. Each row's
            ' discount is printed only when it is not "0,00".
            For y = 0 To 3 Step 1
                TextBox3.Text = TextBox3.Text & "Totale Imp € " & zVisualOrdinazione.DataGridView2(0, y).Value
                TextBox3.Text = TextBox3.Text & "con iva " & zVisualOrdinazione.DataGridView2(1, y).Value & "% "
                If zVisualOrdinazione.DataGridView2(2, y).Value <> "0,00" Then
                    TextBox3.Text = TextBox3.Text & "Totale Sconto € " & zVisualOrdinazione.DataGridView2(2, y).Value
                End If
                TextBox3.Text = TextBox3.Text & "Totale € " & zVisualOrdinazione.DataGridView2(3, y).Value & vbNewLine
            Next

            TextBox3.Text = TextBox3.Text & vbNewLine
            ' The grand total is cell (column 1, row 0) of DataGridView3.
            TextBox3.Text = TextBox3.Text & "Totale Ordinazione € " & zVisualOrdinazione.DataGridView3(1, 0).Value & vbNewLine

            TextBox3.Text = TextBox3.Text & vbNewLine

            TextBox3.Text = TextBox3.Text & "Tipo di Pagamento Previsto " & zVisualOrdinazione.ComboBox4.Text

            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox3.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' IsBusy allows only one send at a time. The form is hidden, the worker starts once the
        ' message is closed, so that its outcome is not shown under it, and the form closes when
        ' the worker completes.
        If Not BackgroundWorker1.IsBusy Then
            Me.Hide()
            MsgBox("Inoltro mail..." & vbCr & "Attendere il messaggio di completamento.", 64)
            BackgroundWorker1.RunWorkerAsync()
        Else
            MsgBox("Invio mail già in esecuzione...", 64)
        End If
    End Sub
    ''' <summary>
    ''' Runs on the BackgroundWorker thread via DoWork, which is why every change to a control goes
    ''' through Me.Invoke. The sender check only looks for an "@" anywhere in the text.
    ''' </summary>
    Private Sub InvioAsync()
        If TextBox2.Text.ToString.IndexOf("@") = -1 Then
            MsgBox("La mail specificata per il mittente" & vbCr & "non è conforme al formato degli indirizzi di posta elettronica." & vbCr & "Impossibile procedere!", 48)
        Else
            ConnessioneInternet()
            ' A connection through modem or LAN counts as online. Any other value falls
            ' through to the error messages, even when the call returned True.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                ' If Send throws, the exception leaves DoWork, so the log insert and Close are
                ' skipped. RunWorkerCompleted then shows e.Error.Message.
                invia_messaggio()
                MsgBox("L'e-mail è stata inoltrata al server.", 64)
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()

                Dim a As String

                a = Principale.TextBox6.Text
                Me.Invoke(New MethodInvoker(Sub() TextBox1.Text = TextBox1.Text.Replace("'", "''")))
                Me.Invoke(New MethodInvoker(Sub() TextBox2.Text = TextBox2.Text.Replace("'", "''")))

                ' Data gets the date formatted by Principale.DataMySql with "D". Ora gets that
                ' date plus hour, minute and second without zero padding, e.g. 9:05:03 becomes
                ' "9:5:3". The log text and user go in as parameters.
                Dim b = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
                Dim cmdt As New MySql.Data.MySqlClient.MySqlCommand(b, objConnection)
                cmdt.Parameters.AddWithValue("@Testo", "Inviata Mail a " & TextBox4.Text)
                cmdt.Parameters.AddWithValue("@Utente", a)
                Dim sqlDR2 As MySqlClient.MySqlDataAdapter = cmdt.ExecuteScalar
                Me.Invoke(New MethodInvoker(Sub() TextBox1.Text = TextBox1.Text.Replace("''", "'")))
                Me.Invoke(New MethodInvoker(Sub() TextBox2.Text = TextBox2.Text.Replace("''", "'")))
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                ' Close must run on the UI thread. RunWorkerCompleted checks IsDisposed
                ' afterwards, so the form is not closed a second time.
                Me.Invoke(New MethodInvoker(AddressOf Me.Close))
            ElseIf Connessione = True And StatoInternet <> 81 And StatoInternet <> 18 Then
                MsgBox("Impossibile inoltrare l'e-mail al server." & vbCr & "Il computer è collegato ad una rete locale" & vbCr & "ma non ha acesso ad Internet." & vbCr & vbCr & "Stato Rete: " & StatoInternet, 16)
            Else
                MsgBox("Impossibile inoltrare l'e-mail al server." & vbCr & "Il computer non risulta collegato ad Internet." & vbCr & vbCr & "Stato rete: " & StatoInternet, 16)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempicampimittente. The SMTP column of row ID 0 is used
    ''' when any such row exists; otherwise a fixed default host is used.
    ''' </summary>
    Private Sub caricaSMTP()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim MyQuery As String = "SELECT count(*) FROM SMTP WHERE ID=0"
        Dim MyCommand As New MySqlCommand(MyQuery, objConnection)
        Dim MyReader As MySqlDataReader = MyCommand.ExecuteReader()
        MyReader.Read()
        Dim esito As Integer
        esito = CInt(MyReader(0))
        MyReader.Close()

        If esito > 0 Then
            MyQuery = "SELECT SMTP FROM SMTP WHERE ID=0"
            Dim MyCommand2 As MySqlCommand
            Dim MyReader2 As MySqlDataReader
            MyCommand2 = New MySqlCommand(MyQuery, objConnection)
            MyReader2 = MyCommand2.ExecuteReader()
            MyReader2.Read()

            SMTP = MyReader2(0)
            MyReader2.Close()
        Else
            SMTP = "out.alice.it"
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' From is TextBox2 and To is TextBox4, both parsed as addresses, so a malformed value throws
    ''' here and surfaces through RunWorkerCompleted.
    ''' </summary>
    Private Sub invia_messaggio()
        Dim Mail As New email.MailMessage

        Mail.From = New email.MailAddress(TextBox2.Text)
        Mail.To.Add(TextBox4.Text)

        Select Case ComboBox1.Text
            Case "Alta"
                Mail.Priority = email.MailPriority.High
            Case "Normale"
                Mail.Priority = email.MailPriority.Normal
            Case "Bassa"
                Mail.Priority = email.MailPriority.Low
        End Select

        Mail.Subject = TextBox6.Text
        Mail.Body = TextBox3.Text

        ' The attachment is added only when the path in TextBox7 points to an existing file.
        If TextBox7.Text <> "" Then
            Dim Allegato As New email.Attachment(TextBox7.Text)
            If System.IO.File.Exists(TextBox7.Text) Then
                Mail.Attachments.Add(Allegato)
            End If
        End If

        ' Built from the host name only, so the client uses its default port. The Finally disposes
        ' both client and message even when Send throws.
        Dim client As New email.SmtpClient(SMTP)
        Try
            client.Send(Mail)
        Finally
            client.Dispose()
            Mail.Dispose()
        End Try
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        TextBox7.Text = ""
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Clearing FileName first keeps the previous choice out of the dialog; the filter allows
        ' any file type.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Tutti(*.*)|*.*"
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            TextBox7.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Marking every key as handled blocks typing, so the priority can only be picked from the
        ' list.
        e.Handled = True
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' At exactly 30000 characters, every key except backspace (code 8) is rejected, with a red
        ' counter and a beep.
        If TextBox3.TextLength = 30000 And Not Asc(e.KeyChar) = 8 Then
            Label8.ForeColor = Color.Red
            Label8.Text = "(" & TextBox3.TextLength & "/30000) Limite massimo!!!"
            Beep()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        ' The counter is refreshed on every change and turns orange once the length reaches
        ' exactly 30000.
        If TextBox3.TextLength = 30000 Then
            Label8.ForeColor = Color.Orange
        Else
            Label8.ForeColor = Color.Black
        End If
        Label8.Text = "(" & TextBox3.TextLength & "/30000)"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Closing any open DatiMail instance before showing it makes it reopen as a fresh MDI
        ' child of Principale.
        DatiMail.Close()
        DatiMail.MdiParent = Principale
        DatiMail.Show()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Reloads the sender fields from DatiMail, e.g. after they were edited through Button3.
        riempicampimittente()
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on a thread-pool thread; exceptions thrown here reach RunWorkerCompleted as
        ' e.Error.
        InvioAsync()
    End Sub

    ''' <summary>
    ''' Runs back on the UI thread. The IsDisposed check skips Close when InvioAsync already closed
    ''' the form after a successful send.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MsgBox("Errore durante l'invio della mail." & vbCr & e.Error.Message, 16)
        End If
        If Not Me.IsDisposed Then Me.Close()
    End Sub

End Class
