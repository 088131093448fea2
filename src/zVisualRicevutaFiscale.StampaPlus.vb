' Draws one page of a fiscal receipt on each PrintPage call. The page is built from a background
' image, the issuer data in the first DatiFatture row, customer fields taken from the form's
' controls and item lines from DataGridView1. Item lines are spread across pages by form-level
' counters: STARTC and ENDC mark the line window of the current page, RigaI walks the grid rows,
' RIGHEfatte counts the lines drawn and NumPagParziale holds the page number, so calls must arrive
' in page order. The last page adds per-rate sums, computed rate amounts, totals and payment
' figures, then resets the counters for the next run. Errors after setup are shown, appended to
' Error.log and end the page.
Imports MySql.Data.MySqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PrintDocument1 calls this once per page; each call draws one page and sets e.HasMorePages,
    ''' so the form-level counters carry progress from one call to the next. NumeroRighe, NumPagine
    ''' and RigheAssegnatePerPagina must already hold the line count, the page count and the lines
    ''' per page before the first call. The last page recomputes NumeroRighe and NumPagine from the
    ''' grid for the next run.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the GoTo below, any error in opening the connection, creating fonts or drawing the
        ' background is skipped and execution moves on.
        On Error Resume Next
        Dim Cmd As New MySqlCommand
        Dim SpazioX As Integer
        Dim VIRGOLA As String
        Dim wStr As String
        ' objConnection is a form-level connection; it is opened here if closed and closed again
        ' at the end of the page or at L0.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Cmd.Connection = objConnection
        SpazioX = 0
        Dim Fnt10 As New Font("Arial", CSng(8))
        Dim Fnt11 As New Font("Arial", CSng(10))
        Dim Fnt12 As New Font("Arial", CSng(11), FontStyle.Bold)
        Dim Fnt14 As New Font("Arial", CSng(10))
        Dim Fnt20 As New Font("Arial", CSng(16), FontStyle.Bold)
        Dim MyFont As New Font("Arial", CSng(7), FontStyle.Bold)
        ' Drawn first so that all text lands on top of it; the image is stretched to 800 by 1200
        ' units from the page origin.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error jumps to L0, which reports it, logs it and releases the reader
        ' and the connection.
        On Error GoTo L0
        Dim QCd = "Select * FROM DatiFatture"
        Dim Cms As New MySqlCommand(QCd, objConnection)
        Dim rDs As MySqlDataReader = Cms.ExecuteReader
        ' Only the first row of DatiFatture is used: columns 1 to 9 feed the issuer header lines,
        ' with the labels the code adds, and column 10 gives a file path for a logo.
        rDs.Read()
        Dim img As String = CStr(rDs.Item(10))
        ' With a logo, the header text sits under the 200 by 100 image in the small bold font, 10
        ' units apart. Without one, the same lines start near the top in the larger bold font, 25
        ' units apart.
        If File.Exists(img) Then
            Dim ImgLogo As Image = Image.FromFile(img)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ' Disposing right after drawing releases the lock that Image.FromFile keeps on the
            ' file, so the file is free again before the next page loads it.
            ImgLogo.Dispose()
            wStr = rDs.Item(1).ToString
            e.Graphics.DrawString(wStr, MyFont, Brushes.Black, 40, CSng(111))
            wStr = rDs.Item(2).ToString & "   N° " & rDs.Item(3).ToString
            e.Graphics.DrawString(wStr, MyFont, Brushes.Black, 40, CSng(121))
            wStr = "CAP " & rDs.Item(4).ToString & " - " & rDs.Item(5).ToString & " - " & rDs.Item(6).ToString
            e.Graphics.DrawString(wStr, MyFont, Brushes.Black, 40, CSng(131))
            wStr = "Piva " & rDs.Item(7).ToString & " - CF " & rDs.Item(8).ToString
            e.Graphics.DrawString(wStr, MyFont, Brushes.Black, 40, CSng(141))
            wStr = rDs.Item(9).ToString
            e.Graphics.DrawString(wStr, MyFont, Brushes.Black, 40, CSng(151))
        Else
            wStr = rDs.Item(1).ToString
            e.Graphics.DrawString(wStr, Fnt12, Brushes.Black, 40, CSng(20))
            wStr = rDs.Item(2).ToString & "   N° " & rDs.Item(3).ToString
            e.Graphics.DrawString(wStr, Fnt12, Brushes.Black, 40, CSng(45))
            wStr = "CAP " & rDs.Item(4).ToString & " - " & rDs.Item(5).ToString & " - " & rDs.Item(6).ToString
            e.Graphics.DrawString(wStr, Fnt12, Brushes.Black, 40, CSng(70))
            wStr = "Piva " & rDs.Item(7).ToString & " - CF " & rDs.Item(8).ToString
            e.Graphics.DrawString(wStr, Fnt12, Brushes.Black, 40, CSng(95))
            wStr = rDs.Item(9).ToString
            e.Graphics.DrawString(wStr, Fnt12, Brushes.Black, 40, CSng(120))
        End If
        ' Closed before anything else uses the shared connection, because this library allows only
        ' one open reader per connection at a time.
        rDs.Close()
        ' intestazione
        wStr = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 450, CSng(40))
        wStr = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 450, CSng(60))
        wStr = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 450, CSng(80))
        wStr = TextBox8.Text
        ' TextBox8 and TextBox9 share the y 175 band with the receipt title, the number, the date
        ' and the page indicator.
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 505, CSng(175))
        wStr = TextBox9.Text
        e.Graphics.DrawString(wStr, Fnt10, Brushes.Black, 640, CSng(175))

        ' The date text is put together as day/month/year from GIORNO and two combo boxes, and
        ' CDate parses it under the current culture. An invalid combination sends control to L0
        ' before any item line is drawn.
        Dim Dataa As DateTime = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        wStr = "Ricevuta Fiscale"
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 40, CSng(175))
        wStr = ComboBox7.Text
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 210, CSng(175))
        wStr = CStr(Dataa)
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 280, CSng(175))

        ' Page indicator, e.g. "2/3" on the second of three pages.
        wStr = CStr(NumPagParziale) & "/" & CStr(NumPagine)
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 375, CSng(175))
        wStr = ComboBox4.Text
        e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 40, CSng(240))
        ' Printed only when the box has text, at y 205, between the title band and the ComboBox4
        ' line at 240.
        If TextBox23.Text <> "" Then
            wStr = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 40, CSng(205))
        End If
        ' The exemption line is printed only while ComboBox6 is shown on the form, near the bottom
        ' of the page at y 963.
        If ComboBox6.Visible = True Then
            wStr = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(wStr, Fnt11, Brushes.Black, 40, CSng(963))
        End If
        Dim rKc As Integer
        ' Picks the window of printed lines for this page. Example with 20 lines per page and
        ' NumeroRighe 45: page 1 covers 0 to 20, page 2 covers 20 to 40 and page 3, the last,
        ' covers 40 to 45. It relies on ENDC being 0 when page 1 starts, which the reset after the
        ' last page gives the next run.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If
        ' rKc counts printed text lines, not grid rows, while RigaI walks the grid rows. A wrapped
        ' description advances rKc inside the loop, so one row can use several line slots. The y
        ' formula subtracts the lines of earlier pages: with 20 per page, rKc 20 on page 2 gives
        ' 280 + 500 - 500 = 280, the position of the first line.
        For rKc = STARTC To ENDC - 1
            ' Equivalent to RIGHEfatte < NumeroRighe: once the counted lines reach the total,
            ' later iterations draw nothing but still advance RigaI.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, Fnt11, Brushes.Black, 40, CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                ' Descriptions under 35 characters fit on one line; longer ones are cut into
                ' 35-character pieces in the Else branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, Fnt11, Brushes.Black, 148, CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                    ' Split returns two parts only when the text has exactly one comma, which is
                    ' taken to mean it already shows decimals: the text is printed as is and
                    ' shifted 20 units right. Otherwise ",00" is added. Example at base 580:
                    ' "12,5" has 4 characters, so x = 580 - 20 + 20 = 580; "12" becomes "12,00" at
                    ' x = 580 - 10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        SpazioX = 20
                        VIRGOLA = ""
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & VIRGOLA, Fnt11, Brushes.Black, CSng(580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + SpazioX), CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                    ' Same rule as for cell 4, with this column's base at x 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        SpazioX = 20
                        VIRGOLA = ""
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & VIRGOLA, Fnt11, Brushes.Black, CSng(700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + SpazioX), CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ' Example: an 80-character description gives Int(2.29) + 1 = 3 pieces. Passes
                    ' 0 and 1 draw 35 characters each and advance rKc, pass 2 draws the remaining
                    ' 80 - 70 = 10 characters, and the outer loop's Next then moves rKc past it.
                    Dim numRigheNegoz As Integer = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    Dim Inizio As Integer = 0
                    Dim rowKnt As Integer
                    For rowKnt = 0 To numRigheNegoz - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (rowKnt + 1) * 35 Then
                            Inizio = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * rowKnt, Inizio), Fnt11, Brushes.Black, 148, CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                            rKc = rKc + 1
                        Else
                            Inizio = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (rowKnt * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * rowKnt, Inizio), Fnt11, Brushes.Black, 148, CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                        End If
                    Next
                    ' RIGHEfatte is charged with every piece, matching how NumeroRighe counts the
                    ' lines of each row when it is rebuilt after the last page.
                    RIGHEfatte = RIGHEfatte + numRigheNegoz
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        SpazioX = 20
                        VIRGOLA = ""
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    ' The amounts use the final rKc, so they sit on the last line of the wrapped
                    ' description.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & VIRGOLA, Fnt11, Brushes.Black, CSng(580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + SpazioX), CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        SpazioX = 20
                        VIRGOLA = ""
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & VIRGOLA, Fnt11, Brushes.Black, CSng(700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + SpazioX), CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
                End If
                ' Cells 0 and 1 are joined with a space and placed so their right end lands near x
                ' 460, 5 units per character of cell 1. On a wrapped row this also uses the last
                ' line.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, Fnt11, Brushes.Black, CSng(460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), CSng(280 + (rKc * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25)))
            End If
            ' Advances on every iteration, even when the guard above skipped the drawing.
            RigaI = RigaI + 1
        Next
        ' Totals are printed only on the last page; every earlier page just asks for another page
        ' and advances the counter.
        If NumPagParziale = NumPagine Then
            Dim ImpFiva1, ImpFiva2, ImpFiva3, ImpFiva4, ivaF1, ivaF2, ivaF3, ivaF4, TotScritto As Double
            Dim TotIva, TotIvai, TotIva3, TotIva4 As Double
            Dim wStr11, wStr17 As String
            ImpFiva1 = 0
            ImpFiva2 = 0
            ImpFiva3 = 0
            ImpFiva4 = 0
            ivaF1 = 0
            ivaF2 = 0
            ivaF3 = 0
            ivaF4 = 0
            TotScritto = 0
            TotIva = 0
            TotIvai = 0
            TotIva3 = 0
            TotIva4 = 0
            wStr11 = ""
            wStr17 = ""
            ' Sums all grid rows, not only those on this page. Cell 6 holds the rate text matched
            ' against FIVA1 to FIVA4. On a match, cell 5 adds to that rate's ImpFiva sum and cell
            ' 7 adds to that rate's own total; a row with any other rate matches no case.
            For h = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(h).Cells(6).Value.ToString
                    Case FIVA1
                        ImpFiva1 = ImpFiva1 + DataGridView1.Rows(h).Cells(5).Value
                        TotIva = TotIva + DataGridView1.Rows(h).Cells(7).Value
                    Case FIVA2
                        ImpFiva2 = ImpFiva2 + DataGridView1.Rows(h).Cells(5).Value
                        TotIvai = TotIvai + DataGridView1.Rows(h).Cells(7).Value
                    Case FIVA3
                        ImpFiva3 = ImpFiva3 + DataGridView1.Rows(h).Cells(5).Value
                        TotIva3 = TotIva3 + DataGridView1.Rows(h).Cells(7).Value
                    Case FIVA4
                        ImpFiva4 = ImpFiva4 + DataGridView1.Rows(h).Cells(5).Value
                        TotIva4 = TotIva4 + DataGridView1.Rows(h).Cells(7).Value
                End Select
                TotScritto = TotScritto + DataGridView1.Rows(h).Cells(7).Value
                ' The per-rate lines are drawn once, on the last pass, after every row has been
                ' summed. With no rows the block never runs and no per-rate lines appear.
                If h = DataGridView1.RowCount - 1 Then
                    Dim wStr1 As String
                    ' The cut keeps up to one digit after the comma. The check assumes ToString
                    ' uses a comma as the decimal separator. With "12,5" the cut stays "12,5" and
                    ' "0" is appended, printing "12,50". With no comma, the whole text is kept.
                    wStr1 = If(ImpFiva1.ToString.IndexOf(",") < 0, ImpFiva1.ToString, ImpFiva1.ToString.Substring(0, (ImpFiva1.ToString.IndexOf(",") + 2)))
                    ' Rule used for each printed amount: one comma with one decimal gets "0" added
                    ' and a 10-unit shift, one comma with two or more decimals is printed as is
                    ' with a 10-unit shift, and no comma gets ",00". x is the column base, minus 5
                    ' per character of the cut text, plus the shift. Example at base 210: 12,34
                    ' cuts to "12,3", so x = 210 - 20 + 10 = 200.
                    If UBound(Split(ImpFiva1, ",")) = 1 Then
                        If ImpFiva1.ToString.LastIndexOf(",") = ImpFiva1.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr1.LastIndexOf(",") = wStr1.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    ' The FIVA1 row also prints the ComboBox6 text next to its rate.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Fnt11, Brushes.Black, 54, CSng(873))
                    e.Graphics.DrawString(ImpFiva1 & VIRGOLA, Fnt11, Brushes.Black, CSng(210 - Int(wStr1.ToString.Length) * 5 + SpazioX), CSng(873))
                    SpazioX = 0
                    ivaF1 = "0,00"
                    e.Graphics.DrawString(ivaF1 & ",00", Fnt11, Brushes.Black, CSng(300 - Int(ivaF1.ToString.Length) * 5 + SpazioX), CSng(873))
                    Dim wStr2 As String
                    wStr2 = If(ImpFiva2.ToString.IndexOf(",") < 0, ImpFiva2.ToString, ImpFiva2.ToString.Substring(0, (ImpFiva2.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ImpFiva2, ",")) = 1 Then
                        If ImpFiva2.ToString.LastIndexOf(",") = ImpFiva2.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr2.LastIndexOf(",") = wStr2.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", Fnt11, Brushes.Black, 97, CSng(895))
                    e.Graphics.DrawString(ImpFiva2 & VIRGOLA, Fnt11, Brushes.Black, CSng(210 - Int(wStr2.ToString.Length) * 5 + SpazioX), CSng(895))

                    ' The amount for the rate starts from that rate's cell 5 sum minus its cell 7
                    ' total and is rounded to two decimals, away from zero. Example: 122 and 22 at
                    ' rate 22 give 100 / 100 * 22 = 22, whose text has no comma and prints as
                    ' "22,00".
                    ivaF2 = (ImpFiva2 - TotIvai) / 100 * FIVA2
                    ivaF2 = Math.Round(CDbl(ivaF2), 2, MidpointRounding.AwayFromZero)
                    Dim wStr7 As String
                    wStr7 = If(ivaF2.ToString.IndexOf(",") < 0, ivaF2.ToString, ivaF2.ToString.Substring(0, (ivaF2.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ivaF2, ",")) = 1 Then
                        If ivaF2.ToString.LastIndexOf(",") = ivaF2.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr7.LastIndexOf(",") = wStr7.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(ivaF2 & VIRGOLA, Fnt11, Brushes.Black, CSng(300 - Int(wStr7.ToString.Length) * 5 + SpazioX), CSng(895))
                    Dim wStr3 As String
                    wStr3 = If(ImpFiva3.ToString.IndexOf(",") < 0, ImpFiva3.ToString, ImpFiva3.ToString.Substring(0, (ImpFiva3.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ImpFiva3, ",")) = 1 Then
                        If ImpFiva3.ToString.LastIndexOf(",") = ImpFiva3.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr3.LastIndexOf(",") = wStr3.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", Fnt11, Brushes.Black, 90, CSng(917))
                    e.Graphics.DrawString(ImpFiva3 & VIRGOLA, Fnt11, Brushes.Black, CSng(210 - Int(wStr3.ToString.Length) * 5 + SpazioX), CSng(917))

                    ' Same computation for the third rate, printed at y 917.
                    ivaF3 = (ImpFiva3 - TotIva3) / 100 * FIVA3
                    ivaF3 = Math.Round(CDbl(ivaF3), 2, MidpointRounding.AwayFromZero)
                    Dim wStr8 As String
                    wStr8 = If(ivaF3.ToString.IndexOf(",") < 0, ivaF3.ToString, ivaF3.ToString.Substring(0, (ivaF3.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ivaF3, ",")) = 1 Then
                        If ivaF3.ToString.LastIndexOf(",") = ivaF3.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr8.LastIndexOf(",") = wStr8.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(ivaF3 & VIRGOLA, Fnt11, Brushes.Black, CSng(300 - Int(wStr8.ToString.Length) * 5 + SpazioX), CSng(917))
                    Dim wStr4 As String
                    wStr4 = If(ImpFiva4.ToString.IndexOf(",") < 0, ImpFiva4.ToString, ImpFiva4.ToString.Substring(0, (ImpFiva4.ToString.IndexOf(",") + 2)))
                    If UBound(Split(wStr4, ",")) = 1 Then
                        If ImpFiva4.ToString.LastIndexOf(",") = ImpFiva4.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr4.LastIndexOf(",") = wStr4.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", Fnt11, Brushes.Black, 90, CSng(939))
                    e.Graphics.DrawString(ImpFiva4 & VIRGOLA, Fnt11, Brushes.Black, CSng(210 - Int(wStr4.ToString.Length) * 5 + SpazioX), CSng(939))
                    ' Same computation for the fourth rate, printed at y 939.
                    ivaF4 = (ImpFiva4 - TotIva4) / 100 * FIVA4
                    ivaF4 = Math.Round(CDbl(ivaF4), 2, MidpointRounding.AwayFromZero)
                    Dim wStr9 As String
                    wStr9 = If(ivaF4.ToString.IndexOf(",") < 0, ivaF4.ToString, ivaF4.ToString.Substring(0, (ivaF4.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ivaF4, ",")) = 1 Then
                        If ivaF4.ToString.LastIndexOf(",") = ivaF4.ToString.Length - 2 Then
                            SpazioX = 10
                            VIRGOLA = "0"
                        ElseIf wStr9.LastIndexOf(",") = wStr9.Length - 1 Then
                            SpazioX = 20
                            VIRGOLA = "00"
                        Else
                            SpazioX = 10
                            VIRGOLA = ""
                        End If
                    Else
                        SpazioX = 0
                        VIRGOLA = ",00"
                    End If
                    e.Graphics.DrawString(ivaF4 & VIRGOLA, Fnt11, Brushes.Black, CSng(300 - Int(wStr9.ToString.Length) * 5 + SpazioX), CSng(939))

                End If
            Next
            ' The printed total is the sum of the four per-rate cell 7 totals, so rows whose rate
            ' matched none of the four cases are left out of it.
            TotScritto = TotIva + TotIvai + TotIva3 + TotIva4
            Dim wStr10 As String
            wStr10 = If(TotScritto.ToString.IndexOf(",") < 0, TotScritto.ToString, TotScritto.ToString.Substring(0, (TotScritto.ToString.IndexOf(",") + 2)))
            If UBound(Split(TotScritto, ",")) = 1 Then
                If TotScritto.ToString.LastIndexOf(",") = TotScritto.ToString.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf wStr10.LastIndexOf(",") = wStr10.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    SpazioX = 10
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            e.Graphics.DrawString(TotScritto & VIRGOLA, Fnt11, Brushes.Black, CSng(250 - Int(wStr10.ToString.Length) * 5 + SpazioX), CSng(807))
            ' Held as Object, so the arithmetic and Split work on it through late binding; its
            ' text follows the same comma rule as the Double values.
            Dim TotP1 As Object = ImpFiva1 + ImpFiva2 + ImpFiva3 + ImpFiva4
            wStr11 = If(TotP1.ToString.IndexOf(",") < 0, TotP1.ToString, TotP1.ToString.Substring(0, (TotP1.ToString.IndexOf(",") + 2)))
            If UBound(Split(TotP1, ",")) = 1 Then
                If TotP1.ToString.LastIndexOf(",") = TotP1.ToString.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf wStr11.LastIndexOf(",") = wStr11.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    SpazioX = 10
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"

            End If
            e.Graphics.DrawString(TotP1 & VIRGOLA, Fnt11, Brushes.Black, CSng(90 - Int(wStr11.ToString.Length) * 5 + SpazioX), CSng(807))
            Dim DaPagare As Double
            ' Example: TotP1 122, TotScritto 22, TextBox15 5, TextBox16 0, TextBox17 0 gives 105.
            ' CDbl fails on a non-numeric box, and control then goes to L0.
            DaPagare = CDbl(TotP1 - TotScritto + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text)))
            wStr17 = If(DaPagare.ToString.IndexOf(",") < 0, DaPagare.ToString, DaPagare.ToString.Substring(0, (DaPagare.ToString.IndexOf(",") + 2)))
            If UBound(Split(DaPagare, ",")) = 1 Then
                If DaPagare.ToString.LastIndexOf(",") = DaPagare.ToString.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf wStr17.LastIndexOf(",") = wStr17.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    SpazioX = 10
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            ' Unlike the other totals, the x offset here uses the full text length of DaPagare
            ' rather than the cut text.
            e.Graphics.DrawString(DaPagare & VIRGOLA, Fnt11, Brushes.Black, CSng(700 - Int(DaPagare.ToString.Length) * 5 + SpazioX), CSng(807))
            Dim TotImponibili As Double
            ' Sum of the four computed rate amounts, printed with x base 595 on the y 840 line.
            TotImponibili = CDbl(ivaF1 + ivaF2 + ivaF3 + ivaF4)
            Dim wStr12 As String
            wStr12 = If(TotImponibili.ToString.IndexOf(",") < 0, TotImponibili.ToString, TotImponibili.ToString.Substring(0, (TotImponibili.ToString.IndexOf(",") + 2)))
            If UBound(Split(TotImponibili, ",")) = 1 Then
                If TotImponibili.ToString.LastIndexOf(",") = TotImponibili.ToString.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf wStr12.LastIndexOf(",") = wStr12.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    SpazioX = 10
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            e.Graphics.DrawString(TotImponibili & VIRGOLA, Fnt11, Brushes.Black, CSng(595 - Int(wStr12.ToString.Length) * 5 + SpazioX), CSng(840))
            Dim DaAssonare
            DaAssonare = DaPagare + TotImponibili
            ' The value printed in the right-hand column at y 840 comes from the first row, second
            ' column of DataGridView3, and it uses the simpler one-comma rule of the item lines.
            DaAssonare = DataGridView3.Item(1, 0).Value
            If UBound(Split(DaAssonare, ",")) = 1 Then
                SpazioX = 20
                VIRGOLA = ""
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            e.Graphics.DrawString(DaAssonare & VIRGOLA, Fnt11, Brushes.Black, CSng(700 - Int(DaAssonare.ToString.Length) * 5 + SpazioX), CSng(840))
            ' The three text boxes are printed at the fixed x positions 100, 250 and 430, so only
            ' the suffix changes: "5,5" prints as "5,50", "5," as "5,00" and "5" as "5,00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & VIRGOLA, Fnt11, Brushes.Black, 100, CSng(840))
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & VIRGOLA, Fnt11, Brushes.Black, 250, CSng(840))
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    SpazioX = 10
                    VIRGOLA = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    SpazioX = 20
                    VIRGOLA = "00"
                Else
                    VIRGOLA = ""
                End If
            Else
                SpazioX = 0
                VIRGOLA = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & VIRGOLA, Fnt11, Brushes.Black, 430, CSng(840))
            ' Last page: ends the print job and resets the shared counters so the next print run
            ' starts on page 1 with the window at 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            Dim kol1 As Integer
            ' Rebuilds NumeroRighe with the same per-row piece count the item loop uses,
            ' Int(length / 35) + 1.
            For kol1 = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(kol1).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Rounds the page count up for any remainder: 40 lines at 20 per page give Int(2.99) =
            ' 2, and 41 lines give Int(3.04) = 3.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
        Else
            ' PrintDocument calls this handler again for the next page, which reads the advanced
            ' counter and the ENDC left by this page.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' On a normal finish the connection is closed here; after an error it is closed at L0.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Reached by falling through after a normal page as well as by an error jump; the block below acts
' only when Err holds an error.
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends a line to Error.log in the executable's folder with the day, month, year,
            ' hour and minute, the error number, Erl, the form name and the description; the time
            ' fields are not zero-padded.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' The reader may still be open if the error struck while DatiFatture was being read,
            ' so it is closed before the connection.
            If rDs IsNot Nothing AndAlso Not rDs.IsClosed Then rDs.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        ' The fonts are disposed on both paths, since a normal end and an error both reach this
        ' point.
        Fnt10.Dispose()
        Fnt11.Dispose()
        Fnt12.Dispose()
        Fnt14.Dispose()
        Fnt20.Dispose()
        MyFont.Dispose()
    End Sub
End Class
