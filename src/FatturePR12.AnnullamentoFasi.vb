' Steps a PdAPR12 record and its iPDAPR12 companion back through their processing stages, and
' refreshes the grids that list iPDAPR12 records and their files. The stages run in order: PdAPR12
' archived (CheckBox68), closed (CheckBox69), signed (CheckBox70), marked (CheckBox71), iPDAPR12
' archived (CheckBox72). Each undo button checks that its own stage is set and, where there is
' one, that the next stage is clear. It then calls a helper that resets the stage's columns and,
' where a file belongs to the stage, deletes it from disk, and finally calls aggiornaCheck. All
' database work shares objConnection, which each method opens if closed and closes when done.
' Files live under PercorsoDati\ArchivioFtPR12\iPDAPR12\<folder>\, with the folder name taken from
' a text box or a record column.
Imports System.Data.OleDb
Imports System.net.Mail



Imports System.IO
Imports Microsoft.Office.Interop
Imports It.SICEInvio
Imports System.Data
Imports System.Data.Odbc
Imports System.Xml

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    '************** ANNULLAMENTO DEI PASSAGGI ******************
    Private Sub Button99_Click(sender As Object, e As EventArgs) Handles Button99.Click
        ' Archiving can be undone only while the record is archived and not yet closed, because
        ' closing depends on it; the four later buttons repeat this guard with the next pair of
        ' checkboxes.
        If CheckBox68.Checked = False Then
            MsgBox("Il PdAPR12 selezionato non è stato Archiviato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If CheckBox69.Checked = True Then
            MsgBox("Impossibile procedere. il PdAPR12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' aggiornaCheck is called only after the helper has written the change and closed the
        ' connection.
        CancArchiviato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Resets the PdAPR12 row whose ID is in TextBox367 to not archived, blanking the archive name.
    ''' </summary>
    Private Sub CancArchiviato()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdDB As OleDbCommand
        Dim dtaDB As OleDbDataAdapter
        sSQL = "UPDATE PdAPR12 SET NomeArchivio='',Archiviato='NO' WHERE ID=?"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        ' OleDb binds ? markers by position, so the parameter name here is only a label; the
        ' single value fills the single marker.
        cmdDB.Parameters.AddWithValue("ID", TextBox367.Text)
        ' The update happens when the command runs; the returned value plays no further part.
        dtaDB = cmdDB.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button103_Click(sender As Object, e As EventArgs) Handles Button103.Click
        If CheckBox69.Checked = False Then
            MsgBox("Il PdAPR12 selezionato non è stato Chiuso.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If CheckBox70.Checked = True Then
            MsgBox("Impossibile procedere. il PdAPR12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        CancChiusura()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Reopens a closed PdAPR12. It deletes the generated XML from the folder named by TextBox368,
    ''' sets Chiuso to 'NO' on the PdAPR12 row with ID TextBox367, then removes the iPDAPR12 rows
    ''' linked to it through PdAPR12ID.
    ''' </summary>
    Private Sub CancChiusura()
        ' With TextBox368 = "7", the file is
        ' PercorsoDati\ArchivioFtPR12\iPDAPR12\7\iPDAPR12_7.xml; when it is absent, this step does
        ' nothing.
        If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox368.Text & "\iPDAPR12_" & TextBox368.Text & ".xml") Then
            File.Delete(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox368.Text & "\iPDAPR12_" & TextBox368.Text & ".xml")
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdDB As OleDbCommand
        Dim dtaDB As OleDbDataAdapter
        'Cancella PdAPR12
        sSQL = "UPDATE PdAPR12 SET Chiuso='NO' WHERE ID=?"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        cmdDB.Parameters.AddWithValue("ID", TextBox367.Text)
        dtaDB = cmdDB.ExecuteScalar
        'Cancella iPDAPR12
        sSQL = "DELETE iPDAPR12 WHERE PdAPR12ID=?"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        cmdDB.Parameters.AddWithValue("PdAPR12ID", TextBox367.Text)
        dtaDB = cmdDB.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button104_Click(sender As Object, e As EventArgs) Handles Button104.Click
        If CheckBox70.Checked = False Then
            MsgBox("L'iPDAPR12 selezionato non è stato Firmato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If CheckBox71.Checked = True Then
            MsgBox("Impossibile procedere. L'iPDAPR12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        CanciFirmato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Undoes the signing of the iPDAPR12 whose ID is in TextBox373: it deletes the signed file
    ''' from the folder named by TextBox371 and resets Firmato, FileFirmato and NomeFileFirmato.
    ''' </summary>
    Private Sub CanciFirmato()
        'Cancella FileFirmato e NomeFileFirmato
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdDB As OleDbCommand
        Dim cmdDB2 As OleDbCommand
        Dim dtaDB As OleDbDataAdapter
        Dim dtrDB2 As OleDbDataReader
        Dim NomeFileFirmato As String
        ' The stored file name is read before the UPDATE below blanks it. Without it, the file on
        ' disk could not be found. If no row has this ID, the reader and connection are closed and
        ' nothing is deleted or updated.
        sSQL = "SELECT NomeFileFirmato FROM iPDAPR12 WHERE ID=?"
        cmdDB2 = New OleDbCommand(sSQL, objConnection)
        cmdDB2.Parameters.AddWithValue("ID", TextBox373.Text)
        dtrDB2 = cmdDB2.ExecuteReader
        If Not dtrDB2.Read() Then
            dtrDB2.Close()
            objConnection.Close()
            Exit Sub
        End If
        NomeFileFirmato = dtrDB2.Item(0).ToString
        dtrDB2.Close()
        ' The path joins TextBox371 with the stored bare name rather than using FileFirmato; with
        ' folder "7" and name "a.p7m", it matches the full path that Button108 stored for the same
        ' folder.
        If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & NomeFileFirmato) Then
            File.Delete(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & NomeFileFirmato)
        End If
        sSQL = "UPDATE iPDAPR12 SET Firmato='NO',FileFirmato='',NomeFileFirmato='' WHERE ID=?"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        cmdDB.Parameters.AddWithValue("ID", TextBox373.Text)
        dtaDB = cmdDB.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button105_Click(sender As Object, e As EventArgs) Handles Button105.Click
        If CheckBox71.Checked = False Then
            MsgBox("L'iPDAPR12 selezionato non è stato Marcato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If CheckBox72.Checked = True Then
            MsgBox("Impossibile procedere. L'iPDAPR12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        CanciMarcato()
        aggiornaCheck()

    End Sub

    ''' <summary>
    ''' Undoes the marking stage in the same way as CanciFirmato does for signing, and also blanks
    ''' MarcaturaTemporale2, the 1-or-2 value written by Button109.
    ''' </summary>
    Private Sub CanciMarcato()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdDB As OleDbCommand
        Dim cmdDB2 As OleDbCommand
        Dim dtaDB As OleDbDataAdapter
        Dim dtrDB2 As OleDbDataReader
        Dim NomeFileMarcato As String
        ' The stored name is read before the UPDATE below blanks it, because the file on disk is
        ' located from it.
        sSQL = "SELECT NomeFileMarcato FROM iPDAPR12 WHERE ID=?"
        cmdDB2 = New OleDbCommand(sSQL, objConnection)
        cmdDB2.Parameters.AddWithValue("ID", TextBox373.Text)
        dtrDB2 = cmdDB2.ExecuteReader
        dtrDB2.Read()
        NomeFileMarcato = dtrDB2.Item(0).ToString
        dtrDB2.Close()
        If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & NomeFileMarcato) Then
            File.Delete(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & NomeFileMarcato)
        End If
        ' The row is reset only after the file step, on the same connection.
        sSQL = "UPDATE iPDAPR12 SET MarcaturaTemporale2='',Marcato='NO',FileMarcato='',NomeFileMarcato='' WHERE ID=?"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        cmdDB.Parameters.AddWithValue("ID", TextBox373.Text)
        dtaDB = cmdDB.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps TextBox372 equal to TextBox370 on every change to TextBox370.
    ''' </summary>
    Private Sub TextBox370_TextChanged(sender As Object, e As EventArgs) Handles TextBox370.TextChanged
        TextBox372.Text = TextBox370.Text
    End Sub

    Private Sub Button106_Click(sender As Object, e As EventArgs) Handles Button106.Click
        ' This button undoes the last stage, so it has no later checkbox to guard against.
        If CheckBox72.Checked = False Then
            MsgBox("Il PdAPR12 selezionato non è stato Archiviato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        CanciArchiviato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Same reset as CancArchiviato, but on the iPDAPR12 table and keyed by TextBox373 instead of
    ''' TextBox367.
    ''' </summary>
    Private Sub CanciArchiviato()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdDB As OleDbCommand
        Dim dtaDB As OleDbDataAdapter
        sSQL = "UPDATE iPDAPR12 SET NomeArchivio='',Archiviato='NO' WHERE ID=?"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        cmdDB.Parameters.AddWithValue("ID", TextBox373.Text)
        dtaDB = cmdDB.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    '************** AGGIORNAMENTO LISTE iPDAPR12 e FILE iPDAPR12 ******************
    Private Sub AggiornaListaiPDAPR12()
        ' Rebuilds DataGridView26 from every iPDAPR12 row, then refreshes the file list for the
        ' selected row. Rows are counted first and that count drives the reads; with a count of 3,
        ' the loop reads three times and fills grid rows 0 to 2.
        DataGridView26.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'Verifica il numero di iPDAPR12
        Dim sSQL As String
        Dim cmdDB As OleDbCommand
        Dim dtrDB As OleDbDataReader
        Dim NiPDAPR12 As Integer
        sSQL = "SELECT Count(*) FROM iPDAPR12"
        cmdDB = New OleDbCommand(sSQL, objConnection)
        dtrDB = cmdDB.ExecuteReader
        dtrDB.Read()
        ' Count(*) returns a single value, which is converted to Integer here; a count of zero
        ' skips loading, so the grid stays empty.
        NiPDAPR12 = dtrDB.Item(0)
        dtrDB.Close()
        If NiPDAPR12 > 0 Then
            'Carica le iPDAPR12
            sSQL = "SELECT * FROM iPDAPR12"
            Dim cmdLoc As New OleDbCommand(sSQL, objConnection)
            Dim dtrLoc As OleDbDataReader
            dtrLoc = cmdLoc.ExecuteReader
            For o As Integer = 0 To NiPDAPR12 - 1
                dtrLoc.Read()
                DataGridView26.Rows.Add(1)
                ' Grid columns 0 and 1 take record ordinals 0 and 1, the ID and the folder name;
                ' columns 2 and 3 take ordinals 5 and 18.
                DataGridView26.Item(0, o).Value = dtrLoc.Item(0)
                DataGridView26.Item(1, o).Value = dtrLoc.Item(1)
                ' Creates each record's folder if missing, so the XML rewrite and file copies
                ' elsewhere in this file have a target directory.
                If Not IO.Directory.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & dtrLoc.Item(1) & "\") Then
                    IO.Directory.CreateDirectory(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & dtrLoc.Item(1) & "\")
                End If
                DataGridView26.Item(2, o).Value = dtrLoc.Item(5)
                DataGridView26.Item(3, o).Value = dtrLoc.Item(18)

            Next
            dtrLoc.Close()
            DataGridView26.ClearSelection()
            ' Selects the first row after clearing any previous selection; this is reached only
            ' when at least one row was loaded.
            DataGridView26.Rows(0).Selected = True
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Called after the connection is closed, because the file list opens it again itself.
        AggiornaListaFileiPDAPR12()
    End Sub

    ''' <summary>
    ''' Builds a four-row DataGridView27 for the selected record: row 0 for the generated XML, 1 for
    ''' the signed file, 2 for the marked file, 3 for the zip. Column 2 of each row is coloured
    ''' GreenYellow when the file exists and Red when it does not.
    ''' </summary>
    Private Sub AggiornaListaFileiPDAPR12()
        DataGridView27.Rows.Clear()
        If DataGridView26.RowCount = 0 Then
            Exit Sub
        End If
        ' Reading CurrentRow.Index throws when no row is current; the catch turns that into an
        ' early exit before the connection is opened.
        Try
            Dim RigaCorrente As Integer = DataGridView26.CurrentRow.Index
        Catch ex As Exception
            Exit Sub
        End Try
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdLoc1 As OleDbCommand
        Dim cmdLoc2 As OleDbCommand
        Dim dtrLoc1 As OleDbDataReader
        Dim dtrLoc2 As OleDbDataReader
        Dim NFatture As Integer
        sSQL = ""
        ' A selected ID with no matching row closes the connection and leaves the file grid empty.
        sSQL = "SELECT Count(*) FROM iPDAPR12 WHERE ID=?"
        cmdLoc2 = New OleDbCommand(sSQL, objConnection)
        cmdLoc2.Parameters.AddWithValue("ID", DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value)
        dtrLoc2 = cmdLoc2.ExecuteReader
        dtrLoc2.Read()
        NFatture = dtrLoc2.Item(0)
        dtrLoc2.Close()
        If NFatture = 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub
        End If
        sSQL = ""
        sSQL = "SELECT FileFirmato,FileMarcato,Zippato,NomeFileFirmato,NomeFileMarcato FROM iPDAPR12 WHERE ID=?"
        cmdLoc1 = New OleDbCommand(sSQL, objConnection)
        cmdLoc1.Parameters.AddWithValue("ID", DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value)
        dtrLoc1 = cmdLoc1.ExecuteReader
        dtrLoc1.Read()
        DataGridView27.Rows.Add(1)
        ' Row 0 checks a path built from TextBox371 rather than a stored column; when the file is
        ' missing, only the colour is set and the ID and path cells stay empty.
        If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\iPDAPR12_" & TextBox371.Text & ".xml") Then
            DataGridView27.Item(0, 0).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 0).Value = My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\iPDAPR12_" & TextBox371.Text & ".xml"
            DataGridView27.Item(2, 0).Value = "iPDAPR12_" & TextBox371.Text & ".xml"
            DataGridView27.Item(2, 0).Style.BackColor = Color.GreenYellow
        Else
            DataGridView27.Item(2, 0).Style.BackColor = Color.Red
        End If
        ' Rows 1 and 2 test the full paths stored in FileFirmato and FileMarcato and show the bare
        ' names; each row has its own Try, so a failure in one still lets the later rows be built.
        Try
            DataGridView27.Rows.Add(1)
            DataGridView27.Item(0, 1).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 1).Value = dtrLoc1.Item(0).ToString
            If File.Exists(dtrLoc1.Item(0).ToString) Then
                DataGridView27.Item(2, 1).Value = dtrLoc1.Item(3).ToString
                DataGridView27.Item(2, 1).Style.BackColor = Color.GreenYellow
            Else
                DataGridView27.Item(2, 1).Style.BackColor = Color.Red
            End If
        Catch ex As Exception

        End Try
        Try
            DataGridView27.Rows.Add(1)
            DataGridView27.Item(0, 2).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 2).Value = dtrLoc1.Item(1).ToString
            If File.Exists(dtrLoc1.Item(1).ToString) Then
                DataGridView27.Item(2, 2).Value = dtrLoc1.Item(4).ToString
                DataGridView27.Item(2, 2).Style.BackColor = Color.GreenYellow
            Else
                DataGridView27.Item(2, 2).Style.BackColor = Color.Red
            End If
        Catch ex As Exception

        End Try
        Try
            DataGridView27.Rows.Add(1)
            DataGridView27.Item(0, 3).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 3).Value = dtrLoc1.Item(2).ToString
            ' Zippato holds a name inside the ZIP subfolder. Column 1 of row 3 keeps that bare
            ' name, which Button111 reads back, and column 2 gets the full path when the file
            ' exists.
            If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\ZIP\" & dtrLoc1.Item(2).ToString) Then
                DataGridView27.Item(2, 3).Value = My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\ZIP\" & dtrLoc1.Item(2).ToString
                DataGridView27.Item(2, 3).Style.BackColor = Color.GreenYellow
            Else
                DataGridView27.Item(2, 3).Style.BackColor = Color.Red
            End If
        Catch ex As Exception

        End Try
        ' The reader is closed before the connection, after all four rows are built.
        dtrLoc1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the FileXML text of the record selected in DataGridView26 to
    ''' iPDAPR12_&lt;folder&gt;.xml in the folder named by TextBox371.
    ''' </summary>
    Private Sub Button107_Click(sender As Object, e As EventArgs) Handles Button107.Click
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String
        Dim cmdLoc As OleDbCommand
        Dim dtrLoc As OleDbDataReader
        sSQL = "SELECT FileXML FROM iPDAPR12 WHERE ID=?"
        cmdLoc = New OleDbCommand(sSQL, objConnection)
        cmdLoc.Parameters.AddWithValue("ID", DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value)
        dtrLoc = cmdLoc.ExecuteReader
        Try
        dtrLoc.Read()
        ' The existing file is deleted first because AppendAllText would otherwise add the text
        ' after the old content instead of replacing it.
        If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\iPDAPR12_" & TextBox371.Text & ".xml") Then
            File.Delete(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\iPDAPR12_" & TextBox371.Text & ".xml")
        End If
        IO.File.AppendAllText(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\iPDAPR12_" & TextBox371.Text & ".xml", dtrLoc.Item(0))
        Finally
        ' Runs even if the read or write throws, so the reader and shared connection are not left
        ' open.
        dtrLoc.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Copies the signed file the user picks into the record's folder, overwriting any file of the
    ''' same name, then marks the row signed with its full path and bare name. The dialog title
    ''' shows grid column 3, the record's ordinal 18.
    ''' </summary>
    Private Sub Button108_Click_1(sender As Object, e As EventArgs) Handles Button108.Click
        OpenFileDialog1.Title = "Selezionare il file firmato dall'archivio " & DataGridView26.Item(3, DataGridView26.CurrentRow.Index).Value & "."
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If File.Exists(OpenFileDialog1.FileName) Then
                Dim path As String = OpenFileDialog1.FileName
                ' The copy comes before the update, so a failed copy throws before the database is
                ' touched.
                File.Copy(path, My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName, True)
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                Dim sSQL As String
                Dim cmdLoc As OleDbCommand
                Dim dtaLoc As OleDbDataAdapter
                sSQL = "UPDATE iPDAPR12 SET Firmato='SI',FileFirmato=?,NomeFileFirmato=? WHERE ID=?"
                cmdLoc = New OleDbCommand(sSQL, objConnection)
                cmdLoc.Parameters.AddWithValue("FileFirmato", My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName)
                cmdLoc.Parameters.AddWithValue("NomeFileFirmato", OpenFileDialog1.SafeFileName)
                ' Values are added in marker order, FileFirmato, NomeFileFirmato, ID, because
                ' OleDb matches them by position.
                cmdLoc.Parameters.AddWithValue("ID", TextBox373.Text)
                dtaLoc = cmdLoc.ExecuteScalar
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
    End Sub

    Private Sub Button109_Click(sender As Object, e As EventArgs) Handles Button109.Click
        ' MT becomes 1 when the user says the signed and marked files coincide, otherwise it stays
        ' 2; answering No stores "2" in MarcaturaTemporale2.
        Dim MT As Integer = 2
        If MsgBox("Il File Firmato ed il File Marcato coincidono?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MT = 1
        End If
        OpenFileDialog1.Title = "Selezionare il file Marcato dall'archivio " & DataGridView26.Item(3, DataGridView26.CurrentRow.Index).Value & "."
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If File.Exists(OpenFileDialog1.FileName) Then
                Dim path As String = OpenFileDialog1.FileName
                ' As for the signed file, the copy overwrites a same-named file and runs before
                ' the update.
                File.Copy(path, My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName, True)
                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If
                Dim sSQL As String
                Dim cmdLoc As OleDbCommand
                Dim dtaLoc As OleDbDataAdapter
                ' Four markers are filled in order below: the MT text, full path, bare name, then
                ' the ID from TextBox373.
                sSQL = "UPDATE iPDAPR12 SET MarcaturaTemporale2=?,Marcato='SI',FileMarcato=?,NomeFileMarcato=? WHERE ID=?"
                cmdLoc = New OleDbCommand(sSQL, objConnection)
                cmdLoc.Parameters.AddWithValue("MarcaturaTemporale2", CStr(MT))
                cmdLoc.Parameters.AddWithValue("FileMarcato", My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName)
                cmdLoc.Parameters.AddWithValue("NomeFileMarcato", OpenFileDialog1.SafeFileName)
                cmdLoc.Parameters.AddWithValue("ID", TextBox373.Text)
                dtaLoc = cmdLoc.ExecuteScalar
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Zips the selected iPDAPR12 through Zip2 unless a folder is missing or the zip already
    ''' exists.
    ''' </summary>
    Private Sub Button111_Click(sender As Object, e As EventArgs) Handles Button111.Click
        If TextBox371.Text = "" Then
            MsgBox("Nessun iPDAPR12 selezionato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' Row 3, column 1 of DataGridView27 holds the Zippato name written by
        ' AggiornaListaFileiPDAPR12. With Zippato "x.zip" and folder "7", the check looks for
        ' ...\iPDAPR12\7\ZIP\x.zip.
        If File.Exists(My.Forms.Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox371.Text & "\ZIP\" & DataGridView27.Item(1, 3).Value) Then
            MsgBox("L'iPDAPR12 selezionato è già stato portato in formato Zip.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        Zip2()
    End Sub
End Class
