' Lets a user undo, one stage at a time, the processing stages of a PdAPA12 record and its
' iPDAPA12 record (archived, closed, signed, marked, archived), and attach the signed and marked
' files to the iPDAPA12 record. Each undo button checks that its stage checkbox is set and that
' the next one is not, across the chain CheckBox68 to CheckBox72, so only the latest stage can be
' reverted. It then calls a Canc* routine that updates the database and removes files, followed by
' aggiornaCheck. Every database routine shares objConnection, opening it only if it is closed and
' closing it before returning. TextBox367 and TextBox373 supply the record IDs, while TextBox368
' and TextBox371 name the folder under ArchivioFtPA12\iPDAPA12 that holds the files.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Undoing the archive stage requires CheckBox68 to be set and CheckBox69, the following stage,
    ''' to be clear; otherwise a message is shown and nothing changes.
    ''' </summary>
    Private Sub Button99_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button99.Click
        If CheckBox68.Checked = False Then
            MsgBox("Il PdAPA12 selezionato non è stato Archiviato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If CheckBox69.Checked = True Then
            MsgBox("Impossibile procedere. il PdAPA12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        CancArchiviato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Clears the archive name and sets Archiviato to 'NO' on the PdAPA12 row whose ID is in
    ''' TextBox367; no file on disk is touched.
    ''' </summary>
    Private Sub CancArchiviato()
        ' Opening the connection only when it is closed lets this run whatever state the shared
        ' connection is in; the matching close at the end leaves it closed for the next routine.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim sql As String
        Dim da As System.Data.OleDb.OleDbDataAdapter

        sql = "UPDATE PdAPA12 SET NomeArchivio='',Archiviato='NO' WHERE ID=?"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        ' OleDb binds '?' placeholders by position, not by name, so "@ID" is only a label and the
        ' order of AddWithValue calls must match the order of the '?' marks.
        cmd.Parameters.AddWithValue("@ID", TextBox367.Text)
        da = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Undoing the close requires CheckBox69 to be set and CheckBox70, the signed stage, to be
    ''' clear.
    ''' </summary>
    Private Sub Button103_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button103.Click
        If CheckBox69.Checked = False Then
            MsgBox("Il PdAPA12 selezionato non è stato Chiuso.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If CheckBox70.Checked = True Then
            MsgBox("Impossibile procedere. il PdAPA12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        CancChiusura()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Removes the XML file generated at closing, then marks the PdAPA12 row as not closed and
    ''' deletes its iPDAPA12 rows.
    ''' </summary>
    Private Sub CancChiusura()
        ' Example: with TextBox368 = "15", the file checked and deleted is
        ' PercorsoDati\ArchivioFtPA12\iPDAPA12\15\iPDAPA12_15.xml.
        If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox368.Text & "\iPDAPA12_" & TextBox368.Text & ".xml") Then
            File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox368.Text & "\iPDAPA12_" & TextBox368.Text & ".xml")
        End If

        ' The file is deleted before the connection opens, so the disk change has already happened
        ' if the statements below fail.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        sql = "UPDATE PdAPA12 SET Chiuso='NO' WHERE ID=?"
        Dim cmd As New OleDb.OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@ID", TextBox367.Text)
        Dim da As OleDb.OleDbDataAdapter = cmd.ExecuteScalar()

        ' Deletes every iPDAPA12 row whose PdAPA12ID matches the same TextBox367 value used in the
        ' UPDATE above.
        sql = "DELETE iPDAPA12 WHERE PdAPA12ID=?"
        Dim cmd1 As New OleDb.OleDbCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@PdAPA12ID", TextBox367.Text)
        Dim da1 As OleDb.OleDbDataAdapter = cmd1.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Undoing the signature requires CheckBox70 to be set and CheckBox71, the marked stage, to be
    ''' clear.
    ''' </summary>
    Private Sub Button104_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button104.Click
        If CheckBox70.Checked = False Then
            MsgBox("L'iPDAPA12 selezionato non è stato Firmato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If CheckBox71.Checked = True Then
            MsgBox("Impossibile procedere. L'iPDAPA12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        CanciFirmato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Deletes the signed file and clears the signature fields of the iPDAPA12 row whose ID is in
    ''' TextBox373.
    ''' </summary>
    Private Sub CanciFirmato()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim str As String
        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim dr As System.Data.OleDb.OleDbDataReader

        ' The stored file name must be read before the UPDATE below, because that statement blanks
        ' NomeFileFirmato.
        sql = "SELECT NomeFileFirmato FROM iPDAPA12 WHERE ID=?"
        cmd1 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@ID", TextBox373.Text)
        dr = cmd1.ExecuteReader()
        ' If no row matches, the reader and connection are closed and nothing is deleted or
        ' updated.
        If Not dr.Read() Then
            dr.Close()
            objConnection.Close()
            Exit Sub
        End If

        str = dr.Item(0).ToString
        dr.Close()

        ' The path is rebuilt from the TextBox371 folder plus the stored bare name; if that name
        ' is empty, the path ends in "\", File.Exists returns False for a directory, and nothing
        ' is deleted.
        If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & str) Then
            File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & str)
        End If
        sql = "UPDATE iPDAPA12 SET Firmato='NO',FileFirmato='',NomeFileFirmato='' WHERE ID=?"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@ID", TextBox373.Text)
        da = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Undoing the time-stamp mark requires CheckBox71 to be set and CheckBox72, the final archive
    ''' stage, to be clear.
    ''' </summary>
    Private Sub Button105_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button105.Click
        If CheckBox71.Checked = False Then
            MsgBox("L'iPDAPA12 selezionato non è stato Marcato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If CheckBox72.Checked = True Then
            MsgBox("Impossibile procedere. L'iPDAPA12 risulta in stato di lavorazione più avanzato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        CanciMarcato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Works like CanciFirmato for the marked file, and also blanks MarcaturaTemporale2, the value
    ''' Button109 writes as '1' or '2'.
    ''' </summary>
    Private Sub CanciMarcato()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim str As String
        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim dr As System.Data.OleDb.OleDbDataReader

        sql = "SELECT NomeFileMarcato FROM iPDAPA12 WHERE ID=?"
        cmd1 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@ID", TextBox373.Text)
        dr = cmd1.ExecuteReader()
        ' The result of Read is not checked; the value below is taken from the row the ID selects.
        dr.Read()

        str = dr.Item(0).ToString
        dr.Close()

        If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & str) Then
            File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & str)
        End If

        sql = "UPDATE iPDAPA12 SET MarcaturaTemporale2='',Marcato='NO',FileMarcato='',NomeFileMarcato='' WHERE ID=?"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@ID", TextBox373.Text)
        da = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps TextBox372 identical to TextBox370 on every edit.
    ''' </summary>
    Private Sub TextBox370_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox370.TextChanged
        TextBox372.Text = TextBox370.Text
    End Sub

    ''' <summary>
    ''' This is the last stage in the chain, so no later checkbox is tested before undoing it.
    ''' </summary>
    Private Sub Button106_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button106.Click
        If CheckBox72.Checked = False Then
            MsgBox("Il PdAPA12 selezionato non è stato Archiviato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        CanciArchiviato()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Clears the archive name and sets Archiviato to 'NO' on the iPDAPA12 row whose ID is in
    ''' TextBox373.
    ''' </summary>
    Private Sub CanciArchiviato()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim sql As String
        Dim da As System.Data.OleDb.OleDbDataAdapter

        sql = "UPDATE iPDAPA12 SET NomeArchivio='',Archiviato='NO' WHERE ID=?"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@ID", TextBox373.Text)
        da = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView26 from every iPDAPA12 row, making sure a folder exists for each, then
    ''' refreshes the file grid for the current row.
    ''' </summary>
    Private Sub AggiornaListaiPDAPA12()
        DataGridView26.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim dr1 As System.Data.OleDb.OleDbDataReader
        Dim i As Integer
        Dim Count As Integer

        ' The count is read first so the loop below knows how many rows to read from the second
        ' reader.
        sql = "SELECT Count(*) FROM iPDAPA12"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        dr = cmd.ExecuteReader
        dr.Read()
        Count = dr(0)
        dr.Close()
        If Count > 0 Then
            sql = "SELECT * FROM iPDAPA12"
            cmd1 = New System.Data.OleDb.OleDbCommand(sql, objConnection)
            dr1 = cmd1.ExecuteReader
            ' Example: with 3 rows in the table, Count = 3 and i runs 0 to 2, adding grid rows 0,
            ' 1 and 2 in reader order.
            For i = 0 To Count - 1
                dr1.Read()
                With DataGridView26
                    .Rows.Add(1)
                    ' Grid columns are filled from fields 0, 1, 5 and 18 of SELECT *, so this
                    ' mapping depends on the column order of the iPDAPA12 table.
                    .Item(0, i).Value = dr1(0)
                    .Item(1, i).Value = dr1(1)
                    ' Creates the folder named after field 1 under ArchivioFtPA12\iPDAPA12 if it
                    ' is missing, so later copies into that folder find it.
                    If Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & dr1(1) & "\") = False Then
                        Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & dr1(1) & "\")
                    End If
                    .Item(2, i).Value = dr1(5)
                    .Item(3, i).Value = dr1(18)
                End With
            Next
            dr1.Close()
            DataGridView26.ClearSelection()
            ' Only reached when Count > 0, so row 0 exists to be selected.
            DataGridView26.Rows.Item(0).Selected = True
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Runs after this routine has closed the connection; AggiornaListaFileiPDAPA12 opens it
        ' again itself.
        AggiornaListaFileiPDAPA12()
    End Sub

    ''' <summary>
    ''' Fills DataGridView27 with four rows for the current iPDAPA12 record: the generated XML, the
    ''' signed file, the marked file and the zip. Each name cell is green if the file exists and red
    ''' if it does not.
    ''' </summary>
    Private Sub AggiornaListaFileiPDAPA12()
        DataGridView27.Rows.Clear()
        Dim y As Integer
        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim dr1 As System.Data.OleDb.OleDbDataReader
        Dim Count As Integer

        If DataGridView26.RowCount = 0 Then
            Exit Sub
        End If

        ' CurrentRow can be Nothing; reading Index then throws, and the routine leaves with
        ' DataGridView27 empty.
        Try
            y = DataGridView26.CurrentRow.Index
        Catch ex As Exception
            Exit Sub
        End Try

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sql = ""
        ' If the ID shown in the grid no longer exists in the table, the routine closes the
        ' connection and leaves only the cleared grid.
        sql = "SELECT Count(*) FROM iPDAPA12 WHERE ID=?"

        cmd1 = New OleDb.OleDbCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@ID", DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value)
        dr1 = cmd1.ExecuteReader
        dr1.Read()
        Count = dr1(0)
        dr1.Close()

        If Count = 0 Then
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub
        End If

        sql = "SELECT FileFirmato,FileMarcato,Zippato,NomeFileFirmato,NomeFileMarcato FROM iPDAPA12 WHERE ID=?"
        cmd = New OleDb.OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@ID", DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value)
        dr = cmd.ExecuteReader
        dr.Read()
        ' Row 0 gets its ID and path only when the XML file exists; otherwise only the red colour
        ' is set.
        DataGridView27.Rows.Add(1)
        ' Example: with TextBox371 = "15", the file looked for is ...\iPDAPA12\15\iPDAPA12_15.xml.
        If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & TextBox371.Text & ".xml") Then
            DataGridView27.Item(0, 0).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 0).Value = Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & TextBox371.Text & ".xml"
            DataGridView27.Item(2, 0).Value = "iPDAPA12_" & TextBox371.Text & ".xml"
            DataGridView27.Item(2, 0).Style.BackColor = Color.GreenYellow
        Else
            DataGridView27.Item(2, 0).Style.BackColor = Color.Red
        End If
        ' Rows 1 to 3 are each built in their own Try with an empty Catch, so an error in one row
        ' leaves that row partly filled and the next rows are still built.
        Try
            DataGridView27.Rows.Add(1)
            DataGridView27.Item(0, 1).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 1).Value = dr(0).ToString
            ' FileFirmato holds the full destination path written by Button108, so it is tested
            ' directly, while the bare name from NomeFileFirmato is shown.
            If File.Exists(dr(0).ToString) Then
                DataGridView27.Item(2, 1).Value = dr(3).ToString
                DataGridView27.Item(2, 1).Style.BackColor = Color.GreenYellow
            Else
                DataGridView27.Item(2, 1).Style.BackColor = Color.Red
            End If
        Catch ex As Exception

        End Try

        Try
            DataGridView27.Rows.Add(1)
            DataGridView27.Item(0, 2).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            DataGridView27.Item(1, 2).Value = dr(1).ToString
            If File.Exists(dr(1).ToString) Then
                DataGridView27.Item(2, 2).Value = dr(4).ToString
                DataGridView27.Item(2, 2).Style.BackColor = Color.GreenYellow
            Else
                DataGridView27.Item(2, 2).Style.BackColor = Color.Red
            End If
        Catch ex As Exception

        End Try

        Try
            DataGridView27.Rows.Add(1)
            DataGridView27.Item(0, 3).Value = DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value
            ' Column 1 of row 3 holds the bare Zippato name, which Button111 reads back to test
            ' whether the zip already exists.
            DataGridView27.Item(1, 3).Value = dr(2).ToString
            ' Zip files sit in a ZIP subfolder of the record folder, unlike the signed and marked
            ' files.
            If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\ZIP\" & dr(2).ToString) Then
                DataGridView27.Item(2, 3).Value = Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\ZIP\" & dr(2).ToString
                DataGridView27.Item(2, 3).Style.BackColor = Color.GreenYellow
            Else
                DataGridView27.Item(2, 3).Style.BackColor = Color.Red
            End If
        Catch ex As Exception

        End Try
        ' The reader stays open until all four rows are built, because each row reads from it.
        dr.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Regenerates the iPDAPA12 XML file on disk from the FileXML column of the selected grid row.
    ''' </summary>
    Private Sub Button107_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button107.Click
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sql As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader

        sql = "SELECT FileXML FROM iPDAPA12 WHERE ID=?"
        cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@ID", DataGridView26.Item(0, DataGridView26.CurrentRow.Index).Value)
        dr = cmd.ExecuteReader
        Try
        dr.Read()

        ' The old file is deleted first because AppendAllText adds to an existing file; after the
        ' delete, the new file holds only the FileXML text.
        If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & TextBox371.Text & ".xml") Then
            File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & TextBox371.Text & ".xml")
        End If

        File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\iPDAPA12_" & TextBox371.Text & ".xml", dr(0))
        Finally
        ' Runs even when Read found no row and dr(0) threw, so the reader and connection are
        ' always released.
        dr.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick the signed file, copies it into the record folder, and marks the iPDAPA12
    ''' row as signed.
    ''' </summary>
    Private Sub Button108_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button108.Click
        OpenFileDialog1.Title = "Selezionare il file firmato dall'archivio " & DataGridView26.Item(3, DataGridView26.CurrentRow.Index).Value & "."
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim percorso As String
            If File.Exists(OpenFileDialog1.FileName) Then
                percorso = OpenFileDialog1.FileName

                Dim sql As String
                Dim cmd As System.Data.OleDb.OleDbCommand
                Dim da As System.Data.OleDb.OleDbDataAdapter

                ' The copy keeps the picked file's name and overwrites a file of the same name;
                ' for example, a file picked as C:\tmp\a.p7m becomes
                ' ...\iPDAPA12\<TextBox371>\a.p7m.
                File.Copy(percorso, Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName, True)

                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                ' The three '?' marks bind in order to the FileFirmato, NomeFileFirmato and ID
                ' parameters added below.
                sql = "UPDATE iPDAPA12 SET Firmato='SI',FileFirmato=?,NomeFileFirmato=? WHERE ID=?"

                cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
                ' The full path goes into FileFirmato, which AggiornaListaFileiPDAPA12 tests. The
                ' bare name goes into NomeFileFirmato, which CanciFirmato joins to the folder in
                ' order to delete the file.
                cmd.Parameters.AddWithValue("@FileFirmato", Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName)
                cmd.Parameters.AddWithValue("@NomeFileFirmato", OpenFileDialog1.SafeFileName)
                cmd.Parameters.AddWithValue("@ID", TextBox373.Text)
                da = cmd.ExecuteScalar()

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Works like Button108 for the time-stamp-marked file, and also records whether it is the same
    ''' file as the signed one.
    ''' </summary>
    Private Sub Button109_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button109.Click
        ' numerazione stays 2 unless the user answers Yes, which makes it 1; the question comes
        ' before the file dialog, so it is asked even if the dialog is then cancelled.
        Dim numerazione As Integer = 2
        If MsgBox("Il File Firmato ed il File Marcato coincidono?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            numerazione = 1
        End If
        OpenFileDialog1.Title = "Selezionare il file Marcato dall'archivio " & DataGridView26.Item(3, DataGridView26.CurrentRow.Index).Value & "."
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim percorso As String
            If File.Exists(OpenFileDialog1.FileName) Then
                percorso = OpenFileDialog1.FileName

                Dim sql As String
                Dim cmd As System.Data.OleDb.OleDbCommand
                Dim da As System.Data.OleDb.OleDbDataAdapter

                File.Copy(percorso, Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName, True)

                If objConnection.State = ConnectionState.Closed Then
                    objConnection.Open()
                End If

                ' numerazione is an Integer, so the text put into the SQL is '1' or '2';
                ' CanciMarcato blanks this field again.
                sql = "UPDATE iPDAPA12 SET MarcaturaTemporale2='" & numerazione & "',Marcato='SI',FileMarcato=?,NomeFileMarcato=? WHERE ID=?"

                cmd = New System.Data.OleDb.OleDbCommand(sql, objConnection)
                cmd.Parameters.AddWithValue("@FileMarcato", Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\" & OpenFileDialog1.SafeFileName)
                cmd.Parameters.AddWithValue("@NomeFileMarcato", OpenFileDialog1.SafeFileName)
                cmd.Parameters.AddWithValue("@ID", TextBox373.Text)
                da = cmd.ExecuteScalar()

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Starts zipping only when an iPDAPA12 folder is set and its zip does not already exist.
    ''' </summary>
    Private Sub Button111_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button111.Click
        If TextBox371.Text = "" Then
            MsgBox("Nessun iPDAPA12 selezionato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Reads the Zippato name that AggiornaListaFileiPDAPA12 placed in row 3, column 1 of
        ' DataGridView27. If that name is empty, the path ends in "\ZIP\", File.Exists returns
        ' False, and Zip2 runs.
        If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox371.Text & "\ZIP\" & DataGridView27.Item(1, 3).Value) Then
            MsgBox("L'iPDAPA12 selezionato è già stato portato in formato Zip.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Zip2()
    End Sub

End Class
