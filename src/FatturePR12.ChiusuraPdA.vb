' Runs the closing workflow of a PdAPR12 archive package on the form. ChiudiPDAPR12 turns the
' files listed in DataGridView25 into an XML index and a readable text summary, writes the XML
' under Principale.PercorsoDati, marks the package closed and stores both texts in the iPDAPR12
' table. Once a package has an iPDAPR12 row, Button84 refuses to remove its files. The signing,
' stamping and archiving buttons form a chain gated by CheckBox65 through CheckBox68: each step
' needs the previous box checked and its own unchecked, and then calls aggiornaCheck. All database
' work shares objConnection, opening it when it is closed and closing it after the step.
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb
Imports System.Linq
Imports System.Security.Cryptography
Imports System.IO
Imports System.Math

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

#Region "PdAPR12"
    ''' <summary>
    ''' Closes the package selected in DataGridView24 after confirmation. The XML, the plain
    ''' summary, the file on disk and both database writes all come from the same versioneprodotto
    ''' and DataRiferimentoTemporale values, so they always agree with each other.
    ''' </summary>
    Private Sub ChiudiPDAPR12()
        If MsgBox("Si vuole chiudere il PdAPR12 " & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & " e generarne l'iPDAPR12?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' An empty package needs a second confirmation. Answering Yes still produces an
            ' iPDAPR12 with an empty FileGruppoPR12 element.
            If DataGridView25.RowCount = 0 Then
                If MsgBox("Il PdAPR12 " & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & " non contiene file! Procedere ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim strSQL, JSON, JSON2 As String
            Dim cmdPdA, cmdCerca, cmdPdA3 As OleDbCommand
            Dim RS, RS3 As OleDbDataAdapter
            Dim mioreaderPdA3 As OleDbDataReader
            Dim Numero, giorno, ora, minuti, secondi As String
            Dim NumeroV As Object
            Dim versioneprodotto, DataRiferimentoTemporale As String
            ' The version text comes from the single TABNumeroV row with ID 0, read before any
            ' output is built.
            strSQL = "SELECT NumeroV FROM TABNumeroV WHERE ID=0"
            cmdCerca = New OleDbCommand(strSQL, objConnection)
            mioreaderPdA3 = cmdCerca.ExecuteReader()
            mioreaderPdA3.Read()
            NumeroV = (mioreaderPdA3.Item(0))
            mioreaderPdA3.Close()
            Dim x, y As Integer
            ' Needs NumeroV to have at least 7 characters. The "+" makes VB convert the character
            ' at index 3 to a number and add 6. For example, the text "0001203" gives 6+1=7, then
            ' "2" and "03", so the result is "7.2.03".
            versioneprodotto = (6 + NumeroV.ToString.Substring(3, 1)) & "." & NumeroV.ToString.Substring(4, 1) & "." & NumeroV.ToString.Substring(5, 2)
            Numero = ""
            giorno = ""
            ora = ""
            minuti = ""
            secondi = ""
            ' Each of these prefixes is "0" only for single-digit values, so every field of the
            ' timestamp has two digits. Month 3 and minute 7 become "03" and "07".
            If Date.Today.Month < 10 Then
                Numero = "0"
            End If
            If Date.Today.Day < 10 Then
                giorno = "0"
            End If
            If Date.Now.Hour < 10 Then
                ora = "0"
            End If
            If Date.Now.Minute < 10 Then
                minuti = "0"
            End If
            If Date.Now.Second < 10 Then
                secondi = "0"
            End If
            ' Builds an ISO-8601-style local timestamp with a fixed "+01" offset. Year, month and
            ' day come from Date.Today, while hour, minute and second come from separate Date.Now
            ' reads.
            DataRiferimentoTemporale = Date.Today.Year & "-" & Numero & Date.Today.Month & "-" & giorno & Date.Today.Day & "T" & ora & Date.Now.Hour & ":" & minuti & Date.Now.Minute & ":" & secondi & Date.Now.Second & "+01"
            JSON = ""

            Dim T As String = "   "

            ' Despite the variable name, this assembles XML text line by line, indented with the
            ' three-space T string.
            JSON = "<iPDAPR12>" & vbNewLine
            JSON = JSON & T & "<DescGenerale>" & vbNewLine
            JSON = JSON & T & T & "<ID>" & TextBox368.Text & "</ID>" & vbNewLine
            JSON = JSON & T & T & "<Applicazione>" & vbNewLine
            JSON = JSON & T & T & T & "<ApplicazioneNome>" & About.Text.Replace("Infornazioni sul software ", "") & "</ApplicazioneNome>" & vbNewLine
            JSON = JSON & T & T & T & "<ApplicazioneVersione>" & versioneprodotto & "</ApplicazioneVersione>" & vbNewLine
            JSON = JSON & T & T & T & "<ApplicazioneProduttore>TORVALIO di Ing. Mario Rossi</ApplicazioneProduttore>" & vbNewLine
            JSON = JSON & T & T & "</Applicazione>" & vbNewLine
            JSON = JSON & T & "</DescGenerale>" & vbNewLine
            JSON = JSON & T & "<PdA>" & vbNewLine
            JSON = JSON & T & T & "<ID>" & TextBox369.Text & "</ID>" & vbNewLine
            JSON = JSON & T & "</PdA>" & vbNewLine
            JSON = JSON & T & "<FileGruppoPR12>" & vbNewLine
            ' Adds one File element for each row of the grid, using column 2 as the file name.
            ' Escape keeps characters such as & or < in names from breaking the XML. Impronta
            ' carries only the algorithm label, not a digest.
            For x = 0 To DataGridView25.RowCount - 1
                JSON = JSON & T & T & "<File>" & vbNewLine
                JSON = JSON & T & T & T & "<ID>" & System.Security.SecurityElement.Escape("" & DataGridView25.Item(2, x).Value) & "</ID>" & vbNewLine
                JSON = JSON & T & T & T & "<Impronta>SHA-256</Impronta>" & vbNewLine
                JSON = JSON & T & T & "</File>" & vbNewLine
            Next
            JSON = JSON & T & "</FileGruppoPR12>" & vbNewLine
            JSON = JSON & T & "<Processo>" & vbNewLine
            JSON = JSON & T & T & "<Soggetto>" & vbNewLine
            JSON = JSON & T & T & T & "<SoggettoID>" & Principale.SERIALC.Text & "</SoggettoID>" & vbNewLine
            JSON = JSON & T & T & "</Soggetto>" & vbNewLine
            JSON = JSON & T & T & "<Tempo>" & vbNewLine
            JSON = JSON & T & T & T & "<MarcaAttached>" & DataRiferimentoTemporale & "</MarcaAttached>" & vbNewLine
            JSON = JSON & T & T & "</Tempo>" & vbNewLine
            JSON = JSON & T & T & "<ExtraInfo>Il soggetto responsabile, civilmente e penalmente, è il propietario della licenza in uso.</ExtraInfo>" & vbNewLine
            JSON = JSON & T & "</Processo>" & vbNewLine
            JSON = JSON & "</iPDAPR12>"
            ' JSON2 is a human-readable version of the same content that is stored in the database
            ' only. It is not written to disk, and file names are not escaped here.
            JSON2 = ""
            JSON2 = "iPDAPR12" & vbNewLine
            JSON2 = JSON2 & T & "Descrizione Generale:" & vbNewLine
            JSON2 = JSON2 & T & T & "ID:" & TextBox368.Text & vbNewLine
            JSON2 = JSON2 & T & T & "Applicazione: " & About.Text.Replace("Infornazioni sul software ", "") & " Versione:" & versioneprodotto & " Produttore:TORVALIO di Ing. Mario Rossi" & vbNewLine & vbNewLine
            JSON2 = JSON2 & T & "Pacchetto di Archiviazione (PdA) ID:" & TextBox369.Text & vbNewLine & vbNewLine
            JSON2 = JSON2 & T & "File Contenuti nel pacchetto:" & vbNewLine
            For y = 0 To DataGridView25.RowCount - 1
                JSON2 = JSON2 & T & T & "File: " & DataGridView25.Item(2, y).Value & " Impronta(hash):SHA-256" & vbNewLine
            Next
            JSON2 = JSON2 & T & "Soggetto responsabile del Processo di Conservazione:" & vbNewLine
            JSON2 = JSON2 & T & T & "ID: " & Principale.SERIALC.Text & vbNewLine
            JSON2 = JSON2 & T & T & "Riferimento Temporale: " & DataRiferimentoTemporale & vbNewLine
            JSON2 = JSON2 & T & T & "ExtraInfo: Il soggetto responsabile, civilmente e penalmente, è il propietario della licenza in uso." & vbNewLine
            ' CreateDirectory does nothing when the folder already exists. Deleting first matters
            ' because AppendAllText would otherwise add the new XML after an older copy.
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox368.Text & "\")
            If System.IO.File.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox368.Text & "\" & "iPDAPR12_" & TextBox368.Text & ".xml") Then
                System.IO.File.Delete(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox368.Text & "\" & "iPDAPR12_" & TextBox368.Text & ".xml")
            End If
            System.IO.File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPR12\iPDAPR12\" & TextBox368.Text & "\" & "iPDAPR12_" & TextBox368.Text & ".xml", JSON)
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' OleDb binds "?" placeholders by position, not by name, so each AddWithValue call
            ' must follow the placeholder order. TextBox367 holds the PdAPR12 row key, while
            ' TextBox369 is the package ID written into the XML.
            strSQL = "UPDATE PdAPR12 SET Chiuso='SI' WHERE ID=?"
            cmdPdA3 = New OleDbCommand(strSQL, objConnection)
            cmdPdA3.Parameters.AddWithValue("ID", TextBox367.Text)
            RS3 = cmdPdA3.ExecuteScalar
            ' The new iPDAPR12 row starts with Firmato, Marcato and Archiviato set to 'NO'. Its
            ' PdaID column is what Button84 later counts to detect a closed package.
            strSQL = "INSERT INTO iPDAPR12 (IDiPDAPR12,ApplicazioneNome,ApplicazioneVersione,ApplicazioneProduttore,PdaID,Tempo,FileXML,FileChiaro,Firmato,Marcato,Archiviato) VALUES (?,?,?,'TORVALIO di Ing. Mario Rossi',?,?,?,?,'NO','NO','NO')"
            cmdPdA = New OleDbCommand(strSQL, objConnection)
            cmdPdA.Parameters.AddWithValue("IDiPDAPR12", TextBox368.Text)
            cmdPdA.Parameters.AddWithValue("ApplicazioneNome", About.Text.Replace("Infornazioni sul software ", ""))
            cmdPdA.Parameters.AddWithValue("ApplicazioneVersione", versioneprodotto)
            cmdPdA.Parameters.AddWithValue("PdaID", TextBox369.Text)
            cmdPdA.Parameters.AddWithValue("Tempo", DataRiferimentoTemporale)
            cmdPdA.Parameters.AddWithValue("FileXML", JSON)
            cmdPdA.Parameters.AddWithValue("FileChiaro", JSON2)
            RS = cmdPdA.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        ' Runs even when the user declines, so the package list is refreshed in every case.
        AggiornaListaPdA()
    End Sub

    Private Sub Button84_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button84.Click
        If MsgBox("Rimuovere il file " & DataGridView25.Item(2, DataGridView25.CurrentRow.Index).Value & " dal PdAPR12 ID:" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim strSQL As String
            Dim cmdPdA2, cmdPdA3 As OleDbCommand
            Dim RS As OleDbDataAdapter
            Dim mioreaderPdA2 As OleDbDataReader
            Dim Numero As Integer
            ' Any iPDAPR12 row for this package means ChiudiPDAPR12 has already closed it, so the
            ' removal is refused.
            strSQL = "SELECT Count(*) FROM iPDAPR12 WHERE PdAID=?"
            cmdPdA2 = New OleDbCommand(strSQL, objConnection)
            cmdPdA2.Parameters.AddWithValue("PdAID", DataGridView25.Item(1, DataGridView25.CurrentRow.Index).Value.ToString)
            mioreaderPdA2 = cmdPdA2.ExecuteReader()
            mioreaderPdA2.Read()
            Numero = (mioreaderPdA2.Item(0))
            mioreaderPdA2.Close()
            If Numero > 0 Then
                MsgBox("PdA già chiuso. Impossibile Rimuovere il file.", MsgBoxStyle.Critical)
                If objConnection.State = ConnectionState.Open Then objConnection.Close()
                Exit Sub
            Else
                strSQL = "DELETE FROM FileGruppoPR12 WHERE ID=?"
                cmdPdA3 = New OleDbCommand(strSQL, objConnection)
                cmdPdA3.Parameters.AddWithValue("ID", DataGridView25.Item(0, DataGridView25.CurrentRow.Index).Value)
                RS = cmdPdA3.ExecuteScalar
                ' A failure to delete the physical file is ignored. By this point the database row
                ' is already gone.
                Try
                    System.IO.File.Delete(Principale.PercorsoDati & "\ArchivioFtPR12\Pda\" & DataGridView25.Item(1, DataGridView25.CurrentRow.Index).Value & "\" & DataGridView25.Item(2, DataGridView25.CurrentRow.Index).Value)
                Catch ex As Exception
                End Try
            End If
        End If
        AggiornaListaFilePdA()
    End Sub

    Private Sub Button89_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button89.Click
    End Sub

    ''' <summary>
    ''' Works only when Principale.TextBox7 holds exactly "SI". It computes the digest of the file
    ''' named in TextBox357, stores it as &lt;name&gt;.hash under ArchivioFtPR12\File, and copies it
    ''' into the chosen folder as iPDAPR12_&lt;TextBox371&gt;.hash.
    ''' </summary>
    Private Sub Button90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button90.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath <> "" Then
            ' NOMEFILE keeps a leading backslash for building paths. The database queries use
            ' Substring(1) to compare the bare file name.
            Dim NOMEFILE As String = "\" & IO.Path.GetFileName(TextBox357.Text)
            If System.IO.File.Exists(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & NOMEFILE & ".hash") Then System.IO.File.Delete(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & NOMEFILE & ".hash")
            System.IO.File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & NOMEFILE & ".hash", FileHASHSHA1(TextBox357.Text))
            ' File.Copy is called without the overwrite flag, so an existing target file raises an
            ' exception before any database work.
            System.IO.File.Copy(Principale.PercorsoDati & "\ArchivioFtPR12\File\" & NOMEFILE & ".hash", FolderBrowserDialog1.SelectedPath & "\" & "iPDAPR12_" & TextBox371.Text & ".hash")
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim strSQL As String
            Dim cmdPdA2, cmdPdA3, cmdPdA4 As OleDbCommand
            Dim RS1 As OleDbDataAdapter
            Dim mioreaderPdA2, mioreaderPdA3 As OleDbDataReader
            strSQL = "SELECT count(*) FROM FileGruppoPR12  WHERE FileNome=?"
            cmdPdA2 = New OleDbCommand(strSQL, objConnection)
            cmdPdA2.Parameters.AddWithValue("FileNome", NOMEFILE.Substring(1))
            mioreaderPdA2 = cmdPdA2.ExecuteReader()
            mioreaderPdA2.Read()

            ' When FileNome matches, only the first ID returned is updated. The digest is computed
            ' again by reading the file a second time, so it matches the .hash file only if the
            ' file has not changed in between.
            If (mioreaderPdA2.Item(0) > 0) Then
                strSQL = "SELECT ID FROM FileGruppoPR12  WHERE FileNome=?"
                cmdPdA3 = New OleDbCommand(strSQL, objConnection)
                cmdPdA3.Parameters.AddWithValue("FileNome", NOMEFILE.Substring(1))
                mioreaderPdA3 = cmdPdA3.ExecuteReader()
                mioreaderPdA3.Read()
                strSQL = "UPDATE FileGruppoPR12 SET Impronta=? WHERE ID=?"
                cmdPdA4 = New OleDbCommand(strSQL, objConnection)
                cmdPdA4.Parameters.AddWithValue("Impronta", FileHASHSHA1(TextBox357.Text))
                cmdPdA4.Parameters.AddWithValue("ID", mioreaderPdA3.Item(0))
                RS1 = cmdPdA4.ExecuteScalar
                mioreaderPdA3.Close()
            End If
            mioreaderPdA2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Despite the name, the digest is SHA-256, read from the stream without loading the whole file
    ''' into memory. The 32-byte hash is returned as a 44-character Base64 string. The Using block
    ''' closes the file even when hashing throws.
    ''' </summary>
    Public Function FileHASHSHA1(ByVal NomeFILE As String) As String
        Using fsIn As FileStream = File.OpenRead(NomeFILE)
            Dim HashValue() As Byte
            Dim objSHA256 As SHA256
            objSHA256 = SHA256.Create
            HashValue = objSHA256.ComputeHash(fsIn)
            Return (Convert.ToBase64String(HashValue))
        End Using
    End Function
#End Region

#Region "Chiusura PdAPR12"
    ''' <summary>
    ''' Signing needs the package to be zipped (CheckBox65) and not yet signed (CheckBox66).
    ''' aggiornaCheck runs even if FirmaPdA returns early.
    ''' </summary>
    Private Sub Button100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button100.Click
        If CheckBox65.Checked = False Then
            MsgBox("Il PdAPR12 non risulta Zippato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If CheckBox66.Checked = True Then
            MsgBox("Il PdAPR12 risulta già Firmato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        FirmaPdA()
        aggiornaCheck()
    End Sub

    ''' <summary>
    ''' Asks for the signed file and copies it into the folder named by TextBox369 with "ZIP"
    ''' appended, overwriting a file of the same name. The copy is skipped when the chosen file is
    ''' already that target. A cancel or a missing file leaves PdAPR12 untouched.
    ''' </summary>
    Private Sub FirmaPdA()
        OpenFileDialog1.Title = "Selezionare il file PdAPR12 firmato."
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If System.IO.File.Exists(OpenFileDialog1.FileName) = True Then
                If OpenFileDialog1.FileName <> Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName Then
                    System.IO.File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName, True)
                End If
            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL As String
        Dim cmdPdA3 As OleDbCommand
        Dim RS3 As OleDbDataAdapter
        ' Records both the full stored path and the bare file name. The row is again found through
        ' TextBox367.
        strSQL = "UPDATE PdAPR12 SET Firmato='SI',FileFirmato=?,NomeFileFirmato=? WHERE ID=?"
        cmdPdA3 = New OleDbCommand(strSQL, objConnection)
        cmdPdA3.Parameters.AddWithValue("FileFirmato", Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName)
        cmdPdA3.Parameters.AddWithValue("NomeFileFirmato", OpenFileDialog1.SafeFileName)
        cmdPdA3.Parameters.AddWithValue("ID", TextBox367.Text)
        RS3 = cmdPdA3.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Stamping needs a signed package (CheckBox66) that is not yet stamped (CheckBox67).
    ''' </summary>
    Private Sub Button101_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button101.Click
        If CheckBox66.Checked = False Then
            MsgBox("Il PdAPR12 non risulta Firmato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If CheckBox67.Checked = True Then
            MsgBox("Il PdAPR12 risulta già Marcato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        MarcaPdA()
        aggiornaCheck()
    End Sub

    Private Sub MarcaPdA()
        ' MarcaturaTemporale2 records 1 when the user says the signed file and the stamped file
        ' are the same, and 2 otherwise. The question comes before the file dialog, so the answer
        ' is lost if the dialog is cancelled.
        Dim TipoMarcatura As Integer = 2
        If MsgBox("Il File Firmato ed il File Marcato coincidono?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then TipoMarcatura = 1
        OpenFileDialog1.Title = "Selezionare il file PdAPR12 Marcato."
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If System.IO.File.Exists(OpenFileDialog1.FileName) = True Then
                ' Follows the same copy rule as FirmaPdA. If the stamped file has the same name as
                ' the signed one, it overwrites it in the ZIP folder.
                If OpenFileDialog1.FileName <> Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName Then
                    System.IO.File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName, True)
                End If
            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQL As String
        Dim cmdPdA3 As OleDbCommand
        Dim RS3 As OleDbDataAdapter
        strSQL = "UPDATE PdAPR12 SET MarcaturaTemporale2=?,Marcato='SI',FileMarcato=?,NomeFileMarcato=? WHERE ID=?"
        cmdPdA3 = New OleDbCommand(strSQL, objConnection)
        ' The stamping type is stored as the string "1" or "2".
        cmdPdA3.Parameters.AddWithValue("MarcaturaTemporale2", CStr(TipoMarcatura))
        cmdPdA3.Parameters.AddWithValue("FileMarcato", Principale.PercorsoDati & "\ArchivioFtPR12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName)
        cmdPdA3.Parameters.AddWithValue("NomeFileMarcato", OpenFileDialog1.SafeFileName)
        cmdPdA3.Parameters.AddWithValue("ID", TextBox367.Text)
        RS3 = cmdPdA3.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Archiving needs a stamped package (CheckBox67) that is not yet archived (CheckBox68). Like
    ''' the previous steps, it refreshes the check boxes through aggiornaCheck after ArchiviaPdA.
    ''' </summary>
    Private Sub Button102_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button102.Click
        If CheckBox67.Checked = False Then
            MsgBox("Il PdAPR12 non risulta Marcato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If CheckBox68.Checked = True Then
            MsgBox("Il PdAPR12 risulta già Archiviato.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ArchiviaPdA()
        aggiornaCheck()
    End Sub
#End Region

End Class
