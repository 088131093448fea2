' Handles the payment, carrier, principal-invoice and attachment sections of the invoice form, and
' the XML export. Entered values are copied into in-memory grids rather than saved directly, and
' every grid row carries the current invoice number from TextBox41 in column 1. Each add button
' follows the same sequence: it checks the minimum fields, then scans the grid for a row with the
' same invoice number and offers to overwrite it. It then appends a row and resets the inputs to
' the placeholders the checks look for. Date pickers write their values as text, attachments are
' stored as Base64 text, and the export writes TextBox172's text to an .xml file.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies 28 carrier input fields into a new row of DataGridView14, one control per column in a
    ''' fixed order, with no check for an existing row for this invoice. Any change to the column
    ''' layout must be matched here.
    ''' </summary>
    Private Sub AggiungiDatiVettore()
        DataGridView14.Rows.Add(1)
        ' Column 0 gets the index of the last row. If the grid had 3 rows, RowCount becomes 4
        ' after the add and the new row is numbered 3. Numbers come from the current count, not
        ' from the largest existing number.
        DataGridView14.Item(0, DataGridView14.RowCount - 1).Value = DataGridView14.RowCount - 1
        ' Column 1 holds the invoice number, which the duplicate checks and the overwrite
        ' deletions compare against.
        DataGridView14.Item(1, DataGridView14.RowCount - 1).Value = TextBox41.Text
        DataGridView14.Item(2, DataGridView14.RowCount - 1).Value = ComboBox25.Text
        DataGridView14.Item(3, DataGridView14.RowCount - 1).Value = ComboBox17.Text
        DataGridView14.Item(4, DataGridView14.RowCount - 1).Value = TextBox133.Text
        DataGridView14.Item(5, DataGridView14.RowCount - 1).Value = TextBox132.Text
        DataGridView14.Item(6, DataGridView14.RowCount - 1).Value = TextBox131.Text
        DataGridView14.Item(7, DataGridView14.RowCount - 1).Value = TextBox130.Text
        DataGridView14.Item(8, DataGridView14.RowCount - 1).Value = TextBox128.Text
        DataGridView14.Item(9, DataGridView14.RowCount - 1).Value = TextBox126.Text
        DataGridView14.Item(10, DataGridView14.RowCount - 1).Value = TextBox124.Text
        DataGridView14.Item(11, DataGridView14.RowCount - 1).Value = TextBox135.Text
        DataGridView14.Item(12, DataGridView14.RowCount - 1).Value = TextBox136.Text
        DataGridView14.Item(13, DataGridView14.RowCount - 1).Value = TextBox137.Text
        DataGridView14.Item(14, DataGridView14.RowCount - 1).Value = TextBox138.Text
        DataGridView14.Item(15, DataGridView14.RowCount - 1).Value = TextBox139.Text
        DataGridView14.Item(16, DataGridView14.RowCount - 1).Value = TextBox140.Text
        DataGridView14.Item(17, DataGridView14.RowCount - 1).Value = TextBox141.Text
        DataGridView14.Item(18, DataGridView14.RowCount - 1).Value = TextBox142.Text
        DataGridView14.Item(19, DataGridView14.RowCount - 1).Value = TextBox143.Text
        DataGridView14.Item(20, DataGridView14.RowCount - 1).Value = TextBox144.Text
        DataGridView14.Item(21, DataGridView14.RowCount - 1).Value = TextBox145.Text
        DataGridView14.Item(22, DataGridView14.RowCount - 1).Value = TextBox152.Text
        DataGridView14.Item(23, DataGridView14.RowCount - 1).Value = TextBox151.Text
        DataGridView14.Item(24, DataGridView14.RowCount - 1).Value = TextBox150.Text
        DataGridView14.Item(25, DataGridView14.RowCount - 1).Value = TextBox149.Text
        DataGridView14.Item(26, DataGridView14.RowCount - 1).Value = TextBox148.Text
        DataGridView14.Item(27, DataGridView14.RowCount - 1).Value = ComboBox65.Text
        DataGridView14.Item(28, DataGridView14.RowCount - 1).Value = TextBox146.Text
        ' Switches the view to the tab that shows the grid just filled.
        TabControl9.SelectedTab = TabPage45
        TabControl4.SelectedTab = TabPage22
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Builds a date-time string for TextBox143. The first five characters of the picker's
    ''' displayed text are assumed to hold the year and a separator, and the eight characters from
    ''' index 11 to hold the time. The month and day are taken from Value and padded to two digits.
    ''' </summary>
    Private Sub DateTimePicker15_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker15.ValueChanged
        'Impostazione Data nella TextBox
        Dim stringadata, Gm, Ga As String
        stringadata = DateTimePicker15.Text
        Gm = ""
        Ga = ""
        If DateTimePicker15.Value.Month < 10 Then
            Gm = "0"
        End If
        If DateTimePicker15.Value.Day < 10 Then
            Ga = "0"
        End If
        ' If the display format does not put those parts at those positions, the result is mixed
        ' up, and text shorter than 19 characters makes Substring throw. For month 3 and day 7,
        ' the middle part becomes "03-07" followed by "T" and the time.
        TextBox143.Text = stringadata.Substring(0, 5) & Gm & DateTimePicker15.Value.Month & "-" & Ga & DateTimePicker15.Value.Day & "T" & stringadata.Substring(11, 8)
    End Sub

    ''' <summary>
    ''' Does the same as the DateTimePicker15 handler but writes to TextBox146, with the same
    ''' assumptions about the picker's displayed text.
    ''' </summary>
    Private Sub DateTimePicker16_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker16.ValueChanged
        'Impostazione Data nella TextBox
        Dim stringadata, Gm, Ga As String
        stringadata = DateTimePicker16.Text
        Gm = ""
        Ga = ""
        If DateTimePicker16.Value.Month < 10 Then
            Gm = "0"
        End If
        If DateTimePicker16.Value.Day < 10 Then
            Ga = "0"
        End If
        TextBox146.Text = stringadata.Substring(0, 5) & Gm & DateTimePicker16.Value.Month & "-" & Ga & DateTimePicker16.Value.Day & "T" & stringadata.Substring(11, 8)
    End Sub

    ''' <summary>
    ''' Adds the principal-invoice reference. TextBox153 must not be empty, and TextBox154 must
    ''' differ from its reset placeholder "AAAA-MM-GG", so an untouched date box blocks the insert.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        'Verifica inserimento dati minimi
        If TextBox154.Text <> "AAAA-MM-GG" And TextBox153.Text <> "" Then
            'Se i dati minimi sono inseriti verifico che non siano già stati caricati
            If FattibilitaInserisciDatiFatturaPrincipale() = True Then
                InserisciDatiFatturaPrincipale()
                ResetDatiFatturaPrincipale()
            Else
                ' Reached when a row for this invoice number already exists. Answering No leaves
                ' the grid and the inputs unchanged.
                Dim risposta As MsgBoxResult = MsgBox("I Dati della Fattura Principale della fattura " & TextBox41.Text & " risultano già inseriti." & Chr(13) & Chr(10) & "Sovrascrivere i dati?", MsgBoxStyle.YesNo, Nothing)
                If risposta = MsgBoxResult.Yes Then
                    'Cancellazione dei dati precedenti
                    For i As Integer = DataGridView15.RowCount - 1 To 0 Step -1
                        ' The loop runs from the last index down, so RemoveAt does not shift rows
                        ' that have not been checked yet. Every matching row is removed, not only
                        ' the first.
                        If DataGridView15.Item(1, i).Value = TextBox41.Text Then
                            DataGridView15.Rows.RemoveAt(i)
                        End If
                    Next
                    'Reinserimento dati
                    InserisciDatiFatturaPrincipale()
                    ResetDatiFatturaPrincipale()
                End If
            End If
        Else
            MsgBox("Dati insufficienti per l'inserimento.", MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no row's column 1 equals the current invoice number, including when the
    ''' grid is empty. It returns False on the first match.
    ''' </summary>
    Function FattibilitaInserisciDatiFatturaPrincipale()
        'Verifica inserimento dati già fatto
        For i As Integer = 0 To DataGridView15.RowCount - 1 Step 1
            If DataGridView15.Item(1, i).Value = TextBox41.Text Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Appends one row to DataGridView15 with the row number, the invoice number, and the two
    ''' principal-invoice fields.
    ''' </summary>
    Private Sub InserisciDatiFatturaPrincipale()
        'Inserimento dati
        DataGridView15.Rows.Add(1)
        DataGridView15.Item(0, DataGridView15.RowCount - 1).Value = DataGridView15.RowCount - 1
        DataGridView15.Item(1, DataGridView15.RowCount - 1).Value = TextBox41.Text
        DataGridView15.Item(2, DataGridView15.RowCount - 1).Value = TextBox153.Text
        DataGridView15.Item(3, DataGridView15.RowCount - 1).Value = TextBox154.Text
        TabControl9.SelectedTab = TabPage45
        TabControl4.SelectedTab = TabPage23
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    Private Sub ResetDatiFatturaPrincipale()
        ' Restores the placeholder that Button20's check treats as "no date entered".
        TextBox153.Text = "" : TextBox154.Text = "AAAA-MM-GG"
    End Sub

    ''' <summary>
    ''' Enables or disables both panels, and so every control inside them, to match the check box.
    ''' </summary>
    Private Sub CheckBox27_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox27.CheckedChanged
        If CheckBox27.Checked Then
            Panel57.Enabled = True
            Panel58.Enabled = True
        Else
            Panel57.Enabled = False
            Panel58.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds a payment row. The amount must differ from the exact text "0.00", and both combos must
    ''' have text. A typed "0" or "0,00" therefore passes this check.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        'Verifica inserimento dati minimi
        If TextBox190.Text <> "0.00" And ComboBox30.Text <> "" And ComboBox31.Text <> "" Then
            'Se i dati minimi sono inseriti verifico che non siano già stati caricati
            If FattibilitaInserisciDatiPagamento() = True Then
                InserisciDatiPagamento()
                ResetDatiPagamento()
            Else
                Dim risposta As MsgBoxResult = MsgBox("I Dati della Fattura Principale della fattura " & TextBox41.Text & " risultano già inseriti." & Chr(13) & Chr(10) & "Sovrascrivere i dati?", MsgBoxStyle.YesNo, Nothing)
                If risposta = MsgBoxResult.Yes Then
                    ' This check runs before the existing rows are touched, and only on overwrite.
                    If VerificaDatiPagamento() = False Then
                        MsgBox("Attenzione! I dati non sono corretti, controllare e riprovare.", MsgBoxStyle.Exclamation, Nothing)
                        Exit Sub
                    End If
                    'Cancellazione dei dati precedenti
                    For i As Integer = DataGridView21.RowCount - 1 To 0 Step -1
                        ' The loop runs backwards for the same reason as in the principal-invoice
                        ' overwrite. Only rows of the current invoice number are removed.
                        If DataGridView21.Item(1, i).Value = TextBox41.Text Then
                            DataGridView21.Rows.RemoveAt(i)
                        End If
                    Next
                    'Reinserimento dati
                    InserisciDatiPagamento()
                    ResetDatiPagamento()
                End If
            End If
        Else
            MsgBox("Dati insufficienti per l'inserimento. (Condizioni;Modalità;Importo)", MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Passes only if both TextBox197 and TextBox198 contain exactly five characters. Empty boxes
    ''' have length 0 and fail.
    ''' </summary>
    Function VerificaDatiPagamento() As Boolean
        If TextBox197.TextLength <> 5 Then Return False
        If TextBox198.TextLength <> 5 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Looks for an existing payment row for the current invoice number, in the same way as the
    ''' principal-invoice check.
    ''' </summary>
    Function FattibilitaInserisciDatiPagamento()
        'Verifica inserimento dati già fatto
        For i As Integer = 0 To DataGridView21.RowCount - 1 Step 1
            If DataGridView21.Item(1, i).Value = TextBox41.Text Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns the payment inputs to their defaults. The "0.00" and "AAAA-MM-GG" values are the
    ''' same texts the Button21 check compares against.
    ''' </summary>
    Private Sub ResetDatiPagamento()
        ComboBox30.Text = ""
        TextBox184.Text = ""
        ComboBox31.Text = ""
        TextBox125.Text = ""
        TextBox186.Text = "AAAA-MM-GG"
        NumericUpDown2.Value = 0
        TextBox189.Text = "AAAA-MM-GG"
        TextBox190.Text = "0.00"
        TextBox188.Text = ""
        TextBox191.Text = ""
        TextBox192.Text = ""
        TextBox193.Text = ""
        TextBox194.Text = ""
        TextBox195.Text = ""
        TextBox196.Text = ""
        TextBox197.Text = ""
        TextBox198.Text = ""
        TextBox199.Text = ""
        TextBox200.Text = "0.00"
        TextBox201.Text = "AAAA-MM-GG"
        TextBox202.Text = "0.00"
        TextBox203.Text = "AAAA-MM-GG"
        TextBox204.Text = ""
    End Sub

    ''' <summary>
    ''' Appends one payment row to DataGridView21. Its 24 columns follow the input controls in a
    ''' fixed order, after the row number and the invoice number.
    ''' </summary>
    Private Sub InserisciDatiPagamento()
        'Inserimento dati
        DataGridView21.Rows.Add(1)
        DataGridView21.Item(0, DataGridView21.RowCount - 1).Value = DataGridView21.RowCount - 1
        DataGridView21.Item(1, DataGridView21.RowCount - 1).Value = TextBox41.Text
        DataGridView21.Item(2, DataGridView21.RowCount - 1).Value = ComboBox30.Text
        DataGridView21.Item(3, DataGridView21.RowCount - 1).Value = TextBox184.Text
        DataGridView21.Item(4, DataGridView21.RowCount - 1).Value = TextBox125.Text
        DataGridView21.Item(5, DataGridView21.RowCount - 1).Value = TextBox186.Text
        ' This column stores the NumericUpDown's Decimal value rather than text.
        DataGridView21.Item(6, DataGridView21.RowCount - 1).Value = NumericUpDown2.Value
        DataGridView21.Item(7, DataGridView21.RowCount - 1).Value = TextBox189.Text
        DataGridView21.Item(8, DataGridView21.RowCount - 1).Value = TextBox190.Text
        DataGridView21.Item(9, DataGridView21.RowCount - 1).Value = TextBox188.Text
        DataGridView21.Item(10, DataGridView21.RowCount - 1).Value = TextBox191.Text
        DataGridView21.Item(11, DataGridView21.RowCount - 1).Value = TextBox192.Text
        DataGridView21.Item(12, DataGridView21.RowCount - 1).Value = TextBox193.Text
        DataGridView21.Item(13, DataGridView21.RowCount - 1).Value = TextBox194.Text
        DataGridView21.Item(14, DataGridView21.RowCount - 1).Value = TextBox195.Text
        DataGridView21.Item(15, DataGridView21.RowCount - 1).Value = TextBox196.Text
        DataGridView21.Item(16, DataGridView21.RowCount - 1).Value = TextBox197.Text
        DataGridView21.Item(17, DataGridView21.RowCount - 1).Value = TextBox198.Text
        DataGridView21.Item(18, DataGridView21.RowCount - 1).Value = TextBox199.Text
        DataGridView21.Item(19, DataGridView21.RowCount - 1).Value = TextBox200.Text
        DataGridView21.Item(20, DataGridView21.RowCount - 1).Value = TextBox201.Text
        DataGridView21.Item(21, DataGridView21.RowCount - 1).Value = TextBox202.Text
        DataGridView21.Item(22, DataGridView21.RowCount - 1).Value = TextBox203.Text
        DataGridView21.Item(23, DataGridView21.RowCount - 1).Value = TextBox204.Text
        TabControl9.SelectedTab = TabPage47
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Copies the first two characters of the chosen item into both text boxes. Text shorter than
    ''' two characters makes Substring throw, and the Catch then clears both boxes. For example, "A"
    ''' leaves them empty.
    ''' </summary>
    Private Sub ComboBox63_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox63.SelectedIndexChanged
        Try
            TextBox168.Text = ComboBox63.Text.Substring(0, 2)
            TextBox178.Text = ComboBox63.Text.Substring(0, 2)
        Catch ex As Exception
            TextBox168.Text = ""
            TextBox178.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Does the same two-character extraction for TextBox85, clearing it when the text is too
    ''' short.
    ''' </summary>
    Private Sub ComboBox62_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox62.SelectedIndexChanged
        Try
            TextBox85.Text = ComboBox62.Text.Substring(0, 2)
        Catch ex As Exception
            TextBox85.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Writes the picked date as year-month-day, padding the month and day to two digits. Month 3
    ''' and day 7 give "-03-07" after the year. The year is not padded, but the DateTimePicker's
    ''' lower limit keeps it at four digits.
    ''' </summary>
    Private Sub DateTimePicker17_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker17.ValueChanged
        'Impostazione Data nella TextBox
        Dim Gm, Ga As String
        Gm = ""
        Ga = ""
        If DateTimePicker17.Value.Month < 10 Then
            Gm = "0"
        End If
        If DateTimePicker17.Value.Day < 10 Then
            Ga = "0"
        End If
        TextBox186.Text = DateTimePicker17.Value.Year & "-" & Gm & DateTimePicker17.Value.Month & "-" & Ga & DateTimePicker17.Value.Day
    End Sub

    ''' <summary>
    ''' Uses the same year-month-day formatting, written into TextBox189.
    ''' </summary>
    Private Sub DateTimePicker18_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker18.ValueChanged
        'Impostazione Data nella TextBox
        Dim Gm, Ga As String
        Gm = ""
        Ga = ""
        If DateTimePicker18.Value.Month < 10 Then
            Gm = "0"
        End If
        If DateTimePicker18.Value.Day < 10 Then
            Ga = "0"
        End If
        TextBox189.Text = DateTimePicker18.Value.Year & "-" & Gm & DateTimePicker18.Value.Month & "-" & Ga & DateTimePicker18.Value.Day
    End Sub

    ''' <summary>
    ''' Uses the same year-month-day formatting, written into TextBox201.
    ''' </summary>
    Private Sub DateTimePicker19_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker19.ValueChanged
        'Impostazione Data nella TextBox
        Dim Gm, Ga As String
        Gm = ""
        Ga = ""
        If DateTimePicker19.Value.Month < 10 Then
            Gm = "0"
        End If
        If DateTimePicker19.Value.Day < 10 Then
            Ga = "0"
        End If
        TextBox201.Text = DateTimePicker19.Value.Year & "-" & Gm & DateTimePicker19.Value.Month & "-" & Ga & DateTimePicker19.Value.Day
    End Sub

    ''' <summary>
    ''' Uses the same year-month-day formatting, written into TextBox203.
    ''' </summary>
    Private Sub DateTimePicker20_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker20.ValueChanged
        'Impostazione Data nella TextBox
        Dim Gm, Ga As String
        Gm = ""
        Ga = ""
        If DateTimePicker20.Value.Month < 10 Then
            Gm = "0"
        End If
        If DateTimePicker20.Value.Day < 10 Then
            Ga = "0"
        End If
        TextBox203.Text = DateTimePicker20.Value.Year & "-" & Gm & DateTimePicker20.Value.Month & "-" & Ga & DateTimePicker20.Value.Day
    End Sub

    ''' <summary>
    ''' Lets the user pick one file of any type, starting in the application folder. It fills the
    ''' full path, the bare name and both format combos only when the chosen file exists.
    ''' </summary>
    Private Sub Button23_Click(sender As Object, e As EventArgs) Handles Button23.Click
        OpenFileDialog1.Filter = "File Tutti (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' After a confirmed dialog, this existence check decides whether the fields are filled.
        If System.IO.File.Exists(OpenFileDialog1.FileName) Then
            TextBox207.Text = OpenFileDialog1.FileName
            TextBox205.Text = OpenFileDialog1.SafeFileName
            ' The extension is the text after the last dot. For "report.final.pdf", LastIndexOf
            ' returns 12, so Substring starts at 13 with length 16 − 13 = 3, giving "pdf". A name
            ' with no dot gives −1 + 1 = 0, so the whole name is used.
            ComboBox32.SelectedItem = OpenFileDialog1.SafeFileName.Substring(OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1, OpenFileDialog1.SafeFileName.Length - (OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1))
            ComboBox33.SelectedItem = OpenFileDialog1.SafeFileName.Substring(OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1, OpenFileDialog1.SafeFileName.Length - (OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1))
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables Panel60 to match the check box.
    ''' </summary>
    Private Sub CheckBox28_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox28.CheckedChanged
        If CheckBox28.Checked Then
            Panel60.Enabled = True
        Else
            Panel60.Enabled = False
        End If
    End Sub

    Private Sub ComboBox33_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox33.KeyPress
        ' Passes each typed character's code through Maius and writes the result back into
        ' KeyChar, so the combo receives the returned character instead of the typed one.
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox33_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox33.SelectedIndexChanged

    End Sub

    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        ' In this single-line If, both AggiungiAllegato and ResetAllegato belong to the Then part.
        ' The inputs are cleared only after a successful add, and the Else shows only the message.
        If IO.File.Exists(TextBox207.Text) = True Then AggiungiAllegato() : ResetAllegato() Else MsgBox("Nessun file selezionato o file selezionato inesistente!", MsgBoxStyle.Exclamation, Nothing)
    End Sub

    ''' <summary>
    ''' Reverses EncodeFile. It reads the whole source as Base64 text, converts it to bytes, and
    ''' writes them to destFile, replacing any existing file. Text that is not valid Base64 makes
    ''' FromBase64String throw before the destination is touched.
    ''' </summary>
    Sub DecodeFile(ByVal srcFile As String, ByVal destFile As String)
        Dim ByteArray() As Byte
        Dim objStreamReader As New StreamReader(srcFile)
        Dim strBase64 As String = objStreamReader.ReadToEnd
        objStreamReader.Close()
        ByteArray = Convert.FromBase64String(strBase64)
        If IO.File.Exists(destFile) = True Then
            IO.File.Delete(destFile)
        End If
        Dim fs As New FileStream(destFile, FileMode.Create)
        fs.Write(ByteArray, 0, ByteArray.Length)
        fs.Close()
    End Sub
    ''' <summary>
    ''' Reads all bytes of srcFile and writes them as one Base64 string to destfile, overwriting it
    ''' because the append flag is False. FileShare.ReadWrite allows the source to be read while
    ''' another process has it open.
    ''' </summary>
    Sub EncodeFile(ByVal srcFile As String, ByVal destfile As String)
        Dim objFileStream As New FileStream(srcFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        ' The upper bound is Length − 1, so the array holds exactly Length bytes. An empty file
        ' gives a zero-element array and an empty Base64 string.
        Dim ByteArray(objFileStream.Length - 1) As Byte
        ' A single Read call fills the buffer, and the returned byte count is not checked.
        objFileStream.Read(ByteArray, 0, objFileStream.Length)
        objFileStream.Close()
        Dim strBase64 As String
        strBase64 = Convert.ToBase64String(ByteArray)
        Dim objStreamWriter As New StreamWriter(destfile, False)
        objStreamWriter.Write(strBase64)
        objStreamWriter.Close()
    End Sub

    ''' <summary>
    ''' Stores the selected file as Base64 text in a new DataGridView22 row. It encodes the file
    ''' into a temporary text file in the application folder, reads that text back, and puts it in
    ''' column 2. Column 2 is followed by the file name, the two format combos and the description.
    ''' </summary>
    Private Sub AggiungiAllegato()
        Dim testoacapo As String = ""
        ' Removes any temporary file left by a previous add. The file stays on disk after this
        ' method finishes.
        If System.IO.File.Exists(Application.StartupPath & "\FileAttchmentTemp.txt") Then IO.File.Delete(Application.StartupPath & "\FileAttchmentTemp.txt")
        EncodeFile(TextBox207.Text, Application.StartupPath & "\FileAttchmentTemp.txt")
        Dim fileTemp As String = Application.StartupPath & "\FileAttchmentTemp.txt"
        Dim objStreamReader As New StreamReader(fileTemp)
        testoacapo = objStreamReader.ReadToEnd
        objStreamReader.Close()
        DataGridView22.Rows.Add(1)
        DataGridView22.Item(0, DataGridView22.RowCount - 1).Value = DataGridView22.RowCount - 1
        DataGridView22.Item(1, DataGridView22.RowCount - 1).Value = TextBox41.Text
        DataGridView22.Item(2, DataGridView22.RowCount - 1).Value = testoacapo
        DataGridView22.Item(3, DataGridView22.RowCount - 1).Value = TextBox205.Text
        DataGridView22.Item(4, DataGridView22.RowCount - 1).Value = ComboBox32.Text
        DataGridView22.Item(5, DataGridView22.RowCount - 1).Value = ComboBox33.Text
        DataGridView22.Item(6, DataGridView22.RowCount - 1).Value = TextBox206.Text
        TabControl9.SelectedTab = TabPage48
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' Clears the attachment inputs. TextBox207 becomes empty, so Button22 refuses another add
    ''' until a new file is picked.
    ''' </summary>
    Private Sub ResetAllegato()
        TextBox207.Text = ""
        TextBox205.Text = ""
        ComboBox32.Text = ""
        ComboBox33.Text = ""
        TextBox206.Text = ""
    End Sub

    ''' <summary>
    ''' Right-clicking a cell asks for confirmation and then deletes a payment row. The row used is
    ''' CurrentRow, the row holding the current cell, not e.RowIndex.
    ''' </summary>
    Private Sub DataGridView21_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView21.CellMouseDown
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso DataGridView21.CurrentRow IsNot Nothing Then
            Dim risposta As MsgBoxResult = MsgBox("ATTENZIONE!!!" & Chr(13) & Chr(10) & "Eliminare Dati Pagamento ID_Riga " & DataGridView21.Item(0, DataGridView21.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo, Nothing)
            If risposta = MsgBoxResult.Yes Then
                DataGridView21.Rows.RemoveAt(DataGridView21.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same right-click deletion for attachment rows, also acting on CurrentRow.
    ''' </summary>
    Private Sub DataGridView22_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView22.CellMouseDown
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso DataGridView22.CurrentRow IsNot Nothing Then
            Dim risposta As MsgBoxResult = MsgBox("ATTENZIONE!!!" & Chr(13) & Chr(10) & "Eliminare Allegato ID_Riga " & DataGridView22.Item(0, DataGridView22.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo, Nothing)
            If risposta = MsgBoxResult.Yes Then
                DataGridView22.Rows.RemoveAt(DataGridView22.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports TextBox172's text as an .xml file in a folder the user picks. It runs only when
    ''' TextBox7 on the Principale form reads "SI".
    ''' </summary>
    Private Sub Button52_Click(sender As Object, e As EventArgs) Handles Button52.Click
        ' Any other value, including an empty box, shows the module message and stops before any
        ' file work.
        If My.Forms.Principale.TextBox7.Text <> "SI" Then MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information, Nothing) : Exit Sub
        AggiornaVisulizzazioni2()
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        Dim risposta As MsgBoxResult
        Dim stringa As String
        stringa = TextBox4.Text
        If stringa.Length > 4 Then stringa = TextBox4.Text
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The file name combines ComboBox1 in upper case, TextBox3, an underscore, TextBox4
            ' and ".xml". The same expression is rebuilt for the delete, the write and the final
            ' message, so all three must stay in step.
            If System.IO.File.Exists(FolderBrowserDialog1.SelectedPath & "\" & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & stringa & ".xml") = True Then
                risposta = MsgBox("Il file corrispondente esiste già. Sovrascrivere?", MsgBoxStyle.YesNo)
                If risposta = MsgBoxResult.Yes Then
                    ' The existing file has to be deleted because AppendAllText below would
                    ' otherwise add the new text after the old content.
                    IO.File.Delete(FolderBrowserDialog1.SelectedPath & "\" & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & stringa & ".xml")
                Else
                    MsgBox("Operazione Annullata. File XML non sovrascritto.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
            ' AppendAllText creates the file when it is missing. ImpostaFattureComeGenerateXML
            ' runs only after the write has returned.
            System.IO.File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\" & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & stringa & ".xml", TextBox172.Text)
            ImpostaFattureComeGenerateXML()
            MsgBox("File " & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & stringa & ".xml Generato.", MsgBoxStyle.Information)
        Else
            ' Cancelling the folder dialog writes nothing and leaves the invoices untouched.
            MsgBox("Operazione Annullata. File XML non generato.", MsgBoxStyle.Information)
        End If
    End Sub

End Class
