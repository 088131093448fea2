Imports System.IO
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    Public Sub Zip2() 'Comprime il Buono in formato zip
        Dim objShell As Object = CreateObject("Shell.Application")
        Dim objFolder As Object
        Dim objFile As Object
        Dim ZipHeader As Byte() = {80, 75, 5, 6, Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0), Val(0)}
        'crea il file zip vuoto dato che sotto il VB .NET non può crearlo:
        'Dò i dati iniziali per la scrittura del file
        'Creo il file vuoto
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\ZIP\") Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\ZIP\")
        End If
        ' Shell.Application can only copy into a zip file that already exists, so the bytes above
        ' are written first; False overwrites any earlier archive. For entry X the file is
        ' PercorsoDati\ArchivioFtPR12\iPDAPR12\X\ZIP\X.zip.
        VB.FileIO.FileSystem.WriteAllBytes(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\ZIP\" & Me.TextBox371.Text & ".zip", ZipHeader, False)
        objFolder = objShell.NameSpace(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\") 'apre la cartella creata per recuperare tutti i file
        objFile = objShell.NameSpace(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\ZIP\" & Me.TextBox371.Text & ".zip")
        For Each objItem As Object In objFolder.Items
            If Not String.Equals(objItem.Name, "ZIP", StringComparison.OrdinalIgnoreCase) Then objFile.CopyHere(objItem, 4) ' "4" non mostra la finestra di avanzamento
        Next
        If objConnection.State = ConnectionState.Closed Then objConnection.Open() 'apre la connessione
        Dim sql As Object = "UPDATE iPDAPR12 SET Zippato=? WHERE ID=?" 'imposta la query di aggiornamento
        Dim objCommand As New OleDbCommand(sql, Me.objConnection)
        ' OleDb matches parameters by position, not by name, so they must be added in the same
        ' order as the ? marks in the query.
        objCommand.Parameters.AddWithValue("@Zippato", Me.TextBox371.Text & ".zip")
        objCommand.Parameters.AddWithValue("@ID", Me.TextBox373.Text)
        Dim objAdapter As OleDbDataAdapter
        objAdapter = objCommand.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub DataGridView26_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView26.CellClick
        ' Column 1 gives the entry name used in every folder and file path, and column 0 gives the
        ' ID used in the queries.
        TextBox371.Text = DataGridView26.Item(1, DataGridView26.CurrentRow.Index).Value()
        TextBox373.Text = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value()
        AggiornaListaFileiPDAPR12()
        aggiornaCheck()
    End Sub

    Private Sub DataGridView26_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView26.CellContentClick

    End Sub

    Private Sub Button110_Click(sender As Object, e As EventArgs) Handles Button110.Click
        ' The function runs only when the text is exactly "SI".
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Return 'decide se continuare o meno
        End If
        OpenFileDialog1.Title = "Selezionare il file dall'archivio " & DataGridView26.Item(3, DataGridView26.CurrentRow.Index).Value & "."
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim percorso As String = OpenFileDialog1.FileName
            Dim nome As String = OpenFileDialog1.SafeFileName
            'OPERAZIONI DI IMPRONTA SHA
            If File.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\iPDAPR12_" & Me.TextBox371.Text & ".hash") = True Then
                File.Delete(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\iPDAPR12_" & Me.TextBox371.Text & ".hash")
            End If

            File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\iPDAPR12_" & Me.TextBox371.Text & ".hash", FileHASHSHA1(percorso))
            ' The hash is copied only when a folder is chosen, replacing any file with this name
            ' already in that folder.
            If FolderBrowserDialog3.ShowDialog() = DialogResult.OK Then 'SELEZIONA DOVE SALVARLO
                File.Copy(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & Me.TextBox371.Text & "\iPDAPR12_" & Me.TextBox371.Text & ".hash", Path.Combine(FolderBrowserDialog3.SelectedPath, "iPDAPR12_" & Me.TextBox371.Text & ".hash"), True)
            End If

            'AGGIORNAMENTO IMPRONTA nome e percorso file indicato
            If objConnection.State = ConnectionState.Closed Then objConnection.Open() 'apre la connessione
            ' Impronta is written only when a row with this ID exists; with a count of zero
            ' nothing is stored.
            Dim sql As Object = "SELECT count(*) FROM iPDAPR12 WHERE ID=?" 'imposta la query di conteggio
            Dim objCommand As New OleDbCommand(sql, Me.objConnection)
            objCommand.Parameters.AddWithValue("@ID", Me.TextBox373.Text)
            Dim objDR As OleDbDataReader 'Crea l'oggetto OleDbDataReader
            objDR = objCommand.ExecuteReader() 'gli attribuisce il valore passatogli dal comando di prima
            objDR.Read()
            If objDR(0) > 0 Then
                sql = "UPDATE iPDAPR12 SET Impronta=? WHERE ID=?" 'imposta la query di aggiornamento
                Dim objCommand2 As New OleDbCommand(sql, Me.objConnection)
                ' The fingerprint is computed again from the chosen file, not read back from the
                ' hash file.
                objCommand2.Parameters.AddWithValue("@Impronta", FileHASHSHA1(percorso))
                objCommand2.Parameters.AddWithValue("@ID", Me.TextBox373.Text)
                Dim objAdapter As OleDbDataAdapter
                objAdapter = objCommand2.ExecuteScalar()
            End If
            objDR.Close() 'chiude il data reader
            If objConnection.State = ConnectionState.Open Then objConnection.Close() 'chiude la connessione
        Else
            ' This branch runs whenever the dialog is closed without OK.
            MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
            Return
        End If

    End Sub

End Class
