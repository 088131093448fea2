' Composes and sends one e-mail from a form that fills its own fields on load. The sender comes
' from DatiMail and the recipient from Fornitori, keyed by an ID taken from SchedaFornitore or
' VisualOrdinazione; for an order, the body is also built from VisualOrdinazione's grids. The Send
' button starts BackgroundWorker1, whose DoWork runs InvioAsync: it checks the sender address and
' the connection state, calls invia_messaggio, writes an Operazioni row and closes the form. Every
' database routine shares objConnection, opening it when closed and closing it when done. The body
' box is capped at 30000 characters by its key handlers.
Imports System.Net.Mail
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices

Public Class ScriviMail2

    ''' <summary>
    ''' Host name filled by caricaSMTP during Load and read by invia_messaggio on the worker thread,
    ''' so it is empty until Load has run.
    ''' </summary>
    Dim SMTP As String
    ''' <summary>
    ''' Flag bits written through the Description argument by ConnessioneInternet, read together
    ''' with Connessione in InvioAsync.
    ''' </summary>
    Dim StatoInternet As Integer
    Dim Connessione As Boolean
    ''' <summary>
    ''' The connection string is built when the form instance is created, so the database path is
    ''' whatever Principale.TextBox5 holds at that moment; later edits to that box do not reach this
    ''' instance. The Jet 4.0 provider loads only in 32-bit processes.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")


#Region "AMBIENTALIZZAZIONE"
    ''' <summary>
    ''' WinINet call that returns True when the system reports a connection and writes its flag bits
    ''' into Description.
    ''' </summary>
    <DllImport("wininet.dll")> _
   Private Shared Function InternetGetConnectedState(ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Refreshes both fields together; they hold stale values until this runs, so InvioAsync calls
    ''' it just before testing them.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim Desc As Integer
        Connessione = InternetGetConnectedState(Desc, 0)
        StatoInternet = Desc
    End Sub
#End Region

#Region "NUOVA MAIL"
    ''' <summary>
    ''' Sender fields load first because riempiDAordinazione uses TextBox1 to build the subject.
    ''' Whether SchedaFornitore is visible decides which form supplies the supplier ID.
    ''' </summary>
    Private Sub ScriviMail2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call riempicampimittente()
        If SchedaFornitore.Visible = True Then
            Call riempicampidestinatario()
        Else
            Call riempiDAordinazione()
        End If
        ComboBox1.SelectedIndex = 1
        Call caricaSMTP()
        TextBox6.Focus()
    End Sub

    ''' <summary>
    ''' The count query guards the later read. With no row for ID 0, the placeholder text is used
    ''' instead of reading an empty reader. Only a count of exactly 1 loads data, so duplicate ID 0
    ''' rows also give the placeholder.
    ''' </summary>
    Private Sub riempicampimittente()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Query As String
        Query = "SELECT count(*) FROM DatiMail WHERE ID=0"

        Dim Comando As New OleDbCommand(Query, objConnection)
        Dim Messaggio As OleDbDataReader

        Messaggio = Comando.ExecuteReader()
        Messaggio.Read()
        Dim conta As Integer = Messaggio(0)
        Messaggio.Close()
        If conta = 1 Then
            ' SE LA TABELLA CONTIENE DATI LI CARICO
            Query = "SELECT * FROM DatiMail WHERE ID=0"
            Dim Comando1 As New OleDbCommand(Query, objConnection)
            Dim Messaggio1 As OleDbDataReader
            Messaggio1 = Comando1.ExecuteReader()
            Messaggio1.Read()
            ' Column 2 goes to TextBox1, which later prefixes the subject; column 1 goes to
            ' TextBox2, which becomes the From address and is checked for '@'.
            TextBox1.Text = Messaggio1(2).ToString
            TextBox2.Text = Messaggio1(1).ToString
            Messaggio1.Close()
        Else
            ' SE LA TABELLA NON CONTIENE NESSUN DATO, INSERISCO NONSPECIFICATO
            TextBox1.Text = "Non Specificato"
            TextBox2.Text = "Non Specificato"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    ''' <summary>
    ''' Reads the supplier row whose ID is in SchedaFornitore.TextBox35. The To address is column
    ''' 18, or column 19 when 18 is empty. The display text is column 1 followed by columns 2 and 3
    ''' in parentheses, giving "A(B C)".
    ''' </summary>
    Private Sub riempicampidestinatario()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Query As String
        Query = "SELECT * FROM Fornitori WHERE ID=?"

        Dim Comando As New OleDbCommand(Query, objConnection)
        ' OleDb binds parameters by position, so the name "@ID" is only a label and the value
        ' fills the single "?".
        Comando.Parameters.AddWithValue("@ID", SchedaFornitore.TextBox35.Text)
        Dim Messaggio As OleDbDataReader

        Messaggio = Comando.ExecuteReader()
        Messaggio.Read()
        TextBox4.Text = Messaggio(18).ToString
        If TextBox4.Text = "" Then
            TextBox4.Text = Messaggio(19).ToString
        End If
        TextBox5.Text = Messaggio(1).ToString & "(" & Messaggio(2).ToString & " " & Messaggio(3).ToString & ")"


        Messaggio.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same recipient lookup as riempicampidestinatario, keyed by VisualOrdinazione.TextBox1, with
    ''' column 1 alone as the display name. When the order grid has rows, it also writes the subject
    ''' and composes the whole body; with an empty grid both are left untouched.
    ''' </summary>
    Private Sub riempiDAordinazione()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Query As String
        Query = "SELECT * FROM Fornitori WHERE ID=?"

        Dim Comando As New OleDbCommand(Query, objConnection)
        Comando.Parameters.AddWithValue("@ID", VisualOrdinazione.TextBox1.Text)
        Dim Messaggio As OleDbDataReader

        Messaggio = Comando.ExecuteReader()
        Messaggio.Read()
        TextBox4.Text = Messaggio(18).ToString
        If TextBox4.Text = "" Then
            TextBox4.Text = Messaggio(19).ToString
        End If
        TextBox5.Text = Messaggio(1).ToString
        Messaggio.Close()

        ' RICERCO NR DEL DOCUMENTO
        Dim Comando1, Comando2 As OleDbCommand
        Dim Messaggio2, Messaggio1 As OleDbDataReader
        Dim giorno As Integer
        Dim i, e As Integer
        If VisualOrdinazione.DataGridView1.RowCount > 0 Then
            ' Only the day is read from the database. The month and year printed in the heading
            ' come from VisualOrdinazione.ComboBox9 and ComboBox1.
            Query = "SELECT Giorno FROM Ordinazioni WHERE (Numero=? AND Anno=?)"
            Comando2 = New OleDbCommand(Query, objConnection)
            Comando2.Parameters.AddWithValue("@Numero", VisualOrdinazione.ComboBox7.Text)
            Comando2.Parameters.AddWithValue("@Anno", VisualOrdinazione.ComboBox1.Text)
            Messaggio1 = Comando2.ExecuteReader()
            Messaggio1.Read()
            giorno = Messaggio1(0)
            Messaggio1.Close()

            TextBox6.Text = TextBox1.Text & " - Ordinazione"
            ' Only the first DatiOrdinazione row is read. Its columns 1 to 9 form the heading
            ' block: column 2 with "N°" and column 3, then "CAP" with columns 4 to 6, then "Piva"
            ' and "CF" with columns 7 and 8.
            Query = "Select * FROM DatiOrdinazione"
            Comando1 = New OleDbCommand(Query, objConnection)
            Messaggio2 = Comando1.ExecuteReader()
            Messaggio2.Read()


            TextBox3.Text = Messaggio2(1).ToString + vbCrLf
            TextBox3.Text = TextBox3.Text & Messaggio2(2).ToString & "   N° " & Messaggio2(3).ToString & vbCrLf
            TextBox3.Text = TextBox3.Text & "CAP " & Messaggio2(4).ToString & " - " & Messaggio2(5).ToString & " - " & Messaggio2(6).ToString & vbCrLf
            TextBox3.Text = TextBox3.Text & "Piva " & Messaggio2(7).ToString & " - CF " & Messaggio2(8).ToString & vbCrLf
            TextBox3.Text = TextBox3.Text & Messaggio2(9).ToString & vbCrLf & vbCrLf
            TextBox3.Text = TextBox3.Text & "            ORDINAZIONE DEL " & giorno & "/" & VisualOrdinazione.ComboBox9.Text & "/" & VisualOrdinazione.ComboBox1.Text & vbCrLf & vbCrLf
            Messaggio2.Close()
            ' Writes one body line per order row. Cells 0 and 1 are joined without a separator.
            ' The code appears only when cell 2 is non-empty. The discount appears only when cell
            ' 7 differs from the text "0,00", so a discount written as "0" is still printed.
            For i = 0 To VisualOrdinazione.DataGridView1.RowCount - 1
                TextBox3.Text = TextBox3.Text & VisualOrdinazione.DataGridView1.Item(0, i).Value
                TextBox3.Text = TextBox3.Text & VisualOrdinazione.DataGridView1.Item(1, i).Value & " "
                If VisualOrdinazione.DataGridView1.Item(2, i).Value <> "" Then
                    TextBox3.Text = TextBox3.Text & "COD:" & VisualOrdinazione.DataGridView1.Item(2, i).Value & " - "
                End If

                TextBox3.Text = TextBox3.Text & VisualOrdinazione.DataGridView1.Item(3, i).Value & " - "
                TextBox3.Text = TextBox3.Text & "Prezzo Un. €" & VisualOrdinazione.DataGridView1.Item(4, i).Value & " "
                TextBox3.Text = TextBox3.Text & "Imponibile €" & VisualOrdinazione.DataGridView1.Item(5, i).Value & " "
                TextBox3.Text = TextBox3.Text & "iva al " & VisualOrdinazione.DataGridView1.Item(6, i).Value & "% "
                If VisualOrdinazione.DataGridView1.Item(7, i).Value <> "0,00" Then
                    TextBox3.Text = TextBox3.Text & "Sconto €" & VisualOrdinazione.DataGridView1.Item(7, i).Value & " "
                End If
                TextBox3.Text = TextBox3.Text & "Totale €" & VisualOrdinazione.DataGridView1.Item(8, i).Value & vbCrLf
            Next
            TextBox3.Text = TextBox3.Text & vbCrLf
            ' Reads exactly rows 0 to 3 of DataGridView2, so that grid must have at least four
            ' rows. The sconto part is skipped when cell 2 is the text "0,00".
            For e = 0 To 3
                TextBox3.Text = TextBox3.Text & "Totale Imp € " & VisualOrdinazione.DataGridView2.Item(0, e).Value
                TextBox3.Text = TextBox3.Text & "con iva " & VisualOrdinazione.DataGridView2.Item(1, e).Value & "% "
                If VisualOrdinazione.DataGridView2.Item(2, e).Value <> "0,00" Then
                    TextBox3.Text = TextBox3.Text & "Totale Sconto € " & VisualOrdinazione.DataGridView2.Item(2, e).Value
                End If
                TextBox3.Text = TextBox3.Text & "Totale € " & VisualOrdinazione.DataGridView2.Item(3, e).Value & vbCrLf
            Next
            TextBox3.Text = TextBox3.Text & vbCrLf
            ' The grand total is taken from cell (1, 0) of DataGridView3.
            TextBox3.Text = TextBox3.Text & "Totale Ordinazione € " & VisualOrdinazione.DataGridView3.Item(1, 0).Value & vbCrLf
            TextBox3.Text = TextBox3.Text & vbCrLf
            TextBox3.Text = TextBox3.Text & "Tipo di Pagamento Previsto " & VisualOrdinazione.ComboBox4.Text

            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub

#End Region
#Region "TASTI INVIA, CANCELLA, FORM, ALLEGATI"
    ''' <summary>
    ''' Clears only the body; subject, recipient and attachment stay.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox3.Text = ""
    End Sub
    ''' <summary>
    ''' IsBusy prevents a second send while one is still running. The form is hidden, the worker
    ''' starts once the message is closed, so that its outcome is not shown under it, and the form
    ''' closes when the worker completes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If BackgroundWorker1.IsBusy = False Then
            Me.Hide()
            MsgBox("Inoltro mail..." & vbCr & "Attendere il messaggio di completamento.", MsgBoxStyle.Information)
            BackgroundWorker1.RunWorkerAsync()
        Else
            MsgBox("Invio mail già in esecuzione...", MsgBoxStyle.Information)
        End If

    End Sub
    ''' <summary>
    ''' Runs on the worker thread. It reads the text boxes directly, but every write to a control
    ''' goes through Invoke. If the '@' check fails, it returns without sending; RunWorkerCompleted
    ''' still closes the form, because no exception was raised.
    ''' </summary>
    Private Sub InvioAsync()
        If TextBox2.Text.ToString.IndexOf("@") = -1 Then
            MsgBox("La mail specificata per il mittente" & vbCr & "non è conforme al formato degli indirizzi di posta elettronica." & vbCr & "Impossibile procedere!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Call ConnessioneInternet()
        ' Sending happens before logging. If Send throws, the Operazioni row is never written, so
        ' the log only records sends that reached the server. A connection through modem or LAN
        ' counts as online. Any other value with Connessione True gets the local-network
        ' message.
        If Connessione = True And (StatoInternet And 3) <> 0 Then
            Call invia_messaggio()
            MsgBox("L'e-mail è stata inoltrata al server.", MsgBoxStyle.Information)

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim Operazione As String
            Dim comando As OleDbCommand
            Dim Adapter As OleDbDataAdapter
            Operazione = Principale.TextBox6.Text
            ' Apostrophes in both sender boxes are doubled on the UI thread around the insert and
            ' restored once it finishes.
            Me.Invoke(New MethodInvoker(Sub() TextBox1.Text = TextBox1.Text.Replace("'", "''")))
            Me.Invoke(New MethodInvoker(Sub() TextBox2.Text = TextBox2.Text.Replace("'", "''")))


            Dim cmdString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?);"
            comando = New OleDbCommand(cmdString, objConnection)
            ' The date is stored as text in the current culture's short form. The time is hour and
            ' minute without zero padding, so 9:05 is stored as "9:5".
            comando.Parameters.AddWithValue("@Data", CStr(Now.Date))
            comando.Parameters.AddWithValue("@Ora", Now.Hour & ":" & Now.Minute)
            comando.Parameters.AddWithValue("@Testo", "Inviata Mail a " & TextBox4.Text)
            comando.Parameters.AddWithValue("@Utente", Operazione)
            ' An INSERT yields no result row, so ExecuteScalar returns Nothing here.
            Adapter = comando.ExecuteScalar()
            Me.Invoke(New MethodInvoker(Sub() TextBox1.Text = TextBox1.Text.Replace("''", "'")))
            Me.Invoke(New MethodInvoker(Sub() TextBox2.Text = TextBox2.Text.Replace("''", "'")))

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' The close is marshalled to the UI thread. When RunWorkerCompleted later runs, the
            ' IsDisposed check skips its own close.
            Me.Invoke(New MethodInvoker(AddressOf Me.Close))
        Else
            ' Reached when Connessione is False or neither of the two low flag bits is set. The
            ' values 81 and 18 are routed to the no-Internet message along with a False
            ' connection.
            If Connessione = True And StatoInternet <> 81 And StatoInternet <> 18 Then
                MsgBox("Impossibile inoltrare l'e-mail al server." & vbCr & _
                       "Il computer è collegato ad una rete locale" & vbCr & _
                       "ma non ha acesso ad Internet." & vbCr & vbCr & "Stato Rete: " & StatoInternet, MsgBoxStyle.Critical)
            Else
                MsgBox("Impossibile inoltrare l'e-mail al server." & vbCr & _
                       "Il computer non risulta collegato ad Internet." & vbCr & vbCr & "Stato rete: " & StatoInternet, MsgBoxStyle.Critical)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same count guard as the sender lookup. Any count above zero reads the SMTP column;
    ''' otherwise a fixed default host is used. A Null SMTP value makes CStr throw, and because this
    ''' runs from Load, the form fails to load.
    ''' </summary>
    Private Sub caricaSMTP()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Query As String
        Query = "SELECT count(*) FROM SMTP WHERE ID=0"

        Dim Comando As New OleDbCommand(Query, objConnection)
        Dim Messaggio As OleDbDataReader

        Messaggio = Comando.ExecuteReader()
        Messaggio.Read()
        Dim conta As Integer = Messaggio(0)
        Messaggio.Close()

        If conta > 0 Then
            Query = "SELECT SMTP FROM SMTP WHERE ID=0"


            Dim Comando1 As New OleDbCommand(Query, objConnection)
            Dim Messaggio1 As OleDbDataReader
            Messaggio1 = Comando1.ExecuteReader()
            Messaggio1.Read()
            SMTP = CStr(Messaggio1(0))
            Messaggio1.Close()
        Else
            SMTP = "out.alice.it"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' MailAddress throws for a malformed From address. To.Add accepts a comma-separated list, so
    ''' TextBox4 may hold several recipients. A priority text outside the three cases leaves the
    ''' default Normal. The attachment is added only when the path exists; otherwise the mail goes
    ''' without it.
    ''' </summary>
    Private Sub invia_messaggio()
        Dim Mail As New MailMessage()
        Mail.From = New MailAddress(TextBox2.Text)
        Mail.To.Add(TextBox4.Text)
        Select Case ComboBox1.Text
            Case "Alta"
                Mail.Priority = MailPriority.High
            Case "Normale"
                Mail.Priority = MailPriority.Normal
            Case "Bassa"
                Mail.Priority = MailPriority.Low
        End Select
        Mail.Subject = TextBox6.Text
        Mail.Body = TextBox3.Text
        If TextBox7.Text <> "" Then
            If IO.File.Exists(TextBox7.Text) Then
                Dim allegato As New System.Net.Mail.Attachment(TextBox7.Text)
                Mail.Attachments.Add(allegato)
            End If
        End If
        ' The client gets only a host, so it uses its default port and sends no credentials.
        Dim Client As New SmtpClient(SMTP)
        ' Finally disposes the client and the message, which releases the attachment's file handle
        ' even when Send throws. The exception still propagates, which skips logging in InvioAsync
        ' and reaches RunWorkerCompleted as e.Error.
        Try
            Client.Send(Mail)
        Finally
            Client.Dispose()
            Mail.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Clearing the path makes invia_messaggio skip the attachment.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        TextBox7.Text = ""
    End Sub
    ''' <summary>
    ''' Cancelling the dialog keeps the previously chosen path.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Tutti(*.*)|*.*"
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            TextBox7.Text = OpenFileDialog1.FileName
        End If
    End Sub
    ''' <summary>
    ''' Swallowing every key blocks typing, so the priority changes only by choosing an item from
    ''' the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
#End Region
#Region "GESTIONE LIMITE CARATTERI AL CORPO DEL MESSAGGIO"
    ''' <summary>
    ''' The test is equality, so it acts only when the length is exactly 30000. Key code 8 is
    ''' Backspace, which stays allowed so text can still be deleted.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        If TextBox3.TextLength = 30000 And Not Asc(e.KeyChar) = 8 Then
            Label8.ForeColor = Color.Red
            Label8.Text = "(" & TextBox3.TextLength & "/30000) Limite massimo!!!"
            Beep()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Updates the counter on every change and turns it orange at exactly the limit. The red
    ''' warning set on a blocked key lasts until the next change resets the colour here.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If TextBox3.TextLength = 30000 Then
            Label8.ForeColor = Color.Orange
        Else
            Label8.ForeColor = Color.Black
        End If
        Label8.Text = "(" & TextBox3.TextLength & "/30000)"
    End Sub
#End Region
#Region "MENU 'DATI VOCI' - 'MODIFICA'"
    ''' <summary>
    ''' Closing the default instance first means the next reference creates a new DatiMail form,
    ''' which opens fresh as an MDI child of Principale.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DatiMail.Close()
        DatiMail.MdiParent = Principale
        DatiMail.Show()
    End Sub

#End Region
    ''' <summary>
    ''' Reloads the sender fields from DatiMail, so changes saved there appear without reopening
    ''' this form.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Call riempicampimittente()
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread; any exception thrown in InvioAsync is caught by the worker and
    ''' passed to RunWorkerCompleted as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Call InvioAsync()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It shows the error text when sending or logging threw, then closes
    ''' the form unless the success path already disposed it.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MsgBox("Errore durante l'invio della mail." & vbCr & e.Error.Message, MsgBoxStyle.Critical)
        End If
        If Not Me.IsDisposed Then Me.Close()
    End Sub

End Class
