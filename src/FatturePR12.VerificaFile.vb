' Marks the invoice selected in DataGridView23 as signed, transmitted or archived by updating its
' FattureElettronichePR12 row, whose ID is read from grid column 0. It also prints the text held
' in grid columns 12 and 13 across pages of 43 lines. Every database step opens the shared
' objConnection only if it is closed and closes it afterwards, and the button handlers reload the
' grid through riempiGRIGLIAfatture after each change. A verification tab compares the stored
' signed file with a copy picked from the archive using three checks in sequence, and stamps
' DataUltimoControllo with today's date only when all three pass. Print state lives in form fields
' shared between the buttons that set it up and the PrintPage handlers that use and reset it.
Imports System.Data.OleDb
Imports System.Web.HttpUtility
Imports System.Net.PeerToPeer.Collaboration

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    'ELETTRONICHE
    Private Sub ImpostaFirma(ByVal Val As String)
        ' Records whether the selected invoice is signed. With "SI" the user picks the signed
        ' file, which is copied into the ArchivioFtPR12\File folder under the data path, replacing
        ' any file of the same name; its bare name is then stored in grid column 15 and in
        ' FileFirmato. Any other value clears FileFirmato. Firmata is then set to Val. Cancelling
        ' the dialog or choosing a missing file exits before Firmata is written, so the flag keeps
        ' its old value.
        Dim objDataAdapter As OleDbCommand
        Dim objCommand3 As OleDbDataAdapter
        Dim IDriga As Integer
        ' The row ID comes from column 0 of the current row; with no current row, CurrentRow is
        ' Nothing and this line throws.
        IDriga = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        If Val = "SI" Then
            OpenFileDialog1.Title = "Selezionare il file firmato."
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                If System.IO.File.Exists(OpenFileDialog1.FileName) Then
                    ' Only the SafeFileName, without its folder, is stored, and Button76 later
                    ' rebuilds the full path from this same folder, so the copy must land exactly
                    ' here.
                    System.IO.File.Copy(OpenFileDialog1.FileName, Principale.PercorsoDati & "\ArchivioFtPR12\File\" & OpenFileDialog1.SafeFileName, True)
                    DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value = OpenFileDialog1.SafeFileName
                    Dim comando As OleDbDataAdapter
                    Dim insert As Object = "UPDATE FattureElettronichePR12 SET FileFirmato=? WHERE ID=" & IDriga
                    Dim comInsert2 As OleDbCommand = New OleDbCommand(insert, _
                    objConnection)
                    ' The file name is passed as a parameter, while the ID is concatenated into
                    ' the text, which works because IDriga is an Integer.
                    comInsert2.Parameters.AddWithValue("@FileFirmato", DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value.ToString)
                    comando = comInsert2.ExecuteScalar()
                Else
                    MsgBox("File Inesistente! Operazione Annullata!", MsgBoxStyle.Exclamation)
                    objConnection.Close()
                    Exit Sub
                End If
            Else
                MsgBox("Operazione Annullata!", MsgBoxStyle.Exclamation)
                objConnection.Close()
                Exit Sub
            End If
        Else
            Dim comando As OleDbDataAdapter
            Dim insert As Object = "UPDATE FattureElettronichePR12 SET FileFirmato='' WHERE ID=" & IDriga
            Dim comInsert2 As OleDbCommand = New OleDbCommand(insert, _
            objConnection)
            comando = comInsert2.ExecuteScalar()
        End If
        ' Runs after the FileFirmato update on the "SI" success path and for every other value;
        ' Val is written as given, so callers pass "SI" or "NO".
        Dim insert3 As Object = "UPDATE FattureElettronichePR12 SET Firmata='" & Val & "' WHERE ID=" & IDriga
        objDataAdapter = New OleDbCommand(insert3, objConnection)
        objCommand3 = objDataAdapter.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears FileFirmato, sets Firmata to NO and reloads the grid so the row shows the change.
    ''' </summary>
    Private Sub Button63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button63.Click
        If MsgBox("Impostare la fattura Selezionata come NON FIRMATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaFirma("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button64.Click
        If MsgBox("Impostare la fattura Selezionata come TRASMESSA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaTrasmessa("SI")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button65_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button65.Click
        If MsgBox("Impostare la fattura Selezionata come NON TRASMESSA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaTrasmessa("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    ''' <summary>
    ''' Writes Val into the Spedita column of the selected row. Unlike ImpostaFirma there is no file
    ''' step, so "SI" and "NO" take the same path.
    ''' </summary>
    Private Sub ImpostaTrasmessa(ByVal Val As String)
        Dim objDataAdapter As OleDbCommand
        Dim objCommand3 As OleDbDataAdapter
        Dim IDriga As Integer
        IDriga = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim insert3 As Object = "UPDATE FattureElettronichePR12 SET Spedita='" & Val & "' WHERE ID=" & IDriga
        objDataAdapter = New OleDbCommand(insert3, objConnection)
        objCommand3 = objDataAdapter.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


    Private Sub Button66_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button66.Click
        If MsgBox("Impostare la fattura Selezionata come ARCHIVIATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaArchiviata("SI")
            riempiGRIGLIAfatture()
        End If
    End Sub

    Private Sub Button67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button67.Click
        If MsgBox("Impostare la fattura Selezionata come NON ARCHIVIATA?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ImpostaArchiviata("NO")
            riempiGRIGLIAfatture()
        End If
    End Sub

    ''' <summary>
    ''' Sets Archiviata to Val before any prompt, so the flag is saved even when the later questions
    ''' are declined. "NO" clears RifArchivio and resets DataUltimoControllo to a fixed literal.
    ''' "SI" asks about domestic archiving: yes leads either to the archiving form or to a name
    ''' prompt, while no writes RifArchivio='Esterna' and resets DataUltimoControllo in the same
    ''' way.
    ''' </summary>
    Private Sub ImpostaArchiviata(ByVal Val As String)
        Dim objDataAdapter As OleDbCommand
        Dim objCommand3 As OleDbDataAdapter
        Dim IDriga As Integer
        IDriga = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim insert3 As Object = "UPDATE FattureElettronichePR12 SET Archiviata='" & Val & "' WHERE ID=" & IDriga
        objDataAdapter = New OleDbCommand(insert3, objConnection)
        objCommand3 = objDataAdapter.ExecuteScalar()
        If Val = "NO" Then
            insert3 = "UPDATE FattureElettronichePR12 SET RifArchivio='' WHERE ID=" & IDriga
            objDataAdapter = New OleDbCommand(insert3, objConnection)
            objCommand3 = objDataAdapter.ExecuteScalar()
            insert3 = "UPDATE FattureElettronichePR12 SET DataUltimoControllo='100000000' WHERE ID=" & IDriga
            objDataAdapter = New OleDbCommand(insert3, objConnection)
            objCommand3 = objDataAdapter.ExecuteScalar()
        Else
            ' The domestic branch does not write RifArchivio itself; a name typed into TextBox353
            ' is saved by TextBox353_TextChanged.
            If MsgBox("Procedere con l'archivioazione Domestica?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Add-on module gate: the branch continues only when Principale.TextBox7 holds
                ' exactly "SI".
                If Principale.TextBox7.Text <> "SI" Then
                    MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
                    Exit Sub
                End If
                If MsgBox("Masterizzare adesso l'archivio CD-ROM?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MasterizzaFtPA()
                Else
                    If MsgBox("Inserire il nome dell'archivio CD-ROM?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' A non-empty name fires TextBox353_TextChanged, which stores it as
                        ' RifArchivio on the same row. An empty or cancelled InputBox returns ""
                        ' and saves nothing.
                        TextBox353.Text = InputBox("Inserire il nome dell'archivio.")
                    End If
                End If
            Else
                insert3 = "UPDATE FattureElettronichePR12 SET RifArchivio='Esterna' WHERE ID=" & IDriga
                objDataAdapter = New OleDbCommand(insert3, objConnection)
                objCommand3 = objDataAdapter.ExecuteScalar()
                insert3 = "UPDATE FattureElettronichePR12 SET DataUltimoControllo='100000000' WHERE ID=" & IDriga
                objDataAdapter = New OleDbCommand(insert3, objConnection)
                objCommand3 = objDataAdapter.ExecuteScalar()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub MasterizzaFtPA()
        ' Shows the archiving form as an MDI child inside Principale.
        ArchiviazioneDomesticaFtPA.MdiParent = Principale
        ArchiviazioneDomesticaFtPA.Show()
    End Sub

    Private Sub Panel112_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel112.Paint

    End Sub

    Private Sub Button73_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button73.Click
        SaveImpostazioniPEC()
    End Sub

    Private Sub Panel32_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel32.Paint

    End Sub
    
    ''' <summary>
    ''' Prints the text in grid column 12 after the add-on gate. The text is split on carriage
    ''' returns alone, so the line feed of any CR LF pair stays at the start of the next piece.
    ''' Pages hold 43 lines, and NumPagine = Int(1 + N/43 - 0.01): 43 lines give Int(1.99) = 1 page,
    ''' 44 give Int(2.013) = 2, and 86 give Int(2.99) = 2.
    ''' </summary>
    Private Sub Button71_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button71.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim MyStringBuilder As String
        MyStringBuilder = DataGridView23.Item(12, DataGridView23.CurrentRow.Index).Value.ToString
        Dim strArr() As String
        Dim separators As Char() = New Char() {ChrW(13)}
        strArr = MyStringBuilder.Split(separators)
        Dim i As Integer
        NumeroRighe = strArr.GetLength(0)
        If NumeroRighe = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = strArr.GetLength(0)
            NumPagine = Int(1 + NumeroRighe / 43 - 0.01)
        End If
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' An empty TextBox8 leaves the default printer; otherwise its text is used as the printer
        ' name.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        ' PrintPage runs during the preview and reads the NumeroRighe and NumPagine set above, so
        ' both must be set before this call.
        PrintPreviewDialog1.ShowDialog()
    End Sub


    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' With On Error Resume Next, any failing statement, such as an index past the end of the
        ' array, is skipped and drawing goes on.
        On Error Resume Next
        Dim MyStringBuilder As String
        ' Column 12 is read and split again on each page, so the current grid row must stay the
        ' same while the preview is open.
        MyStringBuilder = DataGridView23.Item(12, DataGridView23.CurrentRow.Index).Value.ToString
        Dim strArr() As String
        Dim separators As Char() = New Char() {ChrW(13)}
        strArr = MyStringBuilder.Split(separators)
        Dim i As Integer
        Dim Font1 As New Font("Arial", 10)
        Dim Font2 As New Font("Arial", 11, FontStyle.Bold)
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 43
        End If
        For i = STARTC To ENDC - 1
            ' The guard reduces to RIGHEfatte < NumeroRighe. RIGHEfatte becomes i + 1 after each
            ' line, so no line past the last is drawn.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(strArr(i).ToString, Font1, Brushes.Black, 40, 40 + i * 25 - (NumPagParziale - 1) * 43 * 25)
                RIGHEfatte = i + 1
            End If
        Next
        Font1.Dispose()
        Font2.Dispose()
        If NumPagParziale = NumPagine Then
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            ' Recomputes the line and page counts from the same text, so a second print run from
            ' the preview splits the pages the same way.
            NumeroRighe = strArr.GetLength(0)
            NumPagine = Int(1 + (NumeroRighe / 43 - 0.01))
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as Button71, but prints the text in grid column 13 through
    ''' PrintDocument2.
    ''' </summary>
    Private Sub Button70_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button70.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim MyStringBuilder As String
        MyStringBuilder = DataGridView23.Item(13, DataGridView23.CurrentRow.Index).Value.ToString
        Dim strArr() As String
        Dim separators As Char() = New Char() {ChrW(13)}
        strArr = MyStringBuilder.Split(separators)

        Dim i As Integer
        NumeroRighe = strArr.GetLength(0)
        If NumeroRighe = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = strArr.GetLength(0)
            NumPagine = Int(1 + NumeroRighe / 43 - 0.01)
        End If
        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument2
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub


    ''' <summary>
    ''' Uses the same paging as PrintDocument1_PrintPage and shares the same form fields, but draws
    ''' column 13 in bold red, so the two documents cannot be printed at the same time.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        On Error Resume Next
        Dim MyStringBuilder As String
        MyStringBuilder = DataGridView23.Item(13, DataGridView23.CurrentRow.Index).Value.ToString
        Dim strArr() As String
        Dim separators As Char() = New Char() {ChrW(13)}
        strArr = MyStringBuilder.Split(separators)

        Dim i As Integer
        Dim Font1 As New Font("Arial", 10)
        Dim Font2 As New Font("Arial", 10, FontStyle.Bold)
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 43
        End If
        For i = STARTC To ENDC - 1
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(strArr(i).ToString, Font2, Brushes.Red, 40, 40 + i * 25 - (NumPagParziale - 1) * 43 * 25)
                RIGHEfatte = i + 1
            End If
        Next
        Font1.Dispose()
        Font2.Dispose()
        If NumPagParziale = NumPagine Then
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = strArr.GetLength(0)
            NumPagine = Int(1 + (NumeroRighe / 43 - 0.01))
            RIGHEfatte = 0
        Else
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
    End Sub

    Private Sub ToolStripContainer1_LeftToolStripPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Panel33 can be used only while CheckBox21 is ticked.
    ''' </summary>
    Private Sub CheckBox21_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox21.CheckedChanged
        If CheckBox21.Checked = True Then
            Panel33.Enabled = True
        Else
            Panel33.Enabled = False
        End If
    End Sub

    Private Sub Button74_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button74.Click
        MsgBox("Per rimuovere i dati già inseriti:" & vbCrLf & "1° Selezionare la riga corrispondente" & vbCrLf & "2° premere con il tasto detro del mouse sulla riga selezionata.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' TextBox55 and TextBox56 exclude each other: text in one clears and disables the other, and
    ''' TextBox55 also clears and disables ComboBox7. Neither handler enables them again. Clearing
    ''' TextBox56 here fires its handler, which does nothing because its text is now empty.
    ''' </summary>
    Private Sub TextBox55_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox55.TextChanged
        If TextBox55.Text <> "" Then
            TextBox56.Text = ""
            TextBox56.Enabled = False
            ComboBox7.Text = ""
            ComboBox7.Enabled = False
        End If
    End Sub

    Private Sub TextBox56_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox56.TextChanged
        If TextBox56.Text <> "" Then
            TextBox55.Text = ""
            TextBox55.Enabled = False
        End If
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' Applies the same add-on gate, then opens the public invoice-check web page in the default
    ''' browser through the shell.
    ''' </summary>
    Private Sub Button75_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button75.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        Process.Start("https://sdi.fatturapa.gov.it/SdI2FatturaPAWeb/AccediAlServizioAction.do?pagina=controlla_fattura")
    End Sub

    Private Sub CheckBox50_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox50.CheckedChanged

    End Sub

    Private Sub TextBox74_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox74.TextChanged
        numerofattura()
    End Sub


    ''' <summary>
    ''' Saves the typed archive reference as RifArchivio for the selected row and copies it into
    ''' grid column 16. Clearing the box at the end raises this event again with empty text, which
    ''' the guard skips, so each value is saved once.
    ''' </summary>
    Private Sub TextBox353_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox353.TextChanged
        Dim IDriga As Integer
        IDriga = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        If TextBox353.Text <> "" Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim comando As OleDbDataAdapter
            Dim insert As Object = "UPDATE FattureElettronichePR12 SET RifArchivio=? WHERE ID=" & IDriga
            Dim comInsert2 As OleDbCommand = New OleDbCommand(insert, _
            objConnection)
            comInsert2.Parameters.AddWithValue("@RifArchivio", TextBox353.Text)
            comando = comInsert2.ExecuteScalar()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value = TextBox353.Text
            TextBox353.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Fills the verification tab from the selected row and switches to TabPage30: the ID, the full
    ''' path of the signed copy (data folder plus the name in column 15) and the archive reference
    ''' in column 16. If column 15 is empty, TextBox355 still holds the folder path, so Button78
    ''' stops such a row at its File.Exists check rather than its empty check.
    ''' </summary>
    Private Sub Button76_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button76.Click
        TextBox354.Text = DataGridView23.Item(0, DataGridView23.CurrentRow.Index).Value
        TextBox355.Text = Principale.PercorsoDati & "\ArchivioFtPR12\File\" & DataGridView23.Item(15, DataGridView23.CurrentRow.Index).Value
        TextBox356.Text = DataGridView23.Item(16, DataGridView23.CurrentRow.Index).Value
        TabControl6.SelectedTab = TabPage30
    End Sub

    ''' <summary>
    ''' Checks the archive copy chosen in TextBox357 against the stored signed file. The two must
    ''' have the same file name, though their folders may differ. Readability, a character prefix
    ''' match and a byte match are then tried in that order, each ticking its check box, and
    ''' Contatore reaches 3 only if all three pass.
    ''' </summary>
    Private Sub Button78_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button78.Click
        If TextBox355.Text = "" Then
            MsgBox("Impossibile procedere!!! Nessun file firmato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If TextBox356.Text = "" Then
            MsgBox("Impossibile procedere!!! Selezionare il file dall'archivio CD-ROM.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If System.IO.File.Exists(TextBox355.Text) = False Then
            MsgBox("Attenzione il file firmato è stato rimosso o spostato, controllare e riprovare.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim Contatore As Integer = 0
        Dim fileName1 As String = System.IO.Path.GetFileName(TextBox355.Text)
        Dim fileName2 As String = System.IO.Path.GetFileName(TextBox357.Text)
        ' Different file names skip every check and leave Contatore at 0, so control goes straight
        ' to the failure message.
        If fileName1 <> fileName2 Then
        Else
            If LegibFILE(TextBox355.Text, TextBox357.Text) = True Then
                CheckBox57.Checked = True
                Contatore = Contatore + 1
            End If
            ' Because of the Contatore > 0 test, the later checks run only if LegibFILE passed.
            If Contatore > 0 AndAlso ConfrontoCaratteri(TextBox355.Text, TextBox357.Text) = True Then
                CheckBox55.Checked = True
                Contatore = Contatore + 1
            End If
            ' The byte comparison also requires equal lengths, which ConfrontoCaratteri does not.
            ' A file that only starts with the stored file's text passes the second check but
            ' fails here.
            If Contatore > 0 AndAlso FileCompare(TextBox355.Text, TextBox357.Text) = True Then
                CheckBox56.Checked = True
                Contatore = Contatore + 1
            End If
        End If
        If Contatore = 3 Then
            Dim IDriga As Integer
            Dim objDataAdapter As OleDbCommand
            Dim objCommand2 As OleDbDataAdapter
            IDriga = CInt(TextBox354.Text)
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim giorno As String
            Dim mese As String
            If Date.Today.Month < 10 Then
                mese = "0"
            Else : mese = ""
            End If
            If Date.Today.Day < 10 Then
                giorno = "0"
            Else : giorno = ""
            End If
            ' Builds "1" followed by the year, a two-digit month and a two-digit day. For month 3
            ' and day 7, each gets a "0" prefix, giving "1", the year, "03", "07". Months 10 to 12
            ' and days 10 to 31 get no prefix.
            Dim insert = "UPDATE FattureElettronichePR12 SET DataUltimoControllo='1" & Date.Today.Year & mese & Date.Today.Month & giorno & Date.Today.Day & "' WHERE ID=" & IDriga
            objDataAdapter = New OleDbCommand(insert, objConnection)
            objCommand2 = objDataAdapter.ExecuteScalar()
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
    ''' Returns False if the second file cannot be opened as text or if reading the reader objects
    ''' throws, and then reads both files whole. An exception while opening the first file or inside
    ''' ReadAllText is not caught here and reaches the caller. Otherwise it returns True, so it
    ''' tests only that both files can be opened and read, not what they contain.
    ''' </summary>
    Function LegibFILE(file1 As String, file2 As String) As Boolean
        oRead1 = System.IO.File.OpenText(file1)
        Try
            oRead2 = System.IO.File.OpenText(file2)
        Catch ex As Exception
            oRead1.Close()
            Return False
        End Try
        Try
            Dim rr, ww As String
            rr = (oRead1.ToString)
            ww = (oRead2.ToString)
        Catch ex As Exception
            oRead1.Close()
            oRead2.Close()
            Return False
        End Try
        oRead1.Close()
        oRead2.Close()
        'READ ALL TEXT
        Dim contentsFile1 As String
        contentsFile1 = System.IO.File.ReadAllText(file1)
        Dim contentsFile2 As String
        contentsFile2 = System.IO.File.ReadAllText(file2)
        Try
            Dim rr, ww As String
            rr = (contentsFile1.ToString)
            ww = (contentsFile2.ToString)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Compares the two texts one character at a time over the length of the first. The second must
    ''' be at least as long, but any extra characters in it are ignored: "abc" against "abcd"
    ''' returns True, while against "abd" it returns False.
    ''' </summary>
    Function ConfrontoCaratteri(file1 As String, file2 As String) As Boolean
        'READ ALL TEXT
        Dim contentsFile1 As String
        contentsFile1 = System.IO.File.ReadAllText(file1)
        Dim contentsFile2 As String
        contentsFile2 = System.IO.File.ReadAllText(file2)
        Dim i As Integer
        If contentsFile2.Length < contentsFile1.Length Then Return False
        For i = 0 To contentsFile1.ToString.Length - 1
            If contentsFile1.ToString.Substring(i, 1) = contentsFile2.ToString.Substring(i, 1) Then

            Else
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Tests byte-for-byte equality: unequal lengths return False at once, and otherwise the first
    ''' differing byte does.
    ''' </summary>
    Private Function FileCompare(ByVal file1 As String, ByVal file2 As String) As Boolean

        Dim f1 = System.IO.File.ReadAllBytes(file1)
        Dim f2 = System.IO.File.ReadAllBytes(file2)
        Dim i As Integer
        If f1.Length <> f2.Length Then
            Return False
        End If
        For i = 0 To f1.Length - 1
            If f1(i) <> f2(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The File.Exists test means TextBox357 changes only when the dialog yields an existing file,
    ''' so cancelling leaves the previous choice in place.
    ''' </summary>
    Private Sub Button77_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button77.Click
        OpenFileDialog2.Filter = "File Tutti (*.*)|*.*"
        OpenFileDialog2.InitialDirectory = Application.StartupPath
        OpenFileDialog2.Multiselect = False
        OpenFileDialog2.ShowDialog()
        If System.IO.File.Exists(OpenFileDialog2.FileName) = True Then
            TextBox357.Text = OpenFileDialog2.FileName
        End If

    End Sub

    ''' <summary>
    ''' Copies the chosen archive file, under the same name, into a folder picked by the user.
    ''' File.Copy is called without overwrite, so an existing file of that name throws and shows the
    ''' failure message, as does any other copy error.
    ''' </summary>
    Private Sub Button79_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button79.Click
        If TextBox357.Text = "" Then
            MsgBox("Nessun File Selezionato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If System.IO.File.Exists(TextBox357.Text) = False Then
            MsgBox("Impossibile trovare il file selezionato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Try
            Dim NomeFile As String
            NomeFile = "\" & IO.Path.GetFileName(TextBox357.Text)
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath <> "" Then
                System.IO.File.Copy(TextBox357.Text, FolderBrowserDialog1.SelectedPath & NomeFile)
                MsgBox("Copia completata.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MsgBox("Copia fallita.", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
