' Draws one page of a fiscal receipt each time PrintDocument2 raises PrintPage. Each page gets a
' background image, the issuer header from the first DatiFatture row, the customer and document
' details from the form's controls, and up to 20 item rows from DataGridView1. Paging depends on
' form-level counters (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) that keep
' their values between calls: each call takes the next row range and asks for another page until
' NumPagParziale reaches NumPagine. The last page also gets a VAT summary per rate, using the
' rates in Principale, plus the totals, and then the counters are reset for the next print. Any
' error after the header query ends the page at L0, which closes the reader and connection,
' disposes the fonts and logs the error.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once per page. The counters it reads must describe the page to draw, with
    ''' NumPagParziale at 1 and ENDC at 0 for the first page, which is the state the reset after the
    ''' last page leaves behind.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the handler switches to jumping to L0, a failing statement is skipped and the next
        ' one runs. So a failed connection open or a failed background draw does not stop the
        ' page.
        On Error Resume Next

        ' Horizontal shift in pixels added to an amount's x position. It pairs with lngContaComp,
        ' the text appended to pad an amount to two decimals, and every amount below sets both
        ' before drawing.
        Dim lngContaNeg As Integer
        Dim lngContaComp As String
        Dim objCommand1 As New OleDbCommand
        ' objConnection is shared with the rest of the form. It is opened here only when closed,
        ' and closed again at the end of the page or at L0.
        If objConnection.State = Data.ConnectionState.Closed Then objConnection.Open()
        objCommand1.Connection = objConnection

        lngContaNeg = 0

        ' All six fonts are disposed at L0, which both the normal path and the error path reach.
        Dim fnt As New Font("Arial", 8)
        Dim fnt4 As New Font("Arial", 10)
        Dim FontPiccolo As New Font("Arial", 11, FontStyle.Bold)
        Dim FontPiccolo10 As New Font("Arial", 10)
        Dim FontPiccolo16 As New Font("Arial", 16, FontStyle.Bold)
        Dim fnt0 As New Font("Arial", 7, FontStyle.Bold)
        Dim i As String

        ' Stretches the picture held by ArcImg's PictureBox1 over an 800 x 1200 area as the page
        ' background; everything else is drawn on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to L0 and skips the rest of the page, including setting
        ' HasMorePages and resetting the counters. HasMorePages keeps its default of False, so
        ' printing stops.
        On Error GoTo L0

        Dim strSQL As String
        strSQL = "Select * FROM DatiFatture"
        Dim objCommand As New OleDbCommand(strSQL, objConnection)
        Dim rs As OleDbDataReader = objCommand.ExecuteReader()

        ' Only the first row is read. If the table is empty, Read returns False, the column access
        ' below raises, and the page ends at L0 with only the background drawn.
        rs.Read()
        ' Column 10 holds the path of a logo file; columns 1 to 9 hold the issuer lines drawn
        ' below.
        Dim strlogotitolo As String = rs(10)

        ' With a logo, the issuer details go under the image in 7-point bold, 10 px apart from y
        ' 111. Without one, they take its place in 11-point bold, 25 px apart from y 20.
        If IO.File.Exists(strlogotitolo) Then
            Dim imgLogo As Image = Image.FromFile(strlogotitolo)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' Disposed right after drawing, because Image.FromFile keeps the file locked for as
            ' long as the image lives.
            imgLogo.Dispose()
            i = rs(1).ToString
            e.Graphics.DrawString(i, fnt0, Brushes.Black, 40, 111)
            i = rs(2).ToString & "   N° " & rs(3).ToString
            e.Graphics.DrawString(i, fnt0, Brushes.Black, 40, 121)
            i = "CAP " & rs(4).ToString & " - " & rs(5).ToString & " - " & rs(6).ToString
            e.Graphics.DrawString(i, fnt0, Brushes.Black, 40, 131)
            i = "Piva " & rs(7).ToString & " - CF " & rs(8).ToString
            e.Graphics.DrawString(i, fnt0, Brushes.Black, 40, 141)
            i = rs(9).ToString
            e.Graphics.DrawString(i, fnt0, Brushes.Black, 40, 151)
        Else
            i = rs(1).ToString
            e.Graphics.DrawString(i, FontPiccolo, Brushes.Black, 40, 20)
            i = rs(2).ToString & "   N° " & rs(3).ToString
            e.Graphics.DrawString(i, FontPiccolo, Brushes.Black, 40, 45)
            i = "CAP " & rs(4).ToString & " - " & rs(5).ToString & " - " & rs(6).ToString
            e.Graphics.DrawString(i, FontPiccolo, Brushes.Black, 40, 70)
            i = "Piva " & rs(7).ToString & " - CF " & rs(8).ToString
            e.Graphics.DrawString(i, FontPiccolo, Brushes.Black, 40, 95)
            i = rs(9).ToString
            e.Graphics.DrawString(i, FontPiccolo, Brushes.Black, 40, 120)

        End If
        ' The reader is not needed again, and closing it frees the connection for the rest of the
        ' handler.
        rs.Close()

        ' Recipient block at x 450 in the top right: name line, street and number, then town with
        ' the province in parentheses.
        i = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 450, 40)
        i = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 450, 60)
        i = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 450, 80)

        ' Header strip at y 175, holding the document label, the values from TextBox8, TextBox9,
        ' TextBox1 and TextBox2, and the page counter.
        i = TextBox8.Text
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 505, 175)
        i = TextBox9.Text
        e.Graphics.DrawString(i, fnt, Brushes.Black, 640, 175)
        i = "Rivevuta Fiscale"
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 40, 175)
        i = TextBox1.Text
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 210, 175)
        i = TextBox2.Text
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 280, 175)


        ' Page counter such as 2/3, built from the current page and the page count kept on the
        ' form.
        i = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 375, 175)

        i = ComboBox4.Text
        e.Graphics.DrawString(i, fnt4, Brushes.Black, 40, 240)

        ' Optional line at y 205, drawn only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            i = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(i, fnt4, Brushes.Black, 40, 205)
        End If

        ' Whether the exemption line is drawn depends on ComboBox6 being visible, not on what it
        ' contains.
        If ComboBox6.Visible = True Then
            i = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(i, fnt4, Brushes.Black, 40, 963)
        End If

        ' Picks this page's half-open row range [STARTC, ENDC). Each earlier page advances by 20
        ' rows and the last page takes whatever is left, so 45 rows over three pages give 0-19,
        ' 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        Dim iy As Integer
        ' iy is the absolute grid row. The y position subtracts 500 px for each earlier page, so
        ' each page's first row lands at y 280 with rows 25 px apart; on page 2, row 20 gives 280
        ' + 500 - 500 = 280.
        For iy = STARTC To ENDC - 1

            ' Same as RIGHEfatte < NumeroRighe: a row is drawn only while fewer than the total
            ' have been printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Columns 0 and 1 share one line. The start moves 5 px left per character of
                ' column 1 so the end stays near one spot; a two-character value starts at 450.
                e.Graphics.DrawString(DataGridView1.Rows(iy).Cells(0).Value & " " & DataGridView1.Rows(iy).Cells(1).Value, _
                                  fnt4, _
                                  Brushes.Black, _
                                  460 - Int(DataGridView1.Rows(iy).Cells(1).Value.ToString.Length) * 5, _
                                  280 + (iy * 25) - (NumPagParziale - 1) * 20 * 25)
                ' Columns 2 and 3 are left-aligned, at the margin and at x 148.
                e.Graphics.DrawString(DataGridView1.Rows(iy).Cells(2).Value, _
                                  fnt4, _
                                  Brushes.Black, _
                                  40, _
                                  280 + (iy * 25) - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(iy).Cells(3).Value, _
                                  fnt4, _
                                  Brushes.Black, _
                                  148, _
                                  280 + (iy * 25) - (NumPagParziale - 1) * 20 * 25)

                ' Split gives two parts only when the text has exactly one comma. Such a value is
                ' drawn as is and shifted 20 px right; any other value gets ',00' appended. '15'
                ' prints '15,00' at 580 - 10 = 570, and '15,5' prints as is at 580 - 20 + 20 =
                ' 580.
                If UBound(Split(DataGridView1.Rows(iy).Cells(4).Value.ToString, ",")) = 1 Then
                    lngContaNeg = 20
                    lngContaComp = ""
                ElseIf UBound(Split(DataGridView1.Rows(iy).Cells(4).Value.ToString, ",")) <> 1 Then
                    lngContaNeg = 0
                    lngContaComp = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(iy).Cells(4).Value & lngContaComp, _
                                  fnt4, _
                                  Brushes.Black, _
                                  580 - Int(DataGridView1.Rows(iy).Cells(4).Value.ToString.Length) * 5 + lngContaNeg, _
                                  280 + (iy * 25) - (NumPagParziale - 1) * 20 * 25)

                ' Column 5 follows the same rule as column 4, right-aligned near x 700.
                If UBound(Split(DataGridView1.Rows(iy).Cells(5).Value.ToString, ",")) = 1 Then
                    lngContaNeg = 20
                    lngContaComp = ""
                ElseIf UBound(Split(DataGridView1.Rows(iy).Cells(5).Value.ToString, ",")) <> 1 Then
                    lngContaNeg = 0
                    lngContaComp = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(iy).Cells(5).Value & lngContaComp, _
                                  fnt4, _
                                  Brushes.Black, _
                                  700 - Int(DataGridView1.Rows(iy).Cells(5).Value.ToString.Length) * 5 + lngContaNeg, _
                                  280 + (iy * 25) - (NumPagParziale - 1) * 20 * 25)

                ' Counts rows drawn so far, so after row 19 it holds 20.
                RIGHEfatte = iy + 1

            End If
        Next

        ' Only the last page gets the VAT summary and totals; other pages just ask for another
        ' page further down.
        If NumPagParziale = NumPagine Then

            Dim nicontatore As Integer

            Dim stmptotimponibile As String

            Dim dblimponibileiva1 As Double
            Dim stmpimponibileiva1 As String
            Dim dblimponibileiva2 As Double
            Dim stmpimponibileiva2 As String
            Dim dblimponibileiva3 As Double
            Dim stmpimponibileiva3 As String
            Dim dblimponibileiva4 As Double
            Dim stmpimponibileiva4 As String

            Dim dbliva1, dbliva1tot As Double
            Dim stmpiva1tot As String
            Dim dbliva2 As Double
            Dim stmpiva2 As String
            Dim dbliva3 As Double
            Dim stmpiva3 As String
            Dim dbliva4 As Double
            Dim stmpiva4 As String

            Dim dblimponibile As Double
            Dim dblimponibiletot As Double
            Dim stmpimponibiletot As String

            Dim dbliva As Object
            Dim stmpiva As String
            Dim dbltotprinc As Object
            ' Per-rate sums of column 7, kept beside the per-rate column-5 sums. dblIVA5Ai4 pairs
            ' with rate 1, dblIVA5Ai5 with rate 2, dblIVA4Ai3 with rate 3, and dblIVA3Ai4 with
            ' rate 4.
            Dim dblIVA5Ai4, dblIVA5Ai5, dblIVA4Ai3, dblIVA3Ai4 As Double

            dblimponibileiva1 = 0
            dblIVA5Ai4 = 0
            dblimponibileiva2 = 0
            dblimponibileiva3 = 0
            dblimponibileiva4 = 0
            dbliva1 = 0
            dbliva2 = 0
            dbliva3 = 0
            dbliva4 = 0
            dblimponibile = 0
            dblIVA5Ai5 = 0
            dblIVA4Ai3 = 0
            dblIVA3Ai4 = 0

            stmpiva = ""
            stmpimponibiletot = ""

            ' Walks every grid row, not just this page's. Column 6 holds the rate text, which is
            ' matched against Principale's four rate boxes, and Select Case takes the first match.
            ' If two boxes hold the same text, rows go to the earlier rate; a row matching none
            ' reaches only the running total below.
            For nicontatore = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(nicontatore).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        ' Cell values are added through late-bound conversion, so a cell with
                        ' non-numeric content raises and ends the page at L0.
                        dblimponibileiva1 = dblimponibileiva1 + DataGridView1.Rows(nicontatore).Cells(5).Value
                        dblIVA5Ai4 = dblIVA5Ai4 + DataGridView1.Rows(nicontatore).Cells(7).Value
                    Case Principale.IVA2.Text
                        dblimponibileiva2 = dblimponibileiva2 + DataGridView1.Rows(nicontatore).Cells(5).Value
                        dblIVA5Ai5 = dblIVA5Ai5 + DataGridView1.Rows(nicontatore).Cells(7).Value
                    Case Principale.IVA3.Text
                        dblimponibileiva3 = dblimponibileiva3 + DataGridView1.Rows(nicontatore).Cells(5).Value
                        dblIVA4Ai3 = dblIVA4Ai3 + DataGridView1.Rows(nicontatore).Cells(7).Value
                    Case Principale.IVA4.Text
                        dblimponibileiva4 = dblimponibileiva4 + DataGridView1.Rows(nicontatore).Cells(5).Value
                        dblIVA3Ai4 = dblIVA3Ai4 + DataGridView1.Rows(nicontatore).Cells(7).Value
                End Select
                ' This running total is replaced after the loop by the sum of the four per-rate
                ' column-7 sums, so unmatched rows drop out of it.
                dblimponibile = dblimponibile + DataGridView1.Rows(nicontatore).Cells(7).Value

                ' The summary is drawn once, when the loop is at index ENDC - 1. On the last page
                ' ENDC equals NumeroRighe, so when that matches the grid's row count, every row
                ' has been added by then.
                If nicontatore = ENDC - 1 Then

                    ' Keeps the text up to the comma plus one decimal: 123,456 becomes "123,4".
                    ' Without a comma, the whole text is kept: 150
                    ' stays "150". This text only sizes the x offset.
                    stmpimponibileiva1 = If(dblimponibileiva1.ToString.IndexOf(",") < 0, dblimponibileiva1.ToString, dblimponibileiva1.ToString.Substring(0, dblimponibileiva1.ToString.IndexOf(",") + 2))
                    ' Values with one decimal get "0" appended and shift 10 px right, so 12,5
                    ' prints as "12,50". Whole values get ",00" and no shift.
                    If UBound(Split(dblimponibileiva1, ",")) = 1 Then
                        If dblimponibileiva1.ToString.LastIndexOf(",") = dblimponibileiva1.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpimponibileiva1.LastIndexOf(",") = stmpimponibileiva1.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            ' Two or more decimals are drawn unchanged with a 10 px shift. For
                            ' example, 12,75 trims to '12,7', giving x = 210 - 20 + 10 = 200.
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    ' Rate 1's label carries ComboBox6's text, and its VAT is printed as a fixed
                    ' zero rather than computed.
                    e.Graphics.DrawString(Principale.IVA1.Text & "%" & " " & ComboBox6.Text, fnt4, Brushes.Black, 54, 873)
                    ' Right-aligns on x 210 using the trimmed text's length. 150 prints '150,00'
                    ' at 210 - 15 = 195, and 12,5 prints '12,50' at 210 - 20 + 10 = 200.
                    e.Graphics.DrawString(dblimponibileiva1 & lngContaComp, fnt4, Brushes.Black, 210 - Int(stmpimponibileiva1.ToString.Length) * 5 + lngContaNeg, 873)

                    lngContaNeg = 0
                    ' Stored into a Double, the string becomes 0, so the draw below prints '0,00'
                    ' at 300 - 5 = 295.
                    dbliva1 = "0,00"
                    e.Graphics.DrawString(dbliva1 & ",00", fnt4, Brushes.Black, 300 - Int(dbliva1.ToString.Length) * 5 + lngContaNeg, 873)

                    stmpimponibileiva2 = If(dblimponibileiva2.ToString.IndexOf(",") < 0, dblimponibileiva2.ToString, dblimponibileiva2.ToString.Substring(0, dblimponibileiva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(dblimponibileiva2, ",")) = 1 Then
                        If dblimponibileiva2.ToString.LastIndexOf(",") = dblimponibileiva2.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpimponibileiva2.LastIndexOf(",") = stmpimponibileiva2.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", fnt4, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(dblimponibileiva2 & lngContaComp, fnt4, Brushes.Black, 210 - Int(stmpimponibileiva2.ToString.Length) * 5 + lngContaNeg, 895)

                    ' VAT for rate 2 is the column-5 sum minus the column-7 sum, times the rate
                    ' over 100: sums of 122 and 100 at rate 22 give 22 / 100 * 22 = 4,84. The rate
                    ' box's text is converted to a number, and non-numeric text raises and ends
                    ' the page at L0.
                    dbliva2 = (dblimponibileiva2 - dblIVA5Ai5) / 100 * Principale.IVA2.Text
                    ' Rounds to two decimals with halves going away from zero, not to the even
                    ' digit, so the drawn VAT has at most two decimals.
                    dbliva2 = Math.Round(dbliva2, 2, MidpointRounding.AwayFromZero)
                    stmpiva2 = If(dbliva2.ToString.IndexOf(",") < 0, dbliva2.ToString, dbliva2.ToString.Substring(0, dbliva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(dbliva2, ",")) = 1 Then
                        If dbliva2.ToString.LastIndexOf(",") = dbliva2.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpiva2.LastIndexOf(",") = stmpiva2.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    e.Graphics.DrawString(dbliva2 & lngContaComp, fnt4, Brushes.Black, 300 - Int(stmpiva2.ToString.Length) * 5 + lngContaNeg, 895)

                    ' Rate 3 repeats rate 2's steps at y 917, and rate 4 repeats them at y 939.
                    stmpimponibileiva3 = If(dblimponibileiva3.ToString.IndexOf(",") < 0, dblimponibileiva3.ToString, dblimponibileiva3.ToString.Substring(0, dblimponibileiva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(dblimponibileiva3, ",")) = 1 Then
                        If dblimponibileiva3.ToString.LastIndexOf(",") = dblimponibileiva3.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpimponibileiva3.LastIndexOf(",") = stmpimponibileiva3.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", fnt4, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(dblimponibileiva3 & lngContaComp, fnt4, Brushes.Black, 210 - Int(stmpimponibileiva3.ToString.Length) * 5 + lngContaNeg, 917)

                    dbliva3 = (dblimponibileiva3 - dblIVA4Ai3) / 100 * Principale.IVA3.Text
                    dbliva3 = Math.Round(dbliva3, 2, MidpointRounding.AwayFromZero)
                    stmpiva3 = If(dbliva3.ToString.IndexOf(",") < 0, dbliva3.ToString, dbliva3.ToString.Substring(0, dbliva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(dbliva3, ",")) = 1 Then
                        If dbliva3.ToString.LastIndexOf(",") = dbliva3.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpiva3.LastIndexOf(",") = stmpiva3.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    e.Graphics.DrawString(dbliva3 & lngContaComp, fnt4, Brushes.Black, 300 - Int(stmpiva3.ToString.Length) * 5 + lngContaNeg, 917)

                    stmpimponibileiva4 = If(dblimponibileiva4.ToString.IndexOf(",") < 0, dblimponibileiva4.ToString, dblimponibileiva4.ToString.Substring(0, dblimponibileiva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(stmpimponibileiva4, ",")) = 1 Then
                        If dblimponibileiva4.ToString.LastIndexOf(",") = dblimponibileiva4.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpimponibileiva4.LastIndexOf(",") = stmpimponibileiva4.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", fnt4, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(dblimponibileiva4 & lngContaComp, fnt4, Brushes.Black, 210 - Int(stmpimponibileiva4.ToString.Length) * 5 + lngContaNeg, 939)

                    dbliva4 = (dblimponibileiva4 - dblIVA3Ai4) / 100 * Principale.IVA4.Text
                    dbliva4 = Math.Round(dbliva4, 2, MidpointRounding.AwayFromZero)
                    stmpiva4 = If(dbliva4.ToString.IndexOf(",") < 0, dbliva4.ToString, dbliva4.ToString.Substring(0, dbliva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(dbliva4, ",")) = 1 Then
                        If dbliva4.ToString.LastIndexOf(",") = dbliva4.ToString.Length - 2 Then
                            lngContaNeg = 10
                            lngContaComp = "0"
                        ElseIf stmpiva4.LastIndexOf(",") = stmpiva4.Length - 1 Then
                            lngContaNeg = 20
                            lngContaComp = "00"
                        Else
                            lngContaNeg = 10
                            lngContaComp = ""
                        End If
                    Else
                        lngContaNeg = 0
                        lngContaComp = ",00"
                    End If
                    e.Graphics.DrawString(dbliva4 & lngContaComp, fnt4, Brushes.Black, 300 - Int(stmpiva4.ToString.Length) * 5 + lngContaNeg, 939)

                End If

            Next

            ' Taxable total: the four per-rate column-7 sums, drawn at x 250 on y 807.
            dblimponibile = dblIVA5Ai4 + dblIVA5Ai5 + dblIVA4Ai3 + dblIVA3Ai4

            stmptotimponibile = If(dblimponibile.ToString.IndexOf(",") < 0, dblimponibile.ToString, dblimponibile.ToString.Substring(0, dblimponibile.ToString.IndexOf(",") + 2))
            If UBound(Split(dblimponibile, ",")) = 1 Then
                If dblimponibile.ToString.LastIndexOf(",") = dblimponibile.ToString.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf stmptotimponibile.LastIndexOf(",") = stmptotimponibile.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaNeg = 10
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(dblimponibile & lngContaComp, fnt4, Brushes.Black, 250 - Int(stmptotimponibile.ToString.Length) * 5 + lngContaNeg, 807)

            ' Sum of the four per-rate column-5 sums, drawn near the left margin at y 807.
            dbliva = dblimponibileiva1 + dblimponibileiva2 + dblimponibileiva3 + dblimponibileiva4

            stmpiva = If(dbliva.ToString.IndexOf(",") < 0, dbliva.ToString, dbliva.ToString.Substring(0, dbliva.ToString.IndexOf(",") + 2))
            If UBound(Split(dbliva, ",")) = 1 Then
                If dbliva.ToString.LastIndexOf(",") = dbliva.ToString.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf stmpiva.LastIndexOf(",") = stmpiva.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaNeg = 10
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(dbliva & lngContaComp, fnt4, Brushes.Black, 90 - Int(stmpiva.ToString.Length) * 5 + lngContaNeg, 807)

            ' Multiplying by 1 forces the text boxes to convert to numbers. A
            ' non-numeric box raises an error and jumps to L0, leaving the totals unprinted.
            dblimponibiletot = dbliva - dblimponibile + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            ' The figure formatted here is the column-5 total minus the column-7 total, plus the
            ' TextBox15, TextBox16 and TextBox17 amounts, each taken as 0 when blank. With 122,
            ' 100 and one extra of 5, it is 27; its x uses the full text length rather than the
            ' trimmed one.
            stmpimponibiletot = If(dblimponibiletot.ToString.IndexOf(",") < 0, dblimponibiletot.ToString, dblimponibiletot.ToString.Substring(0, dblimponibiletot.ToString.IndexOf(",") + 2))
            If UBound(Split(dblimponibiletot, ",")) = 1 Then
                If dblimponibiletot.ToString.LastIndexOf(",") = dblimponibiletot.ToString.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf stmpimponibiletot.LastIndexOf(",") = stmpimponibiletot.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaNeg = 10
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(dblimponibiletot & lngContaComp, fnt4, Brushes.Black, 700 - Int(dblimponibiletot.ToString.Length) * 5 + lngContaNeg, 807)

            ' Total VAT from the four rate values, to which rate 1 always adds 0.
            dbliva1tot = dbliva1 + dbliva2 + dbliva3 + dbliva4

            stmpiva1tot = If(dbliva1tot.ToString.IndexOf(",") < 0, dbliva1tot.ToString, dbliva1tot.ToString.Substring(0, dbliva1tot.ToString.IndexOf(",") + 2))
            If UBound(Split(dbliva1tot, ",")) = 1 Then
                If dbliva1tot.ToString.LastIndexOf(",") = dbliva1tot.ToString.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf stmpiva1tot.LastIndexOf(",") = stmpiva1tot.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaNeg = 10
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(dbliva1tot & lngContaComp, fnt4, Brushes.Black, 595 - Int(stmpiva1tot.ToString.Length) * 5 + lngContaNeg, 840)

            dbltotprinc = dblimponibiletot + dbliva1tot

            ' The grand total drawn at x 700 on y 840 comes from DataGridView3's cell in column 1,
            ' row 0; the sum just computed is replaced by it.
            dbltotprinc = DataGridView3.Item(1, 0).Value

            ' Uses the item rows' two-way rule: with one comma the value is drawn as is with a 20
            ' px shift, otherwise ',00' is appended.
            If UBound(Split(dbltotprinc, ",")) = 1 Then
                lngContaNeg = 20
                lngContaComp = ""
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(dbltotprinc & lngContaComp, fnt4, Brushes.Black, 700 - Int(dbltotprinc.ToString.Length) * 5 + lngContaNeg, 840)

            ' The three extra amounts are drawn as typed, padded to two decimals by the same
            ' checks. Their draw calls use fixed x positions 100, 250 and 430, so the shift set
            ' here has no effect.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & lngContaComp, fnt4, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & lngContaComp, fnt4, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    lngContaNeg = 10
                    lngContaComp = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    lngContaNeg = 20
                    lngContaComp = "00"
                Else
                    lngContaComp = ""
                End If
            Else
                lngContaNeg = 0
                lngContaComp = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & lngContaComp, fnt4, Brushes.Black, 430, 840)

            ' Last page: stop printing and reset the counters so the next print starts at row 0 on
            ' page 1, with the page count taken from the grid as it is now.
            e.HasMorePages = False

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Page count at 20 rows per page; subtracting 0.01 stops an exact multiple from adding
            ' a page. 20 rows give Int(1.99) = 1, 21 give Int(2.04) = 2, and an empty grid gives
            ' 0.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
        Else
            ' More rows remain, so PrintDocument2 raises PrintPage again and the next call draws
            ' the following 20 rows.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The shared connection is opened at the start if it was closed. It is closed here, or at
        ' L0 after an error.
        If objConnection.State = Data.ConnectionState.Open Then objConnection.Close()

' Reached by falling through after a finished page as well as by any error after the header query.
' Each cleanup step checks state first so it works in either case.
L0:
        ' rs is Nothing when the error came before ExecuteReader returned, and is already closed
        ' on the normal path.
        If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
        If objConnection.State = Data.ConnectionState.Open Then objConnection.Close()
        fnt.Dispose()
        fnt4.Dispose()
        FontPiccolo.Dispose()
        FontPiccolo10.Dispose()
        FontPiccolo16.Dispose()
        fnt0.Dispose()

        ' Err.Number is non-zero only after a jump from an error. The user then sees a message,
        ' and a line with the date, time, error number and description is appended to Error.log in
        ' the startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

End Class
