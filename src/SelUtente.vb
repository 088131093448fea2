' Handles the login dialog that unlocks the main form `Principale`: it reads the database path
' from `Principale` and writes the logged-in user's role and name back into `Principale`'s text
' boxes. It also enables, disables, shows or hides `Principale`'s menu items. The credentials are
' checked in two passes. A count query confirms an active match, then a second query fetches that
' row. A failed check is appended to a hidden `Negozio.log` beside the executable. A successful
' one is recorded in the `Operazioni` table before the dialog closes. Any runtime error jumps to
' one handler, which closes open resources and appends details to `Error.log`.
Imports System.Data.OleDb
Public Class SelUtente
    ''' <summary>
    ''' The field initializer runs when this form is constructed, so `Principale.TextBox5` must
    ''' already hold the Jet database file path at that moment; changing it later does not affect
    ''' this connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Holds the role column of the matched user row; compared against `"Amministratore"` to pick
    ''' which menu set `Principale` gets.
    ''' </summary>
    Dim RUOLO As String
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        On Error GoTo ErrorHandler:
        Dim objCommand As New OleDbCommand
        ' The connection is opened before the input checks, so each early `Exit Sub` below closes
        ' it again.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        ' VB evaluates `PasswordTextBox.Text = "" = False` as `(PasswordTextBox.Text = "") =
        ' False`, so this branch means username empty and password filled; the next two tests
        ' cover the other two empty combinations.
        If UsernameTextBox.Text = "" And PasswordTextBox.Text = "" = False Then
            MsgBox("Bisogna inserire un nome Utente")
            objConnection.Close()
            Exit Sub
        End If
        If UsernameTextBox.Text = "" = False And PasswordTextBox.Text = "" Then
            MsgBox("Bisogna inserire la Password")
            objConnection.Close()
            Exit Sub
        End If
        If UsernameTextBox.Text = "" And PasswordTextBox.Text = "" Then
            MsgBox("Bisogna inserire i dati per l'Accesso Utente")
            objConnection.Close()
            Exit Sub
        End If
        Dim strLogin As String
        Dim strData As OleDbDataAdapter
        Dim objLogin As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim ConteggioUtenti As Integer
        ' Only rows with `Attivo='SI'` are counted, so an existing but inactive user ends up in
        ' the failure branch with the same message as wrong credentials.
        strLogin = "SELECT count(*) FROM Utente WHERE Nome=? AND Password=? AND Attivo='SI'"
        objLogin = New OleDbCommand(strLogin, objConnection)
        ' OleDb binds `?` placeholders by position, not by the `@` names, so the two
        ' `AddWithValue` calls must stay in the same order as the placeholders.
        objLogin.Parameters.AddWithValue("@Nome", UsernameTextBox.Text)
        objLogin.Parameters.AddWithValue("@Password", PasswordTextBox.Text)
        objReader = objLogin.ExecuteReader()
        ' `count(*)` always yields exactly one row, so a single `Read` is enough and `Item(0)` is
        ' the count.
        objReader.Read()
        ConteggioUtenti = objReader.Item(0)
        objReader.Close()
        If ConteggioUtenti = 0 Then
            Dim AdessoLog As Date = Date.Now
            Dim objWriter As System.IO.StreamWriter
            ' The first failed attempt creates the log and marks it hidden; later failures append
            ' to it. Both paths write the same line: timestamp plus the typed username.
            If System.IO.File.Exists(Application.StartupPath & "\Negozio.log") = False Then
                objWriter = System.IO.File.CreateText(Application.StartupPath & "\Negozio.log")
                System.IO.File.SetAttributes(Application.StartupPath & "\Negozio.log", IO.FileAttributes.Hidden)
                objWriter.WriteLine(AdessoLog & " Utente inserito : " & UsernameTextBox.Text)
                objWriter.Flush()
                objWriter.Close()
            Else
                objWriter = System.IO.File.AppendText(Application.StartupPath & "\Negozio.log")
                objWriter.WriteLine(AdessoLog & " Utente inserito : " & UsernameTextBox.Text)
                objWriter.Flush()
                objWriter.Close()
            End If
            MsgBox("Utente Disattivato o" & vbCr & "Dati Incorretti!" & vbCr & "Accesso Negato.")
            UsernameTextBox.Text = ""
            PasswordTextBox.Text = ""
            ' Clearing the role box in `Principale` means a failed attempt leaves no role from an
            ' earlier session in place.
            Principale.TextBox1.Text = ""
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
            Dim strSQL As String
            ' This query has no `Attivo` filter but runs only after the count found an active
            ' match. The first returned row is read, and its columns are taken by position, so the
            ' table's column order matters.
            strSQL = "SELECT * FROM Utente WHERE Nome=? AND Password=?"
            Dim objCommand0 As OleDbCommand
            objCommand0 = New OleDbCommand(strSQL, objConnection)
            objCommand0.Parameters.AddWithValue("@Nome", UsernameTextBox.Text)
            objCommand0.Parameters.AddWithValue("@Password", PasswordTextBox.Text)
            Dim objReader0 As OleDbDataReader
            objReader0 = objCommand0.ExecuteReader()
            Dim ID As Integer
            Dim Utente As String
            objReader0.Read()
            ID = objReader0.Item(0)
            ' Column 1 is shown in the welcome message and stored in `Principale.TextBox6`; column
            ' 4 becomes `RUOLO` and `Principale.TextBox1`.
            Utente = objReader0.Item(1)
            RUOLO = objReader0.Item(4)
            Principale.TextBox1.Text = RUOLO
            objReader0.Close()
            MsgBox("Benvenuto " & Utente & "")
            Principale.TextBox6.Text = Utente
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim ChiUtente As String = Principale.TextBox6.Text
            ' The log `INSERT` is built by string concatenation, so single quotes in the user name
            ' and username are doubled to stay inside the SQL literals. The username box is
            ' changed in place and restored right after the insert.
            ChiUtente = ChiUtente.Replace("'", "''")
            UsernameTextBox.Text = UsernameTextBox.Text.Replace("'", "''")
            ' `Ora` is built from `Hour` and `Minute` without padding, so 14:07 is stored as
            ' `14:7`.
            strLogin = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Date.Now.Date & "','" & Date.Now.Hour & ":" & Date.Now.Minute & "','L''Utente con username: " & UsernameTextBox.Text & " ha effettuato l''accesso','" & ChiUtente & "');"
            objLogin = New OleDbCommand(strLogin, objConnection)
            strData = objLogin.ExecuteScalar()
            UsernameTextBox.Text = UsernameTextBox.Text.Replace("''", "'")
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' These enable states are set for every role; the role branch below then overrides the
            ' restricted items.
            Principale.ClientiToolStripMenuItem.Enabled = True
            Principale.MerceToolStripMenuItem.Enabled = True
            Principale.MagazzinoToolStripMenuItem.Enabled = True
            Principale.OrdinazioniToolStripMenuItem.Enabled = True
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
            ' `ToolStripMenuItem47` ends up disabled for every role, both here and in each branch.
            Principale.ToolStripMenuItem47.Enabled = False
            ' Exact string match: any role other than `Amministratore`, including an empty one,
            ' falls into the restricted branch.
            If RUOLO = "Amministratore" Then
                'Rendo visibili i menù che possono interessare le utenze limitate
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
                Principale.ToolStripMenuItem49.Visible = True
                Principale.ToolStripMenuItem50.Visible = True
                Principale.ElencoUtentiToolStripMenuItem.Visible = True
                Principale.ToolStripMenuItem51.Visible = True
                Principale.ToolStripMenuItem52.Visible = True
                Principale.ToolStripMenuItem52.Visible = True
                Principale.StatisticheMerceToolStripMenuItem.Visible = True
                Principale.StoricoMerceToolStripMenuItem.Visible = True
                Principale.RicevuteToolStripMenuItem.Enabled = True
                Principale.ProdottiToolStripMenuItem.Enabled = True
                Principale.ToolStripMenuItem27.Enabled = True

                Principale.OrdinazioniToolStripMenuItem.Visible = True
                Principale.StatisticheVenditeToolStripMenuItem.Visible = True
                Principale.StatisticheMerceToolStripMenuItem.Visible = True
                Principale.ToolStripMenuItem1.Enabled = True
                Principale.ToolStripMenuItem57.Enabled = True
                Principale.InserisciCodiceValiditàToolStripMenuItem.Enabled = True
                Principale.AttivazioneModuliToolStripMenuItem.Enabled = True


            Else
                'Distruggo i menù che non devono essere visti dalle utenze limitate
                Principale.ToolStripMenuItem49.Visible = False
                ' Items hidden here are also disabled below. This keeps them unusable even if some
                ' other code makes them visible again.
                Principale.ToolStripMenuItem50.Visible = False
                Principale.ToolStripMenuItem51.Visible = False
                Principale.ToolStripMenuItem52.Visible = False
                Principale.ToolStripMenuItem53.Visible = False
                Principale.ElencoUtentiToolStripMenuItem.Visible = False
                Principale.ToolStripMenuItem46.Enabled = True
                Principale.ToolStripMenuItem47.Enabled = False
                Principale.ToolStripMenuItem48.Enabled = True
                Principale.ToolStripMenuItem49.Enabled = False
                Principale.ToolStripMenuItem50.Enabled = False
                Principale.ToolStripMenuItem51.Enabled = False
                Principale.ToolStripMenuItem52.Enabled = False
                Principale.ToolStripMenuItem53.Enabled = False
                Principale.ToolStripMenuItem57.Enabled = False
                Principale.ElencoUtentiToolStripMenuItem.Enabled = False

                Principale.ToolStripMenuItem49.Visible = False
                Principale.ToolStripMenuItem50.Visible = False
                Principale.ElencoUtentiToolStripMenuItem.Visible = False
                Principale.ToolStripMenuItem51.Visible = False
                Principale.ToolStripMenuItem52.Visible = False
                Principale.StatisticheMerceToolStripMenuItem.Visible = False
                Principale.StoricoMerceToolStripMenuItem.Visible = False
                Principale.RicevuteToolStripMenuItem.Enabled = False
                Principale.ToolStripMenuItem27.Enabled = False

                Principale.OrdinazioniToolStripMenuItem.Visible = False
                Principale.StatisticheVenditeToolStripMenuItem.Visible = False
                Principale.StatisticheMerceToolStripMenuItem.Visible = False
                Principale.ToolStripMenuItem1.Enabled = False
                Principale.ToolStripMenuItem57.Enabled = False
                Principale.InserisciCodiceValiditàToolStripMenuItem.Enabled = False
                Principale.AttivazioneModuliToolStripMenuItem.Enabled = False
            End If
            ' The dialog closes only after a successful login; on failure it stays open with
            ' emptied fields for another try.
            Me.Close()
        End If
        Exit Sub
ErrorHandler:
        ' `objReader` is still `Nothing` if the error happened before the count query, so the
        ' check avoids calling `IsClosed` on nothing.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        ' Closing here ensures the shared connection field is closed when the next click runs its
        ' `State` checks.
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
"Contattare il Fornitore del Software per segnalare l'errore.")
        Dim LogError As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
        ' Appends one line per error, with day/month/year and unpadded hour:minute, the error
        ' number, `Erl`, the form name and the error description; `AppendAllText` creates the file
        ' if it does not exist.
        System.IO.File.AppendAllText(LogError, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCr & vbLf)
    End Sub

    ''' <summary>
    ''' Closes without touching `Principale`, so its menus and text boxes keep whatever state they
    ''' had before.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub SelUtente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
