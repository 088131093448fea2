' Draws an order document onto printed pages, and the print loop calls it once per page. Each page
' gets a background image, the shop header from the first row of the DatiOrdinazione table, user
' and customer details from the form's text boxes, and a slice of article rows from DataGridView1.
' Form-level fields (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) carry the
' row window from one page to the next. They must hold their start values before the first page,
' and the last page resets them for the next job. Only the last page adds the VAT breakdown and
' totals, with amounts formatted by hand on the assumption that the decimal separator is a comma.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.IO

Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The framework calls this for each page while HasMorePages is True. Each call takes its slice
    ''' of DataGridView1 from where ENDC was left by the previous call and draws it. It then either
    ''' asks for another page or, on the last page, prints the totals and resets the paging fields.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the jump target is set below, an error is skipped and the next statement runs. A
        ' failed connection open or a missing background image does not stop the page; a failed
        ' open then raises its error at ExecuteReader instead.
        On Error Resume Next
        Dim cmd As New MySqlCommand
        ' The connection is closed at the end of every page, so this reopens it on each call.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        Dim i As Integer = 0
        Dim Padding As String
        Dim b As String
        ' Fonts are created for each page and disposed at the very end of the handler, which is
        ' reached on both the normal and the error path.
        Dim FontDescrizione As New Font("Arial", 8.0)
        Dim FontData As New Font("Arial", 10.0) ' Stringhe descrizione articoli
        Dim FontDati As New Font("Arial", 11.0, FontStyle.Bold)
        Dim FontTitolo As New Font("Arial", 10.0)
        Dim FontDestinatario As New Font("Arial", 16.0, FontStyle.Bold)
        Dim FontRagSoc As New Font("Arial", 7.0, FontStyle.Bold)
        '   Anagrafica Negozio da Logo e Intestazione
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, an error jumps to Myerror. That skips the rest of the page and the counter
        ' reset below. HasMorePages stays False, so printing stops.
        On Error GoTo myerror
        ' Only the first row is read. With an empty table Read returns False, reading rs(10)
        ' raises an error, and control jumps to Myerror.
        Dim Strs As String = "Select * FROM DatiOrdinazione"
        Dim Selez As New MySqlCommand(Strs, objConnection)
        Dim rs As MySqlDataReader = Selez.ExecuteReader()

        rs.Read()
        Dim Img As String
        ' Column 10 is used as a file path for the logo image; columns 1 to 9 fill the header
        ' lines.
        Img = rs(10)

        ' With a logo file, the five header lines sit under the 200 by 100 logo in the 7-point
        ' bold font, starting at y 111 and stepping 10 units. Without one, the same lines use the
        ' larger 11-point bold font, starting at y 20 and stepping 25 units.
        If IO.File.Exists(Img) Then
            Dim ImgLogo As Image = Image.FromFile(Img)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so it is released
            ' straight after drawing.
            ImgLogo.Dispose()
            b = rs(1).ToString
            e.Graphics.DrawString(b, FontRagSoc, Brushes.Black, 40, 111)
            b = rs(2).ToString & "   N° " & rs(3).ToString
            e.Graphics.DrawString(b, FontRagSoc, Brushes.Black, 40, 121)
            b = "CAP " & rs(4).ToString & " - " & rs(5).ToString & " - " & rs(6).ToString
            e.Graphics.DrawString(b, FontRagSoc, Brushes.Black, 40, 131)
            b = "Piva " & rs(7).ToString & " - CF " & rs(8).ToString
            e.Graphics.DrawString(b, FontRagSoc, Brushes.Black, 40, 141)
            b = rs(9).ToString
            e.Graphics.DrawString(b, FontRagSoc, Brushes.Black, 40, 151)
        Else
            b = rs(1).ToString
            e.Graphics.DrawString(b, FontDati, Brushes.Black, 40, 20)
            b = rs(2).ToString & "   N° " & rs(3).ToString
            e.Graphics.DrawString(b, FontDati, Brushes.Black, 40, 45)
            b = "CAP " & rs(4).ToString & " - " & rs(5).ToString & " - " & rs(6).ToString
            e.Graphics.DrawString(b, FontDati, Brushes.Black, 40, 70)
            b = "Piva " & rs(7).ToString & " - CF " & rs(8).ToString
            e.Graphics.DrawString(b, FontDati, Brushes.Black, 40, 95)
            b = rs(9).ToString
            e.Graphics.DrawString(b, FontDati, Brushes.Black, 40, 120)

        End If
        ' Closing the reader here means the cleanup under Myerror finds it already closed on the
        ' normal path.
        rs.Close()

        '   Anagrafica utilizzatore
        b = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(b, FontData, Brushes.Black, 450, 40)
        b = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(b, FontData, Brushes.Black, 450, 60)
        b = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(b, FontData, Brushes.Black, 450, 80)

        '   Anagrafica cliente
        b = TextBox8.Text
        ' The line at y 175 carries the customer fields on the right, and the label, TextBox1,
        ' TextBox2 and the page number on the left.
        e.Graphics.DrawString(b, FontData, Brushes.Black, 505, 175)
        b = TextBox9.Text
        e.Graphics.DrawString(b, FontDescrizione, Brushes.Black, 640, 175)

        b = "Ordinazione"
        e.Graphics.DrawString(b, FontData, Brushes.Black, 40, 175)

        b = TextBox1.Text
        e.Graphics.DrawString(b, FontData, Brushes.Black, 210, 175)

        b = TextBox2.Text
        e.Graphics.DrawString(b, FontData, Brushes.Black, 280, 175)

        ' The page number prints as current/total; both values come from the paging fields and are
        ' not recomputed here.
        b = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(b, FontData, Brushes.Black, 375, 175)
        b = ComboBox4.Text
        e.Graphics.DrawString(b, FontData, Brushes.Black, 40, 240)

        ' The validity line is printed only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            b = "Validità " & TextBox23.Text
            e.Graphics.DrawString(b, FontData, Brushes.Black, 40, 205)
        End If


        ' The exemption note, with ComboBox6's text and TextBox13's text, is printed near the
        ' bottom at y 963, and only while ComboBox6 is visible on the form.
        If ComboBox6.Visible = True Then
            b = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(b, FontData, Brushes.Black, 40, 963)

        End If


        ' Each page starts where the previous one ended. A page before the last takes the next 20
        ' rows; the last page takes everything up to NumeroRighe. Example with 45 rows and 3
        ' pages: page 1 covers 0-19, page 2 covers 20-39, page 3 covers 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        ' Y is 280 plus 25 per row within the page, because the page offset (NumPagParziale - 1) *
        ' 20 * 25 cancels the rows printed on earlier pages. For row 23 on page 2: 280 + 575 - 500
        ' = 355, the fourth line of that page. This holds while every earlier page held exactly 20
        ' rows.
        For RiigheFatte As Integer = STARTC To ENDC - 1
            ' RIGHEfatte counts the rows already drawn in this job; once it reaches NumeroRighe,
            ' any further rows in the range are skipped.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' Cells 0 and 1 are drawn together. X moves 5 units left for each character of
                ' cell 1, so longer values start further left, giving a rough right alignment near
                ' x 460.
                e.Graphics.DrawString(DataGridView1.Rows(RiigheFatte).Cells(0).Value & " " & DataGridView1.Rows(RiigheFatte).Cells(1).Value, FontData, Brushes.Black, 460 - Int(DataGridView1.Rows(RiigheFatte).Cells(1).Value.ToString.Length) * 5, 280 + RiigheFatte * 25 - ((NumPagParziale - 1) * 20) * 25)

                e.Graphics.DrawString(DataGridView1.Rows(RiigheFatte).Cells(2).Value, FontData, Brushes.Black, 40, 280 + RiigheFatte * 25 - ((NumPagParziale - 1) * 20) * 25)

                e.Graphics.DrawString(DataGridView1.Rows(RiigheFatte).Cells(3).Value, FontData, Brushes.Black, 148, 280 + RiigheFatte * 25 - ((NumPagParziale - 1) * 20) * 25)

                ' For the two amount columns, a value with exactly one comma is printed as it is
                ' and shifted 20 units right. Any other value gets ",00" appended and no shift.
                ' The shift uses the length before padding: "12" is drawn as "12,00" at 580 - 10 =
                ' 570, and "12,50" at 580 - 25 + 20 = 575.
                If UBound(Split(DataGridView1.Rows(RiigheFatte).Cells(4).Value.ToString, ",")) = 1 Then
                    i = 20
                    Padding = ""
                Else
                    i = 0
                    Padding = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(RiigheFatte).Cells(4).Value & Padding, FontData, Brushes.Black, 580 - Int(DataGridView1.Rows(RiigheFatte).Cells(4).Value.ToString.Length) * 5 + i, 280 + RiigheFatte * 25 - ((NumPagParziale - 1) * 20) * 25)

                If UBound(Split(DataGridView1.Rows(RiigheFatte).Cells(5).Value.ToString, ",")) = 1 Then
                    i = 20
                    Padding = ""
                Else
                    i = 0
                    Padding = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(RiigheFatte).Cells(5).Value & Padding, FontData, Brushes.Black, 700 - Int(DataGridView1.Rows(RiigheFatte).Cells(5).Value.ToString.Length) * 5 + i, 280 + RiigheFatte * 25 - ((NumPagParziale - 1) * 20) * 25)
                ' Keeps the shared counter one past the last row drawn, for the guard above.
                RIGHEfatte = RiigheFatte + 1

            End If
        Next

        ' The VAT breakdown and totals are built only on the last page, and they are summed over
        ' every row of the grid, not just this page's rows.
        If NumPagParziale = NumPagine Then
            Dim S1, S2, S3, S4 As Double
            Dim IVA1Amm, IVA2Amm, IVA3Amm, IVA4Amm As Double
            Dim AssogIVA1, AssogIVA2, AssogIVA3, AssogIVA4 As Double
            Dim SconTot4, Totali As Double
            Dim DescIVA1, DescIVA2 As String
            IVA1Amm = 0
            IVA2Amm = 0
            IVA3Amm = 0
            IVA4Amm = 0

            S1 = 0
            S2 = 0
            S3 = 0
            S4 = 0

            SconTot4 = 0
            AssogIVA1 = 0
            AssogIVA2 = 0
            AssogIVA3 = 0
            AssogIVA4 = 0

            DescIVA1 = ""
            DescIVA2 = ""
            ' Cell 6 holds the rate text, which is compared with the four rate boxes on
            ' Principale. Cell 5 is summed as the amount and cell 7 as the discount for the
            ' matching rate.
            For n As Integer = 0 To DataGridView1.RowCount - 1
                ' Select Case takes the first matching Case, so if two rate boxes hold the same
                ' text, those rows go to the lower-numbered one. A row whose rate matches none of
                ' them goes into no bucket.
                Select Case DataGridView1.Rows(n).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        IVA1Amm = IVA1Amm + DataGridView1.Rows(n).Cells(5).Value
                        AssogIVA1 = AssogIVA1 + DataGridView1.Rows(n).Cells(7).Value
                    Case Principale.IVA2.Text
                        IVA2Amm = IVA2Amm + DataGridView1.Rows(n).Cells(5).Value
                        AssogIVA2 = AssogIVA2 + DataGridView1.Rows(n).Cells(7).Value
                    Case Principale.IVA3.Text
                        IVA3Amm = IVA3Amm + DataGridView1.Rows(n).Cells(5).Value
                        AssogIVA3 = AssogIVA3 + DataGridView1.Rows(n).Cells(7).Value
                    Case Principale.IVA4.Text
                        IVA4Amm = IVA4Amm + DataGridView1.Rows(n).Cells(5).Value
                        AssogIVA4 = AssogIVA4 + DataGridView1.Rows(n).Cells(7).Value
                End Select

                ' This running sum includes rows with an unmatched rate, but it is replaced after
                ' the loop by the sum of the four buckets.
                SconTot4 = SconTot4 + DataGridView1.Rows(n).Cells(7).Value
                ' The breakdown is drawn once, when n reaches the last row of this page's range.
                ' On the last page that is NumeroRighe - 1, so the bucket sums cover the whole
                ' grid only if NumeroRighe equals the grid's row count.
                If n = ENDC - 1 Then
                    Dim s0 As String
                    ' s0 keeps the text up to one digit after the comma and fixes the x offset;
                    ' the padding is chosen from the full text. Example: 12.5 gives "12,5", so "0"
                    ' is appended with i = 10 and "12,50" is drawn at 210 - 20 + 10 = 200. 100 has
                    ' no comma, so "100,00" is drawn at 210 - 15 = 195. The same pattern repeats
                    ' for each amount below.
                    s0 = If(IVA1Amm.ToString.IndexOf(",") < 0, IVA1Amm.ToString, IVA1Amm.ToString.Substring(0, (IVA1Amm.ToString.IndexOf(",") + 2)))
                    If UBound(Split(IVA1Amm, ",")) = 1 Then
                        If IVA1Amm.ToString.LastIndexOf(",") = IVA1Amm.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf s0.LastIndexOf(",") = s0.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, FontData, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(IVA1Amm & Padding, FontData, Brushes.Black, 210 - Int(s0.ToString.Length) * 5 + i, 873)
                    i = 0
                    ' The first rate's tax is set to zero, so its tax cell shows "0,00" at 300 - 5
                    ' = 295 and it adds nothing to Tot5. Its label also carries the ComboBox6
                    ' text.
                    S1 = "0,00"
                    e.Graphics.DrawString(S1 & ",00", FontData, Brushes.Black, 300 - Int(S1.ToString.Length) * 5 + i, 873)
                    Dim Str1 As String
                    Str1 = If(IVA2Amm.ToString.IndexOf(",") < 0, IVA2Amm.ToString, IVA2Amm.ToString.Substring(0, (IVA2Amm.ToString.IndexOf(",") + 2)))
                    If UBound(Split(IVA2Amm, ",")) = 1 Then
                        If IVA2Amm.ToString.LastIndexOf(",") = IVA2Amm.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf Str1.LastIndexOf(",") = Str1.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", FontData, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(IVA2Amm & Padding, FontData, Brushes.Black, 210 - Int(Str1.ToString.Length) * 5 + i, 895)
                    ' Tax for a rate is (amount - discount) / 100 times the rate, with the rate
                    ' text on Principale converted to a number. The result is rounded to cents,
                    ' with halves going away from zero. Example: amount 200, discount 20, rate 22
                    ' gives 180 / 100 * 22 = 39.6, printed as "39,60".
                    S2 = ((IVA2Amm - AssogIVA2) / 100) * Principale.IVA2.Text
                    S2 = Math.Round(S2, 2, MidpointRounding.AwayFromZero)
                    Dim Str2 As String
                    Str2 = If(S2.ToString.IndexOf(",") < 0, S2.ToString, S2.ToString.Substring(0, (S2.ToString.IndexOf(",") + 2)))
                    If UBound(Split(S2, ",")) = 1 Then
                        If S2.ToString.LastIndexOf(",") = S2.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf Str2.LastIndexOf(",") = Str2.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If
                    e.Graphics.DrawString(S2 & Padding, FontData, Brushes.Black, 300 - Int(Str2.ToString.Length) * 5 + i, 895)
                    Dim s11 As String
                    s11 = If(IVA3Amm.ToString.IndexOf(",") < 0, IVA3Amm.ToString, IVA3Amm.ToString.Substring(0, (IVA3Amm.ToString.IndexOf(",") + 2)))
                    If UBound(Split(IVA3Amm, ",")) = 1 Then
                        If IVA3Amm.ToString.LastIndexOf(",") = IVA3Amm.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf s11.LastIndexOf(",") = s11.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", FontData, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(IVA3Amm & Padding, FontData, Brushes.Black, 210 - Int(s11.ToString.Length) * 5 + i, 917)
                    S3 = ((IVA3Amm - AssogIVA3) / 100) * Principale.IVA3.Text
                    S3 = Math.Round(S3, 2, MidpointRounding.AwayFromZero)
                    Dim Str3 As String
                    Str3 = If(S3.ToString.IndexOf(",") < 0, S3.ToString, S3.ToString.Substring(0, (S3.ToString.IndexOf(",") + 2)))
                    If UBound(Split(S3, ",")) = 1 Then
                        If S3.ToString.LastIndexOf(",") = S3.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf Str3.LastIndexOf(",") = Str3.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If
                    e.Graphics.DrawString(S3 & Padding, FontData, Brushes.Black, 300 - Int(Str3.ToString.Length) * 5 + i, 917)

                    Dim Str4 As String
                    Str4 = If(IVA4Amm.ToString.IndexOf(",") < 0, IVA4Amm.ToString, IVA4Amm.ToString.Substring(0, (IVA4Amm.ToString.IndexOf(",") + 2)))
                    ' The comma test here runs on the truncated Str4 instead of the amount's full
                    ' text. Truncation keeps the comma, so the result is the same.
                    If UBound(Split(Str4, ",")) = 1 Then
                        If IVA4Amm.ToString.LastIndexOf(",") = IVA4Amm.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf Str4.LastIndexOf(",") = Str4.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA4.Text & "%", FontData, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(IVA4Amm & Padding, FontData, Brushes.Black, 210 - Int(Str4.ToString.Length) * 5 + i, 939)
                    S4 = ((IVA4Amm - AssogIVA4) / 100) * Principale.IVA4.Text
                    S4 = Math.Round(S4, 2, MidpointRounding.AwayFromZero)
                    Dim s5 As String
                    s5 = If(S4.ToString.IndexOf(",") < 0, S4.ToString, S4.ToString.Substring(0, (S4.ToString.IndexOf(",") + 2)))
                    If UBound(Split(S4, ",")) = 1 Then
                        If S4.ToString.LastIndexOf(",") = S4.ToString.Length - 2 Then
                            i = 10
                            Padding = "0"
                        ElseIf s5.LastIndexOf(",") = s5.Length - 1 Then
                            i = 20
                            Padding = "00"
                        Else
                            i = 10
                            Padding = ""
                        End If
                    Else
                        i = 0
                        Padding = ",00"
                    End If
                    e.Graphics.DrawString(S4 & Padding, FontData, Brushes.Black, 300 - Int(s5.ToString.Length) * 5 + i, 939)

                End If
            Next

            ' The total discount is the sum of the four rate buckets, so discounts on rows with an
            ' unmatched rate are left out.
            SconTot4 = AssogIVA1 + AssogIVA2 + AssogIVA3 + AssogIVA4
            Dim s12 As String
            s12 = If(SconTot4.ToString.IndexOf(",") < 0, SconTot4.ToString, SconTot4.ToString.Substring(0, (SconTot4.ToString.IndexOf(",") + 2)))
            If UBound(Split(SconTot4, ",")) = 1 Then
                If SconTot4.ToString.LastIndexOf(",") = SconTot4.ToString.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf s12.LastIndexOf(",") = s12.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    i = 10
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            e.Graphics.DrawString(SconTot4 & Padding, FontData, Brushes.Black, 250 - Int(s12.ToString.Length) * 5 + i, 807)
            ' The gross amount across the four rates is drawn at the left end of the y 807 line,
            ' beside the discount total.
            Dim Compos As Double = IVA1Amm + IVA2Amm + IVA3Amm + IVA4Amm
            DescIVA1 = If(Compos.ToString.IndexOf(",") < 0, Compos.ToString, Compos.ToString.Substring(0, (Compos.ToString.IndexOf(",") + 2)))
            If UBound(Split(Compos, ",")) = 1 Then
                If Compos.ToString.LastIndexOf(",") = Compos.ToString.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf DescIVA1.LastIndexOf(",") = DescIVA1.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    i = 10
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            e.Graphics.DrawString(Compos & Padding, FontData, Brushes.Black, 90 - Int(DescIVA1.ToString.Length) * 5 + i, 807)
            ' Multiplying by 1 forces the three extra-charge boxes to numbers. An empty box counts
            ' as zero; non-numeric text raises an error and goes to Myerror.
            Totali = (Compos - SconTot4) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            DescIVA2 = If(Totali.ToString.IndexOf(",") < 0, Totali.ToString, Totali.ToString.Substring(0, (Totali.ToString.IndexOf(",") + 2)))
            If UBound(Split(Totali, ",")) = 1 Then
                If Totali.ToString.LastIndexOf(",") = Totali.ToString.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf DescIVA2.LastIndexOf(",") = DescIVA2.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    i = 10
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            ' The x position for this total uses the length of the full text, not the truncated
            ' DescIVA2 the way the other amounts do.
            e.Graphics.DrawString(Totali & Padding, FontData, Brushes.Black, 700 - Int(Totali.ToString.Length) * 5 + i, 807)
            '*****IVA**********
            Dim Tot5 As Double
            ' The tax total covers the four rates; S1 is zero, so only rates 2 to 4 contribute.
            Tot5 = S1 + S2 + S3 + S4
            Dim s8 As String
            s8 = If(Tot5.ToString.IndexOf(",") < 0, Tot5.ToString, Tot5.ToString.Substring(0, (Tot5.ToString.IndexOf(",") + 2)))
            If UBound(Split(Tot5, ",")) = 1 Then
                If Tot5.ToString.LastIndexOf(",") = Tot5.ToString.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf s8.LastIndexOf(",") = s8.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    i = 10
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            e.Graphics.DrawString(Tot5 & Padding, FontData, Brushes.Black, 595 - Int(s8.ToString.Length) * 5 + i, 840)

            Dim tot6
            tot6 = Totali + Tot5
            ' The grand total printed is the value in column 1, row 0 of DataGridView3, which
            ' replaces the net-plus-tax sum just stored in tot6. tot6 is untyped, so it holds
            ' whatever that cell contains.
            tot6 = DataGridView3(1, 0).Value
            If UBound(Split(tot6, ",")) = 1 Then
                i = 20
                Padding = ""
            Else
                i = 0
                Padding = ",00"
            End If

            e.Graphics.DrawString(tot6 & Padding, FontData, Brushes.Black, 700 - Int(tot6.ToString.Length) * 5 + i, 840)

            ' The three extra charges are printed as typed, at fixed x 100, 250 and 430 on y 840.
            ' Their padding follows the same pattern: one decimal digit gets "0", a trailing comma
            ' gets "00", and no comma gets ",00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Padding, FontData, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Padding, FontData, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    i = 10
                    Padding = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    i = 20
                    Padding = "00"
                Else
                    Padding = ""
                End If
            Else
                i = 0
                Padding = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Padding, FontData, Brushes.Black, 430, 840)

            ' Resets the paging fields so the next print job starts at row 0 on page 1. NumPagine
            ' is 1 + rows / 20 - 0.01, rounded down: 20 rows give 1.99, so 1 page; 21 rows give
            ' 2.04, so 2 pages; an empty grid gives 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Not the last page yet: this asks for another call, which picks up from ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
Myerror:
        ' This is reached after the last statement on the normal path as well as after an error,
        ' so the reader and the connection are closed after every page.
        If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' When Err holds an error, a message box shows it. It is also appended to Error.log in the
        ' application's startup folder, with the day, time, error number and description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

        FontDescrizione.Dispose()
        FontData.Dispose()
        FontDati.Dispose()
        FontTitolo.Dispose()
        FontDestinatario.Dispose()
        FontRagSoc.Dispose()
    End Sub
End Class
