' Closes an archival package (PdA) of PA12 files and moves it through a fixed chain of steps:
' closing with an index, exporting a file hash, attaching the signed file, attaching the
' time-stamped file, and archiving. The handlers share state through form controls: DataGridView24
' and DataGridView25 hold the package and its files, TextBox367 to TextBox371 hold IDs, and
' CheckBox65 to CheckBox68 show zipped, signed, marked and archived. They also share the OleDb
' connection objConnection and the data folder under Principale.PercorsoDati. Each step button
' refuses to run unless the previous box is checked and its own box is not, so the order is
' zipped, then signed, then marked, then archived. After each step, aggiornaCheck refreshes the
' boxes.
Imports System.Xml
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Net.Mail
Imports System.Security.Cryptography

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

#Region "PdAPA12"


    ''' <summary>
    ''' Builds the package index in XML and in plain text and writes the XML under
    ''' ArchivioFtPA12\iPDAPA12\&lt;TextBox368&gt;\. It marks the PdAPA12 row closed and inserts an
    ''' iPDAPA12 row holding both texts, with Firmato, Marcato and Archiviato set to "NO".
    ''' </summary>
    Private Sub ChiudiPDAPA12()
        Dim risposta As Integer

        risposta = MsgBox("Si vuole chiudere il PdAPA12 " & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & " e generarne l'iPDAPA12?", MsgBoxStyle.YesNo)

        If risposta = vbYes Then
            ' An empty file grid does not block closing; if the user goes on, the index gets an
            ' empty FileGruppoPA12 element.
            If DataGridView25.RowCount = 0 Then
                risposta = MsgBox("Il PdAPA12 " & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & " non contiene file! Procedere ugualmente?", MsgBoxStyle.YesNo)

                If risposta = vbNo Then
                    Exit Sub
                End If
            End If

            ' objConnection is shared by the whole form; each routine opens it only when it is
            ' closed and closes it when its own work ends.
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim Data As String
            Dim Comando As String
            Dim OleDbComando As OleDbCommand
            Dim OleDbComando1 As OleDbCommand
            Dim OleDbComando2 As OleDbCommand
            Dim OleDbDA As OleDbDataAdapter
            Dim OleDbDA1 As OleDbDataAdapter
            Dim MyReader3 As OleDbDataReader

            Dim GIORNO As String
            Dim MESE As String
            Dim ORE As String
            Dim minuti As String
            Dim SECONDI As String
            Dim ID_Numerov As Object
            Dim ID_XML As String
            Dim VERSIONE As String

            Dim ContenutoFile As String

            ' Reads the row with ID 0 of TABNumeroV; its NumeroV value feeds the version string
            ' written into both index formats and the database row.
            Data = "SELECT NumeroV FROM TABNumeroV WHERE ID=" & "0"
            OleDbComando2 = New OleDb.OleDbCommand(Data, objConnection)
            MyReader3 = OleDbComando2.ExecuteReader()
            MyReader3.Read()
            ID_Numerov = MyReader3.Item(0)
            MyReader3.Close()
            ' The text of NumeroV needs at least seven characters or Substring throws. With late
            ' binding, 6 plus the one-character string is added as numbers: for a value whose text
            ' is "1234567", 6+4 gives 10, then "5" and "67" follow, so VERSIONE is "10.5.67".
            VERSIONE = (6 + ID_Numerov.ToString.Substring(3, 1)) & "." & ID_Numerov.ToString.Substring(4, 1) & "." & ID_Numerov.ToString.Substring(5, 2)

            GIORNO = ""
            MESE = ""
            ORE = ""
            minuti = ""
            SECONDI = ""
            ' Each flag holds "0" only when its component is a single digit, so joining the flag
            ' before the number gives a two-digit field. Month 3 gives "0" & 3 = "03", and month
            ' 11 gives "" & 11 = "11". The year is not padded.
            If Date.Today.Month < 10 Then
                MESE = "0"
            End If

            If Date.Today.Day < 10 Then
                GIORNO = "0"
            End If

            If DateTime.Now.Hour < 10 Then
                ORE = "0"
            End If

            If DateTime.Now.Minute < 10 Then
                minuti = "0"
            End If

            If DateTime.Now.Second < 10 Then
                SECONDI = "0"
            End If
            ' The pieces join into the form yyyy-MM-ddTHH:mm:ss+01. The "+01" suffix is fixed text
            ' and is not taken from the local time zone.
            Dim VALORE() As String = {Date.Today.Year, "-", MESE, Date.Today.Month, "-", GIORNO, Date.Today.Day, "T", ORE, Date.Now.Hour, ":", minuti, Date.Now.Minute, ":", SECONDI, Date.Now.Second, "+01"}

            Dim DATAf As String = String.Join("", VALORE)

            ID_XML = ""

            ' Three spaces per nesting level, used by both the XML and the text output.
            Dim indent = "   "
            '-------------------Generazione File XML Pdaapa12

            ID_XML = "<iPDAPA12>" & vbCrLf
            ID_XML += indent & "<DescGenerale>" & vbCrLf
            ID_XML += indent & indent & "<ID>" & TextBox368.Text & "</ID>" & vbCrLf
            ID_XML += indent & indent & "<Applicazione>" & vbCrLf
            ' The application name is the About form's caption with its leading label text
            ' removed. The same expression appears in the text version and in the INSERT, so all
            ' three outputs carry the same name.
            ID_XML += indent & indent & indent & "<ApplicazioneNome>" & About.Text.Replace("Infornazioni sul software ", "") & "</ApplicazioneNome>" & vbCrLf
            ID_XML += indent & indent & indent & "<ApplicazioneVersione>" & VERSIONE & "</ApplicazioneVersione>" & vbCrLf
            ID_XML += indent & indent & indent & "<ApplicazioneProduttore>Esempio Software S.r.l.</ApplicazioneProduttore>" & vbCrLf
            ID_XML += indent & indent & "</Applicazione>" & vbCrLf
            ID_XML += indent & "</DescGenerale>" & vbCrLf
            ID_XML += indent & "<PdA>" & vbCrLf
            ID_XML += indent & indent & "<ID>" & TextBox369.Text & "</ID>" & vbCrLf
            ID_XML += indent & "</PdA>" & vbCrLf
            ID_XML += indent & "<FileGruppoPA12>" & vbCrLf
            ' Adds one File element per row of DataGridView25, taking the ID from column 2. Only
            ' this value goes through SecurityElement.Escape, which turns characters such as & and
            ' < into entities. The "" & prefix turns a Nothing cell into an empty string before
            ' escaping.
            For xy = 0 To DataGridView25.RowCount - 1
                ID_XML += indent & indent & "<File>" & vbCrLf
                ID_XML += indent & indent & indent & "<ID>" & System.Security.SecurityElement.Escape("" & DataGridView25.Item(2, xy).Value) & "</ID>" & vbCrLf
                ' Impronta carries the algorithm name "SHA-256" as text, not a hash value.
                ID_XML += indent & indent & indent & "<Impronta>" & "SHA-256" & "</Impronta>" & vbCrLf
                ID_XML += indent & indent & "</File>" & vbCrLf
            Next
            ID_XML += indent & "</FileGruppoPA12>" & vbCrLf
            ID_XML += indent & "<Processo>" & vbCrLf
            ID_XML += indent & indent & "<Soggetto>" & vbCrLf
            ' SoggettoID is taken from Principale.SERIALC and names the responsible subject
            ' described in ExtraInfo.
            ID_XML += indent & indent & indent & "<SoggettoID>" & Principale.SERIALC.Text & "</SoggettoID>" & vbCrLf
            ID_XML += indent & indent & "</Soggetto>" & vbCrLf
            ID_XML += indent & indent & "<Tempo>" & vbCrLf
            ' The same DATAf value is reused in the text version and in the Tempo column, so all
            ' three carry one timestamp.
            ID_XML += indent & indent & indent & "<MarcaAttached>" & DATAf & "</MarcaAttached>" & vbCrLf
            ID_XML += indent & indent & "</Tempo>" & vbCrLf
            ID_XML += indent & indent & "<ExtraInfo>Il soggetto responsabile, civilmente e penalmente, è il propietario della licenza in uso.</ExtraInfo>" & vbCrLf
            ID_XML += indent & "</Processo>" & vbCrLf
            ID_XML += "</iPDAPA12>"


            '-------------------Generazione File txt iPdaPa12

            ContenutoFile = ""

            ' Holds the same content as the XML as readable lines. It is never written to disk,
            ' only stored in the FileChiaro column.
            ContenutoFile = "iPDAPA12" & vbCrLf
            ContenutoFile += indent & "Descrizione Generale:" & vbCrLf
            ContenutoFile += indent & indent & "ID:" & TextBox368.Text & vbCrLf
            ContenutoFile += indent & indent & "Applicazione: " & About.Text.Replace("Infornazioni sul software ", "") & " Versione:" & VERSIONE & " Produttore:Esempio Software S.r.l." & vbCrLf & vbCrLf
            ContenutoFile += indent & "Pacchetto di Archiviazione (PdA) ID:" & TextBox369.Text & vbCrLf & vbCrLf
            ContenutoFile += indent & "File Contenuti nel pacchetto:" & vbCrLf

            For xy = 0 To DataGridView25.RowCount - 1
                ContenutoFile += indent & indent & "File: " & DataGridView25.Item(2, xy).Value & " Impronta(hash):SHA-256" & vbCrLf

            Next
            ContenutoFile += indent & "Soggetto responsabile del Processo di Conservazione:" & vbCrLf
            ContenutoFile += indent & indent & "ID: " & Principale.SERIALC.Text & vbCrLf
            ContenutoFile += indent & indent & "Riferimento Temporale: " & DATAf & vbCrLf
            ContenutoFile += indent & indent & "ExtraInfo: Il soggetto responsabile, civilmente e penalmente, è il propietario della licenza in uso." & vbCrLf
            '''''''''''''''''''''''''''''''''''salvataggio su file e registrazione data base
            Directory.CreateDirectory(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox368.Text & "\")
            ' Deleting first makes the AppendAllText below write a fresh file instead of appending
            ' to an earlier index with the same ID.
            If File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox368.Text & "\" & "iPDAPA12_" & TextBox368.Text & ".xml") Then
                File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox368.Text & "\" & "iPDAPA12_" & TextBox368.Text & ".xml")
            End If

            File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPA12\iPDAPA12\" & TextBox368.Text & "\" & "iPDAPA12_" & TextBox368.Text & ".xml", ID_XML)

            '''''''''''''''''Registrazione su Data Base

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            'lo metti in stato chiuso

            Comando = "UPDATE PdAPA12 SET Chiuso='SI' WHERE ID=?"

            OleDbComando1 = New OleDb.OleDbCommand(Comando, objConnection)
            ' The PdAPA12 row is keyed by TextBox367, while the index file name and the iPDAPA12
            ' row use TextBox368 and TextBox369.
            OleDbComando1.Parameters.AddWithValue("?", TextBox367.Text)
            OleDbDA1 = OleDbComando1.ExecuteScalar()

            ' Single quotes in the IDs, XML and text are doubled so they stay inside the '...'
            ' literals. Button84_Click counts iPDAPA12 rows by PdAID, so this row is what later
            ' stops files from being removed from the package.
            Dim NomeF() As String = {"INSERT INTO iPDAPA12 (IDiPDAPA12,ApplicazioneNome,ApplicazioneVersione,ApplicazioneProduttore,PdaID,Tempo,FileXML,FileChiaro,Firmato,Marcato,Archiviato) VALUES ('", TextBox368.Text.Replace("'", "''"), "','", About.Text.Replace("Infornazioni sul software ", ""), "','", VERSIONE, "','Esempio Software S.r.l.','", TextBox369.Text.Replace("'", "''"), "','", DATAf, "','", ID_XML.Replace("'", "''"), "','", ContenutoFile.Replace("'", "''"), "','", "NO", "','", "NO", "','", "NO", "')"}
            Comando = String.Join("", NomeF)
            OleDbComando = New OleDb.OleDbCommand(Comando, objConnection)
            OleDbDA = OleDbComando.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If


        End If
        ' Runs on every call, including when the user answers No at the first prompt.
        AggiornaListaPdA()


    End Sub


    ''' <summary>
    ''' Removes the selected file from its package: its FileGruppoPA12 row, found by the key in
    ''' column 0, and its copy under ArchivioFtPA12\Pda\&lt;column 1&gt;\&lt;column 2&gt;. Removal
    ''' is refused once any iPDAPA12 row exists for the PdA ID in column 1, that is, once
    ''' ChiudiPDAPA12 has closed that package.
    ''' </summary>
    Private Sub Button84_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button84.Click
        Dim risposta As Integer
        risposta = MsgBox("Rimuovere il file " & DataGridView25.Item(2, DataGridView25.CurrentRow.Index).Value & " dal PdAPA12 ID:" & DataGridView24.Item(1, DataGridView24.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)
        If risposta = vbYes Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim Comando As String
            Dim OleDbComando As OleDbCommand
            Dim OleDbComando1 As OleDbCommand
            Dim OleDbDA1 As OleDbDataAdapter
            Dim MyReader3 As OleDbDataReader
            Dim NumeroPDA As Integer

            ' Count(*) always returns exactly one row, so the single Read positions on it; any
            ' non-zero count means the package already has an index.
            Comando = "SELECT Count(*) FROM iPDAPA12 WHERE PdAID='" & DataGridView25.Item(1, DataGridView25.CurrentRow.Index).Value.ToString.Replace("'", "''") & "'"

            OleDbComando = New OleDb.OleDbCommand(Comando, objConnection)

            MyReader3 = OleDbComando.ExecuteReader()
            MyReader3.Read()
            NumeroPDA = MyReader3.Item(0)
            MyReader3.Close()

            If NumeroPDA > 0 Then
                MsgBox("PdA già chiuso. Impossibile Rimuovere il file.", MsgBoxStyle.Critical)
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
                Exit Sub
            End If

            'se non già chiuso

            Comando = "DELETE FROM FileGruppoPA12 WHERE ID=?"

            OleDbComando1 = New OleDb.OleDbCommand(Comando, objConnection)
            ' The row is deleted by its key, not by its name, so other rows with the same file
            ' name are left as they are.
            OleDbComando1.Parameters.AddWithValue("?", DataGridView25.Item(0, DataGridView25.CurrentRow.Index).Value)
            OleDbDA1 = OleDbComando1.ExecuteScalar()
            ' Any exception from File.Delete is swallowed, so a missing file on disk does not stop
            ' or undo the database delete above.
            Try
                File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\Pda\" & DataGridView25.Item(1, DataGridView25.CurrentRow.Index).Value & "\" & DataGridView25.Item(2, DataGridView25.CurrentRow.Index).Value)
            Catch ex As Exception

            End Try
        End If
        ' Runs even when the user answers No, so the grid is reloaded in every case.
        AggiornaListaFilePdA()
    End Sub

    Private Sub Button89_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button89.Click

    End Sub

    ''' <summary>
    ''' Hashes the file named in TextBox357 and keeps the result as
    ''' ArchivioFtPA12\File\&lt;name&gt;.hash. It copies that file to the chosen folder as
    ''' iPDAPA12_&lt;TextBox371&gt;.hash and, when a FileGruppoPA12 row has that file name, stores
    ''' the hash in its Impronta column.
    ''' </summary>
    Private Sub Button90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button90.Click


        ' Runs only when Principale.TextBox7 holds exactly "SI".
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim esitoDialogo As DialogResult = FolderBrowserDialog1.ShowDialog()


        ' If the dialog was cancelled or no folder was chosen, nothing is written.
        If esitoDialogo = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath <> "" Then

            ''''''''''''''''''''''''''salvataggio hash file

            Dim percorso As String
            Dim NomeFile As String


            ' A backslash and the file name, so "C:\Dati\f.zip" gives
            ' "\f.zip". Every later path built from NomeFile relies on that leading backslash and
            ' adds no separator of its own.
            percorso = "\" & IO.Path.GetFileName(TextBox357.Text)
            NomeFile = percorso.ToString
            ' Deleting before appending, as in ChiudiPDAPA12, leaves only the current hash in the
            ' file.
            If System.IO.File.Exists(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & NomeFile & ".hash") Then

                System.IO.File.Delete(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & NomeFile & ".hash")

            End If
            ' File.Copy gets no overwrite flag, so it throws when the chosen folder already holds
            ' a file with the target name.
            System.IO.File.AppendAllText(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & NomeFile & ".hash", FileHASHSHA1(TextBox357.Text))


            'copio il file hash nella cartella uguale a quella dell'XML&ZIP
            System.IO.File.Copy(Principale.PercorsoDati & "\ArchivioFtPA12\File\" & NomeFile & ".hash", FolderBrowserDialog1.SelectedPath & "\iPDAPA12_" & TextBox371.Text & ".hash")


            '''''''''''''''''Registrazione su Data Base

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim Comando As String
            Dim OleDbComando As OleDbCommand
            Dim OleDbComando1 As OleDbCommand
            Dim OleDbDA As OleDbDataAdapter
            Dim MyReader3 As OleDbDataReader

            ' FileNome is stored without the leading backslash of NomeFile. When no row matches,
            ' nothing is inserted and only the .hash file on disk is updated.
            Comando = "SELECT count(*) FROM FileGruppoPA12 " & " WHERE FileNome=?"

            OleDbComando1 = New OleDb.OleDbCommand(Comando, objConnection)
            OleDbComando1.Parameters.AddWithValue("?", NomeFile.Substring(1))

            MyReader3 = OleDbComando1.ExecuteReader()
            MyReader3.Read()

            ' The count only decides whether an update happens. When several rows share the name,
            ' only the ID that MyReader4 reads first gets the new hash.
            If MyReader3.Item(0) > 0 Then

                Comando = "SELECT ID FROM FileGruppoPA12 " & " WHERE FileNome=?"

                Dim OleDbComando2 As OleDbCommand
                OleDbComando2 = New OleDb.OleDbCommand(Comando, objConnection)
                OleDbComando2.Parameters.AddWithValue("?", NomeFile.Substring(1))

                Dim MyReader4 As OleDbDataReader
                MyReader4 = OleDbComando2.ExecuteReader()
                MyReader4.Read()

                Comando = "UPDATE FileGruppoPA12 SET Impronta=? WHERE ID=?"
                OleDbComando = New OleDb.OleDbCommand(Comando, objConnection)
                ' The file is read and hashed again here. The result equals the .hash file's
                ' content as long as the file has not changed in between.
                OleDbComando.Parameters.AddWithValue("?", FileHASHSHA1(TextBox357.Text))
                OleDbComando.Parameters.AddWithValue("?", MyReader4.Item(0))
                OleDbDA = OleDbComando.ExecuteScalar()
                MyReader4.Close()

            End If
            MyReader3.Close()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Streams the whole file through SHA-256 and returns the 32-byte digest as Base64, which is
    ''' always 44 characters ending in "=". Using closes the stream even when hashing throws.
    ''' </summary>
    Function FileHASHSHA1(ByVal NomeFILE As String) As String
        Dim hash() As Byte
        Dim sha As SHA256 = System.Security.Cryptography.SHA256.Create()
        Using FS As FileStream = File.OpenRead(NomeFILE)
            hash = sha.ComputeHash(FS)
        End Using
        Return Convert.ToBase64String(hash)
    End Function

#End Region
#Region "Firma Digitale"
    ''' <summary>
    ''' Signing step. It needs CheckBox65 checked and CheckBox66 clear. The aggiornaCheck call
    ''' afterwards refreshes the boxes, so the guard of the next step sees the new state.
    ''' </summary>
    Private Sub Button100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button100.Click
        If CheckBox65.Checked = False Then
            MsgBox("Il PdAPA12 non risulta Zippato.", MsgBoxStyle.Exclamation)

            Exit Sub
        End If

        If CheckBox66.Checked = True Then
            MsgBox("Il PdAPA12 risulta già Firmato.", MsgBoxStyle.Exclamation)

            Exit Sub
        End If


        FirmaPdA()


        aggiornaCheck()

    End Sub
    ''' <summary>
    ''' The user picks a signed file made outside the program. It is copied into the package's ZIP
    ''' folder, and its path and name are saved on the PdAPA12 row keyed by TextBox367.
    ''' </summary>
    Private Sub FirmaPdA()

        OpenFileDialog1.Title = "Selezionare il file PdAPA12 firmato."

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            If File.Exists(OpenFileDialog1.FileName) Then
                ' The folder name is TextBox369 followed directly by "ZIP" with no separator, so
                ' ID "P7" gives ...\PdA\P7ZIP\. The copy is skipped when the chosen file already
                ' has that exact path string, because copying a file onto itself throws.
                If OpenFileDialog1.FileName <> Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName Then
                    ' Overwrite is set to True, so an earlier file with the same name in that
                    ' folder is replaced.
                    File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName, True)
                End If

            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Comando As String
        Dim OleDbComando As OleDbCommand
        Dim OleDbDA As OleDbDataAdapter

        ' OleDb fills ? markers by position, so the three AddWithValue calls must stay in the
        ' order FileFirmato, NomeFileFirmato, ID.
        Comando = "UPDATE PdAPA12 SET Firmato='SI',FileFirmato=?,NomeFileFirmato=? WHERE ID=?"

        OleDbComando = New OleDb.OleDbCommand(Comando, objConnection)
        OleDbComando.Parameters.AddWithValue("?", Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName)
        OleDbComando.Parameters.AddWithValue("?", OpenFileDialog1.SafeFileName)
        OleDbComando.Parameters.AddWithValue("?", TextBox367.Text)

        OleDbDA = OleDbComando.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub
#End Region
#Region "Marca Temporale"
    ''' <summary>
    ''' Marking step, guarded the same way as Button100_Click: the package must be signed
    ''' (CheckBox66) and not yet marked (CheckBox67).
    ''' </summary>
    Private Sub Button101_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button101.Click

        If CheckBox66.Checked = False Then
            MsgBox("Il PdAPA12 non risulta Firmato.", MsgBoxStyle.Exclamation)

            Exit Sub
        End If

        If CheckBox67.Checked = True Then
            MsgBox("Il PdAPA12 risulta già Marcato.", MsgBoxStyle.Exclamation)

            Exit Sub
        End If


        MarcaPdA()


        aggiornaCheck()

    End Sub
    ''' <summary>
    ''' MarcaturaTemporale becomes 1 when the user says the signed file and the time-stamped file
    ''' are the same, and stays 2 otherwise. The chosen file then goes into the same ZIP folder used
    ''' by FirmaPdA.
    ''' </summary>
    Private Sub MarcaPdA()

        Dim MarcaturaTemporale As Integer = 2
        Dim risposta1 As Integer = 0

        risposta1 = MsgBox("Il File Firmato ed il File Marcato coincidono?", MsgBoxStyle.YesNo)
        If risposta1 = vbYes Then
            MarcaturaTemporale = 1
        End If


        OpenFileDialog1.Title = "Selezionare il file PdAPA12 Marcato."

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            If File.Exists(OpenFileDialog1.FileName) Then
                If OpenFileDialog1.FileName <> Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName Then
                    File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName, True)
                End If

            Else
                MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

        Else
            MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Comando As String
        Dim OleDbComando As OleDbCommand
        Dim OleDbDA As OleDbDataAdapter

        ' MarcaturaTemporale can only be 1 or 2, so the concatenation yields the literal '1' or
        ' '2'. The three ? markers are filled in order by the parameters below.
        Comando = "UPDATE PdAPA12 SET MarcaturaTemporale2='" & MarcaturaTemporale & "',Marcato='SI',FileMarcato=?,NomeFileMarcato=? WHERE ID=?"

        OleDbComando = New OleDb.OleDbCommand(Comando, objConnection)
        OleDbComando.Parameters.AddWithValue("?", Principale.PercorsoDati & "\ArchivioFtPA12\PdA\" & TextBox369.Text & "ZIP\" & OpenFileDialog1.SafeFileName)
        OleDbComando.Parameters.AddWithValue("?", OpenFileDialog1.SafeFileName)
        OleDbComando.Parameters.AddWithValue("?", TextBox367.Text)

        OleDbDA = OleDbComando.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub
#End Region
#Region "Archiviazione"
    ''' <summary>
    ''' Archiving step, the last in the chain. It needs CheckBox67 (marked) and refuses when
    ''' CheckBox68 (archived) is already checked; aggiornaCheck refreshes the boxes afterwards.
    ''' </summary>
    Private Sub Button102_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button102.Click
        If CheckBox67.Checked = False Then
            MsgBox("Il PdAPA12 non risulta Marcato.", MsgBoxStyle.Exclamation)

            Exit Sub
        End If

        If CheckBox68.Checked = True Then
            MsgBox("Il PdAPA12 risulta già Archiviato.", MsgBoxStyle.Exclamation)

            Exit Sub
        End If

        ArchiviaPdA()


        aggiornaCheck()

    End Sub

#End Region

End Class
