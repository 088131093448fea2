' Decides how the main MDI form opens, based on how many rows of the Utente table have
' Attivo='SI'. It also handles the backup, import, user, operations-log and unlock menu items.
' ControlloUtenti uses TextBoxiSystem to choose between an Access/Jet database, whose path is in
' TextBox5, and a MySQL server described by the TextBoxi* boxes. With no active user it opens user
' entry; with one it unlocks the menus and logs the start; with several it restricts the menus and
' opens user selection. Most menu handlers call controlli(), show their form only when it returns
' 0, then reset the shared ReFunControlli flag.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System
Imports System.Net.Mail
Imports MySql.Data.MySqlClient

Partial Public Class Principale
    Inherits Form

    'CONTROLLO QUANTI UTENTI SONO REGISTRATI E PER IDENTIFICARE L'AMMINISTRATORE
    Private Sub ControlloUtenti()
        ' TextBoxiSystem "0" selects the Access/Jet branch; any other value selects the MySQL
        ' branch. Both branches follow the same steps: count the active users, then act on that
        ' count (0, exactly 1, or more than 1).
        If TextBoxiSystem.Text = "0" Then
            'CONTROLLO ACCESSO
            Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                        Me.TextBox5.Text & ";Persist Security Info=False")
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim Sql As String = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
            Dim objCommand As New OleDbCommand(Sql, objConnection)
            ' count(*) always yields exactly one row, so a single Read() is enough before taking
            ' column 0.
            Dim objDataOle As OleDbDataReader = objCommand.ExecuteReader()
            objDataOle.Read()

            Dim num1 As Integer = objDataOle(0)
            objDataOle.Close()

            ' With no active user, the splash form is closed, the user-entry form is opened and
            ' Primoaccesso is set to 1. Execution then passes both following tests, since 0
            ' matches neither, and reaches the close further down.
            If num1 = 0 Then
                If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                Presentazione.Close()
                MsgBox("Per prima cosa inserire i dati dell'Utente Amministratore")
                InsUtente.MdiParent = Me
                InsUtente.Show()
                Primoaccesso = 1
            Else
                ' PRIMO is cleared whenever at least one active user exists, before the count is
                ' split into the one-user and several-users cases.
                PRIMO = 0
            End If

            ' Exactly one active user: the working menus and the user-management items are enabled
            ' and shown, ToolStripMenuItem47 is disabled, and TextBox1 shows the administrator
            ' role.
            If num1 = 1 Then

                ClientiToolStripMenuItem.Enabled = True
                MerceToolStripMenuItem.Enabled = True
                MagazzinoToolStripMenuItem.Enabled = True
                OrdinazioniToolStripMenuItem.Enabled = True

                FatturazioneToolStripMenuItem1.Enabled = True
                DatiInterniToolStripMenuItem.Enabled = True

                ToolStripMenuItem54.Enabled = True
                ToolStripMenuItem46.Enabled = True
                ToolStripMenuItem48.Enabled = True
                ToolStripMenuItem49.Enabled = True
                ToolStripMenuItem50.Enabled = True
                ToolStripMenuItem51.Enabled = True
                ToolStripMenuItem52.Enabled = True
                ToolStripMenuItem53.Enabled = True
                ToolStripMenuItem57.Enabled = True
                ElencoUtentiToolStripMenuItem.Enabled = True
                ToolStripMenuItem47.Enabled = False
                TextBox1.Text = "Amministratore"
                ToolStripMenuItem49.Visible = True
                ToolStripMenuItem50.Visible = True
                ElencoUtentiToolStripMenuItem.Visible = True
                ToolStripMenuItem51.Visible = True
                ToolStripMenuItem52.Visible = True

                ' The single active user is the administrator.
                Sql = "SELECT Nome FROM Utente WHERE Attivo='SI'"
                objCommand = New OleDbCommand(Sql, objConnection)
                objDataOle = objCommand.ExecuteReader()
                objDataOle.Read()
                ' Only the first row is read, and the count above guarantees exactly one row with
                ' Attivo='SI'. Its Nome goes into TextBox6, which then supplies the Utente value
                ' of the log row.
                Dim amm As String = objDataOle(0)
                objDataOle.Close()
                TextBox6.Text = amm

                ' Se ci sono utente non ancora "abilitati" si attiva la voce del menù
                Sql = "SELECT count(*) FROM Utente WHERE Attivo='NO'"
                objCommand = New OleDbCommand(Sql, objConnection)
                objDataOle = objCommand.ExecuteReader()
                objDataOle.Read()
                ' num1 is reused here for the count of inactive users, so from this point on it no
                ' longer holds the active-user count.
                num1 = objDataOle(0)
                objDataOle.Close()
                If num1 > 0 Then
                    ToolStripMenuItem52.Enabled = True
                End If

                Dim con0 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                            Me.TextBox5.Text & ";Persist Security Info=False")
                If con0.State = ConnectionState.Closed Then con0.Open()
                Dim nomee As String = TextBox6.Text
                ' Inside this branch TextBoxiSystem is "0", so the first form is used. Data is
                ' Now.Date as text, and Ora is hour and minute without zero padding, e.g. 9:05 is
                ' written as '9:5'.
                If TextBoxiSystem.Text = "0" Then
                    Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','L''Utente Amministratore" & " ha avviato il Software',?);"
                Else
                    Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & _
                          DataMySql(Now.Date, "D") & "','" & _
                          DataMySql(Now.Hour & ":" & Now.Minute, "") & "','L''Utente Amministratore" & _
                          " ha avviato il Software',?);"
                End If
                Dim comEntrato As New OleDbCommand(Sql, con0)
                ' OleDb binds parameters by position, not by name, so this value fills the single
                ' ? placeholder, the Utente column.
                comEntrato.Parameters.AddWithValue("@Utente", nomee)
                Dim eseguiEntrato As OleDbDataAdapter = comEntrato.ExecuteScalar
                ' Both connections are closed here because Exit Sub skips the closing code at the
                ' end of the method.
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                If con0.State = ConnectionState.Open Then con0.Close()
                Exit Sub
            ElseIf num1 > 1 Then
                ToolStripMenuItem46.Enabled = True
                ToolStripMenuItem48.Enabled = False
                ToolStripMenuItem49.Enabled = False
                ToolStripMenuItem50.Enabled = False
                ToolStripMenuItem51.Enabled = False
                ToolStripMenuItem52.Enabled = False
                ToolStripMenuItem53.Enabled = False
                ToolStripMenuItem57.Enabled = False
                ElencoUtentiToolStripMenuItem.Enabled = False
                ToolStripMenuItem47.Enabled = True
                SelUtente.MdiParent = Me
                SelUtente.Show()
            End If
            ' Reached only after the zero-user and several-users cases; the one-user case has
            ' already returned.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
            ' The connection string is assembled from the form's address, database, user and
            ' password boxes, with a 30-second connect timeout.
            Dim con0 As New MySqlConnection("Data Source=" & Me.TextBoxiIndirizzo.Text & _
                        ";Database=" & _
                         Me.TextBoxiDatabase.Text & ";" & "User=" & _
                         Me.TextBoxiUser.Text & ";" & "Password=" & _
                         Me.TextBoxiPassword.Text & ";Connect Timeout=30;")
            If con0.State = ConnectionState.Closed Then con0.Open()
            Dim Sql As String = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
            Dim objCommand2 As New MySqlCommand(Sql, con0)
            Dim objDataMy As MySqlDataReader = objCommand2.ExecuteReader()
            objDataMy.Read()
            Dim num1 As Integer = objDataMy.Item(0)
            objDataMy.Close()
            ' Same zero-user handling as the Access branch, except that it opens zInsUtente
            ' instead of InsUtente.
            If num1 = 0 Then
                If con0.State = ConnectionState.Closed Then con0.Open()
                Presentazione.Close()
                MsgBox("Per prima cosa inserire i dati dell'Utente Amministratore")
                zInsUtente.MdiParent = Me
                zInsUtente.Show()
                Primoaccesso = 1
            Else
                PRIMO = 0
            End If

            ' Unlike the Access branch, this one-user case also enables ToolStripMenuItem5 and
            ' ScadenzarioToolStripMenuItem.
            If num1 = 1 Then

                ClientiToolStripMenuItem.Enabled = True
                MerceToolStripMenuItem.Enabled = True
                MagazzinoToolStripMenuItem.Enabled = True
                OrdinazioniToolStripMenuItem.Enabled = True
                ToolStripMenuItem5.Enabled = True
                FatturazioneToolStripMenuItem1.Enabled = True
                DatiInterniToolStripMenuItem.Enabled = True

                ToolStripMenuItem54.Enabled = True
                ScadenzarioToolStripMenuItem.Enabled = True
                ToolStripMenuItem46.Enabled = True
                ToolStripMenuItem48.Enabled = True
                ToolStripMenuItem49.Enabled = True
                ToolStripMenuItem50.Enabled = True
                ToolStripMenuItem51.Enabled = True
                ToolStripMenuItem52.Enabled = True
                ToolStripMenuItem53.Enabled = True
                ToolStripMenuItem57.Enabled = True

                ElencoUtentiToolStripMenuItem.Enabled = True
                ToolStripMenuItem47.Enabled = False
                TextBox1.Text = "Amministratore"
                ToolStripMenuItem49.Visible = True
                ToolStripMenuItem50.Visible = True
                ElencoUtentiToolStripMenuItem.Visible = True
                ToolStripMenuItem51.Visible = True
                ToolStripMenuItem52.Visible = True

                Sql = "SELECT Nome FROM Utente WHERE Attivo='SI'"
                objCommand2 = New MySqlCommand(Sql, con0)
                objDataMy = objCommand2.ExecuteReader()
                objDataMy.Read()
                ' As in the Access branch, the single active user's Nome is put into TextBox6 and
                ' later written as the log's Utente.
                Dim amm As String = objDataMy.Item(0)
                objDataMy.Close()
                TextBox6.Text = amm

                Sql = "SELECT count(*) FROM Utente WHERE Attivo='NO'"
                objCommand2 = New MySqlCommand(Sql, con0)
                objDataMy = objCommand2.ExecuteReader()
                objDataMy.Read()
                num1 = objDataMy.Item(0)
                objDataMy.Close()
                If num1 > 0 Then
                    ToolStripMenuItem52.Enabled = True
                End If

                If con0.State = ConnectionState.Closed Then con0.Open()
                Dim nomee As String = TextBox6.Text
                ' In this branch TextBoxiSystem is not "0", so the Else form runs: the date and
                ' the hour:minute text are passed through DataMySql, with "D" and "" respectively,
                ' before being quoted into the SQL.
                If TextBoxiSystem.Text = "0" Then
                    Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & _
                        "','" & Now.Hour & ":" & Now.Minute & _
                        "','L''Utente Amministratore" & _
                        " ha avviato il Software',@Utente);"
                Else
                    Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & _
                          DataMySql(Now.Date, "D") & "','" & _
                          DataMySql(Now.Hour & ":" & Now.Minute, "") & "','L''Utente Amministratore" & _
                          " ha avviato il Software',@Utente);"
                End If

                Dim comEntrato As New MySqlCommand(Sql, con0)
                ' MySqlCommand binds by name, so this parameter name must match the @Utente
                ' placeholder in the SQL text.
                comEntrato.Parameters.AddWithValue("@Utente", nomee)
                Dim eseguiEntrato As MySqlDataAdapter = comEntrato.ExecuteScalar
                ' Exit Sub skips the final close, so the connection is closed here.
                If con0.State = ConnectionState.Open Then con0.Close()
                Exit Sub
            ElseIf num1 > 1 Then

                ' Only items 46 and 47 stay enabled. The admin items are also hidden until a user
                ' is chosen in zSelUtente.
                ToolStripMenuItem46.Enabled = True
                ToolStripMenuItem48.Enabled = False
                ToolStripMenuItem49.Enabled = False
                ToolStripMenuItem50.Enabled = False
                ToolStripMenuItem51.Enabled = False
                ToolStripMenuItem52.Enabled = False
                ToolStripMenuItem53.Enabled = False
                ToolStripMenuItem57.Enabled = False

                ElencoUtentiToolStripMenuItem.Enabled = False
                ToolStripMenuItem47.Enabled = True
                ' Unlike the Access branch's several-users case, the working menus are disabled
                ' here as well; OrdinazioniToolStripMenuItem is left as it was.
                ClientiToolStripMenuItem.Enabled = False
                MerceToolStripMenuItem.Enabled = False
                MagazzinoToolStripMenuItem.Enabled = False
                FatturazioneToolStripMenuItem1.Enabled = False
                DatiInterniToolStripMenuItem.Enabled = False
                ToolStripMenuItem54.Enabled = False
                ToolStripMenuItem49.Visible = False
                ToolStripMenuItem50.Visible = False
                ElencoUtentiToolStripMenuItem.Visible = False
                ToolStripMenuItem51.Visible = False
                ToolStripMenuItem52.Visible = False

                zSelUtente.MdiParent = Me
                zSelUtente.Show()
            End If
        End If

        ' The Access branch's connection is a local declared inside the If block, so objConnection
        ' here is the form-level connection, the same one controllodataPC and sblocco use.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Warns when the latest Data in Operazioni is later than today's date on this PC, and sets
    ''' ReFunControlli to 1 when the table is empty. It uses the form-level objConnection, opening
    ''' it if needed and closing it at the end.
    ''' </summary>
    Private Sub controllodataPC()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim conta As Object
        Dim Sql As String = "SELECT count(*) FROM Operazioni"
        Dim objCommand As OleDbCommand = New OleDbCommand(Sql, objConnection)
        Dim objDataOle1 As OleDbDataReader = objCommand.ExecuteReader()
        objDataOle1.Read()
        conta = objDataOle1.Item(0)
        objDataOle1.Close()
        If conta > 0 Then
            ' Sorting by Data in descending order and reading only the first row gives the most
            ' recent logged date. If the newest row is dated tomorrow, date1 > Date.Today and the
            ' warning appears; a row dated today passes.
            Sql = "SELECT Data,ID FROM Operazioni ORDER BY Data DESC"
            Dim objCommand1 As OleDbCommand = New OleDbCommand(Sql, objConnection)
            Dim objDataOle2 As OleDbDataReader = objCommand1.ExecuteReader()
            objDataOle2.Read()
            Dim date1 As Date = objDataOle2.Item(0)
            Dim nr As Integer = objDataOle2.Item(1)
            objDataOle2.Close()
            If date1 > Date.Today Then
                MsgBox("ATTENZIONE!!!" & vbCr & "La data impostata sul computer in uso potrebbe non essere corretta." & vbCr & Date.Today & vbCr & "Si prega di controllare al fine di evitare errori.", MsgBoxStyle.Exclamation)
            End If
        Else
            ReFunControlli = 1
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Opens the Backup form only when controlli() returns 0; ReFunControlli is reset to 0 in both
    ''' cases so the next check starts from zero.
    ''' </summary>
    Private Sub EsportaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EsportaToolStripMenuItem.Click
        If controlli() = 0 Then
            Backup.MdiParent = Me
            Backup.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0
    End Sub

    ''' <summary>
    ''' When IMPORT1 is non-zero, the import form opens without calling controlli(), and
    ''' ReFunControlli is left as it is.
    ''' </summary>
    Private Sub ImportaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportaToolStripMenuItem.Click
        If IMPORT1 = 0 Then
            If controlli() = 0 Then
                ImportDB.MdiParent = Me
                ImportDB.Show()
            Else
                MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
            End If
            ReFunControlli = 0
        Else
            ImportDB.MdiParent = Me
            ImportDB.Show()
        End If

    End Sub

    ''' <summary>
    ''' Menu item 57 runs the unlock check directly, without going through controlli().
    ''' </summary>
    Private Sub ToolStripMenuItem57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem57.Click

        sblocco()

    End Sub

    ''' <summary>
    ''' Compares the code stored in DatiSoftware.Sblocco with a code derived from
    ''' DatiHardware.CodiceHD, reading only the first row of each table through the form-level
    ''' objConnection.
    ''' </summary>
    Private Sub sblocco()


        InsSbloccoDEMO.MdiParent = Me
        InsSbloccoDEMO.Show()
        InsSbloccoDEMO.Close()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Sql As String = "SELECT Sblocco FROM DatiSoftware"
        Dim objCommand As OleDbCommand = New OleDbCommand(Sql, objConnection)
        Dim objDataOle As OleDbDataReader = objCommand.ExecuteReader()
        objDataOle.Read()
        Dim numsblocco As String = objDataOle.Item(0)
        objDataOle.Close()
        Sql = "SELECT CodiceHD FROM DatiHardware"
        Dim apriid As OleDbCommand = New OleDbCommand(Sql, objConnection)
        Dim lotrovoid As OleDbDataReader = apriid.ExecuteReader()
        lotrovoid.Read()
        Dim codicehd As String = lotrovoid.Item(0)
        lotrovoid.Close()

        ' Each digit and '-' in the hardware code is replaced, one Replace call after another, by
        ' the strings in the fields codice0A to codice0M. Because the calls run in sequence on the
        ' growing string, any digit that an earlier substitution brings in is rewritten by a later
        ' call, so changing the order changes the result.
        Dim sb As String = codicehd
        sb = Replace(sb, "0", codice0A)
        sb = Replace(sb, "1", codice0B)
        sb = Replace(sb, "2", codice0C)
        sb = Replace(sb, "3", codice0D)
        sb = Replace(sb, "4", codice0E)
        sb = Replace(sb, "5", codice0F)
        sb = Replace(sb, "6", codice0G)
        sb = Replace(sb, "7", codice0H)
        sb = Replace(sb, "8", codice0I)
        sb = Replace(sb, "9", codice0L)
        sb = Replace(sb, "-", codice0M)

        ' An empty stored code ends the routine without any message after closing the connection;
        ' controllaSECliente is not called on this path.
        If numsblocco = "" Then
            numsblocco = "000000000"
            objConnection.Close()
            Exit Sub
        ElseIf sb <> numsblocco Then
            MsgBox("Codice Errato!")
            MsgBox("Per ottenere il codice di accesso," & vbCr & "contattare il fornitore" & vbCr & "al numero telefonico : " & numtel)
            objConnection.Close()
            Call controllaSECliente()
            Exit Sub
        Else
            MsgBox("Codice Corretto." & vbCr & "Demo sbloccata!")
            ' On a match, the matching code is written back through the single positional
            ' parameter, Licenza is set to -2 on the row with ID 0, and ToolStripMenuItem57 is
            ' disabled.
            Sql = "UPDATE DatiSoftware SET Sblocco=?" & _
                  " , Licenza=-2 WHERE ID=0"
            Dim sbloccoorig As OleDbCommand = New OleDbCommand(Sql, objConnection)
            sbloccoorig.Parameters.AddWithValue("@Sblocco", numsblocco)
            Dim provaapri As OleDbDataAdapter = sbloccoorig.ExecuteScalar
            ToolStripMenuItem57.Enabled = False
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Call controllaSECliente()
        End If

    End Sub

    ''' <summary>
    ''' The archive form is chosen by TextBoxiAccount, not TextBoxiSystem: "0" opens
    ''' ArchivioOperazioni, and any other value opens zArchivioOperazioni.
    ''' </summary>
    Private Sub ToolStripMenuItem53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem53.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                ArchivioOperazioni.MdiParent = Me
                ArchivioOperazioni.Show()
            Else
                zArchivioOperazioni.MdiParent = Me
                zArchivioOperazioni.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0

    End Sub

    ''' <summary>
    ''' The selection form follows TextBoxiAccount here, so it can differ from the one
    ''' ControlloUtenti opened based on TextBoxiSystem.
    ''' </summary>
    Private Sub ToolStripMenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem47.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                SelUtente.MdiParent = Me
                SelUtente.Show()
            Else
                zSelUtente.MdiParent = Me
                zSelUtente.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0

    End Sub

    ''' <summary>
    ''' After a Yes answer, logs the current user out. The working and admin menu items are disabled
    ''' and hidden, leaving ToolStripMenuItem46 and ToolStripMenuItem47 enabled, TextBox1 is
    ''' cleared, and a disconnection row is added to Operazioni.
    ''' </summary>
    Private Sub ToolStripMenuItem48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem48.Click

        If MsgBox("Si desidera disconnettere l'UTENTE attualmente in uso?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ToolStripMenuItem48.Enabled = False
            ToolStripMenuItem49.Enabled = False
            ToolStripMenuItem50.Enabled = False
            ToolStripMenuItem51.Enabled = False
            ToolStripMenuItem52.Enabled = False
            ToolStripMenuItem53.Enabled = False
            ToolStripMenuItem57.Enabled = False
            ElencoUtentiToolStripMenuItem.Enabled = False
            ToolStripMenuItem47.Enabled = True
            ToolStripMenuItem46.Enabled = True
            ClientiToolStripMenuItem.Enabled = False
            MerceToolStripMenuItem.Enabled = False
            MagazzinoToolStripMenuItem.Enabled = False
            OrdinazioniToolStripMenuItem.Enabled = False
            FatturazioneToolStripMenuItem1.Enabled = False
            DatiInterniToolStripMenuItem.Enabled = False
            ToolStripMenuItem54.Enabled = False
            TextBox1.Text = ""
            ToolStripMenuItem49.Visible = False
            ToolStripMenuItem50.Visible = False
            ToolStripMenuItem51.Visible = False
            ToolStripMenuItem52.Visible = False
            ToolStripMenuItem53.Visible = False
            ElencoUtentiToolStripMenuItem.Visible = False
            ArchivioSituazioniToolStripMenuItem.Visible = False

            ToolStripMenuItem49.Visible = False
            ToolStripMenuItem50.Visible = False
            ElencoUtentiToolStripMenuItem.Visible = False
            ToolStripMenuItem51.Visible = False
            ToolStripMenuItem52.Visible = False

            If Me.objConnection.State = ConnectionState.Closed Then Me.objConnection.Open()

            Dim con0 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                                            Me.TextBox5.Text & ";Persist Security Info=False")
            If con0.State = ConnectionState.Closed Then con0.Open()
            ' TextBox6 is not cleared, so it still holds the name of the user being logged out;
            ' that name goes into both the message text and the Utente column.
            Dim nomee As String = TextBox6.Text
            ' Same date formatting choice as at startup: plain Now.Date and unpadded hour:minute
            ' text for "0", and DataMySql-formatted values otherwise.
            If TextBoxiSystem.Text = "0" Then
                Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & _
                      "','" & Now.Hour & ":" & Now.Minute & _
                      "',?,?);"
            Else
                Sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & _
                      DataMySql(Now.Date, "D") & "','" & _
                      DataMySql(Now.Hour & ":" & Now.Minute, "") & _
                      "',?,?);"
            End If

            ' The two ? placeholders are bound by position, so @Testo must be added before @Utente
            ' to land in the Testo and Utente columns.
            Dim comEsci As New OleDbCommand(Sql, con0)
            comEsci.Parameters.AddWithValue("@Testo", "L'Utente con username: " & nomee & " si è disconnesso")
            comEsci.Parameters.AddWithValue("@Utente", nomee)
            Dim esciApplicazione As OleDbDataAdapter = comEsci.ExecuteScalar
            If con0.State = ConnectionState.Open Then con0.Close()

            If Me.objConnection.State = ConnectionState.Open Then Me.objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Opens InsUtente or zInsUtente using the same TextBoxiAccount test as the archive and
    ''' user-selection items.
    ''' </summary>
    Private Sub ToolStripMenuItem49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem49.Click
        If controlli() = 0 Then
            If TextBoxiAccount.Text = "0" Then
                InsUtente.MdiParent = Me
                InsUtente.Show()
            Else
                zInsUtente.MdiParent = Me
                zInsUtente.Show()
            End If
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If
        ReFunControlli = 0

    End Sub

End Class
