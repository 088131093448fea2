' Prints a stored invoice, one page per call. Each page gets a letterhead image, an issuer header
' read from MySQL, customer and invoice data taken from the form's controls, and the item rows of
' DataGridView1 split into pages of RigheAssegnatePerPagina print lines. A long description wraps
' onto several 35-character print lines, and the page count and the shared counters measure those
' wrapped lines rather than grid rows. Only the last page gets the VAT summary, grouped by the
' four rates FIVA1 to FIVA4, and the totals. Numbers become text in the current culture and are
' padded by searching for a comma, so the layout assumes a comma decimal separator. An error after
' the letterhead jumps to one handler that resets the paging state, closes readers and connection,
' warns the user and appends to Error.log.
Imports MySql.Data.MySqlClient

Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once for each printed page. STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RigaI
    ''' and RIGHEfatte keep their values between calls. They are reset when the last page ends, and
    ''' STARTC, ENDC, NumPagParziale, RigaI and RIGHEfatte also when a page fails, so the next print
    ''' starts from the first row.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Errors raised while opening the connection or drawing the letterhead are skipped. From
        ' the On Error GoTo L0 below onward, any error ends the page through the handler at L0.
        On Error Resume Next

        Dim objCommand As New MySqlCommand
        ' The connection is opened only when it is closed. It is closed again before the method
        ' returns, either after the page is finished or in the error handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection

        Dim DATAFAT As Date
        ' Offset and Carattere are reused by every amount on the page: a right shift in page units
        ' and a suffix that pads the text to two decimals.
        Dim Offset As Integer = 0
        Dim Carattere As String
        Dim objCommand2 As MySqlCommand
        Dim objReader2 As MySqlDataReader

        ' The fonts are created on every page and disposed after L0. L0 is reached on both the
        ' normal and the error path.
        Dim stdFont As New System.Drawing.Font("Arial", 8)
        Dim stdFont10 As New System.Drawing.Font("Arial", 10)
        Dim stdFont11b As New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
        Dim stdFont10n As New System.Drawing.Font("Arial", 10)
        Dim stdFont16 As New System.Drawing.Font("Arial", 16, System.Drawing.FontStyle.Bold)
        Dim stdFont7b As New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Bold)

        'Carta intestata
        e.Graphics.DrawImage(My.Forms.ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        On Error GoTo L0

        'Intestazione Fatture
        Dim STRingaSelect As String
        Dim Testo As String
        Dim n1 As Point
        Dim n2 As Point
        Dim n3 As Point
        Dim n4 As Point
        Dim Counter As Integer
        Dim Lunghezza As Integer
        Dim LunghezzaAttuale As Integer
        ' IIVA1 to IIVA4 hold the per-rate taxable sums and IMPSconto1 to IMPSconto4 the per-rate
        ' discounts. IMPSCO2 to IMPSCO4 hold the computed tax for rates 2 to 4. Each ST variable
        ' is the matching number's text cut after one decimal digit, used only to measure width.
        Dim IIVA1 As Double
        Dim IIVA2 As Double
        Dim IIVA3 As Double
        Dim IIVA4 As Double
        Dim STIVA1 As String
        Dim STIVA2 As String
        Dim STIVA3 As String
        Dim STIVA4 As String
        Dim TOTIVA As Double
        Dim STTOTIVA As String
        Dim IvaNonOber As Double
        Dim IMPSconto1 As Double
        Dim IMPSconto2 As Double
        Dim IMPSconto3 As Double
        Dim IMPSconto4 As Double
        Dim TOTFat As Object
        Dim STTOTFat As String
        Dim TOTNET As Double
        Dim STTOTNET As String
        Dim IMPSCO As Double
        Dim STIMPSCO As String
        Dim IMPSCO2 As Double
        Dim STIMPSCO2 As String
        Dim IMPSCO3 As Double
        Dim STIMPSCO3 As String
        Dim IMPSCO4 As Double
        Dim STIMPSCO4 As String
        Dim PathBrand As String

        Dim objCommand3 As MySqlCommand
        Dim objReader3 As MySqlDataReader
        Dim IDFATT As Integer

        ' The invoice is found by the number, year and numbering series shown in the combo boxes.
        ' If no invoice matches, Read finds no row, reading column 0 raises an error, and the page
        ' ends at L0.
        STRingaSelect = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione =@Numerazione)"
        objCommand3 = New MySqlCommand(STRingaSelect, objConnection)
        objCommand3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand3.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
        objReader3 = objCommand3.ExecuteReader
        objReader3.Read()
        IDFATT = CInt(objReader3(0))
        objReader3.Close()

        ' The header row belongs to this invoice. Column 1 is drawn first and columns 2 and 3 form
        ' a street line with 'N°'. Column 4 follows 'CAP', columns 7 and 8 follow 'Piva' and 'CF',
        ' and column 9 follows 'Reg. Sanità'. Column 10 holds a logo file path.
        STRingaSelect = "Select * FROM IntestazioneFattura Where Fattura=" & IDFATT
        objCommand2 = New MySqlCommand(STRingaSelect, objConnection)
        objReader2 = objCommand2.ExecuteReader
        objReader2.Read()
        PathBrand = CStr(objReader2(10))
        If System.IO.File.Exists(PathBrand) = True Then
            ' The image is disposed right after drawing so that the file on disk is not kept open.
            Dim ImgLogo As Image = Image.FromFile(PathBrand)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ImgLogo.Dispose()
            Testo = objReader2(1).ToString
            e.Graphics.DrawString(Testo, stdFont7b, System.Drawing.Brushes.Black, 40, 111)
            Testo = objReader2(2).ToString & "   N° " & objReader2(3).ToString
            e.Graphics.DrawString(Testo, stdFont7b, System.Drawing.Brushes.Black, 40, 121)
            Testo = "CAP " & objReader2(4).ToString & " - " & objReader2(5).ToString & " - " & objReader2(6).ToString
            e.Graphics.DrawString(Testo, stdFont7b, System.Drawing.Brushes.Black, 40, 131)
            ' Both codes are printed when both are non-blank after trailing spaces are trimmed.
            ' When only the tax code is blank, the line is 'Piva' plus column 7, even if column 7
            ' is blank too. Otherwise only 'CF' and the tax code are printed.
            If objReader2(7).ToString.TrimEnd(" "c) <> "" And objReader2(8).ToString.TrimEnd(" "c) <> "" Then
                Testo = "Piva " & objReader2(7).ToString & " - CF " & objReader2(8).ToString
            Else
                If objReader2(8).ToString.TrimEnd(" "c) = "" Then
                    Testo = "Piva " & objReader2(7).ToString
                Else
                    Testo = "CF " & objReader2(8).ToString
                End If
            End If
            e.Graphics.DrawString(Testo, stdFont7b, System.Drawing.Brushes.Black, 40, 141)
            ' This test does not trim spaces, so a value made only of spaces still prints the
            ' registration line.
            If objReader2(9).ToString <> "" Then
                Testo = "Reg. Sanità N° " & objReader2(9).ToString
                e.Graphics.DrawString(Testo, stdFont7b, System.Drawing.Brushes.Black, 40, 151)
            End If


        Else
            Testo = objReader2(1).ToString
            e.Graphics.DrawString(Testo, stdFont11b, System.Drawing.Brushes.Black, 40, 20)
            Testo = objReader2(2).ToString & "   N° " & objReader2(3).ToString
            e.Graphics.DrawString(Testo, stdFont11b, System.Drawing.Brushes.Black, 40, 45)
            Testo = "CAP " & objReader2(4).ToString & " - " & objReader2(5).ToString & " - " & objReader2(6).ToString
            e.Graphics.DrawString(Testo, stdFont11b, System.Drawing.Brushes.Black, 40, 70)
            If objReader2(7).ToString.TrimEnd(" "c) <> "" And objReader2(8).ToString.TrimEnd(" "c) <> "" Then
                Testo = "Piva " & objReader2(7).ToString & " - CF " & objReader2(8).ToString
            Else
                If objReader2(8).ToString.TrimEnd(" "c) = "" Then
                    Testo = "Piva " & objReader2(7).ToString
                Else
                    Testo = "CF " & objReader2(8).ToString
                End If
            End If
            e.Graphics.DrawString(Testo, stdFont11b, System.Drawing.Brushes.Black, 40, 95)
            If objReader2(9).ToString <> "" Then
                Testo = "Reg. Sanità N° " & objReader2(9).ToString
                e.Graphics.DrawString(Testo, stdFont11b, System.Drawing.Brushes.Black, 40, 120)
            End If
        End If
        objReader2.Close()

        ' The customer block on the right comes straight from the form's text boxes, not from the
        ' database.
        Testo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 450, 40)

        ' CheckBox2 decides whether the street text gets a 'Via ' prefix.
        If CheckBox2.Checked = True Then
            Testo = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Testo = TextBox4.Text & " N° " & TextBox5.Text
        End If

        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 450, 60)
        Testo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 450, 80)
        Testo = TextBox8.Text 'DESTINAZIONE
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 505, 175)
        Testo = TextBox9.Text
        e.Graphics.DrawString(Testo, stdFont, System.Drawing.Brushes.Black, 640, 175)

        ' The date is built as day/month/year text from GIORNO, ComboBox9 and ComboBox1 and
        ' converted to Date in the current culture. Text that does not parse raises an error that
        ' goes to L0.
        DATAFAT = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Testo = "Fattura"
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 40, 175)

        'Numero Valore
        If Int(ComboBox1.Text) < 2013 Then

            ' Before 2013 the number is printed as number/suffix at a fixed left edge. It is
            ' printed without the suffix when ComboBox11 holds a single space.
            If ComboBox11.Text <> " " Then
                Testo = ComboBox7.Text & "/" & ComboBox11.Text
            Else
                Testo = ComboBox7.Text
            End If
            e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 210, 175)
        Else
            ' From 2013 the year goes into the number. A single space in ComboBox11 means no
            ' suffix.
            If ComboBox11.Text <> " " Then
                Testo = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox11.Text
            Else
                Testo = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            ' The x position moves left 5 units per character, a rough right alignment near x 210.
            ' For example, '15/2013' has 7 characters and starts at 210 - 35 = 175.
            e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, (210 - (Testo.Length * 5)), 175)
        End If

        ' Assigning the Date to the String formats it with the current culture's short date
        ' pattern.
        Testo = DATAFAT
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 280, 175)
        ' Page indicator such as '2/3'. NumPagine must already be set when the first page prints,
        ' because this method recomputes it only after the last page.
        Testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 375, 175)
        Testo = ComboBox4.Text
        e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 40, 240)
        If TextBox23.Text <> "" Then
            Testo = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 40, 205)
        End If

        If CheckBox4.Checked = True Then
            Testo = "Iva per Cassa"
            e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 265, 205)
        End If


        ' The exemption note depends on whether ComboBox6 is visible, not on its content, so a
        ' visible but empty combo still prints the line.
        If ComboBox6.Visible = True Then
            Testo = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 40, 963)
        End If
        ' The mark image from PictureBox7 is drawn in a 50 by 30 box at (200, 1000), and the four
        ' lines below frame exactly that box.
        If CheckBox5.Checked = True Then

            Testo = "Prodotto con marcatura"
            e.Graphics.DrawString(Testo, stdFont10, System.Drawing.Brushes.Black, 40, 1010)
            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)
            n1 = New Point(200, 1000)
            n2 = New Point(250, 1000)
            n3 = New Point(250, 1000 + 30)
            n4 = New Point(200, 1000 + 30)
            e.Graphics.DrawLine(Pens.Black, n1, n2)
            e.Graphics.DrawLine(Pens.Black, n2, n3)
            e.Graphics.DrawLine(Pens.Black, n3, n4)
            e.Graphics.DrawLine(Pens.Black, n4, n1)
        End If
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If
        Dim IZ As Integer
        ' IZ is moved forward inside the loop when a description wraps, so one pass can use
        ' several print lines. The bounds are evaluated once, and the loop ends as soon as IZ
        ' passes ENDC - 1.
        For IZ = STARTC To ENDC - 1
            ' Rows are drawn only while fewer print lines than NumeroRighe have been used. Once
            ' RIGHEfatte reaches that count, later passes draw nothing but still advance RigaI.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, stdFont10, System.Drawing.Brushes.Black, 40, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' Descriptions shorter than 34 characters fit on one print line; longer ones go to
                ' the wrapping branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 34 Then
                    e.Graphics.DrawString((DataGridView1.Rows(RigaI).Cells(3).Value), stdFont10, System.Drawing.Brushes.Black, 148, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' An amount with exactly one comma is printed as it is and shifted 20 units
                    ' right; any other text gets ',00' appended. The position is x = 580 - 5 ×
                    ' length + offset. So '12,50' is drawn at 580 - 25 + 20 = 575, and '12'
                    ' becomes '12,00' at 580 - 10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        Offset = 20
                        Carattere = ""
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    ' The amount is left blank only when it equals the exact text '0,00'. The
                    ' value '0' still prints, as '0,00'.
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Carattere, stdFont10, System.Drawing.Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + Offset, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' The column-5 amount gets the same padding and is right-aligned near x 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        Offset = 20
                        Carattere = ""
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Carattere, stdFont10, System.Drawing.Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + Offset, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' A one-line row uses a single print line of the count that is compared
                    ' against NumeroRighe.
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ' The chunk count is Int(length / 35) + 1, the same formula used for
                    ' NumeroRighe at the end of the print. An 80-character description gives
                    ' Int(2.28) + 1 = 3 chunks: characters 0-34, 35-69 and 70-79, each on its own
                    ' line.
                    Lunghezza = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    LunghezzaAttuale = 0
                    For Counter = 0 To Lunghezza - 1
                        ' Every chunk except the last is a full 35-character slice and moves IZ
                        ' down one line. The last chunk takes whatever is left, so the amounts
                        ' drawn after the loop line up with the final description line.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (Counter + 1) * 35 Then
                            LunghezzaAttuale = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring((35 * (Counter)), LunghezzaAttuale), stdFont10, System.Drawing.Brushes.Black, 148, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            IZ = IZ + 1
                        Else
                            LunghezzaAttuale = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (Counter * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring((35 * (Counter)), LunghezzaAttuale), stdFont10, System.Drawing.Brushes.Black, 148, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next

                    ' RIGHEfatte grows by the chunk count, the same way NumeroRighe was counted.
                    RIGHEfatte = RIGHEfatte + Lunghezza
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        Offset = 20
                        Carattere = ""
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Carattere, stdFont10, System.Drawing.Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + Offset, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        Offset = 20
                        Carattere = ""
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Carattere, stdFont10, System.Drawing.Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + Offset, 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If
                ' The quantity is cell 0 and cell 1 joined by a space, right-aligned near x 460
                ' using the length of cell 1. It is omitted when cell 1 is exactly '0'. It uses
                ' the IZ reached after any wrapping, so it sits on the row's last line.
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, stdFont10, System.Drawing.Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (IZ * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
            End If
            ' RigaI is the grid row index and moves one row per loop pass, separately from IZ,
            ' which counts print lines.
            RigaI = RigaI + 1
        Next

        ' The totals are drawn only on the last page; the other pages only carry rows.
        If NumPagParziale = NumPagine Then
            IIVA1 = 0
            IIVA2 = 0
            IIVA3 = 0
            IIVA4 = 0
            IvaNonOber = 0
            IMPSCO2 = 0
            IMPSCO3 = 0
            IMPSCO4 = 0
            IMPSCO = 0
            IMPSconto1 = 0
            IMPSconto2 = 0
            IMPSconto3 = 0
            IMPSconto4 = 0
            STTOTFat = ""
            STTOTNET = ""
            ' Every grid row is grouped by the VAT rate in cell 6, compared as text with FIVA1 to
            ' FIVA4. The row's taxable amount (cell 5) and discount (cell 7) are added to that
            ' rate's sums. A row whose rate matches none of the four stays out of the per-rate
            ' sums and so out of the totals built from them.
            For Counter = 0 To DataGridView1.RowCount - 1
                ' If two of the rates have the same text, only the first matching Case receives
                ' the row.
                Select Case DataGridView1.Rows(Counter).Cells(6).Value.ToString
                    Case CStr(FIVA1)
                        IIVA1 = IIVA1 + DataGridView1.Rows(Counter).Cells(5).Value
                        IMPSconto1 = IMPSconto1 + DataGridView1.Rows(Counter).Cells(7).Value
                    Case CStr(FIVA2)
                        IIVA2 = IIVA2 + DataGridView1.Rows(Counter).Cells(5).Value
                        IMPSconto2 = IMPSconto2 + DataGridView1.Rows(Counter).Cells(7).Value
                    Case CStr(FIVA3)
                        IIVA3 = IIVA3 + DataGridView1.Rows(Counter).Cells(5).Value
                        IMPSconto3 = IMPSconto3 + DataGridView1.Rows(Counter).Cells(7).Value
                    Case CStr(FIVA4)
                        IIVA4 = IIVA4 + DataGridView1.Rows(Counter).Cells(5).Value
                        IMPSconto4 = IMPSconto4 + DataGridView1.Rows(Counter).Cells(7).Value
                End Select
                IMPSCO = IMPSCO + (DataGridView1.Rows(Counter).Cells(7).Value)
                ' The summary is drawn once, during the pass over the last grid row, when every
                ' sum is complete. With an empty grid this block never runs and the per-rate lines
                ' stay blank.
                If Counter = DataGridView1.RowCount - 1 Then

                    ' Every figure on this page uses this padding pattern. The cut text keeps one
                    ' decimal digit and is used only to measure width. With one digit after the
                    ' comma a '0' is appended ('12,5' becomes '12,50'); with two digits nothing is
                    ' added; with no comma ',00' is appended. For 123,45 the cut text is '123,4'
                    ' (5 characters), so the figure is drawn at 210 - 25 + 10 = 195.
                    STIVA1 = If(IIVA1.ToString.IndexOf(",") < 0, IIVA1.ToString, IIVA1.ToString.Substring(0, IIVA1.ToString.IndexOf(",") + 2))
                    If UBound(Split(IIVA1, ",")) = 1 Then
                        If IIVA1.ToString.LastIndexOf(",") = IIVA1.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIVA1.LastIndexOf(",") = STIVA1.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    ' Rate 1 is printed as the exempt band. Its label carries ComboBox6's text,
                    ' and its tax column shows a fixed zero instead of a computed tax.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, stdFont10, System.Drawing.Brushes.Black, 64 - 10, 873)
                    e.Graphics.DrawString(IIVA1 & Carattere, stdFont10, System.Drawing.Brushes.Black, 210 - (Int(STIVA1.ToString.Length) * 5) + Offset, 873)

                    Offset = 0
                    ' The text '0,00' is converted to Double in the current culture, which gives 0
                    ' where comma is the decimal separator. It is then drawn as the value plus
                    ' ',00', so '0,00' appears at 300 - 5 = 295.
                    IvaNonOber = "0,00"
                    e.Graphics.DrawString(IvaNonOber & ",00", stdFont10, System.Drawing.Brushes.Black, 300 - (Int(IvaNonOber.ToString.Length) * 5) + Offset, 873)

                    STIVA2 = If(IIVA2.ToString.IndexOf(",") < 0, IIVA2.ToString, IIVA2.ToString.Substring(0, IIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(IIVA2, ",")) = 1 Then
                        If IIVA2.ToString.LastIndexOf(",") = IIVA2.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIVA2.LastIndexOf(",") = STIVA2.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", stdFont10, System.Drawing.Brushes.Black, 113 - 16, 895)
                    e.Graphics.DrawString(IIVA2 & Carattere, stdFont10, System.Drawing.Brushes.Black, 210 - (Int(STIVA2.ToString.Length) * 5) + Offset, 895)
                    ' A band's tax is (taxable - discount) / 100 × rate, rounded to cents with
                    ' halves away from zero. With 1000 taxable, 50 discount and rate 22, this
                    ' gives 950 / 100 × 22 = 209, printed as '209,00' at 300 - 15 = 285.
                    IMPSCO2 = (IIVA2 - IMPSconto2) / 100 * (FIVA2) 'ImpSconto2
                    IMPSCO2 = Math.Round(IMPSCO2, 2, MidpointRounding.AwayFromZero)
                    STIMPSCO2 = If(IMPSCO2.ToString.IndexOf(",") < 0, IMPSCO2.ToString, IMPSCO2.ToString.Substring(0, IMPSCO2.ToString.IndexOf(",") + 2))
                    If UBound(Split(IMPSCO2, ",")) = 1 Then
                        If IMPSCO2.ToString.LastIndexOf(",") = IMPSCO2.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIMPSCO2.LastIndexOf(",") = STIMPSCO2.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    e.Graphics.DrawString(IMPSCO2 & Carattere, stdFont10, System.Drawing.Brushes.Black, 300 - (Int(STIMPSCO2.ToString.Length) * 5) + Offset, 895)

                    STIVA3 = If(IIVA3.ToString.IndexOf(",") < 0, IIVA3.ToString, IIVA3.ToString.Substring(0, IIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(IIVA3, ",")) = 1 Then
                        If IIVA3.ToString.LastIndexOf(",") = IIVA3.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIVA3.LastIndexOf(",") = STIVA3.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    ' Bands 3 and 4 repeat the band 2 steps on the next rows, 22 units lower each
                    ' time, with their rate label at x 90.
                    e.Graphics.DrawString(FIVA3 & "%", stdFont10, System.Drawing.Brushes.Black, 90, 917)
                    e.Graphics.DrawString(IIVA3 & Carattere, stdFont10, System.Drawing.Brushes.Black, 210 - (Int(STIVA3.ToString.Length) * 5) + Offset, 917)
                    IMPSCO3 = (IIVA3 - IMPSconto3) / 100 * (FIVA3) 'ImpSconto3
                    IMPSCO3 = Math.Round(IMPSCO3, 2, MidpointRounding.AwayFromZero)
                    STIMPSCO3 = If(IMPSCO3.ToString.IndexOf(",") < 0, IMPSCO3.ToString, IMPSCO3.ToString.Substring(0, IMPSCO3.ToString.IndexOf(",") + 2))
                    If UBound(Split(IMPSCO3, ",")) = 1 Then
                        If IMPSCO3.ToString.LastIndexOf(",") = IMPSCO3.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIMPSCO3.LastIndexOf(",") = STIMPSCO3.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    e.Graphics.DrawString(IMPSCO3 & Carattere, stdFont10, System.Drawing.Brushes.Black, 300 - (Int(STIMPSCO3.ToString.Length) * 5) + Offset, 917)

                    STIVA4 = If(IIVA4.ToString.IndexOf(",") < 0, IIVA4.ToString, IIVA4.ToString.Substring(0, IIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(STIVA4, ",")) = 1 Then
                        If IIVA4.ToString.LastIndexOf(",") = IIVA4.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIVA4.LastIndexOf(",") = STIVA4.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", stdFont10, System.Drawing.Brushes.Black, 90, 939)
                    e.Graphics.DrawString(IIVA4 & Carattere, stdFont10, System.Drawing.Brushes.Black, 210 - (Int(STIVA4.ToString.Length) * 5) + Offset, 939)
                    IMPSCO4 = (IIVA4 - IMPSconto4) / 100 * (FIVA4) 'ImpSconto4
                    IMPSCO4 = Math.Round(IMPSCO4, 2, MidpointRounding.AwayFromZero)
                    STIMPSCO4 = If(IMPSCO4.ToString.IndexOf(",") < 0, IMPSCO4.ToString, IMPSCO4.ToString.Substring(0, IMPSCO4.ToString.IndexOf(",") + 2))
                    If UBound(Split(IMPSCO4, ",")) = 1 Then
                        If IMPSCO4.ToString.LastIndexOf(",") = IMPSCO4.ToString.Length - 2 Then
                            Offset = 10
                            Carattere = "0"
                        ElseIf STIMPSCO4.LastIndexOf(",") = STIMPSCO4.Length - 1 Then
                            Offset = 20
                            Carattere = "00"
                        Else
                            Offset = 10
                            Carattere = ""
                        End If
                    Else
                        Offset = 0
                        Carattere = ",00"
                    End If
                    e.Graphics.DrawString(IMPSCO4 & Carattere, stdFont10, System.Drawing.Brushes.Black, 300 - (Int(STIMPSCO4.ToString.Length) * 5) + Offset, 939)


                End If
            Next
            'Imonp Sconto Tot
            IMPSCO = IMPSconto1 + IMPSconto2 + IMPSconto3 + IMPSconto4
            ' The total discount is the sum of the four band discounts and is drawn at y 807 near
            ' x 250.
            STIMPSCO = If(IMPSCO.ToString.IndexOf(",") < 0, IMPSCO.ToString, IMPSCO.ToString.Substring(0, IMPSCO.ToString.IndexOf(",") + 2))
            If UBound(Split(IMPSCO, ",")) = 1 Then
                If IMPSCO.ToString.LastIndexOf(",") = IMPSCO.ToString.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf STIMPSCO.LastIndexOf(",") = STIMPSCO.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Offset = 10
                    Carattere = ""
                End If
            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(IMPSCO & Carattere, stdFont10, System.Drawing.Brushes.Black, 250 - (Int(STIMPSCO.ToString.Length) * 5) + Offset, 807) 'TotIVAScout

            'Imponibile TOT
            TOTFat = IIVA1 + IIVA2 + IIVA3 + IIVA4
            ' The taxable total adds the four bands before any discount and is drawn at y 807 near
            ' x 90.
            STTOTFat = If(TOTFat.ToString.IndexOf(",") < 0, TOTFat.ToString, TOTFat.ToString.Substring(0, TOTFat.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTFat, ",")) = 1 Then
                If TOTFat.ToString.LastIndexOf(",") = TOTFat.ToString.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf STTOTFat.LastIndexOf(",") = STTOTFat.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Offset = 10
                    Carattere = ""
                End If
            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(TOTFat & Carattere, stdFont10, System.Drawing.Brushes.Black, 90 - (Int(STTOTFat.ToString.Length) * 5) + Offset, 807) 'ImpOnibile

            ' Net total is the taxable amount, less discounts, plus the three charges in TextBox15
            ' to TextBox17. For example, 1000 - 50 + 10 + 0 + 5 = 965. CDbl reads the charges in
            ' the current culture, and a non-numeric box raises an error that jumps to L0.
            TOTNET = TOTFat - IMPSCO + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text * 1)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text * 1))
            STTOTNET = If(TOTNET.ToString.IndexOf(",") < 0, TOTNET.ToString, TOTNET.ToString.Substring(0, TOTNET.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTNET, ",")) = 1 Then
                If TOTNET.ToString.LastIndexOf(",") = TOTNET.ToString.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf STTOTNET.LastIndexOf(",") = STTOTNET.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Offset = 10
                    Carattere = ""
                End If
            Else
                Offset = 0
                Carattere = ",00"
            End If
            ' Unlike the other totals, the net total's x position uses the length of its full
            ' text, not the one-decimal cut.
            e.Graphics.DrawString(TOTNET & Carattere, stdFont10, System.Drawing.Brushes.Black, 700 - (Int(TOTNET.ToString.Length) * 5) + Offset, 807) 'TOTDatData

            ' The total tax adds the exempt band's zero to the rounded tax of bands 2 to 4. It is
            ' drawn at y 840 near x 595.
            TOTIVA = IvaNonOber + IMPSCO2 + IMPSCO3 + IMPSCO4
            STTOTIVA = If(TOTIVA.ToString.IndexOf(",") < 0, TOTIVA.ToString, TOTIVA.ToString.Substring(0, TOTIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTIVA, ",")) = 1 Then
                If TOTIVA.ToString.LastIndexOf(",") = TOTIVA.ToString.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf STTOTIVA.LastIndexOf(",") = STTOTIVA.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Offset = 10
                    Carattere = ""
                End If

            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(TOTIVA & Carattere, stdFont10, System.Drawing.Brushes.Black, 595 - (Int(STTOTIVA.ToString.Length) * 5) + Offset, 840)

            Dim stIMPTotFat As Object
            stIMPTotFat = TOTNET + TOTIVA
            ' The invoice total printed at y 840 is the value in column 1 of DataGridView3's first
            ' row, used as it is. With exactly one comma it prints unchanged; otherwise ',00' is
            ' appended.
            stIMPTotFat = DataGridView3.Item(1, 0).Value
            If UBound(Split(stIMPTotFat, ",")) = 1 Then
                Offset = 20
                Carattere = ""
            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(stIMPTotFat & Carattere, stdFont10, System.Drawing.Brushes.Black, 700 - (Int(stIMPTotFat.ToString.Length) * 5) + Offset, 840) 'TotFatura

            ' The three charges are printed as typed in TextBox15 to TextBox17, padded to two
            ' decimals by the same comma rules. They are drawn at fixed left positions, x 100, 250
            ' and 430, rather than right-aligned.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Carattere = ""
                End If

            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Carattere, stdFont10, System.Drawing.Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Carattere = ""
                End If

            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Carattere, stdFont10, System.Drawing.Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Offset = 10
                    Carattere = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Offset = 20
                    Carattere = "00"
                Else
                    Carattere = ""
                End If

            Else
                Offset = 0
                Carattere = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Carattere, stdFont10, System.Drawing.Brushes.Black, 430, 840)


            'Fine Pagina QQ 
            e.HasMorePages = False
            ' This state is prepared for the next print run. The counters go back to the first
            ' line and page, and NumeroRighe and NumPagine are recomputed from the grid as it is
            ' now.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For Counter = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(Counter).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' The page count is a ceiling computed as Int(1 + n / per - 0.01). With 20 lines per
            ' page, 40 lines give Int(2.99) = 2 pages and 41 lines give Int(3.04) = 3.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' When this is not the last page, another page is requested and the page counter moves
            ' on. STARTC, ENDC, RigaI and RIGHEfatte carry over to the next call.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On a normal finish the connection is closed here; after an error it is closed at L0.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Both paths reach this label. When Err.Number is 0, only the font disposal below runs.
L0:
        If Err.Number <> 0 Then
            ' NumeroRighe and NumPagine are left unchanged, so the next print reuses the counts
            ' from before the error.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
            ' Any reader still open is closed first, then the connection.
            If objReader3 IsNot Nothing AndAlso Not objReader3.IsClosed Then objReader3.Close()
            If objReader2 IsNot Nothing AndAlso Not objReader2.IsClosed Then objReader2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log file sits in the application's startup folder and gets one line per error.
            ' Each line holds the day/month/year, hour:minute without zero padding, the error
            ' number, Erl, the form name and the description.
            Dim WritePath = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(WritePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        ' The fonts are disposed here because L0 is the single exit point of the method.
        stdFont.Dispose()
        stdFont10.Dispose()
        stdFont11b.Dispose()
        stdFont10n.Dispose()
        stdFont16.Dispose()
        stdFont7b.Dispose()


    End Sub
End Class
