' Copies values typed or picked in form controls into rows of DataGridView14, 15, 21 and 22, which
' hold per-invoice data in memory. Each row is keyed in column 1 by the invoice identifier in
' TextBox41. Most add buttons first check required fields, then call a Fattibilita function that
' scans the grid's column 1 for that identifier, then an Inserisci routine and a Reset routine
' that restores placeholder texts such as "AAAA-MM-GG" and "0.00". DateTimePicker handlers write
' zero-padded date strings into text boxes that the insert routines copy later. Attachments travel
' through a temporary Base64 text file, and Button52 writes TextBox172's text to an XML file in a
' chosen folder.
Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one row of 29 columns to DataGridView14 straight from the controls, with no
    ''' duplicate check on TextBox41, so repeated calls add repeated rows for the same invoice.
    ''' </summary>
    Private Sub AggiungiDatiVettore()
        DataGridView14.Rows.Add(1)
        ' The row ID is RowCount - 1 read after the add: if the grid held 2 rows, RowCount becomes
        ' 3 and the new row gets ID 2.
        DataGridView14.Item(0, DataGridView14.RowCount - 1).Value = DataGridView14.RowCount - 1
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
        ' Switches both tab controls so the user sees the grid that has just received the row.
        TabControl9.SelectedTab = TabPage45
        TabControl4.SelectedTab = TabPage22
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Builds a date-time string from two sources. Characters 0–4 and 11–18 of the picker's Text
    ''' are used, so the picker's custom format must put the year and a separator there and the time
    ''' at position 11. Substring throws if Text is shorter than 19 characters. Month and day come
    ''' from Value, zero-padded.
    ''' </summary>
    Private Sub DateTimePicker15_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker15.ValueChanged
        Dim MyStringDate = DateTimePicker15.Text
        Dim MonthString = ""
        Dim DayString = ""
        ' Month 3 gives "0" & "3" = "03", while month 11 gets no prefix and stays "11". The day
        ' uses the same rule.
        If DateTimePicker15.Value.Month < 10 Then
            MonthString = "0"
        End If
        If DateTimePicker15.Value.Day < 10 Then
            DayString = "0"
        End If
        TextBox143.Text = MyStringDate.Substring(0, 5) & MonthString & DateTimePicker15.Value.Month & "-" & DayString & DateTimePicker15.Value.Day & "T" & MyStringDate.Substring(11, 8)
    End Sub

    ''' <summary>
    ''' Same construction as DateTimePicker15, but the result goes to TextBox146, which
    ''' AggiungiDatiVettore copies into column 28.
    ''' </summary>
    Private Sub DateTimePicker16_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker16.ValueChanged
        Dim MyStringDate = DateTimePicker16.Text
        Dim MonthString = ""
        Dim DayString = ""
        If DateTimePicker16.Value.Month < 10 Then
            MonthString = "0"
        End If
        If DateTimePicker16.Value.Day < 10 Then
            DayString = "0"
        End If
        TextBox146.Text = MyStringDate.Substring(0, 5) & MonthString & DateTimePicker16.Value.Month & "-" & DayString & DateTimePicker16.Value.Day & "T" & MyStringDate.Substring(11, 8)
    End Sub

    ''' <summary>
    ''' Needs a date other than the placeholder and a non-empty TextBox153. An existing row for the
    ''' same invoice is replaced only after the user confirms.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        If TextBox154.Text <> "AAAA-MM-GG" And TextBox153.Text <> "" Then
            If FattibilitaInserisciDatiFatturaPrincipale() = True Then
                InserisciDatiFatturaPrincipale()
                ResetDatiFatturaPrincipale()
            Else
                If MsgBox("I Dati della Fattura Principale della fattura " & TextBox41.Text & " risultano già inseriti." & vbNewLine & "Sovrascrivere i dati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Walks backwards so that RemoveAt does not shift rows that have not been
                    ' checked yet. A forward loop would skip the row after each removal.
                    For rigadetail = DataGridView15.RowCount - 1 To 0 Step -1
                        If DataGridView15.Item(1, rigadetail).Value = TextBox41.Text Then
                            DataGridView15.Rows.RemoveAt(rigadetail)
                        End If
                    Next
                    InserisciDatiFatturaPrincipale()
                    ResetDatiFatturaPrincipale()
                End If
            End If
        Else
            MsgBox("Dati insufficienti per l'inserimento.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first row whose column 1 equals TextBox41 and True when no row matches,
    ''' including for an empty grid. No As clause is given, so the result is an Object that callers
    ''' compare with True.
    ''' </summary>
    Public Function FattibilitaInserisciDatiFatturaPrincipale()
        For rigadetail = 0 To DataGridView15.RowCount - 1
            If DataGridView15.Item(1, rigadetail).Value = TextBox41.Text Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Stores the invoice identifier, TextBox153 and the date text from TextBox154 in a new
    ''' DataGridView15 row, with the ID rule described for AggiungiDatiVettore.
    ''' </summary>
    Private Sub InserisciDatiFatturaPrincipale()
        DataGridView15.Rows.Add(1)
        DataGridView15.Item(0, DataGridView15.RowCount - 1).Value = DataGridView15.RowCount - 1
        DataGridView15.Item(1, DataGridView15.RowCount - 1).Value = TextBox41.Text
        DataGridView15.Item(2, DataGridView15.RowCount - 1).Value = TextBox153.Text
        DataGridView15.Item(3, DataGridView15.RowCount - 1).Value = TextBox154.Text
        TabControl9.SelectedTab = TabPage45
        TabControl4.SelectedTab = TabPage23
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Restoring "AAAA-MM-GG" makes Button20's check reject the next insert until a date is entered
    ''' again.
    ''' </summary>
    Private Sub ResetDatiFatturaPrincipale()
        TextBox153.Text = ""
        TextBox154.Text = "AAAA-MM-GG"
    End Sub

    ''' <summary>
    ''' Both panels follow the check box, so their controls can be edited only while it is ticked.
    ''' </summary>
    Private Sub CheckBox27_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox27.CheckedChanged
        If CheckBox27.Checked = True Then
            Panel57.Enabled = True
            Panel58.Enabled = True
        Else
            Panel57.Enabled = False
            Panel58.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Requires an amount other than "0.00" and text in both combo boxes. On overwrite, old payment
    ''' rows for the invoice are deleted and a single new row is added.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        If TextBox190.Text <> "0.00" And ComboBox30.Text <> "" And ComboBox31.Text <> "" Then
            If FattibilitaInserisciDatiPagamento() = True Then
                InserisciDatiPagamento()
                ResetDatiPagamento()
            Else
                If MsgBox("I Dati della Fattura Principale della fattura " & TextBox41.Text & " risultano già inseriti." & vbNewLine & "Sovrascrivere i dati?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' The rows for this invoice are not yet removed at this point, so a failed
                    ' check leaves the existing payment rows in place. Only the overwrite branch runs
                    ' this check; the first insert does not.
                    If VerificaDatiPagamento() = False Then
                        MsgBox("Attenzione! I dati non sono corretti, controllare e riprovare.", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                    For rigadetail = DataGridView21.RowCount - 1 To 0 Step -1
                        If DataGridView21.Item(1, rigadetail).Value = TextBox41.Text Then
                            DataGridView21.Rows.RemoveAt(rigadetail)
                        End If
                    Next
                    InserisciDatiPagamento()
                    ResetDatiPagamento()
                End If
            End If
        Else
            MsgBox("Dati insufficienti per l'inserimento. (Condizioni;Modalità;Importo)", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when TextBox197 and TextBox198 each hold exactly 5 characters. Empty
    ''' boxes, as left by ResetDatiPagamento, fail the check.
    ''' </summary>
    Public Function VerificaDatiPagamento() As Boolean
        If TextBox197.TextLength <> 5 Then
            Return False
        End If
        If TextBox198.TextLength <> 5 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same scan as FattibilitaInserisciDatiFatturaPrincipale, but over DataGridView21. A True
    ''' result lets Button21 add without a prompt.
    ''' </summary>
    Public Function FattibilitaInserisciDatiPagamento()
        For rigadetail = 0 To DataGridView21.RowCount - 1
            If DataGridView21.Item(1, rigadetail).Value = TextBox41.Text Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Puts back the placeholders that Button21 tests. After this, TextBox190 reads "0.00" and
    ''' blocks the next insert until an amount is typed.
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
    ''' Copies 24 columns into a new DataGridView21 row. Column 6 receives the Decimal value of
    ''' NumericUpDown2 rather than text. The date boxes hold either picker output or the
    ''' "AAAA-MM-GG" placeholder.
    ''' </summary>
    Private Sub InserisciDatiPagamento()

        DataGridView21.Rows.Add(1)
        DataGridView21.Item(0, DataGridView21.RowCount - 1).Value = DataGridView21.RowCount - 1
        DataGridView21.Item(1, DataGridView21.RowCount - 1).Value = TextBox41.Text
        DataGridView21.Item(2, DataGridView21.RowCount - 1).Value = ComboBox30.Text
        DataGridView21.Item(3, DataGridView21.RowCount - 1).Value = TextBox184.Text
        DataGridView21.Item(4, DataGridView21.RowCount - 1).Value = TextBox125.Text
        DataGridView21.Item(5, DataGridView21.RowCount - 1).Value = TextBox186.Text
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
    ''' Keeps the first two characters of the selected text in two text boxes. Substring throws when
    ''' the text is shorter than 2 characters, and the Catch then clears both boxes instead of
    ''' leaving stale values.
    ''' </summary>
    Private Sub ComboBox63_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox63.SelectedIndexChanged
        Try
            TextBox168.Text = ComboBox63.Text.Substring(0, 2)
            TextBox178.Text = ComboBox63.Text.Substring(0, 2)
        Catch ex As Exception
            TextBox168.Text = ""
            TextBox178.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Same two-character extraction into TextBox85, which is cleared when the text is shorter than
    ''' 2 characters.
    ''' </summary>
    Private Sub ComboBox62_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox62.SelectedIndexChanged
        Try
            TextBox85.Text = ComboBox62.Text.Substring(0, 2)
        Catch ex As Exception
            TextBox85.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Writes a date-only string of the form year-MM-dd into TextBox186, with month and day
    ''' zero-padded as in the time-stamped handlers. No time part is added.
    ''' </summary>
    Private Sub DateTimePicker17_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker17.ValueChanged
        Dim MonthString = ""
        Dim DayString = ""
        If DateTimePicker17.Value.Month < 10 Then
            MonthString = "0"
        End If
        If DateTimePicker17.Value.Day < 10 Then
            DayString = "0"
        End If
        TextBox186.Text = DateTimePicker17.Value.Year & "-" & MonthString & DateTimePicker17.Value.Month & "-" & DayString & DateTimePicker17.Value.Day
    End Sub

    ''' <summary>
    ''' Same date-only format, written into TextBox189, which InserisciDatiPagamento copies into
    ''' column 7.
    ''' </summary>
    Private Sub DateTimePicker18_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker18.ValueChanged
        Dim MonthString = ""
        Dim DayString = ""
        If DateTimePicker18.Value.Month < 10 Then
            MonthString = "0"
        End If
        If DateTimePicker18.Value.Day < 10 Then
            DayString = "0"
        End If
        TextBox189.Text = DateTimePicker18.Value.Year & "-" & MonthString & DateTimePicker18.Value.Month & "-" & DayString & DateTimePicker18.Value.Day
    End Sub

    ''' <summary>
    ''' Same date-only format, written into TextBox201, which feeds column 20 of the payment row.
    ''' </summary>
    Private Sub DateTimePicker19_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker19.ValueChanged
        Dim MonthString = ""
        Dim DayString = ""
        If DateTimePicker19.Value.Month < 10 Then
            MonthString = "0"
        End If
        If DateTimePicker19.Value.Day < 10 Then
            DayString = "0"
        End If
        TextBox201.Text = DateTimePicker19.Value.Year & "-" & MonthString & DateTimePicker19.Value.Month & "-" & DayString & DateTimePicker19.Value.Day
    End Sub

    ''' <summary>
    ''' Same date-only format, written into TextBox203, which feeds column 22 of the payment row.
    ''' </summary>
    Private Sub DateTimePicker20_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker20.ValueChanged
        Dim MonthString = ""
        Dim DayString = ""
        If DateTimePicker20.Value.Month < 10 Then
            MonthString = "0"
        End If
        If DateTimePicker20.Value.Day < 10 Then
            DayString = "0"
        End If
        TextBox203.Text = DateTimePicker20.Value.Year & "-" & MonthString & DateTimePicker20.Value.Month & "-" & DayString & DateTimePicker20.Value.Day
    End Sub

    ''' <summary>
    ''' Lets the user pick a single file of any type. It fills the full path, the bare name, and the
    ''' extension in both combo boxes.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        OpenFileDialog1.Filter = "File Tutti (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' After a confirmed dialog, only whether FileName names an existing file decides what
        ' happens.
        If System.IO.File.Exists(OpenFileDialog1.FileName) Then
            TextBox207.Text = OpenFileDialog1.FileName
            TextBox205.Text = OpenFileDialog1.SafeFileName
            ' The extension is the text after the last dot. For "doc.pdf", LastIndexOf gives 3, so
            ' the start is 4 and the length is 7 - 4 = 3, giving "pdf". With no dot, LastIndexOf
            ' is -1 and the whole name is used.
            ComboBox32.SelectedItem = OpenFileDialog1.SafeFileName.Substring(OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1, (OpenFileDialog1.SafeFileName.Length) - (OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1))
            ComboBox33.SelectedItem = OpenFileDialog1.SafeFileName.Substring(OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1, (OpenFileDialog1.SafeFileName.Length) - (OpenFileDialog1.SafeFileName.LastIndexOf(".") + 1))
        End If
    End Sub

    ''' <summary>
    ''' Panel60 is editable only while CheckBox28 is ticked.
    ''' </summary>
    Private Sub CheckBox28_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox28.CheckedChanged
        If CheckBox28.Checked = True Then
            Panel60.Enabled = True
        Else
            Panel60.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Passes the typed character's code through Maius and puts the resulting character back into
    ''' e.KeyChar, so the combo box receives Maius's output instead of the key pressed.
    ''' </summary>
    Private Sub ComboBox33_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox33.KeyPress
        e.KeyChar = Convert.ToChar(Maius(Asc(e.KeyChar))).ToString
    End Sub

    Private Sub ComboBox33_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox33.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Checks the path again at add time, because TextBox207 can be edited by hand or the file
    ''' removed after it was picked.
    ''' </summary>
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        If System.IO.File.Exists(TextBox207.Text) Then
            AggiungiAllegato()
            ResetAllegato()
        Else
            MsgBox("Nessun file selezionato o file selezionato inesistente!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole source file as text, decodes it from Base64, and writes the bytes to
    ''' destFile. FromBase64String throws on malformed text before destFile is deleted, so a bad
    ''' source leaves any existing destination untouched.
    ''' </summary>
    Public Sub DecodeFile(ByVal srcFile As String, ByVal destFile As String)
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(srcFile)
        Dim encData As String = reader.ReadToEnd
        reader.Close()

        Dim rec As Byte()
        rec = Convert.FromBase64String(encData)
        ' Deleting first and then opening with FileMode.Create means the destination ends up
        ' holding only the decoded bytes.
        If System.IO.File.Exists(destFile) Then
            System.IO.File.Delete(destFile)
        End If
        Dim newFile As System.IO.FileStream = New System.IO.FileStream(destFile, IO.FileMode.Create)
        newFile.Write(rec, 0, rec.Length)
        newFile.Close()
    End Sub

    ''' <summary>
    ''' Reads srcFile into a byte array sized to its length, converts it to Base64, and overwrites
    ''' destfile, since the StreamWriter's append flag is False. Output length is 4 × ceil(n / 3): a
    ''' 3-byte file gives 4 characters and a 4-byte file gives 8.
    ''' </summary>
    Public Sub EncodeFile(ByVal srcFile As String, ByVal destfile As String)
        Dim fs As System.IO.FileStream
        ' This FileStream overload asks for read access only and lets other programs keep the
        ' file open for reading or writing.
        fs = New System.IO.FileStream(srcFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)

        ' For an empty file the upper bound is -1, which gives a zero-length array and an empty
        ' Base64 string.
        Dim rec(0 To fs.Length - 1) As Byte
        fs.Read(rec, 0, fs.Length)
        fs.Close()
        Dim encData As String
        encData = Convert.ToBase64String(rec)
        Dim writer As System.IO.TextWriter = New System.IO.StreamWriter(destfile, False)
        writer.Write(encData)
        writer.Close()
    End Sub

    ''' <summary>
    ''' Encodes the chosen file into FileAttchmentTemp.txt in the startup folder and reads it back
    ''' as one string. It then stores that string with the file name, both combo texts and
    ''' TextBox206 in a new DataGridView22 row. There is no duplicate check, so an invoice can carry
    ''' several attachments.
    ''' </summary>
    Private Sub AggiungiAllegato()
        Dim b64FileString = ""
        ' Removing an old temporary file first stops a stale encoding from a previous attachment
        ' being read back if EncodeFile fails partway.
        If System.IO.File.Exists(Application.StartupPath & "\FileAttchmentTemp.txt") Then
            System.IO.File.Delete(Application.StartupPath & "\FileAttchmentTemp.txt")
        End If
        EncodeFile(TextBox207.Text, Application.StartupPath & "\FileAttchmentTemp.txt")
        Dim DestFileB64 = Application.StartupPath & "\FileAttchmentTemp.txt"
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(DestFileB64)
        b64FileString = reader.ReadToEnd
        reader.Close()
        DataGridView22.Rows.Add(1)
        DataGridView22.Item(0, DataGridView22.RowCount - 1).Value = DataGridView22.RowCount - 1
        DataGridView22.Item(1, DataGridView22.RowCount - 1).Value = TextBox41.Text

        ' The grid cell holds the full Base64 text, about 4/3 of the file size, so large
        ' attachments make the row correspondingly large in memory.
        DataGridView22.Item(2, DataGridView22.RowCount - 1).Value = b64FileString
        DataGridView22.Item(3, DataGridView22.RowCount - 1).Value = TextBox205.Text
        DataGridView22.Item(4, DataGridView22.RowCount - 1).Value = ComboBox32.Text
        DataGridView22.Item(5, DataGridView22.RowCount - 1).Value = ComboBox33.Text
        DataGridView22.Item(6, DataGridView22.RowCount - 1).Value = TextBox206.Text
        TabControl9.SelectedTab = TabPage48
        MsgBox("Dati Inseriti.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Clearing TextBox207 makes a second Button22 click report that no file is selected until
    ''' another one is picked.
    ''' </summary>
    Private Sub ResetAllegato()
        TextBox207.Text = ""
        TextBox205.Text = ""
        ComboBox32.Text = ""
        ComboBox33.Text = ""
        TextBox206.Text = ""
    End Sub

    ''' <summary>
    ''' A right-click asks for confirmation and removes the grid's CurrentRow, not the row given by
    ''' e.RowIndex. The prompt shows that row's column 0 ID.
    ''' </summary>
    Private Sub DataGridView21_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView21.CellMouseDown
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso DataGridView21.CurrentRow IsNot Nothing Then
            Dim mousestate As Integer = MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Dati Pagamento ID_Riga " & DataGridView21.Item(0, DataGridView21.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)
            If mousestate = MsgBoxResult.Yes Then
                DataGridView21.Rows.RemoveAt(DataGridView21.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same right-click delete as for payments, applied to the current attachment row of
    ''' DataGridView22.
    ''' </summary>
    Private Sub DataGridView22_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView22.CellMouseDown
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso DataGridView22.CurrentRow IsNot Nothing Then
            Dim mousestate As Integer = MsgBox("ATTENZIONE!!!" & vbNewLine & "Eliminare Allegato ID_Riga " & DataGridView22.Item(0, DataGridView22.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo)
            If mousestate = MsgBoxResult.Yes Then
                DataGridView22.Rows.RemoveAt(DataGridView22.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Proceeds only when TextBox7 on the Principale form reads exactly "SI". It then lets the user
    ''' pick a folder and writes TextBox172's text to a file named from ComboBox1 in upper case,
    ''' TextBox3, "_" and TextBox4, plus ".xml". For example, "ab", "12" and "X" give "AB12_X.xml".
    ''' </summary>
    Private Sub Button52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button52.Click
        If My.Forms.Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Runs before the folder dialog, so it happens even when the user then cancels.
        AggiornaVisulizzazioni2()
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        Dim TEsercizio As String
        TEsercizio = TextBox4.Text
        If TEsercizio.Length > 4 Then
            TEsercizio = TextBox4.Text
        End If
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' AppendAllText would add to an existing file, so the file is deleted after
            ' confirmation. Declining leaves it unchanged and stops here.
            If System.IO.File.Exists(FolderBrowserDialog1.SelectedPath & "\" & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & TEsercizio & ".xml") Then
                If MsgBox("Il file corrispondente esiste già. Sovrascrivere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    System.IO.File.Delete(FolderBrowserDialog1.SelectedPath & "\" & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & TEsercizio & ".xml")
                Else
                    MsgBox("Operazione Annullata. File XML non sovrascritto.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If


            ' The file is created fresh, so it holds exactly TextBox172's text, written with
            ' AppendAllText's default UTF-8 encoding.
            System.IO.File.AppendAllText(FolderBrowserDialog1.SelectedPath & "\" & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & TEsercizio & ".xml", TextBox172.Text)
            ' Reached only if the write did not throw, so invoices are marked only after the file
            ' exists.
            ImpostaFattureComeGenerateXML()
            MsgBox("File " & ComboBox1.Text.ToUpper & TextBox3.Text & "_" & TEsercizio & ".xml Generato.", MsgBoxStyle.Information)
        Else
            MsgBox("Operazione Annullata. File XML non generato.", MsgBoxStyle.Information)
        End If
    End Sub

End Class
