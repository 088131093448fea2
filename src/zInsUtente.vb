' Registers a new user account in the server's MySQL Utente table, with the role picked from a
' fixed list. On load it counts the existing users to decide which roles to offer, and the save
' button stays disabled until the name, both password boxes and the role are filled. Saving checks
' the name and the encoded password against existing rows and inserts the row as active. It then
' either logs the addition under the current user or, when the new account is the only active
' administrator, stores it in the local Access Utente2 table and makes it the program's current
' user. Finally it adjusts the main window's menus, and closing the form reopens
' Controllo_Amministratore inside Principale.
Imports MySql.Data.MySqlClient

Public Class zInsUtente
    ''' <summary>
    ''' Connection strings for all three fields are built when the form is created, from
    ''' Principale's text boxes at that moment, so editing those boxes later does not change this
    ''' form's connections.
    ''' </summary>
    Dim objConnectionLOC As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" &
    Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" &
    Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Points to the Access file Database.mdb in the program folder, which holds the Utente2 table
    ''' where the machine's current user name is kept at ID 1.
    ''' </summary>
    Dim objConnection2 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb" & ";Persist Security Info=False")

    Private Sub zInsUtente_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    ''' <summary>
    ''' Every close, including the one after a successful save, hands control back to
    ''' Controllo_Amministratore shown as a child of Principale.
    ''' </summary>
    Private Sub zInsUtente_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Controllo_Amministratore.MdiParent = Principale
        Controllo_Amministratore.Show()
    End Sub

    ''' <summary>
    ''' Button1 starts disabled, and AttivaSAVE enables it once the required fields are filled.
    ''' </summary>
    Private Sub zInsUtente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
        Button1.Enabled = False
        'riempio il ruolo
        riempiruolo()
    End Sub
    ''' <summary>
    ''' Fills the role list according to the number of existing users, opening the shared MySQL
    ''' connection and closing it again before returning.
    ''' </summary>
    Private Sub riempiruolo()
        On Error GoTo Err_Renamed
        Dim objCmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection
        Dim count As Integer
        Dim sSQL As String = "SELECT count(*) FROM Utente"
        Dim objcmd2 As New MySqlCommand(sSQL, objConnection)
        Dim objDR2 As MySqlDataReader = objcmd2.ExecuteReader()
        objDR2.Read()
        count = CInt(objDR2.Item(0))
        objDR2.Close()
        ' With an empty Utente table only Amministratore is offered and preselected, so the first
        ' account made here gets that role.
        If count = 0 Then
            Button1.Enabled = False
            ComboBox1.Items.Add("Amministratore")
            ComboBox1.Text = "Amministratore"
        Else
            ComboBox1.Items.Add("Amministratore")
            ComboBox1.Items.Add("Socio")
            ComboBox1.Items.Add("Collaboratore")
            ComboBox1.Items.Add("Dirigente")
            ComboBox1.Items.Add("Responsabile")
            ComboBox1.Items.Add("Dipendente")
            ComboBox1.Items.Add("Esterno")
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        Exit Sub
' Any runtime error in this routine lands here: the user sees the error number, and the details
' are appended as one line to Error.log in the program folder, stamped with unpadded
' day/month/year and hour:minute.
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            Dim testoerrore As String() = {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf}
            IO.File.AppendAllText(percorso, String.Concat(testoerrore))
        Else

        End If
    End Sub

    ''' <summary>
    ''' Validates the form, inserts the new user and then updates local state and menus; each early
    ''' exit closes the MySQL connection first so the next click can reopen it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo Err_Renamed
        Dim objCmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection
        ' Duplicate names are refused, because this parameterized count must be zero before
        ' anything is written.
        Dim sSQL As String = "SELECT Count(*) FROM Utente WHERE Nome=@Nome"
        Dim objcmd2 As New MySqlCommand(sSQL, objConnection)
        objcmd2.Parameters.AddWithValue("@Nome", TextBox1.Text)
        Dim objDR2 As MySqlDataReader = objcmd2.ExecuteReader()
        objDR2.Read()
        Dim nUtente As Integer = CInt(objDR2.Item(0))
        objDR2.Close()
        If nUtente <> 0 Then
            MsgBox("Il nome " & TextBox1.Text & " è già stato usato." & Chr(13) & "Cambiare Username.")
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub
        End If
        ' The mismatch message is set after clearing both boxes because clearing fires
        ' TextChanged, whose AttivaSAVE call writes the required-fields hint and disables Button1;
        ' the later assignment overwrites that hint.
        If TextBox3.Text <> TextBox4.Text Then
            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox8.Text = "Controllare la Password"
            objConnection.Close()
            TextBox3.Focus()
            Exit Sub
        End If

        'controlla Password Esistente
        Dim passverify As String = ""
        Dim Xpass As Integer
        For Xpass = 0 To TextBox3.Text.Length - 1
            passverify = passverify & Codifica(Asc(TextBox3.Text.Substring(Xpass, 1)).ToString, Xpass)
        Next

        sSQL = "SELECT Count(*) FROM Utente WHERE Password=@Password"
        Dim objcmd3 As New MySqlCommand(sSQL, objConnection)
        objcmd3.Parameters.AddWithValue("@Password", passverify)
        Dim objDR3 As MySqlDataReader = objcmd3.ExecuteReader()

        objDR3.Read()
        Dim nPass As Integer = CInt(objDR3.Item(0))
        objDR3.Close()
        If nPass <> 0 Then
            MsgBox("La Password non è valida." & Chr(13) & "Cambiare Password.")
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub
        End If

        ' Empty optional fields (surname, address, phone, mobile) are stored as "-"; the boxes
        ' themselves are changed, so the form shows the dash too.
        If TextBox2.Text = "" Then TextBox2.Text = "-"
        If TextBox5.Text = "" Then TextBox5.Text = "-"
        If TextBox6.Text = "" Then TextBox6.Text = "-"
        If TextBox7.Text = "" Then TextBox7.Text = "-"

        'cripto Password
        Dim pass As String = ""
        Dim X As Integer
        For X = 0 To TextBox3.Text.Length - 1
            pass = pass & Codifica(Asc(TextBox3.Text.Substring(X, 1)).ToString, X)
        Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' New accounts are always inserted as active, with Attivo fixed to 'SI'.
        Dim strsql As String = "INSERT INTO Utente (Nome,Cognome,Password,Ruolo,Indirizzo,Telefono,Cellulare,Attivo) Values (@Nome,@Cognome,@Password,@Ruolo,@Indirizzo,@Telefono,@Cellulare,'SI')"
        Dim objcmd4 As New MySqlCommand(strsql, objConnection)
        objcmd4.Parameters.AddWithValue("@Nome", TextBox1.Text)
        objcmd4.Parameters.AddWithValue("@Cognome", TextBox2.Text)
        objcmd4.Parameters.AddWithValue("@Password", pass)
        objcmd4.Parameters.AddWithValue("@Ruolo", ComboBox1.Text)
        objcmd4.Parameters.AddWithValue("@Indirizzo", TextBox5.Text)
        objcmd4.Parameters.AddWithValue("@Telefono", TextBox6.Text)
        objcmd4.Parameters.AddWithValue("@Cellulare", TextBox7.Text)
        Dim rowsAffected3 As MySqlDataAdapter = objcmd4.ExecuteScalar()
        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If
        ' Counts the rows in the local Utente2 table; zero means this machine has no stored user
        ' yet, and this count later decides between INSERT and UPDATE.
        sSQL = "SELECT count(*) FROM Utente2 WHERE 1"
        ' Query the source table by using a OleDbCommand.
        Dim objcmd22 As New System.Data.OleDb.OleDbCommand(sSQL, objConnection2)
        Dim objDR22 As System.Data.OleDb.OleDbDataReader = objcmd22.ExecuteReader()
        objDR22.Read()
        Dim count2 As Integer = CInt(objDR22.Item(0))
        objDR22.Close()
        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If
        ' Only the server's first active account, an administrator, becomes this machine's user.
        Dim primo As Boolean = ComboBox1.Text = "Amministratore" AndAlso CInt(New MySqlCommand("SELECT count(*) FROM Utente WHERE Attivo='SI'", objConnection).ExecuteScalar()) = 1
        ' When the machine already has a user and the new account is not the first active
        ' administrator, the addition is logged in Operazioni under the name currently held in
        ' Principale.TextBox6.
        If count2 <> 0 AndAlso Not primo Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim percorso As String = Principale.TextBox6.Text

            ' The time part is built from unpadded numbers, so 9:05:03 is written as "9:5:3" after
            ' the date text.
            Dim strsql0 As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
            Dim objcmd0 As New MySqlCommand(strsql0, objConnection)
            objcmd0.Parameters.AddWithValue("@Testo", "Aggiunto l'Utente: " & TextBox1.Text & " con il ruolo di " & ComboBox1.Text)
            objcmd0.Parameters.AddWithValue("@Utente", percorso)
            Dim rowsAffected0 As MySqlDataAdapter = objcmd0.ExecuteScalar()
        End If
        ' Makes the new administrator the current user: the name read back from the server is
        ' written to Utente2 row 1 and to Principale, and the log entry is then attributed to that
        ' new name.
        If primo Then
            sSQL = "SELECT * FROM Utente WHERE (Nome=@Nome AND Password=@Password)"
            Dim objcmd5 As New MySqlCommand(sSQL, objConnection)
            objcmd5.Parameters.AddWithValue("@Nome", TextBox1.Text)
            objcmd5.Parameters.AddWithValue("@Password", pass)
            Dim objDR5 As MySqlDataReader = objcmd5.ExecuteReader()
            objDR5.Read()
            ' Takes the second column of the matching row as the name to store; the lookup uses
            ' the encoded password, which matches what was inserted.
            Dim nomesCrudo As String = CStr(objDR5.Item(1))
            objDR5.Close()

            If objConnection2.State = ConnectionState.Closed Then objConnection2.Open()
            ' count2 still holds the Utente2 row count read above, so an existing row 1 is updated
            ' and an empty table gets a new row with ID 1.
            If count2 > 0 Then
                sSQL = "UPDATE Utente2 SET NOME=? WHERE ID=1"
            Else
                sSQL = "INSERT INTO Utente2 (ID,NOME) VALUES (1 ,?)"
            End If
            Dim objcmd6 As New System.Data.OleDb.OleDbCommand(sSQL, objConnection2)
            objcmd6.Parameters.AddWithValue("@NOME", nomesCrudo)
            Dim objDR6 As System.Data.OleDb.OleDbDataAdapter = objcmd6.ExecuteScalar()
            If objConnection2.State = ConnectionState.Open Then objConnection2.Close()

            ' Principale.TextBox6 carries the current user's name used in log entries, and
            ' TextBox1 carries the role that ControlloUtenti reads to show or hide the
            ' server/client menu.
            Principale.TextBox6.Text = nomesCrudo
            Principale.TextBox1.Text = ComboBox1.Text

            Dim percorso10 As String = Principale.TextBox6.Text

            Dim strsql20 As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
            Dim objcmd20 As New MySqlCommand(strsql20, objConnection)
            objcmd20.Parameters.AddWithValue("@Testo", "Aggiunto l'Utente: " & TextBox1.Text & " con il ruolo di " & ComboBox1.Text)
            objcmd20.Parameters.AddWithValue("@Utente", percorso10)
            Dim rowsAffected20 As MySqlDataAdapter = objcmd20.ExecuteScalar()
        End If
        sSQL = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
        Dim objcmd7 As New MySqlCommand(sSQL, objConnection)
        Dim objDR7 As MySqlDataReader = objcmd7.ExecuteReader()
        objDR7.Read()
        count2 = CInt(objDR7.Item(0))
        objDR7.Close()
        If count2 > 1 Then
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The connection is closed before this call because ControlloUtenti opens it itself.
        ControlloUtenti()
        Me.Close()
Exit_Sub_Renamed:
        Exit Sub
' Unlike the other two handlers, this one closes both connections before reporting, so a failure
' midway does not leave them open for the next attempt.
Err_Renamed:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            If objConnection2.State <> ConnectionState.Closed Then objConnection2.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            Dim testoerrore As String() = {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf}
            IO.File.AppendAllText(percorso, String.Concat(testoerrore))
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Shifts a character code by 4 and returns the resulting character: 65 ("A") gives "E". Codes
    ''' above 251 wrap by first subtracting 255, so 253 gives 253 - 255 + 4 = 2. Callers pass the
    ''' code as a string, which the arithmetic converts implicitly.
    ''' </summary>
    Function Codifica(ByVal carattere, ByVal posizione)
        Dim i, chiave As Integer
        Dim codice As String = ""
        i = 0
        chiave = 0
        chiave = 4
        If carattere + chiave > 255 Then carattere = carattere - 255
        codice = Chr(carattere + chiave).ToString
        Return codice
    End Function
    ''' <summary>
    ''' Adjusts Principale's menus after a save: one group of items is switched only when exactly
    ''' one active user exists, while the server/client entry follows the role held in
    ''' Principale.TextBox1.
    ''' </summary>
    Private Sub ControlloUtenti()
        On Error GoTo Err_Renamed

        Dim objCmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection
        Dim count As Integer
        Dim sSQL As String = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
        Dim objcmd3 As New MySqlCommand(sSQL, objConnection)
        Dim objDR3 As MySqlDataReader = objcmd3.ExecuteReader()
        objDR3.Read()
        count = CInt(objDR3.Item(0))
        objDR3.Close()
        If count = 1 Then
            Principale.ToolStripMenuItem46.Enabled = True
            Principale.ToolStripMenuItem47.Enabled = False
            Principale.ToolStripMenuItem48.Enabled = True
            Principale.ToolStripMenuItem51.Enabled = False
            Principale.ToolStripMenuItem52.Enabled = False
            Principale.ToolStripMenuItem53.Enabled = True
            Principale.ElencoUtentiToolStripMenuItem.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The server/client menu and its separator are shown only when the current role is
        ' Amministratore and are hidden for every other role.
        If Principale.TextBox1.Text = "Amministratore" Then
            Principale.ServerClientToolStripMenuItem.Visible = True
            Principale.ToolStripSeparator11.Visible = True
        Else
            Principale.ServerClientToolStripMenuItem.Visible = False
            Principale.ToolStripSeparator11.Visible = False
        End If
Exit_Sub_Renamed:
        Exit Sub
' Same reporting as in riempiruolo: a message box, then one line appended to Error.log in the
' program folder.
Err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            Dim testoerrore As String() = {Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf}
            IO.File.AppendAllText(percorso, String.Concat(testoerrore))
        Else
            Exit Sub
        End If
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        AttivaSAVE()
    End Sub

    Private Sub TextBox3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        AttivaSAVE()
    End Sub
    ''' <summary>
    ''' Enables saving only when the name, both password boxes and the role are all non-empty;
    ''' otherwise it disables Button1 and restores the required-fields hint. Both tests run, but for
    ''' any given state only one of them matches.
    ''' </summary>
    Private Sub AttivaSAVE()
        If TextBox1.Text <> "" And TextBox3.Text <> "" And TextBox4.Text <> "" And ComboBox1.Text <> "" Then
            TextBox8.Text = ""
            Button1.Enabled = True
        End If
        If TextBox1.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or ComboBox1.Text = "" Then
            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        AttivaSAVE()
    End Sub

    ''' <summary>
    ''' Swallows every typed key, so the role text comes from choosing a list entry rather than from
    ''' typing.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        AttivaSAVE()
    End Sub
End Class
