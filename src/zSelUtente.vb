' Login dialog that checks a user name and password against the Utente table on a MySQL server,
' then sets up the main form Principale for the user's role. OK_Click validates the inputs and
' encodes the password character by character with Codifica. It then counts active matching rows,
' and on failure appends the attempted name to a hidden log file. On success it reads surname and
' role, records the access in Operazioni, enables or hides Principale's menu items, calls
' compleanni and closes the form. The MySQL connection is opened when found closed and closed
' before leaving each step, and Decodifica reverses Codifica's shift.
Imports MySql.Data.MySqlClient
Imports System.IO

Public Class zSelUtente
    ''' <summary>
    ''' Role text read from column 4 of the matched Utente row; it is also copied into
    ''' Principale.TextBox1.
    ''' </summary>
    Dim RUOLO As String

    ''' <summary>
    ''' Field initializers run when the form is constructed, so Principale.TextBox5 must already
    ''' hold the file path before this form is created; later edits to that box do not reach this
    ''' connection.
    ''' </summary>
    Dim objConnectionLOC As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Built from Principale's address, database, user and password boxes at construction, with a
    ''' 30-second connect timeout; the same timing rule applies.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' Any runtime error here, or in compleanni which has no handler of its own, jumps to
        ' Errore.
        On Error GoTo Errore

        Dim objCommand As New MySqlCommand
        Dim objCommand2 As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim NRighe As Integer

        ' The connection is opened before the input checks, so each early exit below has to close
        ' it again.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection

        ' Three separate checks give a distinct message for a missing name, a missing password, or
        ' both.
        If UsernameTextBox.Text = "" And PasswordTextBox.Text <> "" Then
            MsgBox("Bisogna inserire un nome Utente")
            objConnection.Close()
            Exit Sub
        End If

        If UsernameTextBox.Text <> "" And PasswordTextBox.Text = "" Then
            MsgBox("Bisogna inserire la Password")
            objConnection.Close()
            Exit Sub
        End If

        If UsernameTextBox.Text = "" And PasswordTextBox.Text = "" Then
            MsgBox("Bisogna inserire i dati per l'Accesso Utente")
            objConnection.Close()
            Exit Sub
        End If
        '********************************************************************************************************************
        'Codifica password
        '********************************************************************************************************************
        Dim PasswordCodificata As String = ""
        Dim i As Integer = 0
        Dim SQL As String
        Dim objCommand3 As MySqlCommand
        Dim objReader3 As MySqlDataReader
        Dim objCommand4 As MySqlCommand
        Dim Utente As Integer
        Dim Cognome As String
        Dim da As MySqlDataAdapter
        Dim carattere As Integer
        Dim j As Integer
        ' Each character code goes through Codifica, e.g. 'A' (65) becomes 'E' (69), so "AB" is
        ' matched as "EF"; the queries compare the encoded string, never the typed one.
        For j = i To PasswordTextBox.Text.Length - 1
            carattere = Asc(PasswordTextBox.Text.Substring(j, 1))
            PasswordCodificata = PasswordCodificata & Codifica(carattere.ToString)
        Next j
        '********************************************************************************************************************
        'Controlla se l'utente è presente e se si prende il nome e il ruolo
        '********************************************************************************************************************

        SQL = "SELECT count(*) FROM Utente WHERE Nome=@Nome AND Password=@Password AND Attivo='SI'"
        objCommand3 = New MySqlCommand(SQL, objConnection)
        objCommand3.Parameters.AddWithValue("@Nome", UsernameTextBox.Text)
        objCommand3.Parameters.AddWithValue("@Password", PasswordCodificata)
        ' count(*) returns exactly one row, so one Read followed by column 0 yields the count, 0
        ' when no active user matches.
        objReader3 = objCommand3.ExecuteReader
        objReader3.Read()
        NRighe = objReader3(0)
        objReader3.Close()
        ' Zero covers a wrong name, a wrong password or Attivo not 'SI'; all three get the same
        ' message, and the attempted name is logged with the current timestamp.
        If NRighe = 0 Then
            Dim OraAdesso As Date = Date.Now
            Dim objWriterEsenzione As StreamWriter
            ' The log file is created and marked hidden only on first use; later failures append
            ' to it.
            If File.Exists(Application.StartupPath & "\" & "Ottica.log") = False Then
                objWriterEsenzione = File.CreateText(Application.StartupPath & "\" & "Ottica.log")
                File.SetAttributes(Application.StartupPath & "\" & "Ottica.log", FileAttributes.Hidden)
                objWriterEsenzione.WriteLine(OraAdesso & " Utente inserito : " & UsernameTextBox.Text)
                objWriterEsenzione.Flush()
                objWriterEsenzione.Close()
            Else
                objWriterEsenzione = File.AppendText(Application.StartupPath & "\" & "Ottica.log")
                objWriterEsenzione.WriteLine(OraAdesso & " Utente inserito : " & UsernameTextBox.Text)
                objWriterEsenzione.Flush()
                objWriterEsenzione.Close()
            End If

            MsgBox("Utente Disattivato o" & vbCr & "Dati Incorretti!" & vbCr & "Accesso Negato.")
            UsernameTextBox.Text = ""
            PasswordTextBox.Text = ""
            ' Clearing TextBox1 removes any role left over from an earlier login.
            Principale.TextBox1.Text = ""
            objConnection.Close()

            Exit Sub
        End If

        ' No Attivo filter here; the count above already confirmed an active match, and only the
        ' first returned row is read.
        SQL = "SELECT * FROM Utente WHERE Nome=@Nome AND Password=@Password"
        objCommand3 = New MySqlCommand(SQL, objConnection)
        objCommand3.Parameters.AddWithValue("@Nome", UsernameTextBox.Text)
        objCommand3.Parameters.AddWithValue("@Password", PasswordCodificata)
        objReader3 = objCommand3.ExecuteReader
        objReader3.Read()

        ' Columns are read by position: 0 into Utente, 1 as the surname for the greeting, 4 as the
        ' role, so the table's column order must match these indexes.
        Utente = objReader3(0)
        Cognome = objReader3(1)
        RUOLO = objReader3(4)
        Principale.TextBox1.Text = RUOLO

        objReader3.Close()
        '********************************************************************************************************************
        'Messaggio di Benvenuto
        '********************************************************************************************************************
        MsgBox("Benvenuto " & Cognome)

        ' TextBox6 carries the surname into the access record below through Dipendente.
        Principale.TextBox6.Text = Cognome
        '***********************************************************************
        'Registra l'accesso     
        '***********************************************************************

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Dipendente As String = Principale.TextBox6.Text
        ' Date and time are concatenated into the SQL text, with unpadded time parts, so 09:05:03
        ' is written as 9:5:3 after the date from Principale.DataMySql; the message text and user
        ' go in as parameters.
        SQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
        objCommand4 = New MySqlCommand(SQL, objConnection)
        objCommand4.Parameters.AddWithValue("@Testo", "L'Utente con username: " & UsernameTextBox.Text & " ha effettuato l'accesso")
        objCommand4.Parameters.AddWithValue("@Utente", Dipendente)
        da = objCommand4.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        '********************************************************************************************************************
        Principale.ClientiToolStripMenuItem.Enabled = True
        Principale.MerceToolStripMenuItem.Enabled = True
        Principale.MagazzinoToolStripMenuItem.Enabled = True
        Principale.OrdinazioniToolStripMenuItem.Enabled = True
        Principale.ToolStripMenuItem5.Enabled = True
        Principale.FatturazioneToolStripMenuItem1.Enabled = True
        Principale.DatiInterniToolStripMenuItem.Enabled = True
        Principale.ToolStripMenuItem54.Enabled = True
        Principale.ToolStripMenuItem46.Enabled = True
        Principale.ToolStripMenuItem48.Enabled = True
        Principale.ToolStripMenuItem49.Enabled = True
        Principale.ToolStripMenuItem50.Enabled = True
        Principale.ToolStripMenuItem51.Enabled = True
        Principale.ToolStripMenuItem52.Enabled = True
        Principale.ToolStripMenuItem53.Enabled = True
        Principale.ToolStripMenuItem57.Enabled = True
        Principale.ElencoUtentiToolStripMenuItem.Enabled = True
        Principale.ToolStripMenuItem47.Enabled = False

        ' Administrators also get six items made visible, and their enable lines repeat the
        ' defaults; any other role keeps 46, 48 and 50 enabled and loses 49, 51 to 53, 57 and the
        ' user list.
        If RUOLO = "Amministratore" Then
            Principale.ToolStripMenuItem49.Visible = True
            Principale.ToolStripMenuItem50.Visible = True
            Principale.ToolStripMenuItem51.Visible = True
            Principale.ToolStripMenuItem52.Visible = True
            Principale.ToolStripMenuItem53.Visible = True
            Principale.ElencoUtentiToolStripMenuItem.Visible = True
            Principale.ClientiToolStripMenuItem.Enabled = True
            Principale.MerceToolStripMenuItem.Enabled = True
            Principale.MagazzinoToolStripMenuItem.Enabled = True
            Principale.OrdinazioniToolStripMenuItem.Enabled = True
            Principale.ToolStripMenuItem5.Enabled = True
            Principale.FatturazioneToolStripMenuItem1.Enabled = True
            Principale.DatiInterniToolStripMenuItem.Enabled = True
            Principale.ToolStripMenuItem54.Enabled = True
            Principale.ToolStripMenuItem46.Enabled = True
            Principale.ToolStripMenuItem48.Enabled = True
            Principale.ToolStripMenuItem49.Enabled = True
            Principale.ToolStripMenuItem50.Enabled = True
            Principale.ToolStripMenuItem51.Enabled = True
            Principale.ToolStripMenuItem52.Enabled = True
            Principale.ToolStripMenuItem53.Enabled = True
            Principale.ToolStripMenuItem57.Enabled = True
            Principale.ElencoUtentiToolStripMenuItem.Enabled = True
            Principale.ToolStripMenuItem47.Enabled = False
        Else
            Principale.ToolStripMenuItem46.Enabled = True
            Principale.ToolStripMenuItem47.Enabled = False
            Principale.ToolStripMenuItem48.Enabled = True
            Principale.ToolStripMenuItem49.Enabled = False
            Principale.ToolStripMenuItem50.Enabled = True
            Principale.ToolStripMenuItem51.Enabled = False
            Principale.ToolStripMenuItem52.Enabled = False
            Principale.ToolStripMenuItem53.Enabled = False
            Principale.ToolStripMenuItem57.Enabled = False
            Principale.ElencoUtentiToolStripMenuItem.Enabled = False
        End If
        ' TextBox1 holds RUOLO at this point, so the server/client item and its separator show
        ' only for administrators.
        If Principale.TextBox1.Text = "Amministratore" Then
            Principale.ServerClientToolStripMenuItem.Visible = True
            Principale.ToolStripSeparator11.Visible = True

        Else
            Principale.ServerClientToolStripMenuItem.Visible = False
            Principale.ToolStripSeparator11.Visible = False

        End If

        ' compleanni opens the connection again, since it was closed just above.
        compleanni()

        ' Flipping the check box changes its value whichever state it was in, so Principale sees a
        ' change on every successful login.
        If Principale.CheckBox1.Checked = True Then
            Principale.CheckBox1.Checked = False
        Else
            Principale.CheckBox1.Checked = True
        End If
        Me.Close()
        Exit Sub
Errore:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        ' Reached through On Error, Err.Number is nonzero, so the message is shown and a line with
        ' day/month/year, hour:minute, number, Erl, form name and description is appended to
        ' Error.log.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Shifts a character code up by 4 and returns it as a one-character string; a result past 255
    ''' wraps by subtracting 255, so 253 gives Chr(2). The parameter is untyped; OK_Click passes the
    ''' code as a string, which late-bound arithmetic turns into a number.
    ''' </summary>
    Public Function Codifica(ByVal carattere)
        Dim carCodificato As Integer
        Dim CarCodificatostring As String = ""
        Dim posizionechiave As Integer
        posizionechiave = 0


        ' This fixed shift must equal the one in Decodifica for the two to invert each other.
        posizionechiave = 4

        If carattere + posizionechiave > 255 Then
            carattere = carattere - 255
        End If

        CarCodificatostring = Chr(carattere + posizionechiave).ToString
        Return CarCodificatostring
    End Function
    ''' <summary>
    ''' Inverse of Codifica: takes a character code, subtracts 4 and wraps low results by adding
    ''' 255, so Chr(2) gives back 253.
    ''' </summary>
    Public Function Decodifica(ByVal carattere)
        Dim carCodificato As Integer
        Dim CarCodificatostring As String = ""
        Dim posizionechiave As Integer
        posizionechiave = 4

        ' Listed codes above 337 are first remapped to values between 128 and 159; unlisted codes
        ' above 337 go on unchanged to the shift.
        If carattere > 337 Then
            If carattere = 8364 Then carattere = 128
            If carattere = 8218 Then carattere = 130
            If carattere = 402 Then carattere = 131
            If carattere = 8222 Then carattere = 132
            If carattere = 8230 Then carattere = 133
            If carattere = 8224 Then carattere = 134
            If carattere = 8225 Then carattere = 135
            If carattere = 710 Then carattere = 136
            If carattere = 8240 Then carattere = 137
            If carattere = 352 Then carattere = 138
            If carattere = 8249 Then carattere = 139
            If carattere = 338 Then carattere = 140
            If carattere = 381 Then carattere = 142
            If carattere = 8216 Then carattere = 145
            If carattere = 8217 Then carattere = 146
            If carattere = 8220 Then carattere = 147
            If carattere = 8221 Then carattere = 148
            If carattere = 8226 Then carattere = 149
            If carattere = 8211 Then carattere = 150
            If carattere = 8212 Then carattere = 151
            If carattere = 732 Then carattere = 152
            If carattere = 8482 Then carattere = 153
            If carattere = 353 Then carattere = 154
            If carattere = 8250 Then carattere = 155
            If carattere = 339 Then carattere = 156
            If carattere = 382 Then carattere = 158
            If carattere = 376 Then carattere = 159
        End If

        ' Results below 1 wrap, e.g. 3 becomes 258 and returns Chr(254), matching Codifica's 254
        ' to 3.
        If carattere - posizionechiave < 1 Then
            carattere = carattere + 255
        End If

        CarCodificatostring = Chr(carattere - posizionechiave).ToString
        Return CarCodificatostring
    End Function


    ''' <summary>
    ''' Closes without touching Principale, so its menus and role text stay as they were.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub zSelUtente_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Collects every Anagrafica record whose date in column 5 falls on today's month and day, in
    ''' Cognome order, and shows them in one message box. It counts rows first, then reads that many
    ''' rows from the second query.
    ''' </summary>
    Private Sub compleanni()
        Dim cmd As MySqlCommand
        Dim drfield As MySqlDataReader
        Dim xdata As Date = Date.Now.Date
        Dim x As Date
        Dim NumRighe As Integer
        Dim ris As Date
        ' The header takes the first 10 characters of the current date-time text, which depends on
        ' the system culture; its length is saved so added names can be detected.
        Dim Avviso As String = "Compleanni di oggi " & Date.Now.ToString.Substring(0, 10) & " :" & vbCr & vbCr
        Dim lunghezzaIntestazione As Integer = Avviso.Length
        Dim Giorno As Integer
        Dim Mese As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As Object
        SQL = "SELECT Count(*) FROM Anagrafica"
        cmd = New MySqlCommand(SQL, objConnection)
        drfield = cmd.ExecuteReader
        drfield.Read()
        NumRighe = drfield(0)
        drfield.Close()
        If NumRighe > 0 Then
            SQL = "SELECT * FROM Anagrafica ORDER BY Cognome"
            cmd = New MySqlCommand(SQL, objConnection)
            drfield = cmd.ExecuteReader
            Dim i As Integer
            For i = 0 To NumRighe - 1
                drfield.Read()
                ' CDate throws on a value that is not a date, and the error surfaces in OK_Click's
                ' handler.
                x = CDate(drfield(5))
                If Date.TryParse((x.Month.ToString & "/" & x.Day.ToString & "/" & x.Year.ToString), ris) Then
                    Mese = x.Month
                    Giorno = x.Day
                Else
                    Mese = x.Month
                    Giorno = x.Day
                End If
                ' The year is ignored, so a birthday matches every year; a 29 February date
                ' matches only in leap years.
                If xdata.Month = Mese And xdata.Day = Giorno Then
                    ' A non-blank column 1 is put in parentheses before columns 2 and 3, giving
                    ' "(A)B C", otherwise "B C"; each entry ends with a carriage return.
                    If drfield(1).ToString.TrimEnd(" ").Length > 0 Then
                        Avviso = Avviso & "(" & drfield(1).ToString & ")" & drfield(2).ToString & " " & drfield(3).ToString & vbCr
                    Else
                        Avviso = Avviso & drfield(2).ToString & " " & drfield(3).ToString & vbCr
                    End If
                End If
            Next
            ' Measured before the closing greeting is appended, since afterwards the length would
            ' always exceed the header.
            Dim conNomi As Boolean = Avviso.Length > lunghezzaIntestazione
            Avviso = Avviso & vbCr & "Tanti Auguri anche da TORVALIO!"
            If conNomi Then
                MsgBox(Avviso, MsgBoxStyle.Information, "Avviso Compleanni")
            End If
            drfield.Close()

        End If
        ' Leaves the connection closed, as it was when OK_Click called this method.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

End Class
