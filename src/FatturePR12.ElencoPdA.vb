' Manages archive packages (rows of PdAPR12) and the signed invoice files filed into them, using
' the shared OLE DB connection objConnection and folders under
' Principale.PercorsoDati\ArchivioFtPR12. A signed file is first copied into the File folder and
' recorded on the invoice row (Button81). It is then picked with Button88, copied into a package's
' PdA\<IDPdA> folder and recorded in FileGruppoPR12 (Button86). AggiornaListaPdA fills
' DataGridView24 with packages and marks each one closed or open, then calls AggiornaListaFilePdA,
' which fills DataGridView25 with the selected package's files. Most database steps open the
' connection only if it is closed and close it when they finish, so these methods can call one
' another in sequence.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button88 uses this to switch to TabPage31 once it has loaded the chosen file.
    ''' </summary>
    Friend WithEvents TabControl6 As System.Windows.Forms.TabControl

    ''' <summary>
    ''' Requires Principale.TextBox7 to read exactly "SI", then opens an external web page in the
    ''' system's default handler for web addresses.
    ''' </summary>
    Private Sub Button80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button80.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        Process.Start("http://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=visualizza_file_sdi")
    End Sub

    ''' <summary>
    ''' Column 16 of the current invoice row picks the case: "Esterna" only shows a message, an
    ''' empty value shows a different message, and any other value lets the user attach a file.
    ''' </summary>
    Private Sub Button81_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button81.Click
        Dim strSQL
        Dim command As OleDbCommand
        Dim dataset As OleDbDataAdapter

        Dim IDricevutoSelezionato As Integer
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Column 0 holds the numeric ID of the invoice row, used as the key of the UPDATE below.
        IDricevutoSelezionato = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value

        ' Both comparisons always run because And does not short-circuit, so a value such as
        ' "ArchivioX" passes both tests and reaches the file dialog.
        If DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value <> "Esterna" And DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value <> "" Then
            OpenFileDialog1.Title = "Selezionare il file firmato dall'archivio " & DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value & "."
            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                If File.Exists(OpenFileDialog1.FileName) Then
                    ' Overwrite is True, so choosing a file whose name already exists in the File
                    ' folder replaces the stored copy.
                    File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPR12\File\" & OpenFileDialog1.SafeFileName, True)

                    ' Only the bare file name (SafeFileName) is stored. Later steps rebuild the
                    ' full path by putting the File folder in front of it.
                    DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value = OpenFileDialog1.SafeFileName

                    ' Single quotes are doubled so that a name such as "d'Amico.xml.p7m" stays a
                    ' valid SQL string literal.
                    strSQL = "UPDATE FattureElettronichePR12 SET FileFirmato='" & DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value.ToString.Replace("'", "''") & "' WHERE ID=" & IDricevutoSelezionato
                    If objConnection.State = ConnectionState.Closed Then objConnection.Open()
                    command = New OleDbCommand(strSQL, objConnection)
                    dataset = command.ExecuteScalar

                    ' Reloads the invoice grid so that it shows the new FileFirmato value from the
                    ' database.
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
            If DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value = "Esterna" Then MsgBox("Richiedere la copia al proprio archiviatore.", MsgBoxStyle.Information)
            If DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value = "" Then MsgBox("Nessuna copia archiviata!!!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Same licence gate as Button80, then opens a second external page in the default handler.
    ''' </summary>
    Private Sub Button82_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button82.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        Process.Start("https://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=verifica_firma_sdi")
    End Sub

    ''' <summary>
    ''' Copies the selected invoice's ID and stored file name into TextBox366 and TextBox365.
    ''' Button86 later reads TextBox365 to know which file to file into a package.
    ''' </summary>
    Private Sub Button88_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button88.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        TextBox366.Text = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        TextBox365.Text = DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value

        TabControl6.SelectedTab = TabPage31
    End Sub

    ''' <summary>
    ''' Files the file named in TextBox365 into the package selected in DataGridView24, both on disk
    ''' and as a row in FileGruppoPR12.
    ''' </summary>
    Private Sub Button86_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button86.Click
        Dim strSQL
        Dim command As OleDbCommand
        Dim dataset As OleDbDataAdapter

        If DataGridView24.RowCount = 0 Then Exit Sub

        ' Refreshes the file list first. That call also closes the connection, so the connection
        ' is reopened just below.
        AggiornaListaFilePdA()

        If MsgBox("Inserire il file " & TextBox365.Text & " nell'archivio ID:" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Try
                ' The copy runs before the INSERT. It does not overwrite, so if the file is already
                ' in the package folder the exception is shown by the Catch and no row is inserted.
                File.Copy(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & TextBox365.Text, Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & "\" & TextBox365.Text)
                ' FileID is the file name with every ".xml" and ".p7m" removed, so
                ' "IT01_123.xml.p7m" becomes "IT01_123". FileImpronta is the fixed text 'SHA-256',
                ' while IDiPDAPR12 and Impronta start empty.
                strSQL = "INSERT INTO FileGruppoPR12 (IDiPDAPR12,FileID,FileImpronta,IDPdA,FileNome,Impronta) VALUES ('','" & TextBox365.Text.Replace(".xml", "").Replace(".p7m", "").Replace("'", "''") & "','SHA-256',?,'" & TextBox365.Text.Replace("'", "''") & "','')"
                command = New OleDbCommand(strSQL, objConnection)
                ' OLE DB binds "?" placeholders by position, so this single value fills the only
                ' placeholder, the IDPdA column.
                command.Parameters.AddWithValue("?", DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value)
                dataset = command.ExecuteScalar

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
            ' Runs whether or not the Try failed, so the connection is closed before the list is
            ' refreshed.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            AggiornaListaFilePdA()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView25 from the FileGruppoPR12 rows of the package selected in
    ''' DataGridView24 and colours each file cell by whether the file can be found on disk.
    ''' </summary>
    Private Sub AggiornaListaFilePdA()
        Dim strSQL
        Dim command As OleDbCommand
        Dim StrImpronta As String
        Dim reader As OleDbDataReader
        Dim countRecord As Integer

        ' With no packages there is nothing to show, and the grid is left as it was.
        If DataGridView24.RowCount = 0 Then Exit Sub

        DataGridView25.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        StrImpronta = ""
        ' If the current row cannot be read, the key stays empty and the count runs against an
        ' empty IDPdA.
        Try
            StrImpronta = DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''")
        Catch ex As Exception
        End Try

        ' The count is read first because the loop below reads exactly that many rows from the
        ' second query.
        strSQL = "SELECT Count(*) FROM FileGruppoPR12 WHERE IDPdA='" & StrImpronta & "'"
        command = New OleDbCommand(strSQL, objConnection)
        reader = command.ExecuteReader

        reader.Read()
        countRecord = reader.Item(0)
        reader.Close()

        If countRecord > 0 Then
            Dim i As Integer

            strSQL = "SELECT * FROM FileGruppoPR12 WHERE IDPdA='" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
            Dim command2 As New OleDbCommand(strSQL, objConnection)
            Dim reader2 As OleDbDataReader
            reader2 = command2.ExecuteReader

            ' Row i of the grid is filled from the i-th record. The loop assumes the SELECT
            ' returns as many rows as the count did.
            For i = 0 To countRecord - 1
                reader2.Read()
                DataGridView25.Rows.Add(1)

                DataGridView25.Item(0, i).Value = reader2.Item(0)
                ' Column ordinal 4 of the record is used as the package folder name and ordinal 5
                ' as the file name when building the paths below.
                DataGridView25.Item(1, i).Value = reader2.Item(4)
                DataGridView25.Item(2, i).Value = reader2.Item(5)
                ' A file missing from the package folder is copied back from the File folder if it
                ' is still there and marked green. If it is in neither folder, the cell is marked
                ' red.
                If Not File.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & reader2.Item(4) & "\" & reader2.Item(5)) Then
                    If File.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & reader2.Item(5)) Then
                        File.Copy(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & reader2.Item(5), Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & reader2.Item(4) & "\" & reader2.Item(5))

                        DataGridView25.Item(2, i).Style.BackColor = Color.GreenYellow

                    Else
                        DataGridView25.Item(2, i).Style.BackColor = Color.Red
                    End If
                Else
                    DataGridView25.Item(2, i).Style.BackColor = Color.GreenYellow
                End If

            Next
            reader2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reloads DataGridView24 with every package. For each one it makes sure the folder exists and
    ''' marks column 3 "SI" when an iPDAPR12 row refers to it.
    ''' </summary>
    Private Sub AggiornaListaPdA()
        Dim strSQL
        Dim i As Integer
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim countRecord As Integer

        DataGridView24.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' As in AggiornaListaFilePdA, the row count sets how many times the loop below reads from
        ' the reader.
        strSQL = "SELECT Count(*) FROM PdAPR12"
        command = New OleDbCommand(strSQL, objConnection)
        reader = command.ExecuteReader

        reader.Read()
        countRecord = reader.Item(0)
        reader.Close()


        If countRecord > 0 Then

            strSQL = "SELECT * FROM PdAPR12"
            command = New OleDbCommand(strSQL, objConnection)
            reader = command.ExecuteReader

            For i = 0 To countRecord - 1
                reader.Read()


                DataGridView24.Rows.Add(1)

                DataGridView24.Item(0, i).Value = reader.Item(0)
                DataGridView24.Item(1, i).Value = reader.Item(1)
                ' Creates any missing package folder, so every listed package has a place for
                ' Button86 to copy files into.
                If Not Directory.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & reader.Item(1) & "\") Then
                    Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & reader.Item(1) & "\")
                End If
                DataGridView24.Item(2, i).Value = reader.Item(2)

                ' Runs a second query while the outer reader is still open, to count iPDAPR12 rows
                ' whose IDiPdAPR12 equals this package's IDPdA.
                Dim strSQL2 = "SELECT Count(*) FROM iPDAPR12 WHERE IDiPdAPR12='" & reader.Item(1).ToString.Replace("'", "''") & "'"
                Dim command2 As New OleDbCommand(strSQL2, objConnection)
                Dim reader2 As OleDbDataReader
                reader2 = command2.ExecuteReader
                reader2.Read()
                Dim countRecord2 As Integer = reader2.Item(0)
                reader2.Close()

                ' Column 3 is the closed flag that Button87 checks: "SI" means an iPDAPR12 row
                ' already exists for this package.
                If countRecord2 > 0 Then
                    DataGridView24.Item(3, i).Value = "SI"
                Else
                    DataGridView24.Item(3, i).Value = "NO"

                End If


            Next
            reader.Close()

            DataGridView24.ClearSelection()
            ' Highlights the first package. This block only runs when countRecord is above zero,
            ' so Rows(0) exists.
            DataGridView24.Rows(0).Selected = True

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Called after the connection is closed, because AggiornaListaFilePdA opens and closes it
        ' itself.
        AggiornaListaFilePdA()

    End Sub

    ''' <summary>
    ''' Creates a new package from the ID in TextBox364 and the description in TextBox361.
    ''' </summary>
    Private Sub Button92_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button92.Click
        Dim strSQL
        Dim command As OleDbCommand
        Dim dataset As OleDbDataAdapter

        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The ID becomes a folder name under PdA, so a slash would nest folders; for example "A/B"
        ' would create PdA\A\B.
        If TextBox364.Text.Contains("\") Or TextBox364.Text.Contains("/") Then
            MsgBox("Caratteri \ o / non ammessi.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If TextBox364.Text = "" Or TextBox361.Text = "" Then
            MsgBox("Inserire un ID ed una Descrizione.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim reader As OleDbDataReader
        Dim countRecord As Integer

        ' IDPdA must be unique. A match stops the insert and closes the connection before
        ' returning.
        strSQL = "SELECT Count(*) FROM PdAPR12 WHERE IDPdA='" & TextBox364.Text.Replace("'", "''") & "'"
        command = New OleDbCommand(strSQL, objConnection)
        reader = command.ExecuteReader
        reader.Read()
        countRecord = reader.Item(0)
        reader.Close()

        If countRecord > 0 Then
            MsgBox("Valore ID già in uso.", MsgBoxStyle.Critical)
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Exit Sub
        End If


        strSQL = "INSERT INTO PdAPR12 (IDPdA,Descrizione) VALUES ('" & TextBox364.Text.Replace("'", "''") & "','" & TextBox361.Text.Replace("'", "''") & "')"
        command = New OleDbCommand(strSQL, objConnection)
        dataset = command.ExecuteScalar

        ' The folder is created only after the INSERT succeeds, so the disk matches the new row.
        Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox364.Text & "\")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        AggiornaListaPdA()
    End Sub

    ''' <summary>
    ''' Changes the description of the selected package, unless the package is already closed.
    ''' </summary>
    Private Sub Button85_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button85.Click
        Dim strSQL
        Dim command As OleDbCommand
        Dim dataset As OleDbDataAdapter

        If MsgBox("Modificare i dati del PdAPR12 ID:" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim reader As OleDbDataReader
            Dim countRecord As Integer

            ' A package counts as closed when an iPDAPR12 row has this IDPdA. Closed packages
            ' cannot be changed.
            strSQL = "SELECT Count(*) FROM iPDAPR12 WHERE IDPdA='" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
            command = New OleDbCommand(strSQL, objConnection)
            reader = command.ExecuteReader
            reader.Read()
            countRecord = reader.Item(0)
            reader.Close()

            If countRecord > 0 Then
                MsgBox("PdA già chiuso. Impossibile modificare.", MsgBoxStyle.Critical)
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Exit Sub
            End If

            ' The description comes from TextBox361, which a CellClick on the grid fills with the
            ' current value.
            strSQL = "UPDATE PdAPR12 SET Descrizione='" & TextBox361.Text.Replace("'", "''") & "' WHERE ID=?"
            command = New OleDbCommand(strSQL, objConnection)
            ' The numeric ID is taken from column 0 of the current grid row.
            command.Parameters.AddWithValue("?", CInt(DataGridView24.Item(0, DataGridView24.CurrentRow.Index).Value))
            dataset = command.ExecuteScalar

        End If

        ' Runs after both Yes and No, so the grid is always reloaded from the database.
        AggiornaListaPdA()

    End Sub

    ''' <summary>
    ''' Loads the clicked package's numeric ID, IDPdA and description into the edit boxes, refreshes
    ''' its file list, then copies IDPdA into TextBox369 before calling aggiornaCheck.
    ''' </summary>
    Private Sub DataGridView24_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView24.CellClick
        TextBox367.Text = DataGridView24.Item(0, DataGridView24.CurrentRow.Index).Value
        TextBox364.Text = DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value
        TextBox361.Text = DataGridView24.Item(2, DataGridView24.CurrentRow.Index).Value


        AggiornaListaFilePdA()

        ' Button87 reads TextBox369 to find the package to check for an existing iPDAPR12.
        TextBox369.Text = DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value
        aggiornaCheck()
    End Sub

    Private Sub DataGridView24_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView24.CellContentClick

    End Sub

    ''' <summary>
    ''' Same loading as CellClick, but passes the IDPdA to VerificheStep instead of refreshing the
    ''' file list.
    ''' </summary>
    Private Sub DataGridView24_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView24.CellDoubleClick
        TextBox367.Text = DataGridView24.Item(0, DataGridView24.CurrentRow.Index).Value
        TextBox364.Text = DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value
        TextBox361.Text = DataGridView24.Item(2, DataGridView24.CurrentRow.Index).Value


        TextBox369.Text = DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value

        VerificheStep(TextBox369.Text)

        aggiornaCheck()
    End Sub

    Private Sub VerificheStep(IDnum As String)


    End Sub

    ''' <summary>
    ''' Deletes the selected package's PdAPR12 row, unless the package is closed. Only that table
    ''' row is removed here; its folder and FileGruppoPR12 rows are left as they are.
    ''' </summary>
    Private Sub Button83_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button83.Click
        Dim strSQL
        Dim command As OleDbCommand
        Dim dataset As OleDbDataAdapter

        If MsgBox("Eliminare i dati del PdAPR12 ID:" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim reader As OleDbDataReader
            Dim countRecord As Integer

            ' Uses the same closed test as Button85, so a package cannot be deleted once an
            ' iPDAPR12 row refers to it.
            strSQL = "SELECT Count(*) FROM iPDAPR12 WHERE IDPdA='" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"
            command = New OleDbCommand(strSQL, objConnection)
            reader = command.ExecuteReader
            reader.Read()
            countRecord = reader.Item(0)
            reader.Close()

            If countRecord > 0 Then
                MsgBox("PdA già chiuso. Impossibile Eliminare.", MsgBoxStyle.Critical)
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Exit Sub
            End If

            strSQL = "DELETE FROM PdAPR12 WHERE ID=?"
            command = New OleDbCommand(strSQL, objConnection)
            ' The row deleted is the current grid row, the one named in the question.
            command.Parameters.AddWithValue("?", CInt(DataGridView24.Item(0, DataGridView24.CurrentRow.Index).Value))
            dataset = command.ExecuteScalar

        End If

        AggiornaListaPdA()
    End Sub


    ''' <summary>
    ''' Checks run in order: archived checkbox, licence gate, closed flag, then a non-empty iPDAPR12
    ''' ID. The first check that fails shows its message and stops.
    ''' </summary>
    Private Sub Button87_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button87.Click
        If CheckBox68.Checked = False Then
            MsgBox("Il PdAPR12 non risulta 'Archiviato'.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo 'Fatturazione Plus'.", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Column 3 is the "SI"/"NO" flag set by AggiornaListaPdA.
        If DataGridView24.Item(3, DataGridView24.CurrentRow.Index).Value = "SI" Then
            MsgBox("il PdAPR12 è già stato chiuso!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        If TextBox368.Text = "" Then
            MsgBox("Inserire l'ID del iDpA.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        'Verifico che esista il iPDAPR12 indicato (inserito manualmente/importato da file)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim command As OleDbCommand
        Dim strSQL
        Dim reader As OleDbDataReader

        strSQL = "SELECT count(*) FROM iPDAPR12 WHERE ID=?"
        command = New OleDbCommand(strSQL, objConnection)
        ' TextBox368 must be numeric, because CInt throws on text such as "12a" and no handler
        ' here catches it.
        command.Parameters.AddWithValue("?", CInt(TextBox368.Text))
        reader = command.ExecuteReader
        reader.Read()
        Dim countRecordFatture As Integer = reader.Item(0)
        reader.Close()

        strSQL = "SELECT count(*) FROM iPDAPR12 WHERE PdAPR12ID=?"
        command = New OleDbCommand(strSQL, objConnection)
        ' Checks by package: any iPDAPR12 row whose PdAPR12ID equals the selected IDPdA in
        ' TextBox369 blocks a second generation.
        command.Parameters.AddWithValue("?", TextBox369.Text)
        reader = command.ExecuteReader
        reader.Read()
        Dim countRecordPdA As Integer = reader.Item(0)
        reader.Close()

        ' The connection is closed before the messages and before ChiudiPDAPR12, so every exit
        ' path leaves it closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' The package check comes before the check on the iPDAPR12 ID, so a package that already
        ' has one reports that message first.
        If countRecordPdA > 0 Then
            MsgBox("L'iPDAPR12 relativo a questo PdAPR12 è già stato generato", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If countRecordFatture > 0 Then

            MsgBox("L'iPDAPR12 indicato è già stato generato", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        'GENERO IL iPDAPR12
        ChiudiPDAPR12()

        'Aggiornamento Griglie
        aggiornaCheck()
        ' The grids are refreshed only after ChiudiPDAPR12 returns, so they show the newly
        ' generated iPDAPR12 row.
        AggiornaListaiPDAPR12()

    End Sub

End Class
