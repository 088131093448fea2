' Packs a selected archive folder under the data path into a .zip and records file fingerprints
' for it in the iPDAPA12 table. Clicking a DataGridView26 row loads its ID into TextBox373 and its
' folder name into TextBox371, and both later steps build their paths and queries from those two
' text boxes. Zip2 writes an empty archive into the folder's ZIP subfolder, fills it through the
' Windows Shell and stores the archive name. Button110 computes a SHA-1 hash of a chosen file,
' saves it as a .hash file in the same folder and stores it as the row's Impronta. Both open the
' shared objConnection only when it is closed and close it again afterwards.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.Net.Mail
Imports System.Web.HttpUtility
Imports System.Security.Cryptography

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Relies on TextBox371 already holding the folder name and TextBox373 the row ID, which a
    ''' DataGridView26 row click sets. For a folder name X, it builds
    ''' ArchivioFtPA12\iPDAPA12\X\ZIP\X.zip.
    ''' </summary>
    Public Sub Zip2()
        ' Create empty ZIP archive
        Dim objShell As Object = CreateObject("Shell.Application")

        ' Create empty .zip archive
        Dim btEmptyZip(21) As Byte
        btEmptyZip(0) = 80
        btEmptyZip(1) = 75
        btEmptyZip(2) = 5
        btEmptyZip(3) = 6

        ' CreateDirectory also creates any missing parent folders, so a folder X that does not
        ' exist yet still gets X\ZIP.
        If Not Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & Me.TextBox371.Text & "\ZIP\") Then
            Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & Me.TextBox371.Text & "\ZIP\")
        End If

        ' Overwrite is False, so an archive left over from an earlier run is replaced by the empty
        ' one rather than appended to.
        FileIO.FileSystem.WriteAllBytes(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & Me.TextBox371.Text & "\ZIP\" & Me.TextBox371.Text & ".zip", btEmptyZip, False)

        ' Copy the archive folder into the .zip file
        Dim objFolderItems As Object = objShell.NameSpace(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & Me.TextBox371.Text & "\")
        Dim objFolderToZip As Object = objShell.NameSpace(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & Me.TextBox371.Text & "\ZIP\" & Me.TextBox371.Text & ".zip")
        For Each objItem As Object In objFolderItems.Items
            ' Skipping the ZIP subfolder, compared without regard to case, keeps the archive from
            ' being copied into itself. Option 4 asks the Shell not to show a progress dialog.
            If Not String.Equals(objItem.Name, "ZIP", StringComparison.OrdinalIgnoreCase) Then objFolderToZip.CopyHere(objItem, 4)
        Next

        Dim comando As OleDb.OleDbCommand
        Dim stringa As Object
        Dim data_reader As OleDb.OleDbDataAdapter

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        stringa = "UPDATE iPDAPA12 SET Zippato=? WHERE ID=?"
        comando = New OleDb.OleDbCommand(stringa, objConnection)
        ' Only the archive's file name is stored, not its full path.
        comando.Parameters.AddWithValue("@Zippato", Me.TextBox371.Text & ".zip")
        comando.Parameters.AddWithValue("@ID", Me.TextBox373.Text)
        data_reader = comando.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
    ''' <summary>
    ''' Column 0 holds the row ID and column 1 the folder name, both read from the current row. The
    ''' two refresh calls run only after the text boxes have been updated.
    ''' </summary>
    Private Sub DataGridView26_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView26.CellClick
        Me.TextBox371.Text = Me.DataGridView26.Item(1, DataGridView26.CurrentRow.Index).Value
        Me.TextBox373.Text = Me.DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
        AggiornaListaFileiPDAPA12()
        aggiornaCheck()
    End Sub

    Private Sub DataGridView26_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView26.CellContentClick

    End Sub

    Private Sub Button110_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button110.Click
        ' Unless the licence flag on the main form is exactly "SI", the method shows a notice and
        ' stops before any dialog opens.
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        OpenFileDialog1.Title = "Selezionare il file dall'archivio " & Me.DataGridView26.Item(3, DataGridView26.CurrentRow.Index).Value & "."
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim namefile As String = OpenFileDialog1.FileName
            Dim namefile2 As String = OpenFileDialog1.SafeFileName

            ' The hash file is deleted first because AppendAllText adds to an existing file, so a
            ' second run would otherwise put two hashes in one file.
            If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & Me.TextBox371.Text & ".hash") Then
                File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & Me.TextBox371.Text & ".hash")
            End If
            File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & Me.TextBox371.Text & ".hash", FileHASHSHA1(namefile))

            ' The hash is copied only when a folder is chosen, replacing any file with this name
            ' already in that folder.
            If FolderBrowserDialog3.ShowDialog() = Windows.Forms.DialogResult.OK Then
                File.Copy(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & Me.TextBox371.Text & ".hash", Path.Combine(FolderBrowserDialog3.SelectedPath, "iPDAPA12_" & Me.TextBox371.Text & ".hash"), True)
            End If

            Dim comando As OleDb.OleDbCommand
            Dim stringa As Object
            Dim reader As OleDb.OleDbDataReader
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            'verifica codice
            stringa = "SELECT count(*) FROM iPDAPA12 WHERE ID=?"
            comando = New OleDb.OleDbCommand(stringa, objConnection)
            comando.Parameters.AddWithValue("@ID", TextBox373.Text)
            reader = comando.ExecuteReader
            reader.Read()
            ' The count is 0 when no row has that ID. In that case the hash file is still written
            ' but no database column is changed.
            If reader(0) > 0 Then
                Dim comando2 As OleDb.OleDbCommand
                Dim stringa2 As Object
                Dim data_reader As OleDb.OleDbDataAdapter

                stringa2 = "UPDATE iPDAPA12 SET Impronta=? WHERE ID=?"
                comando2 = New OleDb.OleDbCommand(stringa2, objConnection)
                comando2.Parameters.AddWithValue("@Impronta", FileHASHSHA1(namefile))
                comando2.Parameters.AddWithValue("@ID", Me.TextBox373.Text)
                data_reader = comando2.ExecuteScalar
            End If
            reader.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Else
            ' This branch runs whenever the file dialog returns anything other than OK.
            MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
    End Sub
End Class
