' Sets the signature, transmission and archiving flags of the electronic invoice selected in
' DataGridView23, prints two of its multi-line text columns, and checks an archived signed file
' against a copy the user picks. Each flag setter reads the row ID from column 0, opens the shared
' objConnection if it is closed, runs UPDATE statements on FattureElettronichePA12 and closes the
' connection again. The button handlers then reload the grid with riempiGRIGLIAfatture. Printing
' splits the text on carriage returns and pages it 43 lines at a time, using class fields shared
' by the button handler and the PrintPage handler. The file check runs three comparisons in turn
' and, only when all pass, stamps DataUltimoControllo with today's date.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Val is written as-is into the Firmata column. With "SI" the user must pick a file first. On
    ''' either cancel path the method returns before the Firmata update, so the flag stays
    ''' unchanged. Any other value clears FileFirmato.
    ''' </summary>
    Private Sub ImpostaFirma(ByVal Val As String)
        Dim ID As Integer

        ' Column 0 of the current row holds the record ID. It is converted implicitly to Integer
        ' and concatenated into every WHERE clause below.
        ID = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        If Val = "SI" Then
            OpenFileDialog1.Title = "Selezionare il file firmato."
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                If File.Exists(OpenFileDialog1.FileName) Then
                    ' The file is copied into PercorsoDati\ArchivioFtPA12\File and overwrites any
                    ' file with the same name. Button76 later rebuilds this same path from column
                    ' 15, so the folder and the stored name must stay in step.
                    File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPA12\File\" & OpenFileDialog1.SafeFileName, True)
                    ' Only the bare file name is kept in the grid and the database, not the full
                    ' path.
                    DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value = OpenFileDialog1.SafeFileName

                    Dim sSQL As Object
                    Dim objCmd2 As OleDbCommand
                    Dim objDataAdapter2 As OleDbDataAdapter
                    sSQL = "UPDATE FattureElettronichePA12 SET FileFirmato=? WHERE ID=" & ID
                    objCmd2 = New OleDbCommand(sSQL, objConnection)
                    ' The file name is passed as an OleDb positional parameter, matching the
                    ' single ? placeholder in the statement.
                    objCmd2.Parameters.AddWithValue("?", DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value.ToString)
                    objDataAdapter2 = objCmd2.ExecuteScalar()
                Else
                    MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                    objConnection.Close()
                    Exit Sub
                End If
            Else
                MsgBox("Operazione Annullata!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                objConnection.Close()
                Exit Sub
            End If
        Else
            Dim sSQL As Object
            Dim objCmd2 As OleDbCommand
            Dim objDataAdapter2 As OleDbDataAdapter
            ' Clearing FileFirmato means Button76 later builds a path that ends at the folder,
            ' with no file name.
            sSQL = "UPDATE FattureElettronichePA12 SET FileFirmato='' WHERE ID=" & ID
            objCmd2 = New OleDbCommand(sSQL, objConnection)
            objDataAdapter2 = objCmd2.ExecuteScalar()
        End If

        Dim sSQL2 As Object
        Dim objCmd As OleDbCommand
        Dim objDataAdapter As OleDbDataAdapter
        ' This runs after both branches, so the flag is written only once the file step (or the
        ' clearing) has succeeded.
        sSQL2 = "UPDATE FattureElettronichePA12 SET Firmata='" & Val & "' WHERE ID=" & ID
        objCmd = New OleDbCommand(sSQL2, objConnection)
        objDataAdapter = objCmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button63_Click(sender As Object, e As EventArgs) Handles Button63.Click
        If MsgBox("Impostare la fattura Selezionata come NON FIRMATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaFirma("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button64_Click(sender As Object, e As EventArgs) Handles Button64.Click
        If MsgBox("Impostare la fattura Selezionata come TRASMESSA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaTrasmessa("SI")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button65_Click(sender As Object, e As EventArgs) Handles Button65.Click
        If MsgBox("Impostare la fattura Selezionata come NON TRASMESSA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaTrasmessa("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    ''' <summary>
    ''' Writes Val into the Spedita column of the selected invoice. Nothing else changes.
    ''' </summary>
    Private Sub ImpostaTrasmessa(ByVal Val As String)
        Dim ID As Integer

        ID = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sSQL2 As Object
        Dim objCmd As OleDbCommand
        Dim objDataAdapter As OleDbDataAdapter
        sSQL2 = "UPDATE FattureElettronichePA12 SET Spedita='" & Val & "' WHERE ID=" & ID
        objCmd = New OleDbCommand(sSQL2, objConnection)
        objDataAdapter = objCmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button66_Click(sender As Object, e As EventArgs) Handles Button66.Click
        If MsgBox("Impostare la fattura Selezionata come ARCHIVIATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaArchiviata("SI")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button67_Click(sender As Object, e As EventArgs) Handles Button67.Click
        If MsgBox("Impostare la fattura Selezionata come NON ARCHIVIATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaArchiviata("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    ''' <summary>
    ''' Archiviata is written first, before any prompt. "NO" then clears RifArchivio and writes the
    ''' fixed DataUltimoControllo constant. "SI" either starts a disc archive flow or marks the
    ''' archive as 'Esterna'.
    ''' </summary>
    Private Sub ImpostaArchiviata(ByVal Val As String)
        Dim ID As Integer

        ID = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim sSQL2 As Object
        Dim objCmd As OleDbCommand
        Dim objDataAdapter As OleDbDataAdapter
        sSQL2 = "UPDATE FattureElettronichePA12 SET Archiviata='" & Val & "' WHERE ID=" & ID

        objCmd = New OleDbCommand(sSQL2, objConnection)
        objDataAdapter = objCmd.ExecuteScalar()

        If Val = "NO" Then
            Dim sSQL4 As Object
            Dim objCmd3 As OleDbCommand
            Dim objDataAdapter3 As OleDbDataAdapter
            sSQL4 = "UPDATE FattureElettronichePA12 SET RifArchivio='' WHERE ID=" & ID

            objCmd3 = New OleDbCommand(sSQL4, objConnection)
            objDataAdapter3 = objCmd3.ExecuteScalar()

            Dim sSQL3 As Object
            Dim objCmd2 As OleDbCommand
            Dim objDataAdapter2 As OleDbDataAdapter
            ' The same constant is written by the 'Esterna' branch below. The successful check in
            ' Button78 replaces it with a date stamp.
            sSQL3 = "UPDATE FattureElettronichePA12 SET DataUltimoControllo='100000000' WHERE ID=" & ID
            objCmd2 = New OleDbCommand(sSQL3, objConnection)
            objDataAdapter2 = objCmd2.ExecuteScalar()

        Else

            If MsgBox("Procedere con l'archivioazione Domestica?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The feature is gated on Principale.TextBox7 holding "SI". When it does not, the
                ' method returns here with Archiviata already set to SI.
                If Principale.TextBox7.Text <> "SI" Then
                    MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
                    Exit Sub
                End If

                If MsgBox("Masterizzare adesso l'archivio CD-ROM?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MasterizzaFtPA()
                Else
                    If MsgBox("Inserire il nome dell'archivio CD-ROM?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Setting TextBox353 fires TextBox353_TextChanged, which saves the typed
                        ' name into RifArchivio and grid column 16.
                        TextBox353.Text = InputBox("Inserire il nome dell'archivio.", "", "")
                    End If
                End If

            Else
                'ETICHETTA INSERIMENO NOME ARCHIVIO
                Dim sSQL4 As Object
                Dim objCmd3 As OleDbCommand
                Dim objDataAdapter3 As OleDbDataAdapter
                sSQL4 = "UPDATE FattureElettronichePA12 SET RifArchivio='Esterna' WHERE ID=" & ID
                objCmd3 = New OleDbCommand(sSQL4, objConnection)
                objDataAdapter3 = objCmd3.ExecuteScalar()

                Dim sSQL3 As Object
                Dim objCmd2 As OleDbCommand
                Dim objDataAdapter2 As OleDbDataAdapter
                sSQL3 = "UPDATE FattureElettronichePA12 SET DataUltimoControllo='100000000' WHERE ID=" & ID
                objCmd2 = New OleDbCommand(sSQL3, objConnection)
                objDataAdapter2 = objCmd2.ExecuteScalar()
            End If

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub MasterizzaFtPA()
        ' Opens the archiving form as an MDI child of the main window. The call does not wait for
        ' that form to close.
        ArchiviazioneDomesticaFtPA.MdiParent = Principale
        ArchiviazioneDomesticaFtPA.Show()
    End Sub

    Private Sub Panel112_Paint(sender As Object, e As PaintEventArgs) Handles Panel112.Paint

    End Sub

    Private Sub Button73_Click(sender As Object, e As EventArgs) Handles Button73.Click
        SaveImpostazioniPEC()
    End Sub

    Private Sub Panel32_Paint(sender As Object, e As PaintEventArgs) Handles Panel32.Paint

    End Sub

    Private Sub Button71_Click(sender As Object, e As EventArgs) Handles Button71.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Column 12 is split on carriage returns only. Any line feed of a CRLF pair stays at the
        ' start of the next line.
        Dim Righe() As String = DataGridView23.Item(12, DataGridView23.CurrentRow.Index).Value.ToString.Split(vbCr)

        NumeroRighe = Righe.GetLength(0)

        If NumeroRighe = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = Righe.GetLength(0)
            ' Pages hold 43 lines, and the -0.01 stops an exact multiple from adding an extra
            ' page. For example, 43 lines gives Int(1.99) = 1 page and 44 lines gives Int(2.013) =
            ' 2 pages.
            NumPagine = Int(1 + NumeroRighe / 43 - 0.01)
        End If

        Me.PrintPreviewDialog1 = New PrintPreviewDialog()
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1

        If Principale.TextBox8.Text <> "" Then
            ' A printer name from the main form overrides the default printer only when one is
            ' set.
            Me.PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If

        Me.PrintPreviewDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' The preview dialog can raise this handler more than once per document, since it renders the
    ''' preview and may print again. That is why the counters are reset once the last page is done.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Any error on a line is skipped and execution continues with the next line, so a failed
        ' draw does not abort the page.
        On Error Resume Next

        Dim Righe() As String = DataGridView23.Item(12, DataGridView23.CurrentRow.Index).Value.ToString.Split(vbCr)

        Dim font As Font = New Font("Arial", 10)
        Dim font2 As Font = New Font("Arial", 11, FontStyle.Bold)

        Dim i As Integer

        ' STARTC and ENDC carry over between calls. Each page starts where the last one ended, and
        ' the final page ends at NumeroRighe instead of 43 lines later.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 43
        End If

        For i = STARTC To ENDC - 1
            ' RIGHEfatte counts the lines already drawn, so a line is drawn only while fewer than
            ' NumeroRighe have been output.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(Righe(i).ToString, font, Brushes.Black, 40, 40 + (i * 25) - ((NumPagParziale - 1) * 43 * 25))
                RIGHEfatte = i + 1
            End If
        Next

        font.Dispose()
        font2.Dispose()

        ' The last page resets the shared counters and recomputes the page count, so the next
        ' preview or print starts from page 1.
        If NumPagParziale = NumPagine Then
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0

            NumPagParziale = 1
            NumeroRighe = Righe.GetLength(0)
            NumPagine = Int(1 + (NumeroRighe / 43 - 0.01))
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
    End Sub

    Private Sub Button70_Click(sender As Object, e As EventArgs) Handles Button70.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Same pagination as Button71, but over column 13, drawn by PrintDocument2.
        Dim Righe() As String = DataGridView23.Item(13, DataGridView23.CurrentRow.Index).Value.ToString.Split(vbCr)

        NumeroRighe = Righe.GetLength(0)

        If NumeroRighe = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = Righe.GetLength(0)
            NumPagine = Int(1 + NumeroRighe / 43 - 0.01)
        End If

        Me.PrintPreviewDialog1 = New PrintPreviewDialog()
        Me.PrintPreviewDialog1.Document = Me.PrintDocument2

        If Principale.TextBox8.Text <> "" Then
            Me.PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If

        Me.PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument2_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        On Error Resume Next
        Dim Righe() As String = DataGridView23.Item(13, DataGridView23.CurrentRow.Index).Value.ToString.Split(vbCr)

        Dim font As Font = New Font("Arial", 10)
        Dim font2 As Font = New Font("Arial", 10, FontStyle.Bold)

        Dim i As Integer

        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 43
        End If

        For i = STARTC To ENDC - 1
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' This document draws in bold red, unlike PrintDocument1, which uses the regular
                ' black font.
                e.Graphics.DrawString(Righe(i).ToString, font2, Brushes.Red, 40, 40 + (i * 25) - ((NumPagParziale - 1) * 43 * 25))
                RIGHEfatte = i + 1
            End If
        Next

        font.Dispose()
        font2.Dispose()

        If NumPagParziale = NumPagine Then
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0

            NumPagParziale = 1
            NumeroRighe = Righe.GetLength(0)
            NumPagine = Int(1 + (NumeroRighe / 43 - 0.01))
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
    End Sub


    Private Sub ToolStripContainer1_LeftToolStripPanel_Click(sender As Object, e As EventArgs)
    End Sub


    Private Sub CheckBox21_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox21.CheckedChanged
        If CheckBox21.Checked = True Then
            Panel33.Enabled = True
        Else
            Panel33.Enabled = False
        End If
    End Sub

    Private Sub Button74_Click(sender As Object, e As EventArgs) Handles Button74.Click
        MsgBox("Per rimuovere i dati già inseriti:" & vbCrLf & "1° Selezionare la riga corrispondente" & vbCrLf & "2° premere con il tasto detro del mouse sulla riga selezionata.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Entering text here blanks and disables TextBox56 and ComboBox7. TextBox56_TextChanged does
    ''' the reverse for TextBox55, so only one of the two boxes can be filled.
    ''' </summary>
    Private Sub TextBox55_TextChanged(sender As Object, e As EventArgs) Handles TextBox55.TextChanged
        If TextBox55.Text <> "" Then
            TextBox56.Text = ""
            TextBox56.Enabled = False
            ComboBox7.Text = ""
            ComboBox7.Enabled = False
        End If
    End Sub

    Private Sub TextBox56_TextChanged(sender As Object, e As EventArgs) Handles TextBox56.TextChanged
        If TextBox56.Text <> "" Then
            TextBox55.Text = ""
            TextBox55.Enabled = False
        End If
    End Sub

    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs) Handles TextBox9.TextChanged

    End Sub


    Private Sub Button75_Click(sender As Object, e As EventArgs) Handles Button75.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Opens a public invoice-checking web page in the system's default handler.
        Process.Start("https://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=controlla_fattura")
    End Sub

    Private Sub CheckBox50_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox50.CheckedChanged
    End Sub

    Private Sub TextBox74_TextChanged(sender As Object, e As EventArgs) Handles TextBox74.TextChanged
        numerofattura()
    End Sub


    ''' <summary>
    ''' Emptying the box at the end of this handler raises the event again, and the empty-text check
    ''' then skips the update.
    ''' </summary>
    Private Sub TextBox353_TextChanged(sender As Object, e As EventArgs) Handles TextBox353.TextChanged
        Dim ID As Integer
        ID = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value

        If TextBox353.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim sSQL As Object
            Dim objCmd As OleDbCommand
            Dim objDataAdapter As OleDbDataAdapter
            sSQL = "UPDATE FattureElettronichePA12 SET RifArchivio=? WHERE ID=" & ID
            objCmd = New OleDbCommand(sSQL, objConnection)
            objCmd.Parameters.AddWithValue("?", TextBox353.Text)
            objDataAdapter = objCmd.ExecuteScalar()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' The grid cell is updated directly, so the new archive reference shows without
            ' reloading the grid.
            DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value = TextBox353.Text

            TextBox353.Text = ""
        End If
    End Sub

    Private Sub Button76_Click(sender As Object, e As EventArgs) Handles Button76.Click
        ' Copies the ID, the full path of the archived signed file and the archive reference into
        ' the check tab, then switches to it.
        TextBox354.Text = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        TextBox355.Text = Principale.PercorsoDati & "\ArchivioFtPA12\File\" & DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value
        TextBox356.Text = DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value
        TabControl6.SelectedTab = TabPage30
    End Sub

    Private Sub Button78_Click(sender As Object, e As EventArgs) Handles Button78.Click
        If TextBox355.Text = "" Then
            MsgBox("Impossibile procedere!!! Nessun file firmato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If TextBox356.Text = "" Then
            MsgBox("Impossibile procedere!!! Selezionare il file dall'archivio CD-ROM.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If Not System.IO.File.Exists(TextBox355.Text) Then
            MsgBox("Attenzione il file firmato è stato rimosso o spostato, controllare e riprovare.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Dim i As Integer

        i = 0

        ' When the file names differ, no check runs, i stays 0 and the failure message is shown.
        If Path.GetFileName(TextBox355.Text) <> Path.GetFileName(TextBox357.Text) Then
        Else
            If LegibFILE(TextBox355.Text, TextBox357.Text) = True Then
                CheckBox57.Checked = True
                i = i + 1
            End If

            ' Each later check runs only if the earlier one passed, so i reaches 3 only when all
            ' three checks succeed.
            If i > 0 AndAlso ConfrontoCaratteri(TextBox355.Text, TextBox357.Text) = True Then
                CheckBox55.Checked = True
                i = i + 1
            End If

            If i > 0 AndAlso FileCompare(TextBox355.Text, TextBox357.Text) = True Then
                CheckBox56.Checked = True
                i = i + 1
            End If
        End If

        If i = 3 Then
            Dim ID As Integer
            ' ID comes from the text set by Button76 and is converted implicitly to Integer.
            ID = TextBox354.Text

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim gg As String
            Dim LL As String

            ' The leading "0" pads one-digit months and days. For example, month 3 becomes "03"
            ' and day 11 stays "11", giving "1" followed by yyyyMMdd.
            If Date.Today.Month < 10 Then
                LL = "0"
            Else
                LL = ""
            End If

            If Date.Today.Day < 10 Then
                gg = "0"
            Else
                gg = ""
            End If

            Dim sSQL As Object
            Dim objCmd As OleDbCommand
            Dim objDataAdapter As OleDbDataAdapter

            sSQL = "UPDATE FattureElettronichePA12 SET DataUltimoControllo='1" & Date.Today.Year & LL & Date.Today.Month & gg & Date.Today.Day & "' WHERE ID=" & ID
            objCmd = New OleDbCommand(sSQL, objConnection)
            objDataAdapter = objCmd.ExecuteScalar()

            MsgBox("Comtrollo effettuato con successo!", MsgBoxStyle.Information)

            riempiGRIGLIAfatture()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        Else
            MsgBox("Controllo fallito!" & vbCrLf & "Assicurarsi di aver selezionato i file corretti." & vbCrLf & "Se necessario copiare il file dall'archivio CD-ROM.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Checks that both files can be opened and read as text. A failure to open the second file is
    ''' caught, both readers are closed and False is returned. ReadAllText failures are not caught
    ''' here.
    ''' </summary>
    Function LegibFILE(file1 As String, file2 As String) As Boolean

        oRead1 = IO.File.OpenText(file1)
        Try
            oRead2 = IO.File.OpenText(file2)
        Catch ex As Exception
            oRead1.Close()
            Return False
        End Try

        Try
            ' oRead1 and oRead2 are class fields. ToString here returns the reader's type name,
            ' not the file contents.
            Dim File_1 As String = oRead1.ToString

            Dim File_2 As String = oRead2.ToString

        Catch ex As Exception
            oRead1.Close()
            oRead2.Close()

            Return False
        End Try

        oRead1.Close()
        oRead2.Close()

        Dim Text_1 As String = IO.File.ReadAllText(file1)
        Dim Text_2 As String = IO.File.ReadAllText(file2)

        Try
            Dim File_1 As String = Text_1.ToString

            Dim File_2 As String = Text_2.ToString

        Catch ex As Exception

            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Compares the decoded text of both files one character at a time after a length check. An
    ''' encoding difference can make files differ even when their bytes match.
    ''' </summary>
    Function ConfrontoCaratteri(file1 As String, file2 As String) As Boolean
        Dim Text_1 As String = IO.File.ReadAllText(file1)
        Dim Text_2 As String = IO.File.ReadAllText(file2)

        Dim i As Integer

        If Text_1.Length <> Text_2.Length Then
            Return False
        End If

        For i = 0 To Text_1.ToString.Length - 1
            If Text_1.ToString.Substring(i, 1) = Text_2.ToString.Substring(i, 1) Then
            Else
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Compares the raw bytes of both files: False on any length difference or the first byte that
    ''' differs.
    ''' </summary>
    Private Function FileCompare(ByVal file1 As String, ByVal file2 As String) As Boolean
        Dim Qualcosa = System.IO.File.ReadAllBytes(file1)
        Dim QualcosaAltro = System.IO.File.ReadAllBytes(file2)

        Dim i As Integer

        If Qualcosa.Length <> QualcosaAltro.Length Then
            Return False
        End If

        For i = 0 To Qualcosa.Length - 1
            If Qualcosa(i) <> QualcosaAltro(i) Then
                Return False
            End If
        Next

        Return True

    End Function

    Private Sub Button77_Click(sender As Object, e As EventArgs) Handles Button77.Click
        OpenFileDialog2.Filter = "File Tutti (*.*)|*.*"
        OpenFileDialog2.InitialDirectory = Application.StartupPath
        OpenFileDialog2.Multiselect = False
        OpenFileDialog2.ShowDialog()

        ' The dialog result is not checked, but cancelling leaves FileName unchanged, so
        ' TextBox357 keeps its previous value unless an existing file is chosen.
        If System.IO.File.Exists(OpenFileDialog2.FileName) Then
            TextBox357.Text = OpenFileDialog2.FileName
        End If
    End Sub

    Private Sub Button79_Click(sender As Object, e As EventArgs) Handles Button79.Click
        If TextBox357.Text = "" Then
            MsgBox("Nessun File Selezionato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If Not System.IO.File.Exists(TextBox357.Text) Then
            MsgBox("Impossibile trovare il file selezionato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            Dim StringaFile As String

            StringaFile = "\" & IO.Path.GetFileName(TextBox357.Text)

            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath <> "" Then
                ' File.Copy without the overwrite flag throws if the target already exists. The
                ' catch then reports the copy as failed.
                System.IO.File.Copy(TextBox357.Text, FolderBrowserDialog1.SelectedPath & StringaFile)

                MsgBox("Copia completata.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            MsgBox("Copia fallita.", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
