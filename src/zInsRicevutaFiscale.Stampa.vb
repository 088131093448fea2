' Draws one page of a fiscal receipt for PrintDocument2, and the print engine calls it once per
' page. Each call draws the shop header from the first row of the DatiFatture table, the customer
' and document fields from the form's controls, and up to 20 item rows from DataGridView1. The
' last page adds one line per VAT rate and the document totals. Paging is kept in the form's
' fields STARTC, ENDC, NumeroRighe, NumPagParziale, NumPagine and RIGHEfatte: each call moves them
' forward, and the last page resets them for the next print. The shared MySQL connection is opened
' at the start of each page and closed before the handler returns.
Imports MySql.Data.MySqlClient

Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The engine asks for another page only while e.HasMorePages is True. Before the first page,
    ''' NumPagParziale must be 1, STARTC, ENDC and RIGHEfatte must be 0, NumeroRighe must be the
    ''' grid's row count and NumPagine its page count. The last page restores exactly these values.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        ' Errors up to the next On Error statement are skipped, so a failed full-page background
        ' image (800 by 1200 at the origin) does not stop the page. Executing On Error GoTo clears
        ' Err, so such a failure is never logged.
        On Error Resume Next

        Dim comando As MySqlCommand
        Dim Comando0sql As New MySql.Data.MySqlClient.MySqlCommand

        ' The reader below needs an open connection. It is closed again at the end of the page or
        ' at L0, so every page opens it afresh.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Comando0sql.Connection = objConnection


        ' CarattereSC holds an extra right shift in pixels and Decimali the text appended to
        ' complete two decimals. Each amount sets both before it is drawn.
        Dim Decimali As String

        Dim CarattereSC As Integer = 0

        Dim font8 As Font
        Dim font10 As Font
        Dim font11 As Font
        Dim font12 As Font
        Dim font16 As Font
        Dim font7 As Font
        Dim strRigaDatiFattura As String

        font8 = New System.Drawing.Font("Arial", 8)
        font10 = New System.Drawing.Font("Arial", 10)
        font11 = New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        font12 = New System.Drawing.Font("Arial", 10)
        font16 = New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        font7 = New System.Drawing.Font("Arial", 7, FontStyle.Bold)

        'Logo
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any error jumps to L0, which frees resources and writes the log.
        ' e.HasMorePages is still False at that point, so the print job stops after this page.
        On Error GoTo L0

        '****************************************************************************************
        '***  Libreria dell'immagine del logo del negozio 
        '****************************************************************************************
        Dim Imp0Sql As String
        ' Only the first row is used: column 10 holds the logo file path and columns 1 to 9 the
        ' header text lines. The result of Read is not checked, so on an empty table the column
        ' access raises an error and control goes to L0.
        Imp0Sql = "Select * FROM DatiFatture"
        comando = New MySql.Data.MySqlClient.MySqlCommand(Imp0Sql, objConnection)
        Dim cImmagineLogo As MySqlDataReader = comando.ExecuteReader
        cImmagineLogo.Read()
        ' CStr of a database null raises an error, which also leads to L0.
        Dim strImmagineLogo = CStr(cImmagineLogo(10))

        ' With a logo file, the shop lines use 7pt text 10 pixels apart under the 200 by 100
        ' image. Without one, they use 11pt bold text 25 pixels apart from the top of the page.
        If System.IO.File.Exists(strImmagineLogo) = True Then
            Dim imgLogo As Image = System.Drawing.Image.FromFile(strImmagineLogo)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' The image is disposed right after drawing, so the file is not held open between
            ' pages.
            imgLogo.Dispose()
            strRigaDatiFattura = cImmagineLogo(1).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font7, Brushes.Black, 40, 111)
            strRigaDatiFattura = cImmagineLogo(2).ToString & "   N° " & cImmagineLogo(3).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font7, Brushes.Black, 40, 121)
            strRigaDatiFattura = "CAP " & cImmagineLogo(4).ToString & " - " & cImmagineLogo(5).ToString & " - " & cImmagineLogo(6).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font7, Brushes.Black, 40, 131)
            strRigaDatiFattura = "Piva " & cImmagineLogo(7).ToString & " - CF " & cImmagineLogo(8).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font7, Brushes.Black, 40, 141)
            strRigaDatiFattura = cImmagineLogo(9).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font7, Brushes.Black, 40, 151)
        Else
            strRigaDatiFattura = cImmagineLogo(1).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font11, Brushes.Black, 40, 20)
            strRigaDatiFattura = cImmagineLogo(2).ToString & "   N° " & cImmagineLogo(3).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font11, Brushes.Black, 40, 45)
            strRigaDatiFattura = "CAP " & cImmagineLogo(4).ToString & " - " & cImmagineLogo(5).ToString & " - " & cImmagineLogo(6).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font11, Brushes.Black, 40, 70)
            strRigaDatiFattura = "Piva " & cImmagineLogo(7).ToString & " - CF " & cImmagineLogo(8).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font11, Brushes.Black, 40, 95)
            strRigaDatiFattura = cImmagineLogo(9).ToString
            e.Graphics.DrawString(strRigaDatiFattura, font11, Brushes.Black, 40, 120)
        End If
        cImmagineLogo.Close()

        strRigaDatiFattura = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 450, 40)
        strRigaDatiFattura = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 450, 60)
        strRigaDatiFattura = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 450, 80)

        strRigaDatiFattura = TextBox8.Text 'data
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 505, 175)

        strRigaDatiFattura = TextBox9.Text 'Numero scontrino
        e.Graphics.DrawString(strRigaDatiFattura, font8, Brushes.Black, 640, 175)

        strRigaDatiFattura = "Rivevuta Fiscale"
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 40, 175)

        strRigaDatiFattura = TextBox1.Text 'Reparto
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 210, 175)

        strRigaDatiFattura = TextBox2.Text 'cod.cons
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 280, 175)

        ' The page is shown as current over total, for example "2/3".
        strRigaDatiFattura = NumPagParziale & "/" & NumPagine 'pagina
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 375, 175)

        strRigaDatiFattura = ComboBox4.Text 'pagamento
        e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 40, 240)

        ' The extra number line appears only when its box is filled. The exemption text below
        ' appears only while ComboBox6 is shown.
        If TextBox23.Text <> "" Then
            strRigaDatiFattura = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 40, 205)
        End If

        If ComboBox6.Visible = True Then
            strRigaDatiFattura = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(strRigaDatiFattura, font10, Brushes.Black, 40, 963)
        End If

        ' STARTC and ENDC carry the row window from one page to the next. On other pages the
        ' window moves by 20 rows; on the last page it runs to NumeroRighe. With 45 rows and 3
        ' pages, page 1 draws rows 0 to 19, page 2 rows 20 to 39 and page 3 rows 40 to 44.
        If NumPagParziale = NumPagine Then

            STARTC = ENDC
            ENDC = NumeroRighe

        Else

            STARTC = ENDC
            ENDC = ENDC + 20

        End If

        For r As Integer = STARTC To ENDC - 1

            ' RIGHEfatte counts the rows already drawn across all pages, so a row is drawn only
            ' while fewer than NumeroRighe rows are done.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The vertical position restarts at 280 on each page: y = 280 + (r -
                ' (NumPagParziale - 1) * 20) * 25. Row 20 on page 2 therefore sits at 280 like row
                ' 0 on page 1, and the 20th row of a page sits at 755. Cells 0 and 1 are
                ' right-aligned near x 460 by moving left 5 pixels per character of cell 1.
                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(0).Value & " " & DataGridView1.Rows(r).Cells(1).Value, font10, Brushes.Black, 460 - Int(DataGridView1.Rows(r).Cells(1).Value.ToString.Length) * 5, 280 + r * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(2).Value, font10, Brushes.Black, 40, 280 + r * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(3).Value, font10, Brushes.Black, 148, 280 + r * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' Amounts are right-aligned by shifting 5 pixels left per character. A value with
                ' one comma is printed as it is and moved 20 pixels right; a value with no comma
                ' gets ",00" appended. For example, "12" at 580 - 10 = 570 prints "12,00", while
                ' "12,50" at 580 - 25 + 20 = 575 prints "12,50". A comma decimal separator is
                ' assumed throughout.
                If UBound(Split(DataGridView1.Rows(r).Cells(4).Value.ToString, ",")) = 1 Then
                    CarattereSC = 20
                    Decimali = ""
                Else
                    CarattereSC = 0
                    Decimali = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(4).Value & Decimali, font10, Brushes.Black, 580 - Int(DataGridView1.Rows(r).Cells(4).Value.ToString.Length) * 5 + CarattereSC, 280 + r * 25 - ((NumPagParziale - 1) * 20 * 25))

                If UBound(Split(DataGridView1.Rows(r).Cells(5).Value.ToString, ",")) = 1 Then
                    CarattereSC = 20
                    Decimali = ""
                Else
                    CarattereSC = 0
                    Decimali = ",00"
                End If

                ' Cell 5 follows the same rule, with its base at x 700.
                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(5).Value & Decimali, font10, Brushes.Black, 700 - Int(DataGridView1.Rows(r).Cells(5).Value.ToString.Length) * 5 + CarattereSC, 280 + r * 25 - ((NumPagParziale - 1) * 20 * 25))

                RIGHEfatte = r + 1

            End If

        Next

        'ultima pagina
        If NumPagParziale = NumPagine Then

            ' Totals are built only on the last page, one bucket per VAT rate. The Parziale
            ' variables sum column 5, the Pari variables sum column 7, and the Sconto variables
            ' hold each rate's computed tax.
            Dim Parziale4 As Double = 0
            Dim Parziale10 As Double = 0
            Dim Parziale21 As Double = 0
            Dim ParzialeIva4 As Double = 0
            Dim Sconto4 As Double = 0
            Dim Sconto10 As Double = 0
            Dim Sconto21 As Double = 0
            Dim ScontoIva4 As Double = 0
            Dim Totale21 As Double = 0
            Dim Pari4 As Double = 0
            Dim Pari10 As Double = 0
            Dim Pari21 As Double = 0
            Dim PariIva4 As Double = 0
            Dim TotaleReale2 As String = ""
            Dim NetAPagare As String = ""
            Dim TotaleIva As Object
            Dim TotaleIva4 As Double
            Dim TotaleReale1 As String
            Dim somma As Double
            Dim totalerighe As Object
            Dim TotaleDocRiga As String

            'scorre tutte le righe non solo le 20 
            For i21 As Integer = 0 To DataGridView1.RowCount - 1

                ' Each row's column 6 text is compared with Principale's four rate boxes. The
                ' first match wins, and a row that matches none goes into no bucket.
                Select Case DataGridView1.Rows(i21).Cells(6).Value.ToString
                    Case Principale.IVA1.Text  'percentuale iva

                        'parte senza sconto %
                        Parziale4 += (DataGridView1.Rows(i21).Cells(5).Value)
                        Pari4 += DataGridView1.Rows(i21).Cells(7).Value

                    Case Principale.IVA2.Text 'percentuale iva

                        Parziale10 += (DataGridView1.Rows(i21).Cells(5).Value)
                        Pari10 += DataGridView1.Rows(i21).Cells(7).Value

                    Case Principale.IVA3.Text

                        Parziale21 += (DataGridView1.Rows(i21).Cells(5).Value)
                        Pari21 += DataGridView1.Rows(i21).Cells(7).Value

                    Case Principale.IVA4.Text 'percentuale iva

                        'parte senza sconto %
                        ParzialeIva4 += (DataGridView1.Rows(i21).Cells(5).Value)
                        PariIva4 += DataGridView1.Rows(i21).Cells(7).Value

                End Select

                ' This running sum is replaced after the loop by the sum of the four Pari buckets.
                Totale21 += DataGridView1.Rows(i21).Cells(7).Value

                ' The VAT lines are drawn once, when the loop reaches row ENDC - 1. On the last
                ' page ENDC equals NumeroRighe, so the figures cover every row when NumeroRighe
                ' matches the grid's row count.
                If i21 = ENDC - 1 Then

                    ' Each amount is formatted the same way. TotaleDocRiga keeps the text up to
                    ' one digit after the comma and gives the width used for alignment, and the
                    ' suffix completes two decimals. At base 210, 12 prints "12,00" at 200, 12.5
                    ' prints "12,50" at 210 - 20 + 10 = 200, and 12.75 prints "12,75" at 200 too,
                    ' so amounts with the same integer part line up.
                    TotaleDocRiga = If(Parziale4.ToString.IndexOf(",") < 0, Parziale4.ToString, Parziale4.ToString.Substring(0, Parziale4.ToString.IndexOf(",") + 2))

                    If UBound(Split(Parziale4, ",")) = 1 Then

                        ' One digit after the comma needs a trailing "0"; two or more digits are
                        ' printed as they stand.
                        If Parziale4.ToString.LastIndexOf(",") = Parziale4.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If

                    ' The rate lines are 22 pixels apart starting at y 873: first rate with the
                    ' ComboBox6 text, then the second, third and fourth rates.
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, font10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Parziale4 & Decimali, font10, Brushes.Black, 210 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 873)

                    CarattereSC = 0
                    ' The string converts to the Double 0, so the first rate always prints "0,00"
                    ' as its tax and adds nothing to the tax total.
                    Sconto4 = "0,00"
                    e.Graphics.DrawString(Sconto4 & ",00", font10, Brushes.Black, 300 - Int(Sconto4.ToString.Length) * 5 + CarattereSC, 873)

                    TotaleDocRiga = If(Parziale10.ToString.IndexOf(",") < 0, Parziale10.ToString, Parziale10.ToString.Substring(0, Parziale10.ToString.IndexOf(",") + 2))

                    If UBound(Split(Parziale10, ",")) = 1 Then

                        If Parziale10.ToString.LastIndexOf(",") = Parziale10.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If


                    e.Graphics.DrawString(Principale.IVA2.Text & "%", font10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(Parziale10 & Decimali, font10, Brushes.Black, 210 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 895)


                    ' Tax = (column 5 sum minus column 7 sum) / 100 times the rate text in
                    ' Principale.IVA2, rounded to cents with halves away from zero. For example,
                    ' 50 and 40 at rate 22 give 10 / 100 * 22 = 2.2, printed "2,20". A non-numeric
                    ' rate raises an error and ends the page at L0.
                    Sconto10 = ((Parziale10 - Pari10) / 100) * Principale.IVA2.Text
                    Sconto10 = Math.Round(Sconto10, 2, MidpointRounding.AwayFromZero)
                    TotaleDocRiga = If(Sconto10.ToString.IndexOf(",") < 0, Sconto10.ToString, Sconto10.ToString.Substring(0, Sconto10.ToString.IndexOf(",") + 2))

                    If UBound(Split(Sconto10, ",")) = 1 Then

                        If Sconto10.ToString.LastIndexOf(",") = Sconto10.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If

                    e.Graphics.DrawString(Sconto10 & Decimali, font10, Brushes.Black, 300 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 895)

                    TotaleDocRiga = If(Parziale21.ToString.IndexOf(",") < 0, Parziale21.ToString, Parziale21.ToString.Substring(0, Parziale21.ToString.IndexOf(",") + 2))

                    If UBound(Split(Parziale21, ",")) = 1 Then

                        If Parziale21.ToString.LastIndexOf(",") = Parziale21.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA3.Text & "%", font10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(Parziale21 & Decimali, font10, Brushes.Black, 210 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 917)

                    ' This is the same computation for the third rate, drawn on the line at y 917.
                    Sconto21 = ((Parziale21 - Pari21) / 100) * Principale.IVA3.Text
                    Sconto21 = Math.Round(Sconto21, 2, MidpointRounding.AwayFromZero)
                    TotaleDocRiga = If(Sconto21.ToString.IndexOf(",") < 0, Sconto21.ToString, Sconto21.ToString.Substring(0, Sconto21.ToString.IndexOf(",") + 2))

                    If UBound(Split(Sconto21, ",")) = 1 Then

                        If Sconto21.ToString.LastIndexOf(",") = Sconto21.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If

                    e.Graphics.DrawString(Sconto21 & Decimali, font10, Brushes.Black, 300 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 917)

                    TotaleDocRiga = If(ParzialeIva4.ToString.IndexOf(",") < 0, ParzialeIva4.ToString, ParzialeIva4.ToString.Substring(0, ParzialeIva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleDocRiga, ",")) = 1 Then

                        If ParzialeIva4.ToString.LastIndexOf(",") = ParzialeIva4.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA4.Text & "%", font10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(ParzialeIva4 & Decimali, font10, Brushes.Black, 210 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 939)

                    ' This is the same computation for the fourth rate, on the line at y 939, with
                    ' TotaleReale1 giving the alignment width.
                    ScontoIva4 = ((ParzialeIva4 - PariIva4) / 100) * Principale.IVA4.Text
                    ScontoIva4 = Math.Round(ScontoIva4, 2, MidpointRounding.AwayFromZero)
                    TotaleReale1 = If(ScontoIva4.ToString.IndexOf(",") < 0, ScontoIva4.ToString, ScontoIva4.ToString.Substring(0, ScontoIva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ScontoIva4, ",")) = 1 Then

                        If ScontoIva4.ToString.LastIndexOf(",") = ScontoIva4.ToString.Length - 2 Then
                            CarattereSC = 10
                            Decimali = "0"
                        ElseIf TotaleReale1.LastIndexOf(",") = TotaleReale1.Length - 1 Then
                            CarattereSC = 20
                            Decimali = "00"
                        Else
                            CarattereSC = 10
                            Decimali = ""
                        End If
                    Else
                        CarattereSC = 0
                        Decimali = ",00"
                    End If

                    e.Graphics.DrawString(ScontoIva4 & Decimali, font10, Brushes.Black, 300 - Int(TotaleReale1.ToString.Length) * 5 + CarattereSC, 939)

                End If

            Next

            ' Only the four buckets are summed, so rows that matched no rate are left out. The
            ' total prints from base 250 at y 807, beside the column-5 total at base 90.
            Totale21 = Pari4 + Pari10 + Pari21 + PariIva4

            TotaleDocRiga = If(Totale21.ToString.IndexOf(",") < 0, Totale21.ToString, Totale21.ToString.Substring(0, Totale21.ToString.IndexOf(",") + 2))

            If UBound(Split(Totale21, ",")) = 1 Then

                If Totale21.ToString.LastIndexOf(",") = Totale21.ToString.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf TotaleDocRiga.LastIndexOf(",") = TotaleDocRiga.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    CarattereSC = 10
                    Decimali = ""
                End If

            Else
                CarattereSC = 0
                Decimali = ",00"
            End If

            e.Graphics.DrawString(Totale21 & Decimali, font10, Brushes.Black, 250 - Int(TotaleDocRiga.ToString.Length) * 5 + CarattereSC, 807)

            ' TotaleIva is an Object holding the Double sum; ToString and Split treat it the same
            ' way.
            TotaleIva = Parziale4 + Parziale10 + Parziale21 + ParzialeIva4

            TotaleReale2 = If(TotaleIva.ToString.IndexOf(",") < 0, TotaleIva.ToString, TotaleIva.ToString.Substring(0, TotaleIva.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleIva, ",")) = 1 Then

                If TotaleIva.ToString.LastIndexOf(",") = TotaleIva.ToString.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf TotaleReale2.LastIndexOf(",") = TotaleReale2.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    CarattereSC = 10
                    Decimali = ""
                End If
            Else
                CarattereSC = 0
                Decimali = ",00"
            End If
            e.Graphics.DrawString(TotaleIva & Decimali, font10, Brushes.Black, 90 - Int(TotaleReale2.ToString.Length) * 5 + CarattereSC, 807)

            ' Multiplying by 1 converts the three text boxes to numbers. A non-numeric
            ' box raises an error and ends the page at L0.
            somma = TotaleIva - Totale21 + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' NetAPagare only chooses the suffix; the x position uses the full length of somma.
            ' For example, 30.5 gives "30,5" of length 4 and prints "30,50" at 700 - 20 + 10 =
            ' 690.
            NetAPagare = If(somma.ToString.IndexOf(",") < 0, somma.ToString, somma.ToString.Substring(0, somma.ToString.IndexOf(",") + 2))

            If UBound(Split(somma, ",")) = 1 Then

                If somma.ToString.LastIndexOf(",") = somma.ToString.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf NetAPagare.LastIndexOf(",") = NetAPagare.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    CarattereSC = 10
                    Decimali = ""
                End If
            Else
                CarattereSC = 0
                Decimali = ",00"
            End If

            e.Graphics.DrawString(somma & Decimali, font10, Brushes.Black, 700 - Int(somma.ToString.Length) * 5 + CarattereSC, 807)

            'Totale iva
            TotaleIva4 = Sconto4 + Sconto10 + Sconto21 + ScontoIva4
            ' This is the sum of the four rate taxes, printed from base 595 at y 840; the first
            ' rate adds 0 to it.
            TotaleReale1 = If(TotaleIva4.ToString.IndexOf(",") < 0, TotaleIva4.ToString, TotaleIva4.ToString.Substring(0, TotaleIva4.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleIva4, ",")) = 1 Then

                If TotaleIva4.ToString.LastIndexOf(",") = TotaleIva4.ToString.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf TotaleReale1.LastIndexOf(",") = TotaleReale1.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    CarattereSC = 10
                    Decimali = ""
                End If
            Else
                CarattereSC = 0
                Decimali = ",00"
            End If


            e.Graphics.DrawString(TotaleIva4 & Decimali, font10, Brushes.Black, 595 - Int(TotaleReale1.ToString.Length) * 5 + CarattereSC, 840)

            totalerighe = somma + TotaleIva4
            ' The amount printed at the right of y 840 comes from DataGridView3, column 1, row 0.
            ' It uses the simpler one-comma rule of the item rows.
            totalerighe = DataGridView3.Item(1, 0).Value

            If UBound(Split(totalerighe, ",")) = 1 Then
                CarattereSC = 20
                Decimali = ""
            Else
                CarattereSC = 0
                Decimali = ",00"
            End If

            e.Graphics.DrawString(totalerighe & Decimali, font10, Brushes.Black, 700 - Int(totalerighe.ToString.Length) * 5 + CarattereSC, 840)

            ' The three text boxes print as typed at fixed x 100, 250 and 430, so only the suffix
            ' matters: "5" becomes "5,00", "5,5" becomes "5,50" and "5," becomes "5,00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    Decimali = ""
                End If

            Else
                CarattereSC = 0
                Decimali = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & Decimali, font10, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then

                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    Decimali = ""
                End If

            Else
                CarattereSC = 0
                Decimali = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & Decimali, font10, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then

                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    CarattereSC = 10
                    Decimali = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    CarattereSC = 20
                    Decimali = "00"
                Else
                    Decimali = ""
                End If

            Else
                CarattereSC = 0
                Decimali = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & Decimali, font10, Brushes.Black, 430, 840)

            ' The reset prepares the next print of the same form. For example, 20 rows give
            ' NumPagine = Int(1 + 0.99) = 1, 21 rows give Int(2.04) = 2, 40 rows give Int(2.99) =
            ' 2, and an empty grid gives Int(0.99) = 0. Subtracting 0.01 stops an exact multiple
            ' of 20 from adding a page.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0

        Else

            ' Asking for another page makes the engine call this handler again, with STARTC and
            ' ENDC already holding the next window.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If

        ' The connection is closed here, or at L0 after an error.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


L0:
        ' L0 is reached after an error or by falling through from the normal path. The reader is
        ' Nothing when the error came before the query, so the check avoids a second failure.
        If cImmagineLogo IsNot Nothing AndAlso Not cImmagineLogo.IsClosed Then cImmagineLogo.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The fonts are created for each page and must be freed on both paths.
        font8.Dispose()
        font10.Dispose()
        font11.Dispose()
        font12.Dispose()
        font16.Dispose()
        font7.Dispose()
        ' Err.Number is non-zero only when an error sent control here. The message shows its
        ' number, and the log line adds the date, time, number, Erl and description to Error.log
        ' in the application folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & CStr(Date.Now.Hour) & ":" & CStr(Date.Now.Minute) & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If

    End Sub

End Class
