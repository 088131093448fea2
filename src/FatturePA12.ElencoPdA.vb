' Manages PdA packages for public-administration e-invoices. Each package is a PdAPA12 row with a
' folder named after its IDPdA under PercorsoDati\ArchivioFtPA12\PdA, and its files are
' FileGruppoPA12 rows whose copies sit in that folder. Signed invoice files first reach
' ArchivioFtPA12\File from the invoice grid. Button88 then passes the chosen file name through
' TextBox365 to Button86, which copies it into the current package and records it. The current row
' of DataGridView24 is the package every package action works on; AggiornaListaPdA reloads that
' grid and then, through AggiornaListaFilePdA, the file grid. All handlers share objConnection,
' opening it when closed and most closing it when done.
Imports System.IO

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl6 As System.Windows.Forms.TabControl

#Region "Gestione Fatture"
    ''' <summary>
    ''' Opens the public exchange service's file-view page in the default browser, but only when
    ''' Principale.TextBox7.Text is exactly "SI", the same gate several other handlers here use.
    ''' </summary>
    Private Sub Button80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button80.Click
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        Process.Start("http://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=visualizza_file_sdi")
    End Sub
    ''' <summary>
    ''' Attaches a signed file to the invoice in the current row of DataGridView23. Column 16 names
    ''' the archive holding the signed copy, and column 15 receives the stored file name. The file
    ''' is copied into ArchivioFtPA12\File, and its name is written to the grid and to FileFirmato.
    ''' </summary>
    Private Sub Button81_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button81.Click
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The invoice ID is read from column 0 before any cell is changed, so the WHERE clause
        ' targets the row the user started from. A current row must exist.
        Dim idFattura As Integer = DataGridView23(0, DataGridView23.CurrentRow.Index).Value
        ' Only an archive name other than "Esterna" and other than empty opens the picker. For
        ' example, "Esterna" falls to the Else branch and shows the message to ask the external
        ' archiver.
        If DataGridView23(16, DataGridView23.CurrentRow.Index).Value <> "Esterna" And DataGridView23(16, DataGridView23.CurrentRow.Index).Value <> "" Then
            OpenFileDialog1.Title = "Selezionare il file firmato dall'archivio " & DataGridView23(16, DataGridView23.CurrentRow.Index).Value & "."
            If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                If File.Exists(OpenFileDialog1.FileName) Then
                    ' SafeFileName drops the source folder, so only the bare name is kept, and the
                    ' copy overwrites an archived file with the same name. Column 15 and
                    ' FileFirmato then refer to that name relative to the File folder.
                    File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPA12\File\" & OpenFileDialog1.SafeFileName, True)
                    DataGridView23(15, DataGridView23.CurrentRow.Index).Value = OpenFileDialog1.SafeFileName
                    ' Single quotes in the file name are doubled so the SQL string literal stays
                    ' well formed. The ID is an Integer and is concatenated as a number.
                    Dim var As Object = "UPDATE FattureElettronichePA12 SET FileFirmato='" & DataGridView23(15, DataGridView23.CurrentRow.Index).Value.ToString.Replace("'", "''") & "' WHERE ID=" & idFattura
                    If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                    Dim objCmd As New OleDb.OleDbCommand(var, objConnection)
                    ' The connection is opened above if another handler has closed it. The UPDATE
                    ' returns no result set, so nothing useful is assigned.
                    Dim objAdapter As OleDb.OleDbDataAdapter = objCmd.ExecuteScalar()
                    ' The invoice grid is refreshed only after a successful copy and update. Both
                    ' cancel paths exit without touching the database.
                    riempiGRIGLIAfatture()
                Else
                    MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Else
                MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Else
            ' The two checks are independent Ifs, but at most one can match because the value
            ' cannot be both "Esterna" and empty.
            If DataGridView23(16, DataGridView23.CurrentRow.Index).Value = "Esterna" Then MsgBox("Richiedere la copia al proprio archiviatore.", MsgBoxStyle.Information)
            If DataGridView23(16, DataGridView23.CurrentRow.Index).Value = "" Then MsgBox("Nessuna copia archiviata!!!", MsgBoxStyle.Exclamation)
        End If
    End Sub
    Private Sub Button82_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button82.Click
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Opens the public service's signature-check page, behind the same "SI" gate.
        Process.Start("https://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=verifica_firma_sdi")
    End Sub
    Private Sub Button88_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button88.Click
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        'CREIAMO L'iPDAPA12
        TextBox366.Text = DataGridView23(0, DataGridView23.CurrentRow.Index).Value
        TextBox365.Text = DataGridView23(15, DataGridView23.CurrentRow.Index).Value
        TabControl6.SelectedTab = TabPage31
    End Sub

    ''' <summary>
    ''' Adds the file named in TextBox365 to the package in the current row of DataGridView24.
    ''' Nothing happens when the package grid is empty.
    ''' </summary>
    Private Sub Button86_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button86.Click
        If DataGridView24.RowCount = 0 Then Exit Sub
        ' Refreshing first also copies into the package folder any listed files that are missing
        ' there, before the user confirms.
        AggiornaListaFilePdA()
        If MsgBox("Inserire il file " & TextBox365.Text & " nell'archivio ID:" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The copy runs without overwrite, so it throws if the package folder already holds a
            ' file of that name. It runs before the connection is opened and before the INSERT.
            File.Copy(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & TextBox365.Text, Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value & "\" & TextBox365.Text)
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' IDiPDAPA12 and Impronta are stored as empty strings, and FileImpronta is the fixed
            ' label 'SHA-256'. No hash is computed here. OleDb binds the three ? markers by
            ' position, so the AddWithValue calls must stay in the order FileID, IDPdA, FileNome.
            Dim var As Object = "INSERT INTO FileGruppoPA12 (IDiPDAPA12,FileID,FileImpronta,IDPdA,FileNome,Impronta) VALUES ('',?,'SHA-256',?,?,'')"
            Dim objCmd As New OleDb.OleDbCommand(var, objConnection)
            ' FileID is the file name with every ".xml" and ".p7m" removed wherever it appears, so
            ' "ABC_001.xml.p7m" becomes "ABC_001".
            objCmd.Parameters.AddWithValue("?", TextBox365.Text.Replace(".xml", "").Replace(".p7m", ""))
            objCmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView24(1, DataGridView24.CurrentRow.Index).Value))
            objCmd.Parameters.AddWithValue("?", TextBox365.Text)
            Dim objAdapter As OleDb.OleDbDataAdapter = objCmd.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' The reload reopens the connection just closed and shows the new row. That row turns
            ' green because its copy already exists in the package folder.
            AggiornaListaFilePdA()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds DataGridView25 from the FileGruppoPA12 rows whose IDPdA equals column 1 of the
    ''' current package row. A count query runs first, so the loop knows how many rows to read. Each
    ''' file cell is coloured by where the file is found: green if already in the package folder,
    ''' green after copying it from ArchivioFtPA12\File if only there, red if in neither.
    ''' </summary>
    Private Sub AggiornaListaFilePdA()
        If DataGridView24.RowCount = 0 Then Exit Sub
        DataGridView25.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim rowcount As Integer
        Dim idnum As String = ""
        Try
            ' If the current row or its value cannot be read, the exception is swallowed and idnum
            ' stays empty, so the count looks for IDPdA=''.
            idnum = DataGridView24(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''")
        Catch ex As Exception
        End Try
        Dim var As Object = "SELECT Count(*) FROM FileGruppoPA12 WHERE IDPdA='" + idnum + "'"
        Dim objCmd As OleDb.OleDbCommand = New _
        OleDb.OleDbCommand(var, objConnection)
        Dim objReader As OleDb.OleDbDataReader = objCmd.ExecuteReader
        objReader.Read()
        rowcount = objReader(0)
        objReader.Close()
        If rowcount > 0 Then
            var = "SELECT * FROM FileGruppoPA12 WHERE IDPdA='" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
            Dim objCmd2 As OleDb.OleDbCommand = New _
            OleDb.OleDbCommand(var, objConnection)
            Dim objReader2 As OleDb.OleDbDataReader = objCmd2.ExecuteReader
            ' The loop reads exactly the counted number of rows, which relies on the count and the
            ' SELECT seeing the same rows.
            For riga = 0 To rowcount - 1
                objReader2.Read()
                DataGridView25.Rows.Add(1)
                ' SELECT * is read by ordinal. Ordinal 0 is shown as the row key, ordinal 4 is
                ' used as the package folder name, and ordinal 5 as the file name, so these depend
                ' on the table's column order.
                DataGridView25(0, riga).Value = objReader2(0)
                DataGridView25(1, riga).Value = objReader2(4)
                DataGridView25(2, riga).Value = objReader2(5)
                ' If only the File-folder copy exists, it is copied without overwrite into the
                ' package folder, so the refresh also repairs missing package copies.
                If Not File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & objReader2(4) & "\" & objReader2(5)) Then
                    If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & objReader2(5)) Then
                        File.Copy(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & objReader2(5), Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & objReader2(4) & "\" & objReader2(5))
                        DataGridView25(2, riga).Style.BackColor = Color.GreenYellow
                    Else
                        DataGridView25(2, riga).Style.BackColor = Color.Red
                    End If
                Else
                    DataGridView25(2, riga).Style.BackColor = Color.GreenYellow
                End If
            Next
            objReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds DataGridView24 with ID, IDPdA and Descrizione. It creates the package folder for
    ''' any IDPdA that lacks one, and sets column 3 to "SI" or "NO". Afterwards it closes the
    ''' connection and refreshes the file grid for the selected package.
    ''' </summary>
    Private Sub AggiornaListaPdA()
        DataGridView24.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim rowcount As Integer
        Dim var As Object = "SELECT Count(*) FROM PdAPA12"
        Dim objCmd As OleDb.OleDbCommand = New _
        OleDb.OleDbCommand(var, objConnection)
        Dim objReader As OleDb.OleDbDataReader = objCmd.ExecuteReader
        objReader.Read()
        rowcount = objReader(0)
        objReader.Close()
        If rowcount > 0 Then
            var = "SELECT * FROM PdAPA12"
            Dim objCmd2 As OleDb.OleDbCommand = New _
            OleDb.OleDbCommand(var, objConnection)
            Dim objReader2 As OleDb.OleDbDataReader = objCmd2.ExecuteReader
            For riga = 0 To rowcount - 1
                objReader2.Read()
                DataGridView24.Rows.Add(1)
                DataGridView24(0, riga).Value = objReader2(0)
                DataGridView24(1, riga).Value = objReader2(1)
                If Not Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & objReader2(1) & "\") Then Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & objReader2(1) & "\")
                DataGridView24(2, riga).Value = objReader2(2)
                ' A package counts as closed ("SI") when some iPDAPA12 row has IDiPdAPA12 equal to
                ' its IDPdA. Button87 refuses packages marked this way.
                var = "SELECT Count(*) FROM iPDAPA12 WHERE IDiPdAPA12='" & objReader2(1).ToString.Replace("'", "''") & "'"
                Dim objCmd10 As OleDb.OleDbCommand = New _
                OleDb.OleDbCommand(var, objConnection)
                Dim objReader10 As OleDb.OleDbDataReader = objCmd10.ExecuteReader
                objReader10.Read()
                Dim iCount As Integer = objReader10(0)
                objReader10.Close()
                If iCount > 0 Then
                    DataGridView24(3, riga).Value = "SI"
                Else
                    DataGridView24(3, riga).Value = "NO"
                End If
            Next
            objReader2.Close()
            ' The first row is highlighted after a reload, so the file grid that follows has a
            ' package to show.
            DataGridView24.ClearSelection()
            DataGridView24.Rows(0).Selected = True
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        AggiornaListaFilePdA()
    End Sub
    ''' <summary>
    ''' Creates a new package from TextBox364 (ID) and TextBox361 (description).
    ''' </summary>
    Private Sub Button92_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button92.Click
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The ID becomes a folder name under PdA, so path separators are rejected before any
        ' database work.
        If TextBox364.Text.Contains("\") Or TextBox364.Text.Contains("/") Then
            MsgBox("Caratteri \ o / non ammessi.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If TextBox364.Text = "" Or TextBox361.Text = "" Then
            MsgBox("Inserire un ID ed una Descrizione.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        'AGGIUNTA DEL PdA
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Duplicate IDs are refused by counting existing rows first. The reader and connection are
        ' closed on that early exit.
        Dim var As Object = "SELECT Count(*) FROM PdAPA12 WHERE IDPdA='" & TextBox364.Text.Replace("'", "''") & "'"
        Dim objCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(var, objConnection)
        Dim objReader As OleDb.OleDbDataReader = objCmd.ExecuteReader
        objReader.Read()
        If objReader(0) > 0 Then
            MsgBox("Valore ID già in uso.", MsgBoxStyle.Critical)
            objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Exit Sub
        End If
        objReader.Close()
        var = "INSERT INTO PdAPA12 (IDPdA,Descrizione) VALUES ('" & TextBox364.Text.Replace("'", "''") & "','" & TextBox361.Text.Replace("'", "''") & "')"
        Dim objCmd4 As New OleDb.OleDbCommand(var, objConnection)
        Dim objAdapter15 As OleDb.OleDbDataAdapter = objCmd4.ExecuteScalar()
        ' The folder is created right after the INSERT. AggiornaListaPdA would also create it on
        ' reload if it were missing.
        Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox364.Text & "\")
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        AggiornaListaPdA()
    End Sub
    Private Sub Button85_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button85.Click
        ' Editing is refused once an iPDAPA12 row references this package. The row updated is the
        ' current grid row.
        If MsgBox("Modificare i dati del PdAPA12 ID:" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim var As Object = "SELECT Count(*) FROM iPDAPA12 WHERE IDPdA='" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
            Dim objCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(var, objConnection)
            Dim objReader As OleDb.OleDbDataReader = objCmd.ExecuteReader
            objReader.Read()
            If objReader(0) > 0 Then
                MsgBox("PdA già chiuso. Impossibile modificare.", MsgBoxStyle.Critical)
                objReader.Close()
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                Exit Sub
            End If
            objReader.Close()
            ' Only Descrizione changes. IDPdA is left untouched, so the package folder name and
            ' FileGruppoPA12 links stay valid. Parameters bind by position: description first,
            ' then the numeric ID.
            var = "UPDATE PdAPA12 SET Descrizione=? WHERE ID=?"
            Dim objCmd3 As New OleDb.OleDbCommand(var, objConnection)
            objCmd3.Parameters.AddWithValue("?", TextBox361.Text)
            ' The numeric ID is taken from column 0 of the current grid row.
            objCmd3.Parameters.AddWithValue("?", CInt(DataGridView24(0, DataGridView24.CurrentRow.Index).Value))
            Dim objAdapter As OleDb.OleDbDataAdapter = objCmd3.ExecuteScalar
        End If
        ' The grid is reloaded whether or not the user confirmed, discarding unsaved text edits in
        ' the grid.
        AggiornaListaPdA()
    End Sub
    ''' <summary>
    ''' Copies the package's ID, IDPdA and description into the edit boxes and refreshes its files.
    ''' TextBox369 is set before aggiornaCheck is called.
    ''' </summary>
    Private Sub DataGridView24_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView24.CellClick
        TextBox367.Text = DataGridView24(0, DataGridView24.CurrentRow.Index).Value
        TextBox364.Text = DataGridView24(1, DataGridView24.CurrentRow.Index).Value
        TextBox361.Text = DataGridView24(2, DataGridView24.CurrentRow.Index).Value
        AggiornaListaFilePdA()
        TextBox369.Text = DataGridView24(1, DataGridView24.CurrentRow.Index).Value
        aggiornaCheck()
    End Sub
    Private Sub DataGridView24_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView24.CellContentClick

    End Sub
    ''' <summary>
    ''' Same as a single click, except it calls VerificheStep with the IDPdA instead of refreshing
    ''' the file grid.
    ''' </summary>
    Private Sub DataGridView24_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView24.CellDoubleClick
        TextBox367.Text = DataGridView24(0, DataGridView24.CurrentRow.Index).Value
        TextBox364.Text = DataGridView24(1, DataGridView24.CurrentRow.Index).Value
        TextBox361.Text = DataGridView24(2, DataGridView24.CurrentRow.Index).Value
        TextBox369.Text = DataGridView24(1, DataGridView24.CurrentRow.Index).Value
        VerificheStep(TextBox369.Text)
        aggiornaCheck()
    End Sub
    Private Sub VerificheStep(ByVal IDnum As String)
    End Sub
    ''' <summary>
    ''' Deletes the current package's PdAPA12 row unless an iPDAPA12 row already references it by
    ''' IDPdA. Only that row is deleted here; the package folder and its FileGruppoPA12 rows are not
    ''' touched by this code.
    ''' </summary>
    Private Sub Button83_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button83.Click
        If MsgBox("Eliminare i dati del PdAPA12 ID:" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim var As Object = "SELECT Count(*) FROM iPDAPA12 WHERE IDPdA='" & DataGridView24(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
            Dim objCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(var, objConnection)
            Dim objReader As OleDb.OleDbDataReader = objCmd.ExecuteReader
            objReader.Read()
            If objReader(0) > 0 Then
                MsgBox("PdA già chiuso. Impossibile Eliminare.", MsgBoxStyle.Critical)
                objReader.Close()
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                Exit Sub
            End If
            objReader.Close()
            var = "DELETE FROM PdAPA12 WHERE ID=?"
            Dim objCmd3 As New OleDb.OleDbCommand(var, objConnection)
            ' The row deleted is the current grid row, the one named in the prompt.
            objCmd3.Parameters.AddWithValue("?", CInt(DataGridView24(0, DataGridView24.CurrentRow.Index).Value))
            Dim objAdapter As OleDb.OleDbDataAdapter = objCmd3.ExecuteScalar
        End If
        AggiornaListaPdA()
    End Sub
    ''' <summary>
    ''' Closes the current package once every precondition holds. CheckBox68 must be checked and the
    ''' "SI" gate passed. Column 3 must not already be "SI", and TextBox368 must hold an ID.
    ''' </summary>
    Private Sub Button87_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button87.Click
        If CheckBox68.Checked = False Then
            MsgBox("Il PdAPA12 non risulta 'Archiviato'.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Not Principale.TextBox7.Text = "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo 'Fatturazione Plus'.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If DataGridView24(3, DataGridView24.CurrentRow.Index).Value = "SI" Then
            MsgBox("il PdAPA12 è già stato chiuso!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If TextBox368.Text = "" Then
            MsgBox("Inserire l'ID del iDpA.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim var As Object = "SELECT count(*) FROM iPDAPA12 WHERE ID=?"
        Dim objCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(var, objConnection)
        ' CInt throws on non-numeric text, for example "abc". That happens after the connection
        ' has been opened.
        objCmd.Parameters.AddWithValue("?", CInt(TextBox368.Text))
        Dim objReader As OleDb.OleDbDataReader = objCmd.ExecuteReader
        objReader.Read()
        Dim iCount As Integer = objReader(0)
        objReader.Close()

        ' The package lookup uses TextBox369, the IDPdA copied there by the grid click handlers,
        ' matched against PdAPA12ID.
        var = "SELECT count(*) FROM iPDAPA12 WHERE PdAPA12ID=?"
        Dim objCmd2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(var, objConnection)
        objCmd2.Parameters.AddWithValue("?", TextBox369.Text)
        Dim objReader2 As OleDb.OleDbDataReader = objCmd2.ExecuteReader
        objReader2.Read()
        Dim iCount2 As Integer = objReader2(0)
        objReader2.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The package check wins over the ID check. With iCount2=1 the package message shows
        ' whatever iCount is, and ChiudiPDAPA12 runs only when both counts are 0. The connection
        ' is already closed when it runs.
        If iCount2 > 0 Then
            MsgBox("L'iPDAPA12 relativo a questo PdAPA12 è già stato generato", vbExclamation)
        Else
            If iCount > 0 Then
                MsgBox("L'iPDAPA12 indicato è già stato generato", vbExclamation)
            Else
                ChiudiPDAPA12()
                aggiornaCheck()
                AggiornaListaiPDAPA12()
            End If
        End If
    End Sub
#End Region
End Class
