' Lets a user pick an active account from the MySQL Utente table, prove its password and then edit
' and save that account. On load the form fills the user list and the role list. Button2 checks
' the password, loads the row and unlocks the edit fields. Button1 validates the input, updates
' the MySQL row found by the old name, renames the administrator in the local Access database when
' that is the account edited, and writes an entry to Operazioni. Both connections are shared
' fields: each routine opens the MySQL one if it is closed and closes it before returning, and
' passwords are stored character by character through Codifica and read back through Decodifica.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO

Public Class zModificaUtente

    ''' <summary>
    ''' Built from Principale.TextBox5 when this form instance is created, so later edits on
    ''' Principale do not reach an already created instance. It opens a Jet 4.0 (Access) file.
    ''' </summary>
    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Built once from Principale's address, database, user and password boxes, with a 30 second
    ''' connect timeout. It is shared by every MySQL routine in the form.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' The user list is filled before the role list. Each helper opens and closes the shared
    ''' connection itself, so neither leaves a reader open for the other. Save starts disabled.
    ''' </summary>
    Private Sub zModificaUtente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_ModificaUtente_Load

        riempicombobox()
        TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
        riempiruolo()
        ComboBox2.Focus()
        Button1.Enabled = False

Exit_ModificaUtente_Load:
        Exit Sub

Err_ModificaUtente_Load:
        ' The message shows the error number; the log line records day/month/year and hour:minute
        ' without zero padding, plus the number, Erl and description, appended to Error.log in the
        ' startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        GoTo Exit_ModificaUtente_Load
    End Sub

    ''' <summary>
    ''' Two queries are used: the first counts the active users, and that count sets how many rows
    ''' the second reader consumes.
    ''' </summary>
    Private Sub riempicombobox()
        On Error GoTo Err_riempicombobox

        Dim sqlMaxRecordSELECT As String
        Dim MaxRecord As MySqlDataReader
        Dim ReadData As MySqlDataReader
        Dim Conta As Integer

        Dim cmd As New MySqlCommand()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmd.Connection = objConnection

        'Verifico se esistono uno o + record nella tabella utente

        sqlMaxRecordSELECT = "SELECT count(*) FROM Utente WHERE Attivo='SI'"

        Dim cmd2 As New MySqlCommand(sqlMaxRecordSELECT, objConnection)
        MaxRecord = cmd2.ExecuteReader()

        MaxRecord.Read()

        ' The count comes back as the single column of the single row and is converted implicitly
        ' to Integer.
        Conta = MaxRecord(0)
        MaxRecord.Close()

        sqlMaxRecordSELECT = "SELECT Nome FROM Utente WHERE Attivo='SI'"

        'Inserisco gli utenti nella combobox
        Dim cmd3 As New MySqlCommand(sqlMaxRecordSELECT, objConnection)
        ReadData = cmd3.ExecuteReader()

        Dim I As Integer = 0

        ' With Conta = 3 the loop runs for I = 0, 1, 2, so three names are read. The loop does not
        ' test Read's result, so it relies on both queries seeing the same rows.
        For I = 0 To Conta - 1   'Conta meno 1 perchè gli array partono da 0 in visual basic e quindi Conta 9 diventano 10
            ReadData.Read()
            ComboBox2.Items.Add(ReadData(0))
        Next I

        ReadData.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' This placeholder also serves as the "no user selected" value that TextBox9_TextChanged
        ' tests.
        ComboBox2.Text = "Seleziona l'utente"

Exit_riempicombobox:
        Exit Sub

Err_riempicombobox:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        GoTo Exit_riempicombobox
    End Sub
    ''' <summary>
    ''' Counts every row in Utente, active or not. An empty table offers only Amministratore,
    ''' preselected; otherwise it offers the three other roles.
    ''' </summary>
    Private Sub riempiruolo()
        On Error GoTo Err_riempiruolo

        Dim sqlMaxRecordSELECT As String
        Dim MaxRecord As MySqlDataReader
        Dim Conta As Integer

        Dim cmd As New MySqlCommand()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmd.Connection = objConnection

        sqlMaxRecordSELECT = "SELECT count(*) FROM Utente"

        Dim cmd3 As New MySqlCommand(sqlMaxRecordSELECT, objConnection)
        MaxRecord = cmd3.ExecuteReader()

        MaxRecord.Read()

        Conta = MaxRecord(0)

        MaxRecord.Close()

        ' With no users at all, the only role that can be chosen is Amministratore, and Save stays
        ' disabled.
        If Conta = 0 Then
            Button1.Enabled = False
            ComboBox1.Items.Add("Amministratore")
            ComboBox1.Text = "Amministratore"
        Else
            ComboBox1.Items.Add("Socio")
            ComboBox1.Items.Add("Collaboratore")
            ComboBox1.Items.Add("Dipendente")
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


Exit_riempiruolo:
        Exit Sub

Err_riempiruolo:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        GoTo Exit_riempiruolo
    End Sub

    ''' <summary>
    ''' Saves the edits. It rejects a name taken by another user and a password that does not match
    ''' its confirmation, syncs the admin name in the Access file, then updates MySQL and logs the
    ''' change. Each early exit closes the connection first.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo Err_Button1_Click

        Dim Com As MySqlCommand
        Dim sqlModificaSQL As String
        Dim sqlModifica2SQL As String
        Dim CheckData As MySqlDataAdapter
        Dim Utente As String
        Dim Utente2 As String
        Dim PasswordGeneratodaTester As String

        Dim cmd As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        'CONTROLLO SE IL NOME PASSATO E' GIA' PRESENTE NELLA TABELLA

        sqlModifica2SQL = "SELECT Count(*) FROM Utente WHERE Nome=@Nome"
        Dim cmd4 As New MySqlCommand(sqlModifica2SQL, objConnection)
        cmd4.Parameters.AddWithValue("@Nome", TextBox1.Text)
        Dim Modifica4 As MySqlDataReader
        Modifica4 = cmd4.ExecuteReader()

        Modifica4.Read()
        Utente2 = Modifica4(0)
        Modifica4.Close()
        ' Utente2 holds the count as a string and is compared numerically. Renaming user A to A
        ' finds a count of 1, but because the new name equals the selected one the save goes
        ' ahead.
        If Utente2 <> 0 And TextBox1.Text <> ComboBox2.Text Then
            MsgBox("Il Nome Dell'utente è già presente")
            objConnection.Close()
            Exit Sub
        End If

        'SE LE PASSWORD INSERITE NON SONO UGUALI EFFETTUO UNA USCITA

        If TextBox3.Text <> TextBox4.Text Then
            ' Clearing both password boxes fires their TextChanged handlers, and CONTROLLABOTTONE
            ' then disables Save until the password is typed again.
            TextBox8.Text = "Controllare la Password"
            TextBox3.Text = ""
            TextBox4.Text = ""
            objConnection.Close()
            Exit Sub
        End If

        'AGGIORNO IL NOME UTENTE AMMINISTRATORE SE E' STATO MODIFICATO

        ' The administrator's name is in Database.mdb's Utente2, where zInsUtente writes it.
        sqlModifica2SQL = "SELECT Nome FROM Utente2 WHERE ID=1"
        If objConnectionLOC.State = ConnectionState.Closed Then objConnectionLOC.Open()
        Dim cmd2 As New OleDbCommand(sqlModifica2SQL, objConnectionLOC)
        Dim Modifica2SQL As OleDbDataReader
        Modifica2SQL = cmd2.ExecuteReader()

        Modifica2SQL.Read()
        Utente = Modifica2SQL(0)
        Modifica2SQL.Close()

        ' Only when the edited user is the one stored in row ID=1 does the local name follow the
        ' rename.
        If Utente = ComboBox2.Text Then

            ' OleDb binds '?' placeholders by position, so the parameter name added below is
            ' ignored and only the order matters.
            sqlModifica2SQL = "UPDATE Utente2 SET Nome=? WHERE ID=1"
            Dim cmd5 As New OleDbCommand(sqlModifica2SQL, objConnectionLOC)
            cmd5.Parameters.AddWithValue("@Nome", TextBox1.Text)
            Dim Modifica5 As OleDbDataAdapter
            Modifica5 = cmd5.ExecuteScalar()

        End If
        objConnectionLOC.Close()


        'CONTROLLO SE I NOME, COGNOME, INDIRIZZO, TELEFONO, CELLULARE NON SONO VUOTI

        If TextBox2.Text = "" Then
            TextBox2.Text = "-"
        End If
        If TextBox5.Text = "" Then
            TextBox5.Text = "-"
        End If
        If TextBox6.Text = "" Then
            TextBox6.Text = "-"
        End If
        If TextBox7.Text = "" Then
            TextBox7.Text = "-"
        End If

        PasswordGeneratodaTester = ""
        ' Each character's ANSI code passes through Codifica. For example, "abc" gives 97, 98 and
        ' 99, which become "efg".
        For Posizione As Integer = 0 To TextBox3.Text.Length - 1
            PasswordGeneratodaTester &= Codifica(Asc(TextBox3.Text.Substring(Posizione, 1)).ToString())
        Next

        ' The row is found by the name selected before editing, which ComboBox2 keeps because
        ' Button2 disabled it. The update also sets the account as active.
        sqlModificaSQL = "UPDATE Utente SET Nome=@Nome,Cognome=@Cognome,Password=@Password,Ruolo=@Ruolo,Indirizzo=@Indirizzo,Telefono=@Telefono,Cellulare=@Cellulare,Attivo='SI' WHERE NOME = @NomePrecedente"

        Com = New MySqlCommand(sqlModificaSQL, objConnection)
        Com.Parameters.AddWithValue("@Nome", TextBox1.Text)
        Com.Parameters.AddWithValue("@Cognome", TextBox2.Text)
        Com.Parameters.AddWithValue("@Password", PasswordGeneratodaTester)
        Com.Parameters.AddWithValue("@Ruolo", ComboBox1.Text)
        Com.Parameters.AddWithValue("@Indirizzo", TextBox5.Text)
        Com.Parameters.AddWithValue("@Telefono", TextBox6.Text)
        Com.Parameters.AddWithValue("@Cellulare", TextBox7.Text)
        Com.Parameters.AddWithValue("@NomePrecedente", ComboBox2.Text)
        CheckData = Com.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The connection is closed and reopened before the history insert.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'ORA LA MIA STORIA 

        Dim UserMySQL As String
        ' The operator recorded in the history is read from Principale.TextBox6.
        UserMySQL = Principale.TextBox6.Text

        sqlModificaSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        Dim cmdzC As New MySqlCommand(sqlModificaSQL, objConnection)
        cmdzC.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' The time is the formatted date followed by hour:minute:second without zero padding, for
        ' example "9:5:3" for a few seconds after five past nine.
        cmdzC.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
        cmdzC.Parameters.AddWithValue("@Testo", "Modificato l'Utente: " & ComboBox2.Text & " in " & TextBox1.Text & " con il ruolo di " & ComboBox1.Text)
        cmdzC.Parameters.AddWithValue("@Utente", UserMySQL)
        Dim dataadaptcr As MySqlDataAdapter
        dataadaptcr = cmdzC.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        TextBox8.Text = "Dati Modificati"

Exit_Button1_Click:
        Exit Sub

Err_Button1_Click:
        If Err.Number <> 0 Then
            ' Unlike the other handlers, this one closes both connections before reporting, since
            ' the error can occur while either one is open.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnectionLOC.State = ConnectionState.Open Then objConnectionLOC.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        GoTo Exit_Button1_Click
    End Sub

    ''' <summary>
    ''' Shifts a character code, passed as a numeric string, up by 4 and returns the matching
    ''' character. For example, "65" gives 69, which is "E".
    ''' </summary>
    Function Codifica(ByVal carattere As Object) As Object
        Dim carattere2 As String
        Dim incrementafordcodifica As Integer
        carattere2 = ""
        incrementafordcodifica = 0
        incrementafordcodifica = 4
        ' Codes that would pass 255 wrap around. For example, 253 + 4 = 257, so 253 - 255 = -2 is
        ' used, and -2 + 4 = 2 gives Chr(2).
        If carattere + incrementafordcodifica > 255 Then carattere = carattere - 255
        carattere2 = Chr(CInt(carattere + incrementafordcodifica)).ToString
        Codifica = carattere2
    End Function

    ''' <summary>
    ''' Reverses Codifica for the characters read back in Button2_Click by subtracting 4. For
    ''' example, "69" gives 65, which is "A".
    ''' </summary>
    Public Function Decodifica(ByVal carattere As Object) As Object
        Dim carattere2 As String
        Dim incrementafordcodifica As Integer
        carattere2 = ""
        incrementafordcodifica = 0
        incrementafordcodifica = 4
        ' Codes above 337 are mapped to values 128 to 159 using the table below before the shift
        ' is undone. Codes above 337 that are not in the table are left unchanged.
        If carattere > 337 Then
            If carattere = 8364 Then carattere = 128  'Euro
            If carattere = 8218 Then carattere = 130  'Una virgoletta bassa
            If carattere = 402 Then carattere = 131
            If carattere = 8222 Then carattere = 132
            If carattere = 8230 Then carattere = 133  '3 caratteri nell'angolo in basso
            If carattere = 8224 Then carattere = 134  'Segno + x la ripetizione comando (Ï)
            If carattere = 8225 Then carattere = 135  'Segno doppia +
            If carattere = 710 Then carattere = 136  'Un ombrellino
            If carattere = 8240 Then carattere = 137  'Punto interrogativo invertito capovolto 180
            If carattere = 352 Then carattere = 138  'S accentata capovolta 180
            If carattere = 8249 Then carattere = 139  'Virgoletta singola tonda chiusa
            If carattere = 338 Then carattere = 140  'O accent unita alla S
            If carattere = 381 Then carattere = 142  'Z accentata capovolta 180
            If carattere = 8216 Then carattere = 145  'Virgoletta apice
            If carattere = 8217 Then carattere = 146  'Virgoletta apice in alto
            If carattere = 8220 Then carattere = 147  'Virgolette apice basse
            If carattere = 8221 Then carattere = 148  'Virgolette apice alte
            If carattere = 8226 Then carattere = 149  'Puntina da disegno rossa
            If carattere = 8211 Then carattere = 150  '--- (Allineati)
            If carattere = 8212 Then carattere = 151  '---
            If carattere = 732 Then carattere = 152  'Tilde
            If carattere = 8482 Then carattere = 153  'Tondino accorciato all'angolo
            If carattere = 353 Then carattere = 154  'S accentata
            If carattere = 8250 Then carattere = 155  'Virgoletta singola tonda
            If carattere = 339 Then carattere = 156  'O accent unita alla S
            If carattere = 382 Then carattere = 158  'Z accentata
            If carattere = 376 Then carattere = 159  'Y tonda
        End If
        If carattere - incrementafordcodifica > 255 Then carattere = carattere + 255
        carattere2 = Chr(CInt(carattere - incrementafordcodifica)).ToString
        Decodifica = carattere2
    End Function

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        CONTROLLABOTTONE()
    End Sub

    Private Sub TextBox3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
        ' This only shows a hint; it does not block anything. CONTROLLABOTTONE is what disables
        ' Save.
        If TextBox3.TextLength < 8 Then
            TextBox8.Text = "La Password deve essere composta da almeno 8 caratteri."
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        CONTROLLABOTTONE()
    End Sub

    ''' <summary>
    ''' Save is enabled only when the name, both password boxes and the role are filled and the
    ''' password has at least 8 characters. Only TextBox3's length is checked, not TextBox4's.
    ''' </summary>
    Private Sub CONTROLLABOTTONE()
        If TextBox1.Text <> "" And TextBox3.Text <> "" And TextBox4.Text <> "" And ComboBox1.Text <> "" And TextBox3.TextLength > 7 Then
            TextBox8.Text = ""
            Button1.Enabled = True
        End If

        ' This is the exact complement of the test above, so exactly one of the two branches
        ' applies on every call.
        If TextBox1.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or ComboBox1.Text = "" Or TextBox3.TextLength < 8 Then
            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
        ' This also measures TextBox3, the password, not the confirmation box it is attached to.
        If TextBox3.TextLength < 8 Then
            TextBox8.Text = "La Password deve essere composta da almeno 8 caratteri."
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        CONTROLLABOTTONE()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        CONTROLLABOTTONE()
    End Sub

    ''' <summary>
    ''' Checks the typed password against the selected active user. On a match it loads that user's
    ''' row into the edit fields and locks the selection, so the old name used by Button1's update
    ''' cannot change.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error GoTo Err_Button2_Click

        Dim PasswordDaZero As String = ""
        Dim Conta As Integer
        Dim Com As MySqlCommand
        Dim DatasetLOC As MySqlDataReader
        Dim sqlAggiornaSQL As String
        Dim PasswordDaDati As String

        Dim cmd As New MySqlCommand()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        ' The typed password is shifted the same way as when it was stored, so the comparison is
        ' done on the stored form.
        For Posizione As Integer = 0 To TextBox9.Text.Length - 1
            PasswordDaZero &= Codifica(Asc(TextBox9.Text.Substring(Posizione, 1)).ToString())
        Next

        sqlAggiornaSQL = "SELECT Count(*) FROM Utente WHERE Nome=@Nome AND Password=@Password AND Attivo='SI'"

        Com = New MySqlCommand(sqlAggiornaSQL, objConnection)
        Com.Parameters.AddWithValue("@Nome", ComboBox2.Text)
        Com.Parameters.AddWithValue("@Password", PasswordDaZero)
        DatasetLOC = Com.ExecuteReader()

        DatasetLOC.Read()
        Conta = DatasetLOC(0)
        DatasetLOC.Close()

        ' On no match, the selection and the password box are reset, which also disables Button2
        ' through TextBox9_TextChanged.
        If Conta = 0 Then
            ComboBox2.Text = "Seleziona l'utente"
            TextBox9.Text = ""
            objConnection.Close()
            Exit Sub
        End If

        ' The edit fields are unlocked, while the user picker and the password check are locked.
        TextBox1.Enabled = True
        TextBox2.Enabled = True
        TextBox3.Enabled = True
        TextBox4.Enabled = True
        TextBox5.Enabled = True
        TextBox6.Enabled = True
        TextBox7.Enabled = True
        ComboBox1.Enabled = True
        TextBox9.Enabled = False
        ComboBox2.Enabled = False
        Button2.Enabled = False
        Button1.Enabled = True

        TextBox9.Text = TextBox9.Text.Replace("'", "''")

        sqlAggiornaSQL = "SELECT * FROM Utente WHERE Nome=@Nome AND Password=@Password AND Attivo='SI'"

        Dim cmd2 As New MySqlCommand(sqlAggiornaSQL, objConnection)
        cmd2.Parameters.AddWithValue("@Nome", ComboBox2.Text)
        cmd2.Parameters.AddWithValue("@Password", PasswordDaZero)
        Dim DatasetLOC2 As MySqlDataReader
        DatasetLOC2 = cmd2.ExecuteReader()

        TextBox9.Text = TextBox9.Text.Replace("''", "'")

        DatasetLOC2.Read()
        ' Columns are read by position: 1 to 7 are taken as name, surname, stored password, role,
        ' address, phone and mobile. This depends on the table's column order.
        TextBox1.Text = DatasetLOC2(1)
        TextBox2.Text = DatasetLOC2(2)
        TextBox3.Text = DatasetLOC2(3)
        PasswordDaDati = ""

        ' The stored characters are turned back into the plain password one code at a time.
        For Posizione As Integer = 0 To TextBox3.Text.Length - 1
            PasswordDaDati &= Decodifica(Asc(TextBox3.Text.Substring(Posizione, 1)).ToString())
        Next

        TextBox3.Text = PasswordDaDati
        ' Both boxes get the same value, so the match check in Button1 passes unless the user
        ' edits one of them.
        TextBox4.Text = PasswordDaDati
        TextBox5.Text = DatasetLOC2(5)
        TextBox6.Text = DatasetLOC2(6)
        TextBox7.Text = DatasetLOC2(7)
        ComboBox1.Text = DatasetLOC2(4)

        ' The administrator's role is left fixed. Amministratore is not among the items
        ' riempiruolo offers once users exist, so only the text shows it.
        If ComboBox1.Text = "Amministratore" Then
            ComboBox1.Enabled = False
        End If

        DatasetLOC2.Close()
        Button2.Enabled = False
        ' Filling the boxes above fires CONTROLLABOTTONE, which can disable Save part way through,
        ' so Save is enabled again at the end.
        Button1.Enabled = True

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Exit_Button2_Click:
        Exit Sub

Err_Button2_Click:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        GoTo Exit_Button2_Click
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ComboBox2.Text <> "Seleziona l'utente" And TextBox9.Text <> "" Then
            Button2.Enabled = True
        Else
            Button2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enables the password check only when a real user is selected, not the placeholder, and a
    ''' password has been typed.
    ''' </summary>
    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        If ComboBox2.Text <> "Seleziona l'utente" And TextBox9.Text <> "" Then
            Button2.Enabled = True
        Else
            Button2.Enabled = False
        End If
    End Sub
End Class
