' Registers a new user account: it checks that the user name is not already in the Utente table,
' checks that the password was typed twice the same, inserts the row, and writes an entry to the
' Operazioni table. Two connections are shared by all methods: one to the database whose path is
' in Principale.TextBox5, and one to Database.mdb in the startup folder, which holds Utente2. When
' Utente2 is empty and the new role is Amministratore, the new account's second column is stored
' in Utente2 and copied into Principale.TextBox6. The change handlers enable Button1 only when
' every required field is filled. Closing the form shows Controllo_Amministratore inside
' Principale, and errors are shown in a message box and appended to Error.log.
Imports System.Data.OleDb

Public Class InsUtente

    ''' <summary>
    ''' The path is read from Principale.TextBox5 once, when this form instance is created, so
    ''' editing that box later does not affect an open form. Each method opens the connection only
    ''' if it is closed and closes it again before leaving on the normal path.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
    Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' Separate database beside the executable, used only for the Utente2 table.
    ''' </summary>
    Dim objConnection2 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
    Application.StartupPath & "\Database.mdb;Persist Security Info=False")

    Private Sub InsUtente_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Runs on every close, including the Me.Close that follows a successful insert, so control
    ''' always returns to Controllo_Amministratore.
    ''' </summary>
    Private Sub InsUtente_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Controllo_Amministratore.MdiParent = Principale
        Controllo_Amministratore.Show()
    End Sub

    Private Sub InsUtente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"
        ' Button1 stays off until the change handlers find TextBox1, TextBox3, TextBox4 and
        ' ComboBox1 all non-empty.
        Button1.Enabled = False

        riempiruolo()

    End Sub

    ''' <summary>
    ''' Fills the role list from the number of rows already in Utente. If the table is empty, only
    ''' Amministratore is offered and preselected, so the first account created must have that role.
    ''' </summary>
    Private Sub riempiruolo()

        On Error GoTo ErrRoutine

        Dim cmdOleDB As New OleDbCommand ' lo scasso per l'OleDb
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdOleDB.Connection = objConnection

        Dim strsql As String = "SELECT count(*) FROM Utente" ' leggo il db

        Dim objcmd As New OleDbCommand(strsql, objConnection)
        Dim objDR As OleDbDataReader = objcmd.ExecuteReader()

        objDR.Read()
        ' Item(0) is the single count(*) value. It is read before the reader is closed.
        Dim riga = CInt(objDR.Item(0)) ' metto nella variabile riga il valore della riga di objDR attuale
        objDR.Close()

        If riga = 0 Then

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

ErrRoutine:
        ' The message box is followed by one appended log line. Day, month, hour and minute are
        ' written without zero padding, so 9:07 appears as "Ora:9:7".
        If Err.Number <> 0 Then
            ' se sono qui vuol dire che è successo qualche cosazza
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & _
            vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Save As String = Application.StartupPath & "\Error.log"
            Dim text As String() = {Date.Now.Day.ToString, "/", Date.Now.Month.ToString, "/",
                                 Date.Now.Year.ToString, " Ora:", Date.Now.Hour, ":", Date.Now.Minute,
                                 " - Error Number: ", Err.Number, " Line:", Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbCrLf}

            System.IO.File.AppendAllText(Save, String.Concat(text))


        End If
    End Sub


    ''' <summary>
    ''' Runs the whole registration in order: name check, password check, insert, Utente2 check, log
    ''' entry, menu update, close. Any early Exit Sub leaves the form open for correction.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo ErrRoutine

        ' Keeps the typed values because the steps below rewrite the text boxes in place (doubled
        ' quotes, "-" placeholders). The error routine puts them back.
        Dim orig1 As String = TextBox1.Text, orig2 As String = TextBox2.Text, orig3 As String = TextBox3.Text
        Dim orig5 As String = TextBox5.Text, orig6 As String = TextBox6.Text, orig7 As String = TextBox7.Text
        Dim origCombo As String = ComboBox1.Text

        Dim cmdOleDB As New OleDbCommand ' lo scasso per l'OleDb
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdOleDB.Connection = objConnection

        ' Doubles single quotes so a name such as O'Neil becomes O''Neil and stays inside the SQL
        ' literal. The original text is restored right after the query is built and run.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")


        'Verifica che l'Username non sia già usato
        ' se è stato già usato faccio apparire un messaggio che avvisa l'utente
        Dim strSQL As String
        strSQL = "SELECT Count(*) FROM " & _
                                                      "Utente WHERE Nome='" & TextBox1.Text & "'"

        Dim objcmd As OleDbCommand = New OleDbCommand(strSQL, objConnection)

        Dim objDR As OleDbDataReader = objcmd.ExecuteReader()

        TextBox1.Text = TextBox1.Text.Replace("''", "'")

        objDR.Read()
        Dim risultato = CInt(objDR.Item(0))
        objDR.Close()

        ' A non-zero count means the name is taken. The connection is closed and the form stays
        ' open so the user can change it.
        If (risultato <> 0) Then
            MsgBox("Il nome " & TextBox1.Text & " è già stato usato." & vbCr & "Cambiare Username.")
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub
        End If


        ' Only the two password boxes are compared. On a mismatch both are cleared, the status box
        ' shows the message and the cursor returns to the first password box.
        If TextBox3.Text = TextBox4.Text Then
            ' se sto qui allora le due password digitate sono identiche


        Else
            ' se sto qui allora le due password sono diverse

            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox8.Text = "Controllare la Password"
            objConnection.Close()
            TextBox3.Focus()
            Exit Sub
        End If

        ' Optional fields left empty are stored as "-". The text boxes keep the "-" afterwards,
        ' because the later restore only undoes the quote doubling.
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

        ' Every value that goes into the INSERT is quote-doubled first. TextBox4 is left alone
        ' because it is only the confirmation copy of the password.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")

        ComboBox1.Text = ComboBox1.Text.Replace("'", "''")

        ' se sto qui allora significa che le password digitate sono piene e uguali

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim cmdocs2 As New OleDbCommand

        ' New accounts are always inserted with Attivo set to 'SI'. The ExecuteScalar result is
        ' not used.
        strSQL = "INSERT INTO Utente (Nome,Cognome,[Password],Ruolo,Indirizzo,Telefono,Cellulare,Attivo) Values (" & _
            "'" & TextBox1.Text & "','" & TextBox2.Text & "','" & TextBox3.Text & "','" & _
            ComboBox1.Text & "','" & TextBox5.Text & "','" & TextBox6.Text & "','" & TextBox7.Text & "','SI')"

        Dim objcmd2 As New OleDbCommand(strSQL, objConnection)
        Dim objda2a As OleDbDataAdapter = objcmd2.ExecuteScalar()

        ' Turns every doubled quote back into one so the form shows what the user typed.
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")

        ComboBox1.Text = ComboBox1.Text.Replace("''", "'")

        If objConnection2.State = ConnectionState.Closed Then
            objConnection2.Open()
        End If

        ' "WHERE 1" is always true, so this counts every row of Utente2. The count decides which
        ' of the two logging branches below runs.
        strSQL = "SELECT count(*) FROM Utente2 WHERE 1" ' leggo il db

        Dim objcmd3 As New OleDbCommand(strSQL, objConnection2)
        Dim objDR3 As OleDbDataReader = objcmd3.ExecuteReader()

        objDR3.Read()
        Dim riga = CInt(objDR3.Item(0)) ' metto nella variabile riga il valore della riga di objDR attuale
        objDR3.Close()

        If objConnection2.State = ConnectionState.Open Then
            objConnection2.Close()
        End If

        ' When Utente2 already has a row, the log entry is attributed to the name currently in
        ' Principale.TextBox6.
        If riga <> 0 Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim verificaciao As String
            verificaciao = Principale.TextBox6.Text
            verificaciao = verificaciao.Replace("'", "''")

            ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
            TextBox1.Text = TextBox1.Text.Replace("'", "''")
            TextBox2.Text = TextBox2.Text.Replace("'", "''")

            ' The log text is built as 'Aggiunto l''Utente: ...'; the doubled quote is one
            ' apostrophe once stored. For O'Neil with role Socio the stored text is "Aggiunto
            ' l'Utente: O'Neil con il ruolo di Socio". Ora is "hour:minute" without padding.
            strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" _
                & Now.Minute & "','Aggiunto l''Utente: " & TextBox1.Text & " con il ruolo di " & _
                ComboBox1.Text & "','" & verificaciao & "');"

            Dim cmdjoe As New OleDbCommand(strSQL, objConnection)
            Dim objda2 As OleDbDataAdapter = cmdjoe.ExecuteScalar()

            TextBox1.Text = TextBox1.Text.Replace("''", "'")
            TextBox2.Text = TextBox2.Text.Replace("''", "'")

            ComboBox1.Text = ComboBox1.Text.Replace("''", "'")

        End If

        ' Runs only when Utente2 is empty and the new role is Amministratore. If Utente2 is empty
        ' and another role was chosen, no Operazioni entry is written at all.
        If ComboBox1.Text = "Amministratore" AndAlso riga = 0 Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            TextBox1.Text = TextBox1.Text.Replace("'", "''")
            TextBox3.Text = TextBox3.Text.Replace("'", "''")
            ' Reads back the row just inserted by matching both name and password, so the values
            ' must be quote-doubled exactly as they were in the INSERT.
            strSQL = "SELECT * FROM Utente WHERE (Nome='" & TextBox1.Text & "' AND [Password]='" & _
            TextBox3.Text & "')"

            Dim objcmd_5 As OleDbCommand = New OleDbCommand(strSQL, objConnection)
            Dim objDR_5 As OleDbDataReader = objcmd_5.ExecuteReader()

            TextBox1.Text = TextBox1.Text.Replace("''", "'")
            TextBox3.Text = TextBox3.Text.Replace("''", "'")

            objDR_5.Read()

            ' Column index 1 is the second column of Utente, taken as text. It becomes the value
            ' stored in Utente2 and shown in Principale.TextBox6.
            Dim id = CStr(objDR_5.Item(1))

            objDR_5.Close()

            id = id.Replace("'", "''")

            If objConnection2.State = ConnectionState.Closed Then
                objConnection2.Open()
            End If

            ' The Utente2 row is always given ID 1.
            strSQL = "INSERT INTO Utente2 (ID,NOME) VALUES" & _
           " (1 ,'" & id & "')"

            Dim objcmd5 As New OleDbCommand(strSQL, objConnection2)
            Dim objdata4 As OleDbDataAdapter = objcmd5.ExecuteScalar()

            If objConnection2.State = ConnectionState.Open Then
                objConnection2.Close()
            End If

            id = id.Replace("''", "'")
            ' The value is restored to single quotes before it is shown. It is doubled again into
            ' verificaciao because the log entry below is attributed to this value.
            Principale.TextBox6.Text = id

            Dim verificaciao As String
            verificaciao = Principale.TextBox6.Text
            verificaciao = verificaciao.Replace("'", "''")

            ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
            TextBox1.Text = TextBox1.Text.Replace("'", "''")
            TextBox2.Text = TextBox2.Text.Replace("'", "''")

            strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" _
                & Now.Minute & "','Aggiunto l''Utente: " & TextBox1.Text & " con il ruolo di " & _
                ComboBox1.Text & "','" & verificaciao & "');"
            Dim cmdjo5e As New OleDbCommand(strSQL, objConnection)
            Dim objda2a5 As OleDbDataAdapter = cmdjo5e.ExecuteScalar()

            TextBox1.Text = TextBox1.Text.Replace("''", "'")
            TextBox2.Text = TextBox2.Text.Replace("''", "'")

            ComboBox1.Text = ComboBox1.Text.Replace("''", "'")

        End If


        ' Qui gestisco il fatto che si possano e si debbano controllare il numero di account attivi

        strSQL = "SELECT count(*) FROM Utente WHERE Attivo='SI'" ' leggo il db

        ' Counts the active accounts, including the one just added. The count is read here and
        ' then closed.
        Dim objcmd_2 As New OleDbCommand(strSQL, objConnection)
        Dim objDR_2 As OleDbDataReader = objcmd_2.ExecuteReader()

        objDR_2.Read()
        Dim utenti = CInt(objDR_2.Item(0)) ' metto nella variabile riga il valore della riga di objDR attuale
        objDR_2.Close()

        If utenti > 1 Then

        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Called after the connection is closed, because ControlloUtenti opens and closes the same
        ' connection itself.
        ControlloUtenti()

        Me.Close()


        Exit Sub

ErrRoutine:
        If Err.Number <> 0 Then
            ' Closes both connections, since the error can happen while either one is open. It
            ' then restores the saved texts before reporting, so the user sees what was typed and
            ' not the escaped or placeholder values.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            If objConnection2.State <> ConnectionState.Closed Then objConnection2.Close()
            TextBox1.Text = orig1 : TextBox2.Text = orig2 : TextBox3.Text = orig3
            TextBox5.Text = orig5 : TextBox6.Text = orig6 : TextBox7.Text = orig7
            ComboBox1.Text = origCombo
            ' se sono qui vuol dire che è successo qualche cosazza
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & _
            vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Save As String = Application.StartupPath & "\Error.log"
            Dim text As String() = {Date.Now.Day.ToString, "/", Date.Now.Month.ToString, "/",
                                 Date.Now.Year.ToString, " Ora:", Date.Now.Hour, ":", Date.Now.Minute,
                                 " - Error Number: ", Err.Number, " Line:", Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbCrLf}

            System.IO.File.AppendAllText(Save, String.Concat(text))


        End If
    End Sub

    ''' <summary>
    ''' Updates Principale's menus from the number of active accounts. Only a count of exactly 1
    ''' changes anything: three items are enabled and four are disabled. Any other count leaves the
    ''' menus as they were.
    ''' </summary>
    Private Sub ControlloUtenti()


        On Error GoTo ErrRoutine

        Dim cmdOleDB As New OleDbCommand ' lo scasso per l'OleDb
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        cmdOleDB.Connection = objConnection

        Dim strsql As String = "SELECT count(*) FROM Utente WHERE Attivo='SI'" ' leggo il db

        Dim objcmd As New OleDbCommand(strsql, objConnection)
        Dim objDR As OleDbDataReader = objcmd.ExecuteReader()

        objDR.Read()
        Dim riga = CInt(objDR.Item(0)) ' metto nella variabile riga il valore della riga di objDR attuale
        objDR.Close()

        If riga = 1 Then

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


        Exit Sub

ErrRoutine:
        If Err.Number <> 0 Then
            ' se sono qui vuol dire che è successo qualche cosazza
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & _
            vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Save As String = Application.StartupPath & "\Error.log"
            Dim text As String() = {Date.Now.Day.ToString, "/", Date.Now.Month.ToString, "/",
                                 Date.Now.Year.ToString, " Ora:", Date.Now.Hour, ":", Date.Now.Minute,
                                 " - Error Number: ", Err.Number, " Line:", Erl, " in Form ", Me.Name.ToString, " - Descrizione Tecnica: ", Err.Description, vbCrLf}

            System.IO.File.AppendAllText(Save, String.Concat(text))


        End If



    End Sub

    ''' <summary>
    ''' TextBox1, TextBox3, TextBox4 and ComboBox1 are required; TextBox2 is not. The two conditions
    ''' are complementary, so exactly one branch runs: either the status text is cleared and Button1
    ''' is enabled, or the prompt returns and Button1 is disabled.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged

        If (TextBox1.Text <> "") And (TextBox3.Text <> "") And (TextBox4.Text <> "") And (ComboBox1.Text <> "") Then

            TextBox8.Text = ""
            Button1.Enabled = True

        End If

        If (TextBox1.Text = "") Or (TextBox3.Text = "") Or (TextBox4.Text = "") Or (ComboBox1.Text = "") Then

            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"

            Button1.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Same required-field rule as TextBox1_TextChanged, re-checked when the first password
    ''' changes.
    ''' </summary>
    Private Sub TextBox3_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox3.TextChanged

        If (TextBox1.Text <> "") And (TextBox3.Text <> "") And (TextBox4.Text <> "") And (ComboBox1.Text <> "") Then

            TextBox8.Text = ""
            Button1.Enabled = True

        End If

        If (TextBox1.Text = "") Or (TextBox3.Text = "") Or (TextBox4.Text = "") Or (ComboBox1.Text = "") Then

            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"

            Button1.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Same rule, re-checked when the password confirmation changes.
    ''' </summary>
    Private Sub TextBox4_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox4.TextChanged
        If (TextBox1.Text <> "") And (TextBox3.Text <> "") And (TextBox4.Text <> "") And (ComboBox1.Text <> "") Then

            TextBox8.Text = ""
            Button1.Enabled = True

        End If

        If (TextBox1.Text = "") Or (TextBox3.Text = "") Or (TextBox4.Text = "") Or (ComboBox1.Text = "") Then

            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"

            Button1.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Swallows every key press, so a role can only be picked from the list and never typed in.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same required-field rule, re-checked when a role is selected, since the role box cannot be
    ''' edited by typing.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        If (TextBox1.Text <> "") And (TextBox3.Text <> "") And (TextBox4.Text <> "") And (ComboBox1.Text <> "") Then

            TextBox8.Text = ""
            Button1.Enabled = True

        End If

        If (TextBox1.Text = "") Or (TextBox3.Text = "") Or (TextBox4.Text = "") Or (ComboBox1.Text = "") Then

            TextBox8.Text = "Inserire i campi obbligatori contrassegnati(*)"

            Button1.Enabled = False

        End If
    End Sub

End Class
