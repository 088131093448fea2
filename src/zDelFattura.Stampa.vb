' Draws one printed page of an invoice each time the PrintPage event fires. It finds the invoice
' ID from the number, year and numbering combo boxes, then draws the issuer header from
' IntestazioneFattura, the customer and document fields from the form controls, and up to 20 rows
' of DataGridView1. The form-level counters STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe
' and RIGHEfatte carry the position from one page to the next, and HasMorePages asks the print
' engine for another call. On the page where NumPagParziale equals NumPagine it also sums the
' amounts per rate, draws the totals block and resets the counters for the next job. Any error
' after the background is drawn goes to ErroreImmagine, and both paths end by disposing the fonts.
Imports MySql.Data.MySqlClient
Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    'Print Events
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the handler switches to ErroreImmagine, errors here are passed over and the page
        ' goes on, including a failure to open the connection or draw the background.
        On Error Resume Next
        Dim sqlCmds As New MySqlCommand
        ' Opened only when closed; the connection is closed again at the end of the page or by
        ' ErroreImmagine, so each page opens it afresh.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        sqlCmds.Connection = objConnection
        Dim Data1 As Date
        Dim X As String
        Dim sqlCmd As MySqlCommand
        Dim sqlCmd1 As MySqlCommand
        Dim MyDataReader As MySqlDataReader
        Dim MyDataReader12 As MySqlDataReader
        Dim sqlSelect As String
        Dim YY As Integer
        YY = 0
        Dim NormalFont As Font = New Font("Arial", 8)
        Dim NormalFont2 As Font = New Font("Arial", 10)
        Dim MediumFont As Font = New Font("Arial", 11, FontStyle.Bold)
        Dim MediumFont1 As Font = New Font("Arial", 10)
        Dim BigFont As Font = New Font("Arial", 16, FontStyle.Bold)
        Dim SmallFont As Font = New Font("Arial", 7, FontStyle.Bold)
        Dim strLogo As String

        Dim Idfat As Integer


        ' The background goes down first so everything else overprints it, stretched to 800 by
        ' 1200 from the top-left corner.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here any error jumps to ErroreImmagine. The rest of the page and HasMorePages are
        ' then skipped; ErroreImmagine closes the readers and the connection and resets the page
        ' counters.
        On Error GoTo ErroreImmagine
        ' The three combo boxes together select one invoice; only its ID is needed, to find the
        ' header row.
        sqlSelect = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione =@Numerazione)"

        sqlCmd1 = New MySqlCommand(sqlSelect, objConnection)
        sqlCmd1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        sqlCmd1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        sqlCmd1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        MyDataReader12 = sqlCmd1.ExecuteReader
        ' If no invoice matches, Read finds no row and Item(0) raises an error, which sends
        ' control to ErroreImmagine before anything more is drawn.
        MyDataReader12.Read()
        Idfat = MyDataReader12.Item(0)
        ' Closed before the next query because a MySql connection serves one open reader at a
        ' time.
        MyDataReader12.Close()

        sqlSelect = "Select * FROM IntestazioneFattura Where Fattura=" & Idfat
        sqlCmd = New MySqlCommand(sqlSelect, objConnection)
        MyDataReader = sqlCmd.ExecuteReader
        MyDataReader.Read()
        ' Column 10 of the header row holds a file path for the logo; columns 1 to 9 are drawn
        ' below as the header lines.
        strLogo = MyDataReader.Item(10)


        ' With an existing logo file the header is drawn in the small bold font under a 200 by 100
        ' logo; without it the same lines are drawn larger from the top of the page.
        If System.IO.File.Exists(strLogo) Then
            Dim LogoImg As Image = Image.FromFile(strLogo)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so it is released
            ' right after drawing.
            LogoImg.Dispose()
            X = MyDataReader.Item(1).ToString
            e.Graphics.DrawString(X, SmallFont, Brushes.Black, 40, 111)
            X = MyDataReader.Item(2).ToString + "   N° " + MyDataReader.Item(3).ToString
            e.Graphics.DrawString(X, SmallFont, Brushes.Black, 40, 121)
            X = "CAP " + MyDataReader.Item(4).ToString + " - " + MyDataReader.Item(5).ToString + " - " + MyDataReader.Item(6).ToString
            e.Graphics.DrawString(X, SmallFont, Brushes.Black, 40, 131)
            X = "Piva " + MyDataReader.Item(7).ToString + " - CF " + MyDataReader.Item(8).ToString
            e.Graphics.DrawString(X, SmallFont, Brushes.Black, 40, 141)
            ' Column 9 is optional: its line is drawn only when the field is non-empty, in both
            ' layouts.
            If MyDataReader.Item(9).ToString <> "" Then
                X = "Reg. Sanità N° " + MyDataReader.Item(9).ToString
                e.Graphics.DrawString(X, SmallFont, Brushes.Black, 40, 151)
            End If
        Else
            X = MyDataReader.Item(1).ToString
            e.Graphics.DrawString(X, MediumFont, Brushes.Black, 40, 20)
            X = MyDataReader.Item(2).ToString + "   N° " + MyDataReader.Item(3).ToString
            e.Graphics.DrawString(X, MediumFont, Brushes.Black, 40, 45)
            X = "CAP " + MyDataReader.Item(4).ToString + " - " + MyDataReader.Item(5).ToString + " - " + MyDataReader.Item(6).ToString
            e.Graphics.DrawString(X, MediumFont, Brushes.Black, 40, 70)
            X = "Piva " + MyDataReader.Item(7).ToString + " - CF " + MyDataReader.Item(8).ToString
            e.Graphics.DrawString(X, MediumFont, Brushes.Black, 40, 95)
            If MyDataReader.Item(9).ToString <> "" Then
                X = "Reg. Sanità N° " + MyDataReader.Item(9).ToString
                e.Graphics.DrawString(X, MediumFont, Brushes.Black, 40, 120)
            End If
        End If

        ' Every header column has been read by now, so the reader can close before the form fields
        ' are drawn.
        MyDataReader.Close()


        ' The customer block at x 450 comes from the form's text boxes, not from the database.
        X = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 450, 40)
        X = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 450, 60)
        X = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 450, 80)

        X = TextBox8.Text
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 505, 175)

        X = TextBox9.Text
        e.Graphics.DrawString(X, NormalFont, Brushes.Black, 640, 175)

        ' Data1 is built from GIORNO, ComboBox9 and ComboBox1 joined with slashes; the implicit
        ' conversion to Date follows the current culture, and a failure jumps to ErroreImmagine.
        Data1 = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        X = "Fattura"
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 40, 175)

        ' Before 2013 the number is drawn from x 210. From 2013 it includes the year and is moved
        ' left 5 points per character as a rough right alignment: "15/2014" has 7 characters and
        ' starts at 210 - 35 = 175. A single space in ComboBox10 means no suffix.
        If Int(ComboBox1.Text) < 2013 Then
            If ComboBox10.Text <> " " Then
                X = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                X = ComboBox7.Text
            End If
            e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 210, 175)
        Else
            If ComboBox10.Text <> " " Then
                X = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
                e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 210 - (X.Length * 5), 175)
            Else
                X = ComboBox7.Text & "/" & ComboBox1.Text
                e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 210 - (X.Length * 5), 175)
            End If
        End If


        X = Data1
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 280, 175)
        ' Current page out of the total, e.g. 2/3.
        X = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 375, 175)

        X = ComboBox4.Text
        e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
            X = "N° sc: " + TextBox23.Text
            e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 40, 205)
        End If

        If CheckBox4.Checked = True Then
            X = "Iva per Cassa"
            e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 265, 205)
        End If

        If ComboBox6.Visible = True Then
            X = "Iva Esente per " + ComboBox6.Text + " : " + TextBox13.Text
            e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 40, 963)
        End If
        If CheckBox5.Checked Then
            X = "Prodotto con marcatura"
            e.Graphics.DrawString(X, NormalFont2, Brushes.Black, 40, 1010)
            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)
            Dim Point1 As Point = New Point(200, 1000)
            Dim Point2 As Point = New Point(250, 1000)
            Dim Point3 As Point = New Point(250, 1030)
            Dim Point4 As Point = New Point(200, 1030)

            e.Graphics.DrawLine(Pens.Black, Point1, Point2)
            e.Graphics.DrawLine(Pens.Black, Point2, Point3)
            e.Graphics.DrawLine(Pens.Black, Point3, Point4)
            e.Graphics.DrawLine(Pens.Black, Point4, Point1)

        End If


        ' On the last page the range runs to the end of the rows; on the others it covers the next
        ' 20 rows from where the previous page stopped. With 45 rows and NumPagine 3, page 1 draws
        ' rows 0 to 19, page 2 rows 20 to 39 and page 3 rows 40 to 44. ENDC must be 0 before the
        ' first page.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        For intx As Integer = STARTC To ENDC - 1
            ' The same as RIGHEfatte < NumeroRighe. RIGHEfatte becomes intx + 1 after each row, so
            ' drawing stops once the rows counted by NumeroRighe are out.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Columns 0 and 1 are drawn together, moved left 5 points per character of column
                ' 1; a row whose column 1 is "0" leaves this spot empty.
                If DataGridView1.Rows(intx).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(intx).Cells(0).Value & " " & DataGridView1.Rows(intx).Cells(1).Value, NormalFont2, Brushes.Black, 460 - (Int(DataGridView1.Rows(intx).Cells(1).Value.ToString.Length) * 5), 280 + (intx * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                ' Rows are 25 points apart from y 280 on every page: subtracting (NumPagParziale -
                ' 1) * 500 maps row 20 on page 2 to 280 + 500 - 500 = 280.
                e.Graphics.DrawString(DataGridView1.Rows(intx).Cells(2).Value, NormalFont2, Brushes.Black, 40, 280 + (intx * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(intx).Cells(3).Value, NormalFont2, Brushes.Black, 148, 280 + (intx * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' A value with exactly one comma, such as "12,50", is drawn as it is and moved 20
                ' points right. Any other, such as "12", gets ",00" appended, so both end near the
                ' same right edge.
                If UBound(Split(DataGridView1.Rows(intx).Cells(4).Value.ToString, ",")) = 1 Then
                    YY = 20
                    X = ""

                Else
                    YY = 0
                    X = ",00"
                End If

                ' Zero amounts are left blank instead of printed.
                If DataGridView1.Rows(intx).Cells(4).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(intx).Cells(4).Value & X, NormalFont2, Brushes.Black, 580 - (Int(DataGridView1.Rows(intx).Cells(4).Value.ToString.Length) * 5) + YY, 280 + (intx * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                ' Same rule for column 5, aligned near x 700 instead of 580.
                If UBound(Split(DataGridView1.Rows(intx).Cells(5).Value.ToString, ",")) = 1 Then
                    YY = 20
                    X = ""

                Else
                    YY = 0
                    X = ",00"
                End If

                If DataGridView1.Rows(intx).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(intx).Cells(5).Value & X, NormalFont2, Brushes.Black, 700 - (Int(DataGridView1.Rows(intx).Cells(5).Value.ToString.Length) * 5) + YY, 280 + (intx * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                RIGHEfatte = intx + 1
            End If

        Next


        'TOTALI-------------------------------------------
        'TOTALI E IVA

        If NumPagParziale = NumPagine Then 'siamo sull'ultima pagina, si stampano i totali e gli iva

            ' All sums start at zero on every last page, so amounts never carry over between print
            ' jobs.
            Dim TIVA1, TIVA2, TIVA3, TIVA4 As Double
            Dim ValIva1, ValIva2, ValIva3, ValIva4 As Double
            Dim ValTrova1, ValTrova2 As String
            Dim VTrasp, Ttrasp1, Ttrasp2, Ttrasp3, Ttrasp4 As Double
            Dim VTraspS As String
            Dim SOMMAS As String
            Dim TOTALEFATTURAS As String
            Dim S As String
            TIVA2 = 0
            TIVA3 = 0
            TIVA1 = 0
            TIVA4 = 0
            ValIva1 = 0
            ValIva2 = 0
            ValIva3 = 0
            ValIva4 = 0
            VTrasp = 0
            Ttrasp1 = 0
            Ttrasp2 = 0
            Ttrasp3 = 0
            Ttrasp4 = 0
            SOMMAS = ""
            TOTALEFATTURAS = ""

            ' Adds columns 5 and 7 of each row into one of four buckets by matching column 6
            ' against FIVA1 to FIVA4. A row matching none of them is left out of the per-rate
            ' sums; if two rates are equal, Select Case takes the first match.
            For intx As Integer = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(intx).Cells(6).Value.ToString

                    Case FIVA1

                        TIVA1 = TIVA1 + DataGridView1.Rows(intx).Cells(5).Value
                        Ttrasp1 = Ttrasp1 + DataGridView1.Rows(intx).Cells(7).Value

                    Case FIVA2

                        TIVA2 = TIVA2 + DataGridView1.Rows(intx).Cells(5).Value
                        Ttrasp2 = Ttrasp2 + DataGridView1.Rows(intx).Cells(7).Value

                    Case FIVA3

                        TIVA3 = TIVA3 + DataGridView1.Rows(intx).Cells(5).Value
                        Ttrasp3 = Ttrasp3 + DataGridView1.Rows(intx).Cells(7).Value

                    Case FIVA4

                        TIVA4 = TIVA4 + DataGridView1.Rows(intx).Cells(5).Value
                        Ttrasp4 = Ttrasp4 + DataGridView1.Rows(intx).Cells(7).Value

                End Select
                ' After the loop this running total is replaced by the sum of the four per-rate
                ' column 7 totals, so rows matching no rate never reach the printed value.
                VTrasp = VTrasp + DataGridView1.Rows(intx).Cells(7).Value
                ' The rate lines are drawn once, when intx reaches ENDC - 1. On this page ENDC
                ' equals NumeroRighe, so when that matches RowCount the sums cover every row.
                If intx = ENDC - 1 Then
                    ' Keeps at most one digit after the comma to measure the width and choose the
                    ' padding. For 12.5, "12,5" has the comma second to last and the same length,
                    ' so S is "0" and "12,50" is drawn 10 points right. For 12.57, X is "12,5" but
                    ' the full string is longer, so S is empty. For 12 there is no comma, so ",00"
                    ' is added. The decimals are found only where Double.ToString writes a comma.
                    X = If(TIVA1.ToString.IndexOf(",") < 0, TIVA1.ToString, TIVA1.ToString.Substring(0, TIVA1.ToString.IndexOf(",") + 2))

                    If UBound(Split(TIVA1, ",")) = 1 Then
                        If X.LastIndexOf(",") = X.Length - 2 Then
                            YY = 10
                            S = If(TIVA1.ToString.Length = X.Length, "0", "")
                        ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If

                    ' Only the first rate line also shows ComboBox6's text next to the percentage.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, NormalFont2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TIVA1 & S, NormalFont2, Brushes.Black, 210 - (Int(X.ToString.Length) * 5) + YY, 873)

                    YY = 0
                    'Trasporti alla riga TRASPORTO
                    ValIva1 = "0,00"
                    ' ValIva1 is a fixed zero, drawn as "0,00"; the first rate's tax is not
                    ' computed.
                    e.Graphics.DrawString(ValIva1 & ",00", NormalFont2, Brushes.Black, 300 - (Int(ValIva1.ToString.Length) * 5) + YY, 873)

                    X = If(TIVA2.ToString.IndexOf(",") < 0, TIVA2.ToString, TIVA2.ToString.Substring(0, TIVA2.ToString.IndexOf(",") + 2))

                    If UBound(Split(TIVA2, ",")) = 1 Then
                        If X.LastIndexOf(",") = X.Length - 2 Then
                            YY = 10
                            S = If(TIVA2.ToString.Length = X.Length, "0", "")
                        ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If

                    e.Graphics.DrawString(FIVA2 & "%", NormalFont2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TIVA2 & S, NormalFont2, Brushes.Black, 210 - (Int(X.ToString.Length) * 5) + YY, 895)

                    ' The tax for a rate is FIVA2 percent of that rate's column 5 sum minus its
                    ' column 7 sum, rounded to cents with halves away from zero. For example, 110
                    ' and 10 at 22 give 22, and a raw 0.125 becomes 0.13.
                    ValIva2 = ((TIVA2 - Ttrasp2) / 100) * FIVA2
                    ValIva2 = Math.Round(ValIva2, 2, MidpointRounding.AwayFromZero)

                    ValTrova2 = If(ValIva2.ToString.IndexOf(",") < 0, ValIva2.ToString, ValIva2.ToString.Substring(0, ValIva2.ToString.IndexOf(",") + 2))

                    If UBound(Split(ValIva2, ",")) = 1 Then
                        If ValTrova2.LastIndexOf(",") = ValTrova2.Length - 2 Then
                            YY = 10
                            S = If(ValIva2.ToString.Length = ValTrova2.Length, "0", "")
                        ElseIf ValTrova2.LastIndexOf(",") = ValTrova2.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If
                    e.Graphics.DrawString(ValIva2 & S, NormalFont2, Brushes.Black, 300 - (Int(ValTrova2.ToString.Length) * 5) + YY, 895)

                    X = If(TIVA3.ToString.IndexOf(",") < 0, TIVA3.ToString, TIVA3.ToString.Substring(0, TIVA3.ToString.IndexOf(",") + 2))

                    If UBound(Split(TIVA3, ",")) = 1 Then
                        If X.LastIndexOf(",") = X.Length - 2 Then
                            YY = 10
                            S = If(TIVA3.ToString.Length = X.Length, "0", "")
                        ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", NormalFont2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TIVA3 & S, NormalFont2, Brushes.Black, 210 - (Int(X.ToString.Length) * 5) + YY, 917)

                    ' Same calculation and rounding for the third rate.
                    ValIva3 = ((TIVA3 - Ttrasp3) / 100) * FIVA3
                    ValIva3 = Math.Round(ValIva3, 2, MidpointRounding.AwayFromZero)

                    ValTrova1 = If(ValIva3.ToString.IndexOf(",") < 0, ValIva3.ToString, ValIva3.ToString.Substring(0, ValIva3.ToString.IndexOf(",") + 2))

                    If UBound(Split(ValIva3, ",")) = 1 Then
                        If ValTrova1.LastIndexOf(",") = ValTrova1.Length - 2 Then
                            YY = 10
                            S = If(ValIva3.ToString.Length = ValTrova1.Length, "0", "")
                        ElseIf ValTrova1.LastIndexOf(",") = ValTrova1.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If
                    e.Graphics.DrawString(ValIva3 & S, NormalFont2, Brushes.Black, 300 - (Int(ValTrova1.ToString.Length) * 5) + YY, 917)

                    X = If(TIVA4.ToString.IndexOf(",") < 0, TIVA4.ToString, TIVA4.ToString.Substring(0, TIVA4.ToString.IndexOf(",") + 2))

                    ' Splitting X instead of TIVA4 gives the same comma count, because X keeps the
                    ' comma whenever TIVA4 has one.
                    If UBound(Split(X, ",")) = 1 Then
                        If X.LastIndexOf(",") = X.Length - 2 Then
                            YY = 10
                            S = If(TIVA4.ToString.Length = X.Length, "0", "")
                        ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", NormalFont2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TIVA4 & S, NormalFont2, Brushes.Black, 210 - (Int(X.ToString.Length) * 5) + YY, 939)

                    ' Same calculation and rounding for the fourth rate.
                    ValIva4 = ((TIVA4 - Ttrasp4) / 100) * FIVA4
                    ValIva4 = Math.Round(ValIva4, 2, MidpointRounding.AwayFromZero)

                    ValTrova2 = If(ValIva4.ToString.IndexOf(",") < 0, ValIva4.ToString, ValIva4.ToString.Substring(0, ValIva4.ToString.IndexOf(",") + 2))

                    If UBound(Split(ValIva4, ",")) = 1 Then
                        If ValTrova2.LastIndexOf(",") = ValTrova2.Length - 2 Then
                            YY = 10
                            S = If(ValIva4.ToString.Length = ValTrova2.Length, "0", "")
                        ElseIf ValTrova2.LastIndexOf(",") = ValTrova2.Length - 1 Then
                            YY = 20
                            S = "00"
                        Else
                            S = ""
                        End If
                    Else
                        YY = 0
                        S = ",00"
                    End If
                    e.Graphics.DrawString(ValIva4 & S, NormalFont2, Brushes.Black, 300 - (Int(ValTrova2.ToString.Length) * 5) + YY, 939)
                End If
            Next

            ' Only the four per-rate totals count here, so rows without a matching rate drop out.
            VTrasp = Ttrasp1 + Ttrasp2 + Ttrasp3 + Ttrasp4
            VTraspS = If(VTrasp.ToString.IndexOf(",") < 0, VTrasp.ToString, VTrasp.ToString.Substring(0, VTrasp.ToString.IndexOf(",") + 2))

            If UBound(Split(VTrasp, ",")) = 1 Then
                If VTraspS.LastIndexOf(",") = VTraspS.Length - 2 Then
                    YY = 10
                    S = If(VTrasp.ToString.Length = VTraspS.Length, "0", "")
                ElseIf VTraspS.LastIndexOf(",") = VTraspS.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            ' Drawn on the summary line at y 807, using the same padding rule as the rate lines.
            e.Graphics.DrawString(VTrasp & S, NormalFont2, Brushes.Black, 250 - (Int(VTraspS.ToString.Length) * 5) + YY, 807)

            Dim SOMMA As Object


            ' SOMMA is the column 5 total over the four rates.
            SOMMA = TIVA1 + TIVA2 + TIVA3 + TIVA4

            SOMMAS = If(SOMMA.ToString.IndexOf(",") < 0, SOMMA.ToString, SOMMA.ToString.Substring(0, SOMMA.ToString.IndexOf(",") + 2))

            If UBound(Split(SOMMA, ",")) = 1 Then
                If SOMMAS.LastIndexOf(",") = SOMMAS.Length - 2 Then
                    YY = 10
                    S = If(SOMMA.ToString.Length = SOMMAS.Length, "0", "")
                ElseIf SOMMAS.LastIndexOf(",") = SOMMAS.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(SOMMA & S, NormalFont2, Brushes.Black, 90 - (Int(SOMMAS.ToString.Length) * 5) + YY, 807)


            Dim TOTALEFATTURA, TOTALETRASP As Double

            ' The document total subtracts the column 7 total from SOMMA and adds the amounts
            ' typed in TextBox15, TextBox16 and TextBox17, each blank box counting as 0: 500 - 20
            ' + 10 + 0 + 5 = 495. A non-numeric entry makes CDbl fail and jumps to ErroreImmagine.
            TOTALEFATTURA = SOMMA - VTrasp + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))
            TOTALEFATTURAS = If(TOTALEFATTURA.ToString.IndexOf(",") < 0, TOTALEFATTURA.ToString, TOTALEFATTURA.ToString.Substring(0, TOTALEFATTURA.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTALEFATTURA, ",")) = 1 Then
                If TOTALEFATTURAS.LastIndexOf(",") = TOTALEFATTURAS.Length - 2 Then
                    YY = 10
                    S = If(TOTALEFATTURA.ToString.Length = TOTALEFATTURAS.Length, "0", "")
                ElseIf TOTALEFATTURAS.LastIndexOf(",") = TOTALEFATTURAS.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(TOTALEFATTURA & S, NormalFont2, Brushes.Black, 700 - (Int(TOTALEFATTURA.ToString.Length) * 5) + YY, 807)


            ' Adds the four computed tax values; ValIva1 is zero, so only the second to fourth
            ' rates contribute.
            TOTALETRASP = ValIva1 + ValIva2 + ValIva3 + ValIva4

            X = If(TOTALETRASP.ToString.IndexOf(",") < 0, TOTALETRASP.ToString, TOTALETRASP.ToString.Substring(0, TOTALETRASP.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTALETRASP, ",")) = 1 Then
                If X.LastIndexOf(",") = X.Length - 2 Then
                    YY = 10
                    S = If(TOTALETRASP.ToString.Length = X.Length, "0", "")
                ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(CDbl(TOTALETRASP) & S, NormalFont2, Brushes.Black, 595 - (Int(X.ToString.Length) * 5) + YY, 840)

            Dim VirgolaTrasporto As Object

            VirgolaTrasporto = TOTALEFATTURA + TOTALETRASP

            ' The amount drawn at x 700, y 840 is DataGridView3's cell in column 1, row 0; the sum
            ' assigned just before is overwritten and not printed.
            VirgolaTrasporto = DataGridView3.Item(1, 0).Value

            If UBound(Split(VirgolaTrasporto, ",")) = 1 Then
                YY = 20
                S = ""
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(VirgolaTrasporto & S, NormalFont2, Brushes.Black, 700 - (Int(VirgolaTrasporto.ToString.Length) * 5) + YY, 840)

            ' The three typed amounts are drawn as entered, plus padding: "10,5" becomes "10,50"
            ' and "10" becomes "10,00", while two or more decimals are left alone. Their x
            ' positions are fixed, so YY set here has no effect.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    YY = 10
                    S = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & S, NormalFont2, Brushes.Black, 100, 840)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    YY = 10
                    S = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & S, NormalFont2, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    YY = 10
                    S = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    YY = 20
                    S = "00"
                Else
                    S = ""
                End If
            Else
                YY = 0
                S = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & S, NormalFont2, Brushes.Black, 430, 840)


            ' Ends the job and puts the counters back to page one, so the next print starts at row
            ' 0. NumeroRighe and NumPagine are computed here for the next job, so they must
            ' already hold the right values before the first page of any job.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Pages of 20 rows, rounded up by subtracting 0.01 before truncating: 20 rows give
            ' Int(1.99) = 1, 21 give Int(2.04) = 2, and 45 give Int(3.24) = 3.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0

        Else
            ' ENDC stays where this page stopped, so the next call's STARTC continues there.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' The connection is closed here when the page finishes without error; after an error,
        ' ErroreImmagine closes it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Also reached by falling through after a normal page; Err.Number is then 0, and only the fonts
' are disposed.
ErroreImmagine:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line with the day, time, error number, Erl value, form name and
            ' description to Error.log in the startup folder.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If MyDataReader12 IsNot Nothing AndAlso Not MyDataReader12.IsClosed Then MyDataReader12.Close()
            If MyDataReader IsNot Nothing AndAlso Not MyDataReader.IsClosed Then MyDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' The counters go back to page one; NumeroRighe and NumPagine keep their values. An
            ' error before HasMorePages is set leaves it false, so the job ends after this page.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
        End If
        ' Disposed on both the normal and the error path, since the normal path falls through the
        ' label.
        NormalFont.Dispose()
        NormalFont2.Dispose()
        MediumFont.Dispose()
        MediumFont1.Dispose()
        BigFont.Dispose()
        SmallFont.Dispose()

    End Sub

End Class
