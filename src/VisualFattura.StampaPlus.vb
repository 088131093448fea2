' Draws one page of a sales invoice each time the print document raises PrintPage, and uses
' HasMorePages to ask for the next page. Each call paints a background image and the issuer
' header, which it reads from the database by invoice number, year and numbering series. It then
' draws the customer and invoice data from the form's controls and a window of line slots taken
' from DataGridView1. Paging state lives in class fields (STARTC, ENDC, NumPagParziale, NumPagine,
' NumeroRighe, RigheAssegnatePerPagina, RIGHEfatte, RigaI) that carry over from one call to the
' next, so pages depend on being printed in order. Only the last page draws the VAT table and
' totals, and it then resets those fields and recounts the pages for the next run. Amounts are
' handled as text with a comma decimal separator and roughly right-aligned by moving them five
' pixels left per character.
Imports System.Data.OleDb.OleDbException
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Net.Mail
Partial Class VisualFattura
    Inherits System.Windows.Forms.Form


#Region "STAMPE GENERALI VENDITA"

#Region "STAMPA LAYOUT A4 BIANCO"

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        On Error Resume Next
        Dim cmd As New OleDb.OleDbCommand
        ' The connection is opened here when closed and closed again near the end of the page, so
        ' every page opens and closes it once.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        Dim Append As Integer = 0
        ' All six fonts are created for each page and disposed at the end of the handler, and that
        ' disposal runs on both the normal and the error path. font4 draws the body text, font3
        ' the header when there is no logo, font6 the smaller header under a logo, and font the
        ' TextBox9 value.
        Dim font As New Font("Arial", 8)
        ' Set the font
        Dim font2 As New Font("Arial", 10)
        Dim font3 As New Font("Arial", 11, FontStyle.Bold)
        Dim font4 As New Font("Arial", 10)
        ' Set the font
        Dim font5 As New Font("Arial", 16, FontStyle.Bold)
        ' Set the font
        Dim font6 As New Font("Arial", 7, FontStyle.Bold)
        Dim Logo As String
        ' The background is stretched to 800x1200 from the page origin and drawn first so that all
        ' text lands on top of it; On Error Resume Next is still in force at this point.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' Errors before this point are ignored. Any On Error statement also clears Err, so they
        ' are never logged. From here on, any error jumps to failed and skips everything after it;
        ' failed resets the page state. HasMorePages then keeps its default False and printing
        ' stops.
        On Error GoTo failed

        Dim cmd2 As OleDb.OleDbCommand
        Dim reader2 As OleDb.OleDbDataReader
        ' Looks up the invoice ID by number (ComboBox7), year (ComboBox1) and numbering series
        ' (ComboBox11). CInt throws on non-numeric text, and when no row matches, Read returns
        ' False and Item(0) throws; either case sends control to failed. If several rows match,
        ' only the first is used.
        cmd2 = New OleDb.OleDbCommand("SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)", objConnection)
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        cmd2.Parameters.AddWithValue("?", ComboBox11.Text)
        reader2 = cmd2.ExecuteReader()
        reader2.Read()
        Dim M_ID As Integer
        M_ID = reader2.Item(0)
        reader2.Close()

        Dim cmd1 As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim strsql As String
        ' The header row is read by column position: 1 name, 2 street, 3 house number, 4 postal
        ' code with 5 and 6 after it, 7 VAT number, 8 tax code, 9 an optional registration number,
        ' and 10 the logo path. M_ID is an Integer, so the concatenated SQL holds only digits.
        strsql = "Select * FROM IntestazioneFattura Where Fattura=" & M_ID
        cmd1 = New OleDb.OleDbCommand(strsql, objConnection)
        reader = cmd1.ExecuteReader()
        reader.Read()

        ' A DBNull logo path cannot be assigned to a String, so an empty column raises an error
        ' here and goes to failed.
        Dim PathImg As String = reader.Item(10)

        ' There are two header layouts. When the logo file exists, the logo goes at 200x100 in the
        ' top left and the header lines follow in 7pt bold from y 111, 10 pixels apart. Otherwise
        ' the same lines are drawn in 11pt bold from y 20, 25 pixels apart. The registration line
        ' appears only when column 9 is not empty.
        If File.Exists(PathImg) = True Then
            Dim ImgLogo As Image = Image.FromFile(PathImg)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so disposing it
            ' right after drawing releases the file before the next page loads it again.
            ImgLogo.Dispose()

            Logo = reader.Item(1).ToString
            e.Graphics.DrawString(Logo, font6, Brushes.Black, 40, 111)
            Logo = reader.Item(2).ToString & "   N° " & reader.Item(3).ToString
            e.Graphics.DrawString(Logo, font6, Brushes.Black, 40, 121)
            Logo = "CAP " & reader.Item(4).ToString & " - " & reader.Item(5).ToString & " - " & reader.Item(6).ToString
            e.Graphics.DrawString(Logo, font6, Brushes.Black, 40, 131)
            Logo = "Piva " & reader.Item(7).ToString & " - CF " & reader.Item(8).ToString
            e.Graphics.DrawString(Logo, font6, Brushes.Black, 40, 141)
            If Not reader.Item(9).ToString = "" Then
                Logo = "Reg. Sanità N° " & reader.Item(9).ToString
                e.Graphics.DrawString(Logo, font6, Brushes.Black, 40, 151)
            End If

        Else
            Logo = reader.Item(1).ToString
            e.Graphics.DrawString(Logo, font3, Brushes.Black, 40, 20)
            Logo = reader.Item(2).ToString & "   N° " & reader.Item(3).ToString
            e.Graphics.DrawString(Logo, font3, Brushes.Black, 40, 45)
            Logo = "CAP " & reader.Item(4).ToString & " - " & reader.Item(5).ToString & " - " & reader.Item(6).ToString
            e.Graphics.DrawString(Logo, font3, Brushes.Black, 40, 70)
            Logo = "Piva " & reader.Item(7).ToString & " - CF " & reader.Item(8).ToString
            e.Graphics.DrawString(Logo, font3, Brushes.Black, 40, 95)
            If Not reader.Item(9).ToString = "" Then
                Logo = "Reg. Sanità N° " & reader.Item(9).ToString
                e.Graphics.DrawString(Logo, font3, Brushes.Black, 40, 120)
            End If


        End If
        reader.Close()

        ' The customer block sits on the right at x 450 in three lines at y 40, 60 and 80: name,
        ' street, then city with the province in brackets.
        Logo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 450, 40)

        ' When CheckBox2 is ticked, "Via " is put before the street text; otherwise the street is
        ' printed exactly as typed.
        If CheckBox2.Checked = True Then
            Logo = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Logo = TextBox4.Text & " N° " & TextBox5.Text
        End If
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 450, 60)
        Logo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 450, 80)

        ' TextBox8 and TextBox9 share y 175 with the document label, number, date and page
        ' counter, which makes up the invoice data row.
        Logo = (TextBox8.Text)
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 505, 175)

        Logo = (TextBox9.Text)
        e.Graphics.DrawString(Logo, font, Brushes.Black, 640, 175)

        Dim MyDate As Date
        ' The day, month and year text is converted to a Date using the current culture. A
        ' combination that is not a valid date throws and goes to failed; when Logo is assigned at
        ' 139, the Date is drawn as its culture's date string.
        MyDate = (GIORNO) & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Logo = "Fattura"
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 40, 175)
        ' Before 2013 the number is shown as number/series from ComboBox11. From 2013 it is
        ' number/year/series. A single space means no series.
        If Int(ComboBox1.Text) < 2013 Then
            If ComboBox11.Text <> " " Then
                Logo = (ComboBox7.Text) & "/" & (ComboBox11.Text)
            Else
                Logo = (ComboBox7.Text)
            End If
            e.Graphics.DrawString(Logo, font4, Brushes.Black, 210, 175)
        Else
            If ComboBox11.Text <> " " Then
                Logo = (ComboBox7.Text) & "/" & ComboBox1.Text & "/" & (ComboBox11.Text)
            Else
                Logo = (ComboBox7.Text) & "/" & ComboBox1.Text
            End If
            ' The text is shifted left 5 pixels per character so that longer numbers end close to
            ' x 210. For example, a 9-character number such as "15/2014/A" starts at 210 - 45 =
            ' 165.
            e.Graphics.DrawString(Logo, font4, Brushes.Black, 210 - Logo.Length * 5, 175)
        End If

        Logo = (MyDate)
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 280, 175)

        ' The page counter prints the current page over the total, for example "2/3". NumPagine
        ' must already hold the total before the first page is drawn.
        Logo = (NumPagParziale) & "/" & (NumPagine)
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 375, 175)

        ' Pagamento in Sulla fattura se impostata in stampa
        Logo = ComboBox4.Text
        e.Graphics.DrawString(Logo, font4, Brushes.Black, 40, 240)

        ' The TextBox23 line appears above the payment text only when the box is not empty.
        If TextBox23.Text <> "" Then
            Logo = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Logo, font4, Brushes.Black, 40, 205)
        End If

        ' The exemption line, with the reason from ComboBox6 and the text from TextBox13, is drawn
        ' only while ComboBox6 is visible. It sits at y 963, below the VAT table.
        If ComboBox6.Visible = True Then
            Logo = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Logo, font4, Brushes.Black, 40, 963)
        End If

        ' Each page covers line slots STARTC to ENDC - 1 and starts where the previous page ended.
        ' A middle page adds RigheAssegnatePerPagina slots, and the last page ends at NumeroRighe.
        ' Example with 20 slots per page and 45 lines over 3 pages: 0-19, 20-39, then 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' i counts line slots and RigaI counts grid rows. RigaI moves once per pass, but i can
        ' move more than once when a description wraps, because the body changes the loop
        ' variable. The y position is 280 + 25*i minus 25 times the page's first slot. With 20
        ' slots per page, i = 23 on page 2 gives 280 + 575 - 500 = 355, the fourth slot.
        For i = STARTC To ENDC - 1
            ' Once RIGHEfatte reaches NumeroRighe nothing more is drawn, and the remaining passes
            ' only advance RigaI.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, font4, Brushes.Black, 40, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                ' A description shorter than 34 characters fits on one slot. Longer ones go to the
                ' wrapping branch below.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 34 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, font4, Brushes.Black, 148, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                    ' Amount cells are handled as text. Text with exactly one comma is drawn as it
                    ' is and moved 20 pixels right; any other text gets ",00" appended. x = 580 -
                    ' 5*length + Append, so "12,50" starts at 575 and "12" starts at 570 and
                    ' prints as "12,00". A cell that reads exactly "0,00" is not drawn.
                    If UBound(Strings.Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        Append = 20
                        Logo = ""
                    Else
                        Append = 0
                        Logo = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Logo, font4, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + Append, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                    End If

                    ' Column 5 uses the same comma rule, with its right edge near x 700.
                    If UBound(Strings.Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        Append = 20
                        Logo = ""
                    Else
                        Append = 0
                        Logo = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Logo, font4, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + Append, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                    End If

                    ' A one-slot row consumes one counted line.
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    Dim NumRighe As Integer
                    ' Wrapping example: an 80-character description gives Int(80/35) + 1 = 3
                    ' chunks. These are characters 0-34 and 35-69, each followed by i + 1, and
                    ' then the last 10 characters, which stay on the current slot.
                    NumRighe = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length) / 35) + 1
                    Dim LEN As Integer
                    LEN = 0
                    For h = 0 To NumRighe - 1

                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > ((h + 1) * 35) Then
                            LEN = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * h, LEN), font4, Brushes.Black, 148, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                            ' Advancing i after each full chunk puts the next chunk one slot
                            ' lower. The amounts and quantity drawn afterwards land on the slot of
                            ' the last chunk.
                            i = i + 1

                        Else
                            LEN = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (h * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * h, LEN), font4, Brushes.Black, 148, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))

                        End If

                    Next
                    ' RIGHEfatte grows by the chunk count, which is the same Int(length / 35) + 1
                    ' formula used at 643 when NumeroRighe is totalled for the page count.
                    RIGHEfatte = RIGHEfatte + NumRighe

                    ' The amount columns of a wrapped row follow the same comma rule as
                    ' single-slot rows, but use the i reached after wrapping.
                    If UBound(Strings.Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        Append = 20
                        Logo = ""
                    Else
                        Append = 0
                        Logo = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Logo, font4, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + Append, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                    End If


                    If UBound(Strings.Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        Append = 20
                        Logo = ""
                    Else
                        Append = 0
                        Logo = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Logo, font4, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + Append, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))
                    End If

                End If

                ' Column 1 is drawn only when it is not "0", with column 0 and a space in front,
                ' ending near x 460. It uses the current i, so for a wrapped row it sits on the
                ' last slot.
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString((DataGridView1.Rows(RigaI).Cells(0).Value & " ") & (DataGridView1.Rows(RigaI).Cells(1).Value), font4, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + (i * 25) - (((NumPagParziale - 1) * (RigheAssegnatePerPagina)) * 25))

                End If

            End If

            RigaI = RigaI + 1
        Next i


        ' The VAT table and the totals are drawn only on the last page, after every row slot has
        ' been printed.
        If NumPagParziale = NumPagine Then

            'Dichiaro Whole Ammontare Per singolo IVA
            Dim FIVA1_Amm As Double
            Dim FIVA2_Amm As Double
            Dim FIVA3_Amm As Double
            Dim FIVA4_Amm As Double

            Dim OffsetIVA1 As Double
            Dim OffsetIVA2 As Double
            Dim OffsetIVA3 As Double
            Dim OffsetIVA4 As Double

            Dim TotOffsetIVA As Double
            Dim TotOffsetIVA1 As Double
            Dim TotOffsetIVA2 As Double
            Dim TotOffsetIVA3 As Double
            Dim TotOffsetIVA4 As Double

            'Dichiaro Variabili Accorpate
            Dim StrmFIVA1_Amm As String
            Dim StrmFIVA3_Amm As String

            Dim StrmTotOffsetIVA As String
            Dim StrmVAR_TOT_IVA As String

            ' Setting the Double accumulators to Nothing makes them 0, so all sums start from
            ' zero.
            FIVA1_Amm = 0
            FIVA2_Amm = 0
            FIVA3_Amm = 0
            FIVA4_Amm = 0

            OffsetIVA1 = 0
            OffsetIVA2 = 0
            OffsetIVA3 = 0
            OffsetIVA4 = 0

            TotOffsetIVA = Nothing
            TotOffsetIVA1 = Nothing
            TotOffsetIVA2 = Nothing
            TotOffsetIVA3 = Nothing
            TotOffsetIVA4 = Nothing

            StrmVAR_TOT_IVA = ""
            Dim CellaStr As String
            ' The loop covers every grid row, not only this page's rows. Column 6 text is matched
            ' against the rate strings FIVA1 to FIVA4, and a row whose rate matches none of them
            ' adds to no bucket. Column 5 is summed as the amount and column 7 as the offset
            ' subtracted before tax. Cell values are converted implicitly, so a non-numeric cell
            ' throws and goes to failed.
            For h = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(h).Cells(6).Value.ToString
                    Case FIVA1
                        FIVA1_Amm = FIVA1_Amm + (DataGridView1.Rows(h).Cells(5).Value)
                        TotOffsetIVA1 = TotOffsetIVA1 + DataGridView1.Rows(h).Cells(7).Value
                    Case FIVA2
                        FIVA2_Amm = FIVA2_Amm + (DataGridView1.Rows(h).Cells(5).Value)
                        TotOffsetIVA2 = TotOffsetIVA2 + DataGridView1.Rows(h).Cells(7).Value
                    Case FIVA3
                        FIVA3_Amm = FIVA3_Amm + (DataGridView1.Rows(h).Cells(5).Value)
                        TotOffsetIVA3 = TotOffsetIVA3 + DataGridView1.Rows(h).Cells(7).Value
                    Case FIVA4
                        FIVA4_Amm = FIVA4_Amm + (DataGridView1.Rows(h).Cells(5).Value)
                        TotOffsetIVA4 = TotOffsetIVA4 + DataGridView1.Rows(h).Cells(7).Value
                End Select

                TotOffsetIVA = TotOffsetIVA + DataGridView1.Rows(h).Cells(7).Value

                ' The table is drawn only once, inside the loop, after the last row has been
                ' added, so every bucket is complete by then.
                If h = DataGridView1.RowCount - 1 Then

                    ' CellaStr keeps the text up to one digit after the comma. It is used only to
                    ' measure width for right alignment. CStr follows the current culture, so this
                    ' relies on a comma decimal separator. With no comma, the whole text is kept.
                    CellaStr = If(CStr(FIVA1_Amm).IndexOf(",") < 0, CStr(FIVA1_Amm), CStr(FIVA1_Amm).ToString.Substring(0, CStr(FIVA1_Amm).ToString.IndexOf(",") + 2))
                    ' Worked padding, where every case starts at x 190. 1234.5 gives "1234,5", so
                    ' "0" is appended, Append is 10 and x = 210 - 30 + 10. 1234.56 needs no
                    ' padding, and CellaStr is still "1234,5", giving 190. 1234 has no comma, so
                    ' ",00" is appended with CellaStr "1234", giving 210 - 20.
                    If UBound(Strings.Split(FIVA1_Amm, ",")) = 1 Then
                        If FIVA1_Amm.ToString.LastIndexOf(",") = (FIVA1_Amm.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf CellaStr.LastIndexOf(",") = (CellaStr.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    ' The first bucket is printed as the exempt line: its rate, the exemption
                    ' reason from ComboBox6, its amount, and a tax of zero.
                    e.Graphics.DrawString(CStr(FIVA1) & "% " & ComboBox6.Text, font4, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(FIVA1_Amm & Logo, font4, Brushes.Black, 210 - Int(CellaStr.ToString.Length) * 5 + Append, 873)

                    Append = 0

                    ' The string "0,00" is converted to a Double, giving 0. The first rate's tax
                    ' is therefore printed as "0,00" and adds nothing to TOTALE_FATTURA.
                    OffsetIVA1 = "0,00"
                    e.Graphics.DrawString(CStr(OffsetIVA1) & ",00", font4, Brushes.Black, 300 - Int(OffsetIVA1.ToString.Length) * 5 + Append, 873)


                    CellaStr = If(CStr(FIVA2_Amm).IndexOf(",") < 0, CStr(FIVA2_Amm), CStr(FIVA2_Amm).ToString.Substring(0, CStr(FIVA2_Amm).ToString.IndexOf(",") + 2))
                    If UBound(Strings.Split(FIVA2_Amm, ",")) = 1 Then
                        If FIVA2_Amm.ToString.LastIndexOf(",") = (FIVA2_Amm.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf CellaStr.LastIndexOf(",") = (CellaStr.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    e.Graphics.DrawString(CStr(FIVA2) & "%", font4, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(CStr(FIVA2_Amm) & Logo, font4, Brushes.Black, 210 - Int(CellaStr.ToString.Length) * 5 + Append, 895)


                    ' Tax = (amount - offset) / 100 * rate, rounded to cents with midpoints going
                    ' away from zero. Example: amount 1000, offset 50 and rate "22" give 950 / 100
                    ' * 22 = 209, drawn as "209,00". CDbl needs the rate text to be numeric.
                    OffsetIVA2 = (((FIVA2_Amm - TotOffsetIVA2) / 100) * CDbl(FIVA2))

                    OffsetIVA2 = Math.Round(OffsetIVA2, 2, MidpointRounding.AwayFromZero)

                    ' StrmFIVA1_Amm serves only as the width string for the tax of the second
                    ' rate, and again for the third rate at 413.
                    StrmFIVA1_Amm = If(OffsetIVA2.ToString.IndexOf(",") < 0, OffsetIVA2.ToString, OffsetIVA2.ToString.Substring(0, OffsetIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Strings.Split(OffsetIVA2, ",")) = 1 Then
                        If OffsetIVA2.ToString.LastIndexOf(",") = (OffsetIVA2.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf StrmFIVA1_Amm.LastIndexOf(",") = (StrmFIVA1_Amm.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    e.Graphics.DrawString(OffsetIVA2 & Logo, font4, Brushes.Black, 300 - Int(StrmFIVA1_Amm.ToString.Length) * 5 + Append, 895)

                    CellaStr = If(FIVA3_Amm.ToString.IndexOf(",") < 0, FIVA3_Amm.ToString, (FIVA3_Amm).ToString.Substring(0, (FIVA3_Amm).ToString.IndexOf(",") + 2))
                    If UBound(Strings.Split(FIVA3_Amm, ",")) = 1 Then
                        If FIVA3_Amm.ToString.LastIndexOf(",") = (FIVA3_Amm.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf CellaStr.LastIndexOf(",") = (CellaStr.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    ' The third bucket repeats the pattern at y 917: rate, amount ending near 210,
                    ' and the rounded tax ending near 300.
                    e.Graphics.DrawString(CStr(FIVA3) & "%", font4, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(FIVA3_Amm & Logo, font4, Brushes.Black, 210 - Int(CellaStr.ToString.Length) * 5 + Append, 917)

                    OffsetIVA3 = (((FIVA3_Amm - TotOffsetIVA3) / 100) * CDbl(FIVA3))
                    OffsetIVA3 = Math.Round(OffsetIVA3, 2, MidpointRounding.AwayFromZero)

                    StrmFIVA1_Amm = If(OffsetIVA3.ToString.IndexOf(",") < 0, OffsetIVA3.ToString, OffsetIVA3.ToString.Substring(0, OffsetIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Strings.Split(OffsetIVA3, ",")) = 1 Then
                        If OffsetIVA3.ToString.LastIndexOf(",") = (OffsetIVA3.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf StrmFIVA1_Amm.LastIndexOf(",") = (StrmFIVA1_Amm.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    e.Graphics.DrawString(CStr(OffsetIVA3) & Logo, font4, Brushes.Black, 300 - Int(StrmFIVA1_Amm.ToString.Length) * 5 + Append, 917)

                    ' The fourth bucket is at y 939. Splitting CellaStr gives the same comma count
                    ' as splitting the full amount, because the truncation keeps the comma.
                    CellaStr = If(FIVA4_Amm.ToString.IndexOf(",") < 0, FIVA4_Amm.ToString, (FIVA4_Amm).ToString.Substring(0, (FIVA4_Amm).ToString.IndexOf(",") + 2))
                    If UBound(Strings.Split(CellaStr, ",")) = 1 Then
                        If FIVA4_Amm.ToString.LastIndexOf(",") = (FIVA4_Amm.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf CellaStr.LastIndexOf(",") = (CellaStr.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    e.Graphics.DrawString(CStr(FIVA4) & "%", font4, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(FIVA4_Amm & Logo, font4, Brushes.Black, 210 - Int(CellaStr.ToString.Length) * 5 + Append, 939)

                    OffsetIVA4 = (((FIVA4_Amm - TotOffsetIVA4) / 100) * CDbl(FIVA4))
                    OffsetIVA4 = Math.Round(OffsetIVA4, 2, MidpointRounding.AwayFromZero)

                    StrmFIVA3_Amm = If(OffsetIVA4.ToString.IndexOf(",") < 0, OffsetIVA4.ToString, OffsetIVA4.ToString.Substring(0, OffsetIVA4.ToString.IndexOf(",") + 2))

                    If UBound(Strings.Split(OffsetIVA4, ",")) = 1 Then
                        If OffsetIVA4.ToString.LastIndexOf(",") = (OffsetIVA4.ToString.Length - 2) Then
                            Append = 10
                            Logo = "0"
                        ElseIf StrmFIVA3_Amm.LastIndexOf(",") = (StrmFIVA3_Amm.Length - 1) Then
                            Append = 20
                            Logo = "00"
                        Else
                            Append = 10
                            Logo = ""
                        End If
                    Else
                        Append = 0
                        Logo = ",00"
                    End If

                    e.Graphics.DrawString(CStr(OffsetIVA4) & Logo, font4, Brushes.Black, 300 - Int(StrmFIVA3_Amm.ToString.Length) * 5 + Append, 939)


                End If
            Next h

            ' The total offset is now only the sum of the four rate buckets. It is drawn at x 250
            ' on the y 807 totals line.
            TotOffsetIVA = TotOffsetIVA1 + TotOffsetIVA2 + TotOffsetIVA3 + TotOffsetIVA4


            StrmTotOffsetIVA = If(CStr(TotOffsetIVA).IndexOf(",") < 0, CStr(TotOffsetIVA), CStr(TotOffsetIVA).ToString.Substring(0, CStr(TotOffsetIVA).ToString.IndexOf(",") + 2))
            If UBound(Strings.Split(TotOffsetIVA, ",")) = 1 Then
                If TotOffsetIVA.ToString.LastIndexOf(",") = (TotOffsetIVA.ToString.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf StrmTotOffsetIVA.LastIndexOf(",") = (StrmTotOffsetIVA.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Append = 10
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If
            e.Graphics.DrawString(CStr(TotOffsetIVA) & Logo, font4, Brushes.Black, 250 - Int(StrmTotOffsetIVA.ToString.Length) * 5 + Append, 807)

            Dim TotNonSoggettoIVA As Double
            ' The amounts of the four rate buckets are added up and drawn on the left of the y 807
            ' totals line, ending near x 90.
            TotNonSoggettoIVA = FIVA1_Amm + FIVA2_Amm + FIVA3_Amm + FIVA4_Amm

            Dim StrmTotNonSoggettoIVA As String
            StrmTotNonSoggettoIVA = If(CStr(TotNonSoggettoIVA).IndexOf(",") < 0, CStr(TotNonSoggettoIVA), CStr(TotNonSoggettoIVA).ToString.Substring(0, CStr(TotNonSoggettoIVA).ToString.IndexOf(",") + 2))

            If UBound(Strings.Split(TotNonSoggettoIVA, ",")) = 1 Then
                If TotNonSoggettoIVA.ToString.LastIndexOf(",") = (TotNonSoggettoIVA.ToString.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf StrmTotNonSoggettoIVA.LastIndexOf(",") = (StrmTotNonSoggettoIVA.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Append = 10
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If

            e.Graphics.DrawString((TotNonSoggettoIVA) & Logo, font4, Brushes.Black, 90 - Int(StrmTotNonSoggettoIVA.ToString.Length) * 5 + Append, 807)


            Dim VAR_TOT_IVA As Double
            ' CDbl throws on a non-numeric box, which sends control to failed. Example:
            ' 1000 - 50 + 10 + 0 + 5 = 965.
            VAR_TOT_IVA = TotNonSoggettoIVA - TotOffsetIVA + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))

            StrmVAR_TOT_IVA = If(VAR_TOT_IVA.ToString.IndexOf(",") < 0, VAR_TOT_IVA.ToString, VAR_TOT_IVA.ToString.Substring(0, VAR_TOT_IVA.ToString.IndexOf(",") + 2))
            If UBound(Strings.Split(VAR_TOT_IVA, ",")) = 1 Then
                If VAR_TOT_IVA.ToString.LastIndexOf(",") = (VAR_TOT_IVA.ToString.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf StrmVAR_TOT_IVA.LastIndexOf(",") = (StrmVAR_TOT_IVA.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Append = 10
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If
            ' Unlike the other totals, this x offset uses the length of the full text rather than
            ' the one-decimal width string.
            e.Graphics.DrawString(CStr(VAR_TOT_IVA) & Logo, font4, Brushes.Black, 700 - Int(VAR_TOT_IVA.ToString.Length) * 5 + Append, 807)


            Dim TOTALE_FATTURA As Double
            ' TOTALE_FATTURA is the sum of the four rounded taxes and is drawn at y 840, ending
            ' near x 595.
            TOTALE_FATTURA = OffsetIVA1 + OffsetIVA2 + OffsetIVA3 + OffsetIVA4

            StrmTotOffsetIVA = If(TOTALE_FATTURA.ToString.IndexOf(",") < 0, TOTALE_FATTURA.ToString, TOTALE_FATTURA.ToString.Substring(0, TOTALE_FATTURA.ToString.IndexOf(",") + 2))
            If UBound(Strings.Split(TOTALE_FATTURA, ",")) = 1 Then
                If TOTALE_FATTURA.ToString.LastIndexOf(",") = (TOTALE_FATTURA.ToString.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf StrmTotOffsetIVA.LastIndexOf(",") = (StrmTotOffsetIVA.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Append = 10
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If

            e.Graphics.DrawString(CStr(TOTALE_FATTURA) & Logo, font4, Brushes.Black, 595 - Int(StrmTotOffsetIVA.ToString.Length) * 5 + Append, 840)

            Dim pMerce As Object
            pMerce = VAR_TOT_IVA + TOTALE_FATTURA

            ' The value drawn at the right of y 840 comes from DataGridView3, column 1 of the
            ' first row. It follows the simpler single-comma rule used for the row amounts.
            pMerce = DataGridView3.Item(1, 0).Value
            If UBound(Strings.Split(pMerce, ",")) = 1 Then
                Append = 20
                Logo = ""
            Else
                Append = 0
                Logo = ",00"
            End If
            e.Graphics.DrawString(pMerce & Logo, font4, Brushes.Black, 700 - Int(pMerce.ToString.Length) * 5 + Append, 840)


            ' TextBox15, TextBox16 and TextBox17, the same values added into VAR_TOT_IVA, are
            ' padded to two decimals by the comma rules. They are drawn at fixed x 100, 250 and
            ' 430, so they are left-aligned.
            If UBound(Strings.Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Logo, font4, Brushes.Black, 100, 840)

            If UBound(Strings.Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Logo, font4, Brushes.Black, 250, 840)


            If UBound(Strings.Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 2) Then
                    Append = 10
                    Logo = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 1) Then
                    Append = 20
                    Logo = "00"
                Else
                    Logo = ""
                End If
            Else
                Append = 0
                Logo = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Logo, font4, Brushes.Black, 430, 840)



            ' The last page ends the job and resets the paging fields, so the next print starts
            ' again from page 1 at slot 0.
            e.HasMorePages = False
            ' PAGINE STAMPATE
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            ' NumeroRighe is recounted from all grid rows, using Int(length / 35) + 1 slots for
            ' each description, which matches the wrapping above.
            For i = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + (Int((DataGridView1.Rows(i).Cells(3).Value.ToString.Length) / 35) + 1)
            Next
            ' The page count is the slot count divided by the slots per page, rounded up by the
            ' -0.01. With 20 per page, 40 slots give Int(2.99) = 2 and 41 slots give Int(3.04) =
            ' 3.
            NumPagine = (Int(1 + ((NumeroRighe / (RigheAssegnatePerPagina)) - 0.01)))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' For a middle page the counter goes up and HasMorePages is True, so the print
            ' document raises PrintPage again for the next page.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If
        ' The failed path does not pass here; it closes the readers and the connection after
        ' logging.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

failed:
        ' Err.Number is non-zero only when control jumped here. On normal flow execution simply
        ' falls onto this label with Err cleared, and only the font disposal runs.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' A line is appended to Error.log in the startup folder with the day/month/year,
            ' hour:minute, error number, Err.Erl, form name and description. AppendAllText creates
            ' the file if it does not exist.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' The readers may never have been assigned if the error came early, hence the Nothing
            ' checks before closing.
            If reader2 IsNot Nothing AndAlso Not reader2.IsClosed Then reader2.Close()
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' The slot and page counters are reset so that a later print starts at page 1.
            ' NumeroRighe and NumPagine are left as they were.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
        End If
        font.Dispose()
        font2.Dispose()
        font3.Dispose()
        font4.Dispose()
        font5.Dispose()
        font6.Dispose()

    End Sub

#End Region

#End Region

End Class
