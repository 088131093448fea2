' Backs up the application's data into a folder the user picks. A single click handler does one of
' two things, chosen by a flag on the Principale form: it runs mysqldump against a remote MySQL
' server and copies the local .mdb file, or it copies only the .mdb file. Argomento quotes values
' before they are put into the mysqldump command line. ScriviLog appends error details to
' Error.log from the click handler's On Error block. Principale.OneSave is set to 1 once a backup
' file has been verified.
Imports System.Text.RegularExpressions

Public Class Backup

    ''' <summary>
    ''' Wraps a value in double quotes for a Windows command line. Backslashes that come just before
    ''' a quote are doubled and the quote is escaped. Trailing backslashes are also doubled, because
    ''' the closing quote follows them. For example, a\"b becomes "a\\\"b" and C:\dir\ becomes
    ''' "C:\dir\\".
    ''' </summary>
    Private Shared Function Argomento(ByVal valore As String) As String
        Dim v As String = Regex.Replace(valore, "(\\*)" & ChrW(34), "$1$1\" & ChrW(34))
        v = Regex.Replace(v, "(\\+)$", "$1$1")
        Return ChrW(34) & v & ChrW(34)
    End Function

    ''' <summary>
    ''' Swallows access and I/O failures, so writing the log from inside the error handler cannot
    ''' raise a second error.
    ''' </summary>
    Private Shared Sub ScriviLog(ByVal percorso As String, ByVal testo As String)
        Try
            IO.File.AppendAllText(percorso, testo)
        Catch ex As UnauthorizedAccessException
        Catch ex As IO.IOException
        End Try
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Every path, including success, falls through to Errh, and the code there acts only when
        ' Err.Number is nonzero.
        On Error GoTo Errh
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath <> "" Then
            ' A value of "1" selects the remote-server export, and any other value copies only the
            ' local file.
            If Principale.TextBoxiSystem.Text = "1" Then
                If MsgBox("L'esportazione dei dati dal server remoto potrebbe richiedere molto tempo. Proseguire?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim Percorso, Percorso1 As String
                    Dim AOra As Integer
                    Dim AMinuti As Integer
                    Dim ASecondi As Integer
                    Dim ADay As Integer
                    Dim AMonth As Integer
                    Dim AYear As Integer
                    AYear = DateAndTime.Now.Year
                    AMonth = DateAndTime.Now.Month
                    ADay = DateAndTime.Now.Day
                    AOra = DateAndTime.Now.Hour
                    AMinuti = DateAndTime.Now.Minute
                    ASecondi = DateAndTime.Now.Second
                    If IO.File.Exists(Application.StartupPath & "\mysqldump.exe") Then
                        ' The dump file name joins the time parts without zero padding, so month 3
                        ' and day 7 appear as "37". The .mdb name built later pads them to "0307".
                        Percorso = ChrW(34) & Application.StartupPath & "\mysqldump.exe" & ChrW(34) & " --user=" & Argomento(Principale.TextBoxiUser.Text) & " --password=" & Argomento(Principale.TextBoxiPassword.Text) & " --host=" & Argomento(Principale.TextBoxiIndirizzo.Text) & " " & Argomento(Principale.TextBoxiDatabase.Text) & " -r " & ChrW(34) & FolderBrowserDialog1.SelectedPath & "\Database" & AYear.ToString & AMonth.ToString & ADay.ToString & AOra.ToString & AMinuti.ToString & ASecondi.ToString & ".sql" & ChrW(34)
                        ' Waits for mysqldump to exit, so the size check below sees the finished
                        ' output. A missing or empty file counts as a failed export.
                        Shell(Percorso, AppWinStyle.Hide, "true")
                        Dim FileSql As New IO.FileInfo(FolderBrowserDialog1.SelectedPath & "\Database" & AYear.ToString & AMonth.ToString & ADay.ToString & AOra.ToString & AMinuti.ToString & ASecondi.ToString & ".sql")
                        If FileSql.Exists AndAlso FileSql.Length > 0 Then
                            Principale.OneSave = 1
                        Else
                            MsgBox("ATTENZIONE!!!" & Chr(13) & "I dati non sono stati esportati.", MsgBoxStyle.Critical)
                        End If
                    Else
                        MsgBox("Impossibile trovare il file" & vbCrLf & Application.StartupPath & "\mysqldump.exe" & "!!!", MsgBoxStyle.Critical)
                    End If
                    ' The time is read again after the dump, so the .mdb name can carry a later
                    ' timestamp than the .sql name.
                    AYear = DateAndTime.Now.Year
                    AMonth = DateAndTime.Now.Month
                    ADay = DateAndTime.Now.Day
                    AOra = DateAndTime.Now.Hour
                    AMinuti = DateAndTime.Now.Minute
                    ASecondi = DateAndTime.Now.Second
                    Percorso1 = "\Database" & AYear.ToString & AMonth.ToString("00") & ADay.ToString("00") & AOra.ToString("00") & AMinuti.ToString("00") & ASecondi.ToString("00") & ".mdb"
                    If IO.File.Exists(Principale.TextBox5.Text) Then
                        ' File.Copy does not overwrite, so if the target already exists it throws
                        ' and control jumps to Errh.
                        IO.File.Copy(Principale.TextBox5.Text, FolderBrowserDialog1.SelectedPath & Percorso1)
                    Else
                        MsgBox("Attenzione il file locale da esportare è stato rimosso!!!", MsgBoxStyle.Critical)
                    End If
                Else
                    MsgBox("Operazione Annullata!" & Chr(13) & "I dati non sono stati esportati.", vbInformation)
                End If
            Else
                Dim Percorso As String
                Dim AOra As Integer
                Dim AMinuti As Integer
                Dim ASecondi As Integer
                Dim ADay As Integer
                Dim AMonth As Integer
                Dim AYear As Integer
                AYear = DateAndTime.Today.Year
                AMonth = DateAndTime.Today.Month
                ADay = DateAndTime.Today.Day
                AOra = DateAndTime.Now.Hour
                AMinuti = DateAndTime.Now.Minute
                ASecondi = DateAndTime.Now.Second
                ' Date and time parts are padded to two digits, so names sort by time, for example
                ' "Database" followed by year, "0307", "091502" and ".mdb".
                Percorso = "\Database" & AYear.ToString & AMonth.ToString("00") & ADay.ToString("00") & AOra.ToString("00") & AMinuti.ToString("00") & ASecondi.ToString("00") & ".mdb"
                If IO.File.Exists(Principale.TextBox5.Text) Then
                    IO.File.Copy(Principale.TextBox5.Text, FolderBrowserDialog1.SelectedPath & Percorso)
                Else
                    MsgBox("Attenzione il file da esportare è stato rimosso!!!", MsgBoxStyle.Critical)
                End If
                ' Success is judged by the copy being present in the target folder. Only then are
                ' pictures exported through Principale and the form closed.
                If IO.File.Exists(FolderBrowserDialog1.SelectedPath & Percorso) Then
                    MsgBox("I Dati sono stati copiati nella directory : " & FolderBrowserDialog1.SelectedPath, MsgBoxStyle.Information)
                    Principale.OneSave = 1
                    Principale.EsportaPics()
                    Me.Close()
                Else
                    MsgBox("ATTENZIONE!!!" & Chr(13) & "I Dati non sono stati copiati.", MsgBoxStyle.Critical)
                End If
            End If
        Else
            MsgBox("Operazione Annullata!" & Chr(13) & "I dati non sono stati copiati.", vbInformation)
        End If
Errh:
        ' A nonzero number means an error diverted control here, while normal completion arrives
        ' with zero and skips logging.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim MyPercorso, Percorso As String
            Dim ADay As Integer
            Dim AMonth As Integer
            Dim AYear As Integer
            ' The log line begins day/month/year, because AYear holds the day and ADay holds the
            ' year.
            AYear = DateAndTime.Now.Day
            AMonth = DateAndTime.Now.Month
            ADay = DateAndTime.Now.Year
            MyPercorso = Application.StartupPath & "\Error.log"
            Percorso = AYear.ToString & "/" & AMonth.ToString & "/" & ADay.ToString & " Ora:" & DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            ScriviLog(MyPercorso, Percorso)
        End If
    End Sub

    Private Sub Backup_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
