' Lets a user pick an active user from an Access (Jet OLE DB) database, unlock that record with
' its password, edit its fields, save them, and record the change in the Operazioni table. On
' load, the user list and the role list are filled. Button2 checks the chosen name and password
' and copies the row into the edit boxes. Button1 validates the input, updates Utente, and may
' also rename the row in Utente2. It then inserts an audit row. Every method shares the one
' connection field: it opens the connection when it is closed and closes it before leaving on the
' normal path. Runtime errors jump to a label that shows a message and appends a line to Error.log
' in the startup folder.
Imports System.Data.OleDb
Imports System.IO


Public Class ModificaUtente

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is constructed, so
    ''' changing that box later does not move this form's connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    Private Sub ModificaUtente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any runtime error jumps to Error1. On normal completion, execution also falls into the
        ' label, but Err.Number is 0 then, so nothing is reported.
        On Error GoTo Error1
        Call riempicombobox()
        TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
        ' Each filler opens and closes the shared connection by itself, so the order of these two
        ' calls does not matter for the connection.
        Call riempiruolo()
        ComboBox2.Focus()
        Button1.Enabled = False
Error1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errMsgf As String = Application.StartupPath & "\Error.log"
            ' The log line holds day/month/year and hour:minute without zero padding, then the
            ' error number, Erl, form name and description, and ends with a newline so entries
            ' stay one per line.
            File.AppendAllText(errMsgf, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox2 with the names of active users. It first counts them and then reads exactly
    ''' that many rows from a second query with the same WHERE clause.
    ''' </summary>
    Private Sub riempicombobox()
        On Error GoTo Error1
        Dim objCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection

        Dim Numerorecord As Integer
        Dim sql As String = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
        Dim objCommand1 As New OleDbCommand(sql, objConnection)
        Dim objDataReader1 As OleDbDataReader = objCommand1.ExecuteReader()
        objDataReader1.Read()
        ' The reader value comes back as Object and is converted implicitly to Integer; count(*)
        ' always returns exactly one row, so the single Read is enough.
        Numerorecord = objDataReader1(0)
        objDataReader1.Close()

        sql = "SELECT Nome FROM Utente WHERE Attivo='SI'"
        Dim objCommand2 As New OleDbCommand(sql, objConnection)
        Dim objDataReader As OleDbDataReader = objCommand2.ExecuteReader()
        ' The loop runs Numerorecord times. With 0 active users it does not run, and the combo
        ' keeps only the placeholder text.
        For i As Integer = 0 To Numerorecord - 1
            objDataReader.Read()
            ComboBox2.Items.Add(objDataReader(0))
        Next
        objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' This placeholder text is the sentinel that TextBox9_TextChanged compares against to
        ' decide whether a user has been chosen.
        ComboBox2.Text = "Seleziona l'utente"
Error1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errMsgf As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(errMsgf, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Fills the role combo based on how many users exist, counting inactive ones too, unlike
    ''' riempicombobox.
    ''' </summary>
    Private Sub riempiruolo()
        On Error GoTo Error1
        Dim objCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection

        Dim Numerorecord As Integer

        Dim sql As String = "SELECT count(*) FROM Utente"
        Dim objCommand2 As New OleDbCommand(sql, objConnection)
        Dim objDataReader2 As OleDbDataReader = objCommand2.ExecuteReader()
        objDataReader2.Read()
        Numerorecord = objDataReader2(0)
        objDataReader2.Close()

        ' With an empty Utente table, only Amministratore is offered and preselected. Otherwise
        ' the three other roles are listed and Amministratore is not, which is why Button2 locks
        ' the combo for a user who already holds that role.
        If Numerorecord = 0 Then
            Button1.Enabled = False
            ComboBox1.Items.Add("Amministratore")
            ComboBox1.Text = "Amministratore"
        Else : ComboBox1.Items.Add("Socio")
            ComboBox1.Items.Add("Collaboratore")
            ComboBox1.Items.Add("Dipendente")
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Error1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errMsgf As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(errMsgf, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Saves the edit in a fixed order: duplicate-name check, read of the Utente2 name, password
    ''' confirmation, optional Utente2 rename, blank-field defaults, Utente update, audit insert.
    ''' Each early exit closes the connection before Exit Sub.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo Error1
        Dim objCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection

        'CONTROLLO CHE IL NOME NON SIA PRESENTE--------------------

        Dim sql As String = "SELECT Count(*) FROM Utente WHERE Nome=?"
        Dim objCommand2 As New OleDbCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("@Nome", TextBox1.Text)
        Dim objDataReader As OleDbDataReader = objCommand2.ExecuteReader()
        Dim temporaneo As String
        Dim NomeUtente As String
        Dim objCommand5 As OleDbCommand
        Dim objDataReader2 As OleDbDataReader


        objDataReader.Read()
        temporaneo = objDataReader(0)
        objDataReader.Close()

        ' temporaneo is a String compared with 0 by implicit numeric conversion. A match is
        ' tolerated when the new name equals the selected one, so saving "X" unchanged gives count
        ' 1 with equal names and continues.
        If temporaneo <> 0 And TextBox1.Text <> ComboBox2.Text Then
            MsgBox("Il Nome Dell'utente è già presente")
            objConnection.Close()
            Exit Sub
        End If

        ' The Utente2 row with ID=1 holds a user name. It is read before the password check, so
        ' this query also runs when that check later aborts.
        sql = "SELECT Nome FROM Utente2 WHERE ID=1"
        objCommand5 = New OleDbCommand(sql, objConnection)
        objDataReader2 = objCommand5.ExecuteReader()
        objDataReader2.Read()
        NomeUtente = objDataReader2(0)
        objDataReader2.Close()

        ' After a mismatch both password boxes are cleared, and their TextChanged handlers then
        ' disable Button1 because required fields are empty.
        If TextBox3.Text <> TextBox4.Text Then
            TextBox8.Text = "Controllare la Password"
            TextBox3.Text = ""
            TextBox4.Text = ""
            objConnection.Close()
            Exit Sub
        End If

        ' If the edited user is the one named in Utente2 row 1, that row takes the new name so it
        ' keeps matching Utente after the rename below.
        If NomeUtente = ComboBox2.Text Then
            Dim objCommand4 As OleDbCommand
            Dim objDataAdapter1 As OleDbDataAdapter
            sql = "UPDATE Utente2 SET Nome=? WHERE ID=1"
            objCommand4 = New OleDbCommand(sql, objConnection)
            objCommand4.Parameters.AddWithValue("@Nome", TextBox1.Text)
            objDataAdapter1 = objCommand4.ExecuteScalar()
        End If

        ' Empty optional fields are stored as "-" rather than an empty string. The boxes on screen
        ' also keep the "-" afterwards.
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


        'MODIFICO I DATI DELL'UTENTE ------------------------------------------------
        sql = "UPDATE Utente SET Nome=?,Cognome=?,[Password]=?,Ruolo=?,Indirizzo=?,Telefono=?,Cellulare=?,Attivo='SI' WHERE NOME = ?"
        ' OleDb binds ? placeholders by position, not by the @ names, so the Add calls must follow
        ' the SQL order. The last one is the old name from ComboBox2, which locates the row.
        ' Saving also forces Attivo to 'SI'.
        Dim objCommand1 As New OleDbCommand(sql, objConnection)
        objCommand1.Parameters.AddWithValue("@Nome", TextBox1.Text)
        objCommand1.Parameters.AddWithValue("@Cognome", TextBox2.Text)
        objCommand1.Parameters.AddWithValue("@Password", TextBox3.Text)
        objCommand1.Parameters.AddWithValue("@Ruolo", ComboBox1.Text)
        objCommand1.Parameters.AddWithValue("@Indirizzo", TextBox5.Text)
        objCommand1.Parameters.AddWithValue("@Telefono", TextBox6.Text)
        objCommand1.Parameters.AddWithValue("@Cellulare", TextBox7.Text)
        objCommand1.Parameters.AddWithValue("@NomeVecchio", ComboBox2.Text)
        Dim objDataAdapter As OleDbDataAdapter = objCommand1.ExecuteScalar()

        ' The connection is closed and reopened just below, so the audit insert runs on a fresh
        ' open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        'INSERISCO IL REPORT NEL DATABASE--------------------

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim TestoSql As String
        ' The name of the user performing the change is taken from Principale.TextBox6 and stored
        ' in the Utente column.
        TestoSql = Principale.TextBox6.Text


        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?);"
        Dim objCommand3 As New OleDbCommand(sql, objConnection)
        ' Data is the date converted to a string under the current culture. Ora is hour and minute
        ' unpadded, so 9:05 is stored as "9:5".
        objCommand3.Parameters.AddWithValue("@Data", CStr(Now.Date))
        objCommand3.Parameters.AddWithValue("@Ora", Now.Hour & ":" & Now.Minute)
        ' The log text records the old name, the new name and the role, all read from the controls
        ' after the update has run.
        objCommand3.Parameters.AddWithValue("@Testo", "Modificato l'Utente: " & ComboBox2.Text & " in " & TextBox1.Text & " con il ruolo di " & ComboBox1.Text)
        objCommand3.Parameters.AddWithValue("@Utente", TestoSql)
        Dim objDataAdapter2 As OleDbDataAdapter = objCommand3.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' This status is reached only when every query above succeeds, because an error jumps
        ' straight to Error1.
        TextBox8.Text = "Dati Modificati"
Error1:
        If Err.Number <> 0 Then
            ' This handler closes a connection left open by the failing step before reporting the
            ' error.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errMsgf As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(errMsgf, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' The two Ifs test complementary conditions, so exactly one applies. Button1 is enabled
        ' only when the name, both password boxes and the role are non-empty. The same rule is
        ' repeated in the three handlers below.
        If TextBox1.Text <> "" And TextBox3.Text <> "" And TextBox4.Text <> "" And ComboBox1.Text <> "" Then
            TextBox8.Text = ""
            Button1.Enabled = True
        End If
        If TextBox1.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or ComboBox1.Text = "" Then
            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If TextBox1.Text <> "" And TextBox3.Text <> "" And TextBox4.Text <> "" And ComboBox1.Text <> "" Then
            TextBox8.Text = ""
            Button1.Enabled = True
        End If
        If TextBox1.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or ComboBox1.Text = "" Then
            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
            Button1.Enabled = False
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If TextBox1.Text <> "" And TextBox3.Text <> "" And TextBox4.Text <> "" And ComboBox1.Text <> "" Then
            TextBox8.Text = ""
            Button1.Enabled = True
        End If
        If TextBox1.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or ComboBox1.Text = "" Then
            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
            Button1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The role combo triggers this check on SelectedIndexChanged, so a role set only through its
    ''' Text property does not run it.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If TextBox1.Text <> "" And TextBox3.Text <> "" And TextBox4.Text <> "" And ComboBox1.Text <> "" Then
            TextBox8.Text = ""
            Button1.Enabled = True
        End If
        If TextBox1.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or ComboBox1.Text = "" Then
            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
            Button1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Verifies the selected name and the password typed in TextBox9 against active users. On a
    ''' match it loads the record into the edit boxes and locks the selection.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error GoTo Error1

        Dim objCommand As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection

        'CONTROLLO SE IL NOME NON è PRESENTE NEL DATABASE----------------------------------

        Dim temporaneo As Integer
        Dim sql As String = "SELECT Count(*) FROM Utente WHERE Nome=? AND Password=? AND Attivo='SI'"
        Dim objCommand2 As New OleDbCommand(sql, objConnection)
        objCommand2.Parameters.AddWithValue("@Nome", ComboBox2.Text)
        objCommand2.Parameters.AddWithValue("@Password", TextBox9.Text)
        Dim objDataReader As OleDbDataReader = objCommand2.ExecuteReader()
        objDataReader.Read()
        temporaneo = objDataReader(0)
        objDataReader.Close()

        'RIABILITO LE CASELLE----------------------

        If temporaneo = 0 Then
            ComboBox2.Text = "Seleziona l'utente"
            TextBox9.Text = ""
            objConnection.Close()
            Exit Sub
        Else
            ' ComboBox2 is disabled here because its text is the key that Button1 uses in WHERE
            ' NOME = ? and in the Utente2 comparison.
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
            ' The columns are read by position: 1 Nome, 2 Cognome, 3 Password, 4 Ruolo, 5 to 7
            ' Indirizzo, Telefono and Cellulare. Reordering the table would break this mapping.
            sql = "SELECT * FROM Utente WHERE Nome=? AND Password=? AND Attivo='SI'"
            Dim objCommand1 As New OleDbCommand(sql, objConnection)
            objCommand1.Parameters.AddWithValue("@Nome", ComboBox2.Text)
            objCommand1.Parameters.AddWithValue("@Password", TextBox9.Text)
            Dim objDataReader1 As OleDbDataReader = objCommand1.ExecuteReader()
            objDataReader1.Read()
            TextBox1.Text = objDataReader1(1)
            TextBox2.Text = objDataReader1(2)
            TextBox3.Text = objDataReader1(3)
            ' The stored password fills both boxes, so the confirmation check in Button1 passes
            ' unless the user edits one of them.
            TextBox4.Text = objDataReader1(3)
            TextBox5.Text = objDataReader1(5)
            TextBox6.Text = objDataReader1(6)
            TextBox7.Text = objDataReader1(7)
            ComboBox1.Text = objDataReader1(4)
            ' An Amministratore's role is locked because riempiruolo does not list that role once
            ' users exist.
            If ComboBox1.Text = "Amministratore" Then
                ComboBox1.Enabled = False
            End If
            objDataReader1.Close()
            Button2.Enabled = False
            ' Filling the boxes fires their TextChanged handlers, which may toggle Button1 along
            ' the way, so Button1 is enabled again explicitly at the end.
            Button1.Enabled = True
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Error1:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim errMsgf As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(errMsgf, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the TextBox9 handler. This method has no Handles clause, so nothing in this
    ''' class attaches it.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ComboBox2.Text <> "Seleziona l'utente" And TextBox9.Text <> "" Then
            Button2.Enabled = True
        Else : Button2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Button2 is enabled only when a user other than the placeholder is chosen and a password is
    ''' typed. Changing ComboBox2 does not re-run this check; only typing in TextBox9 does.
    ''' </summary>
    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        If ComboBox2.Text <> "Seleziona l'utente" And TextBox9.Text <> "" Then
            Button2.Enabled = True
        Else : Button2.Enabled = False
        End If
    End Sub
End Class
