' Decides at startup, once the form is shown, whether any active users exist and how the session
' starts. It counts rows of Utente with Attivo='SI' in the Access file named in
' Principale.TextBox5. When TextBoxiAccount is not "0", it repeats the count on the MySQL server
' and uses that figure instead. With no active user it opens the user-creation form for the
' current mode, and with exactly one it logs in as administrator by enabling Principale's menus.
Imports System.Data
Imports System.Data.OleDb
Public Class Controllo_Amministratore

    ''' <summary>
    ''' The Access file path is read from Principale when this form is constructed, so it must be
    ''' set beforehand.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    Private Sub Controllo_Amministratore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Runs in Shown rather than Load, so the form exists before it may close itself and open
    ''' another form.
    ''' </summary>
    Private Sub Controllo_Amministratore_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim Cmdamm As OleDbCommand
        Dim rdAmm As OleDbDataReader
        Dim sql As String
        Dim reader As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        reader.Connection = objConnection

        sql = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
        Cmdamm = New OleDbCommand(sql, objConnection)
        rdAmm = Cmdamm.ExecuteReader
        rdAmm.Read()
        Dim quanti As Integer = CInt(rdAmm.Item(0))
        rdAmm.Close()
        ' In server mode the accounts are on the MySQL server, where zInsUtente saves them.
        If Principale.TextBoxiAccount.Text <> "0" Then
            Dim conMy As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
            conMy.Open()
            quanti = CInt(New MySql.Data.MySqlClient.MySqlCommand(sql, conMy).ExecuteScalar())
            conMy.Close()
        End If

        ' Zero active users means that no account exists yet, so the first one is created with
        ' InsUtente locally or zInsUtente in server mode.
        If quanti = 0 Then
            If Principale.TextBoxiAccount.Text = "0" Then
                InsUtente.MdiParent = Principale
                InsUtente.Show()
            Else
                zInsUtente.MdiParent = Principale
                zInsUtente.Show()
            End If
            Me.Close()
        Else

            ' A single active user is taken as the administrator. The main menus are enabled and
            ' made visible, while ToolStripMenuItem47 is disabled.
            If quanti = 1 Then 'cioè non ho utenti oltre ad Admin-Amministratore

                'SONO AMMINISTRATORE
                Principale.TextBox1.Text = "Amministratore"
                Principale.ToolStripMenuItem48.Enabled = True
                Principale.ToolStripMenuItem49.Enabled = True
                Principale.ToolStripMenuItem50.Enabled = True
                Principale.ToolStripMenuItem51.Enabled = True
                Principale.ToolStripMenuItem52.Enabled = True
                Principale.ToolStripMenuItem53.Enabled = True
                Principale.ToolStripMenuItem57.Enabled = True

                Principale.ElencoUtentiToolStripMenuItem.Enabled = True
                Principale.ToolStripMenuItem47.Enabled = False
                Principale.ClientiToolStripMenuItem.Enabled = True
                Principale.MerceToolStripMenuItem.Enabled = True
                Principale.MagazzinoToolStripMenuItem.Enabled = True
                Principale.OrdinazioniToolStripMenuItem.Enabled = True
                Principale.FatturazioneToolStripMenuItem1.Enabled = True
                Principale.DatiInterniToolStripMenuItem.Enabled = True
                Principale.ToolStripMenuItem54.Enabled = True
                Principale.ToolStripMenuItem49.Visible = True
                Principale.ToolStripMenuItem50.Visible = True
                Principale.ElencoUtentiToolStripMenuItem.Visible = True
                Principale.ToolStripMenuItem51.Visible = True
                Principale.ToolStripMenuItem52.Visible = True

                Me.Close()
            End If


            '---------------------------------------------------
            Me.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
End Class
