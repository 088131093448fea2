' Restores the program's data from backup copies, driven by Button1_Click. When
' Principale.TextBoxiSystem holds "1", iimporta first replays a MySQL .sql dump into the server
' named by Principale's text boxes; importa then copies a chosen .mdb file over the database path
' in Principale.TextBox5 and runs the checks in controlloIMPORT. ImportPics can also replace the
' Item image folder beside that database, keeping the old folder under a timestamped name.
' Settings are read from Principale's controls at each call, and runtime errors are shown and
' appended to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Points at Database.mdb in the startup folder through the Jet 4.0 provider, not at the path
    ''' in Principale.TextBox5. It is opened and closed within controllodataPC.
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Database.mdb;Persist Security Info=False")
    Private codice0A As String = "PX"
    Private codice0B As String = "RO"
    Private codice0C As String = "DA"
    Private codice0D As String = "SU"
    Private codice0E As String = "NI"
    Private codice0F As String = "ME"
    Private codice0G As String = "LO"
    Private codice0H As String = "TA"
    Private codice0I As String = "CU"
    Private codice0L As String = "BI"
    Private codice0M As String = "GE"
    ''' <summary>
    ''' Win32 declaration: fills lpVolumeSerialNumber and the other ByRef arguments for the volume
    ''' at lpRootPathName, and returns False on failure.
    ''' </summary>
    Friend Declare Function GetVolumeInformation Lib "kernel32.dll" Alias "GetVolumeInformation" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Boolean
    ''' <summary>
    ''' Read once, when the form instance is created, so later edits to Principale.TextBox2 are not
    ''' seen here.
    ''' </summary>
    Dim numtel As String = Principale.TextBox2.Text.ToString
    Dim durataDEMO As Integer = 60
    ''' <summary>
    ''' Starts at 1; controlloIMPORT calls controllodataPC only if the preceding checks have left it
    ''' at 0.
    ''' </summary>
    Dim PRIMO As Integer = 1
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Principale.TextBoxiSystem.Text = "1" Then
            MsgBox("1) Importare il file .sql", MsgBoxStyle.Information)
            iimporta()
            MsgBox("2) Importare il file .mdb", MsgBoxStyle.Information)
            importa()
            If MsgBox("Importare anche la cartella immagini prodotti?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ImportPics()
            End If
        Else
            importa()
            If MsgBox("Importare anche la cartella immagini prodotti?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ImportPics()
            End If
        End If

        ' Flips the checkbox whether the import finished or was cancelled, so its CheckedChanged
        ' event is raised on every click.
        If Principale.CheckBox1.Checked = True Then
            Principale.CheckBox1.Checked = False

        Else
            Principale.CheckBox1.Checked = True
        End If

    End Sub

    Private Sub ImportPics()
        ' Suffix for the renamed folder; the parts are not zero-padded, so month 1 day 12 and
        ' month 11 day 2 both give "112".
        Dim Datainvio As String = "OLD" & (DateTime.Today.Year).ToString & (DateTime.Today.Month).ToString & (DateTime.Today.Day).ToString & (DateTime.Now.Hour).ToString & (DateTime.Now.Minute).ToString & (DateTime.Now.Second).ToString
        Try
            ' The database folder is the TextBox5 path with "\Database.mdb" removed. Renaming the
            ' current Item folder first lets the copy land in an empty folder and lets
            ' RipristinaItem put the old one back.
            If System.IO.Directory.Exists(Principale.TextBox5.Text.Replace("\Database.mdb", "") & "\Item") = True Then


                My.Computer.FileSystem.RenameDirectory(Principale.TextBox5.Text.Replace("\Database.mdb", "") & "\Item", "Item" & Datainvio)
            End If
            Dim Dvalue As String
            Dim TX As DialogResult = FolderBrowserDialog1.ShowDialog()
            Dvalue = FolderBrowserDialog1.SelectedPath
            ' On cancel, nothing has been copied yet, so the old folder is renamed back.
            If TX <> DialogResult.OK Then
                RipristinaItem(Datainvio)
                Exit Sub
            End If
            ' A path with "Item" anywhere in it is accepted without asking; any other path needs
            ' confirmation. CopyDirectory overwrites existing files.
            If Dvalue.Contains("Item") Then
                My.Computer.FileSystem.CopyDirectory(Dvalue, Principale.TextBox5.Text.Replace("\Database.mdb", "") & "\Item", True)
            ElseIf MsgBox("Attenzione! La cartella selezionata potrebbe non essere corretta. Comtinuare ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                My.Computer.FileSystem.CopyDirectory(Dvalue, Principale.TextBox5.Text.Replace("\Database.mdb", "") & "\Item", True)
            Else
                RipristinaItem(Datainvio)
                Exit Sub
            End If
            MsgBox("Importazione delle immagini completata.", MsgBoxStyle.Information)
        Catch ex As System.Exception
            MsgBox("Imp ERROR: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the rename done in ImportPics, using the same timestamp suffix.
    ''' </summary>
    Private Sub RipristinaItem(ByVal Datainvio As String)
        Dim cartella As String = Principale.TextBox5.Text.Replace("\Database.mdb", "")
        ' Renames back only if the backup exists and no new Item folder is there, so a folder
        ' created meanwhile is never overwritten.
        If System.IO.Directory.Exists(cartella & "\Item" & Datainvio) And Not System.IO.Directory.Exists(cartella & "\Item") Then
            My.Computer.FileSystem.RenameDirectory(cartella & "\Item" & Datainvio, "Item")
        End If
    End Sub

    ''' <summary>
    ''' The dialog result is ignored; a cancelled dialog leaves a FileName that normally fails
    ''' File.Exists, so the error message is shown instead.
    ''' </summary>
    Private Sub iimporta()

        OpenFileDialog2.Filter = "File Stxt (*.sql)|*.sql"
        OpenFileDialog2.InitialDirectory = Application.StartupPath
        OpenFileDialog2.Multiselect = False
        OpenFileDialog2.ShowDialog()

        Dim PATH As String = OpenFileDialog2.FileName
        If File.Exists(PATH) Then
            ' Order matters: tables are dropped and recreated from the dump before Importa2
            ' inserts rows into them.
            Elimina()
            CREA2()
            Adegua2()
            Importa2(PATH)
            MsgBox("Importazione Remota Terminata.", MsgBoxStyle.Information)
        Else
            MsgBox("Il file selezionato è stato rimosso.", MsgBoxStyle.Critical)
        End If
    End Sub
    ''' <summary>
    ''' Replays only the INSERT INTO statements of the dump, skipping those that mention `Comuni`.
    ''' Each statement gets its own open and close of the connection, and any failing statement is
    ''' silently skipped.
    ''' </summary>
    Private Sub Importa2(FileSelezionato As String)

        Dim cnVER As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim reader As StreamReader
        Dim Result As MySqlDataAdapter
        Dim line As String
        Dim strComando As String = ""
        If File.Exists(FileSelezionato) Then

            reader = Nothing
            line = Nothing

            reader = New StreamReader(FileSelezionato)
            line = reader.ReadLine

            Do While Not (line Is Nothing)

                If (line.Contains("INSERT INTO ") Or line.Contains("INSERT INTO ")) And Not line.Contains("`Comuni`") Then

                    strComando = strComando & line

                    ' Continuation lines are appended with no separator until one contains ";"
                    ' anywhere; at end of file the loop stops on Nothing.
                    If Not line.Contains(";") Then

                        Do While line IsNot Nothing AndAlso Not line.Contains(";")
                            line = reader.ReadLine
                            strComando = strComando & line
                        Loop

                    End If

                    If cnVER.State = ConnectionState.Closed Then
                        cnVER.Open()
                    End If

                    Dim cmd1 As MySqlCommand
                    cmd1 = New MySqlCommand(strComando, cnVER)

                    Try
                        Result = cmd1.ExecuteScalar()

                    Catch ex As Exception

                    End Try


                    If cnVER.State = ConnectionState.Open Then
                        cnVER.Close()
                    End If

                End If
                ' Cleared after every line, so lines that are not INSERT statements are simply
                ' dropped.
                strComando = ""
                line = reader.ReadLine

            Loop
            reader.Close()
        Else
            MsgBox("File non trovato!", MsgBoxStyle.Critical)
        End If

        ' Shown even after "File non trovato!", so the user sees both messages.
        MsgBox("Importazione Terminata.", MsgBoxStyle.Information)

    End Sub
    ''' <summary>
    ''' Creates again the tables that Elimina dropped by replaying the CREATE TABLE statements of
    ''' the dump chosen in OpenFileDialog2, so that the INSERT INTO statements of Importa2 find
    ''' them with the dump's columns. A statement that fails (a table that still exists) is skipped.
    ''' </summary>
    Private Sub CREA2()

        ' Same connection settings as Importa2, but here a single connection stays open for the
        ' whole file.
        Dim cnVER As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim reader As New StreamReader(OpenFileDialog2.FileName)
        Dim line As String = reader.ReadLine
        Dim strComando As String

        cnVER.Open()
        Do While Not (line Is Nothing)
            ' Matches only lines that begin exactly with "CREATE TABLE ", with no leading spaces.
            If line.StartsWith("CREATE TABLE ") Then
                strComando = line
                ' Unlike Importa2, lines are joined with a line feed and the statement ends only
                ' at a line whose trimmed text ends in ";".
                Do While Not (line Is Nothing) AndAlso Not line.TrimEnd.EndsWith(";")
                    line = reader.ReadLine
                    strComando = strComando & vbLf & line
                Loop
                Try
                    Dim cmd1 As New MySqlCommand(strComando, cnVER)
                    cmd1.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
            line = reader.ReadLine
        Loop
        reader.Close()
        cnVER.Close()
    End Sub
    Private Sub importa()
        ' Any runtime error jumps to ErrorDescription, which shows the error number and logs it.
        On Error GoTo ErrorDescription

        OpenFileDialog1.InitialDirectory = "C:\"
        OpenFileDialog1.Filter = "Text Files (*.mdb)|*.mdb"
        OpenFileDialog1.ShowDialog()
        ' CheckFileExists is a dialog option, not a test of the file. What counts is that the
        ' chosen name contains "Database" or "database"; a cancelled dialog has an empty name and
        ' takes the Else branch.
        If OpenFileDialog1.CheckFileExists And (OpenFileDialog1.FileName.Contains("Database") Or OpenFileDialog1.FileName.Contains("database")) Then
            If MsgBox("ATTENZIONE !!!" & Chr(13) & "Importando questi dati si sovrascriveranno i dati attualmente in uso." & Chr(13) & "PROCEDERE?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Plain string comparison, so the same file written with a different path is not
                ' caught.
                If OpenFileDialog1.FileName <> Principale.TextBox5.Text Then
                    If File.Exists(Principale.TextBox5.Text) Then

                        ' Backs up the current file next to it, for example "C:\App\Database.mdb"
                        ' becomes "C:\App\Database<digits>Import.mdb". Every "atabase" in the path
                        ' gets the suffix, including folder names.
                        File.Copy(Principale.TextBox5.Text, Principale.TextBox5.Text.Replace("atabase", "atabase" & Date.Today.Year & Date.Today.Month & Date.Today.Day & Date.Now.Hour & Date.Now.Minute & Date.Now.Second & "Import"), True)
                    End If
                    File.Copy(OpenFileDialog1.FileName, Principale.TextBox5.Text, True)
                    MsgBox("I dati sono stati importati.", MsgBoxStyle.Information)
                    ' Runs only after a successful copy, so the checks see the imported data.
                    controlloIMPORT()
                Else
                    MsgBox("Il BataDase che si è scelto di importare" & Chr(13) & "è quello attualmente in uso." & Chr(13) & Chr(13) & "Nessuna operazione compiuta.", MsgBoxStyle.Exclamation)
                End If
            Else : MsgBox("Operazione annullata!", MsgBoxStyle.Information)
                Me.Close()
            End If
        Else : MsgBox("Operazione Annullata!" & Chr(13) & "I dati non sono stati importati.", MsgBoxStyle.Information)
        End If
        Me.Close()
        Exit Sub
ErrorDescription:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim File_path As String
            File_path = Application.StartupPath & "\Error.log"
            ' One line per error: day/month/year, hour:minute, number, Err.Erl and description.
            ' Err.Erl reports the last numbered line, so it is 0 for these unnumbered statements.
            File.AppendAllText(File_path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        Else
            Exit Sub
        End If
    End Sub
    Private Sub ImportDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    ''' <summary>
    ''' Runs the post-import checks in a fixed order; the date check comes last and depends on
    ''' PRIMO.
    ''' </summary>
    Private Sub controlloIMPORT()
        On Error GoTo ErrorDescription

        ControlloDB()

        assegnaDatiHardware()
        controlloSecutityDEMO()
        controllaSECliente()
        ControlloUtenti()
        If PRIMO = 0 Then
            controllodataPC()
        End If

        Exit Sub
ErrorDescription:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim File_path As String
            File_path = Application.StartupPath & "\Error.log"
            File.AppendAllText(File_path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Warns when the latest Operazioni.Data in the startup-folder database is later than today's
    ''' date, a sign that the PC clock may be set back.
    ''' </summary>
    Private Sub controllodataPC()
        On Error GoTo ErrorDescription
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strsql As String
        Dim comando As OleDbCommand
        Dim data As OleDbDataReader
        strsql = "SELECT Data,ID FROM Operazioni ORDER BY Data DESC"
        comando = New OleDbCommand(strsql, objConnection)
        data = comando.ExecuteReader
        Dim Datax As Date
        Dim IDX As Integer
        ' The result of Read is not tested. With an empty table or a null Data, reading data(0)
        ' raises an error that goes to ErrorDescription.
        data.Read()
        Datax = data(0)
        IDX = data(1)
        If Datax > Date.Today Then
            MsgBox("ATTENZIONE!!!" & Chr(13) & "La data impostata sul computer in uso potrebbe non essere corretta." & Chr(13) & Date.Today & Chr(13) & "Si prega di controllare al fine di evitare errori.", MsgBoxStyle.Exclamation)
        End If
        data.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrorDescription:
        ' Closes the reader and connection before logging, because the error may come after they
        ' were opened.
        If data IsNot Nothing AndAlso Not data.IsClosed Then data.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim File_path As String
            File_path = Application.StartupPath & "\Error.log"
            File.AppendAllText(File_path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        Else
            Exit Sub
        End If
    End Sub

End Class
