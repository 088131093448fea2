' Draws one page of a fiscal receipt each time PrintDocument2 raises PrintPage. It paints a
' background image, then the issuer data from the first row of DatiFatture (with a logo when the
' path in column 10 exists), then the customer and document header taken from the form's text
' boxes and combo boxes, then up to 20 rows of DataGridView1. Paging depends on form-level state
' (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) that carries over from one
' call to the next. On the last page it sums the grid per VAT rate FIVA1 to FIVA4, draws the
' totals block, and resets that state so the next print starts over. Any error after setup jumps
' to LastLine, which disposes the fonts, closes the reader and connection, shows a message and
' appends a line to Error.log.
Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once per printed page. The value left in e.HasMorePages at the end decides whether the
    ''' print engine calls it again for another page.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' While Resume Next is active, a failure to open the connection or to draw the background
        ' does not stop the page. Execution simply moves on to the next statement.
        On Error Resume Next
        Dim cm1 As New MySqlCommand
        ' The shared connection is opened here only when closed, and it is closed again at the end
        ' of a page that completes. Each page therefore opens it anew.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cm1.Connection = objConnection

        Dim Indenta As Integer = 0
        Dim PuntoZero As String

        ' Declare a string to hold a printed text.
        Dim line As String = Nothing
        Dim Font8 As New System.Drawing.Font("Arial", 8)
        Dim Font10 As New System.Drawing.Font("Arial", 10)
        Dim Font11B As New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        Dim Font11 As New System.Drawing.Font("Arial", 10)
        Dim Font16 As New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        Dim Font7Bold As New System.Drawing.Font("Arial", 7, FontStyle.Bold)

        ' The background is drawn first and stretched to 800x1200 from the top-left corner, so all
        ' later text is painted over it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on any error skips the rest of the drawing and goes straight to the cleanup at
        ' LastLine.
        On Error GoTo LastLine

        Dim q As String = "Select * FROM DatiFatture"
        Dim cmd2 As New MySqlCommand(q, objConnection)
        Dim myReader As MySqlDataReader
        myReader = cmd2.ExecuteReader

        myReader.Read()
        ' Column 10 of the first DatiFatture row is used as a file path for the logo. PuntoZero is
        ' reused later as the decimal suffix for amounts.
        PuntoZero = myReader(10)

        ' With a logo, the issuer lines sit under it in 7pt bold, starting at y=111 and 10 pixels
        ' apart. Without one, they start at y=20 in 11pt bold, 25 pixels apart.
        If System.IO.File.Exists(PuntoZero) Then
            Dim Logo As System.Drawing.Image = System.Drawing.Bitmap.FromFile(PuntoZero)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100)
            ' Disposing the bitmap straight away releases the file that Bitmap.FromFile keeps
            ' open.
            Logo.Dispose()

            line = myReader(1).ToString : e.Graphics.DrawString(line, Font7Bold, Brushes.Black, 40, 111)
            line = myReader(2).ToString & "   N° " & myReader(3).ToString : e.Graphics.DrawString(line, Font7Bold, Brushes.Black, 40, 111 + 10)
            line = "CAP " & myReader(4).ToString & " - " & myReader(5).ToString & " - " & myReader(6).ToString : e.Graphics.DrawString(line, Font7Bold, Brushes.Black, 40, 111 + 20)
            line = "Piva " & myReader(7).ToString & " - CF " & myReader(8).ToString : e.Graphics.DrawString(line, Font7Bold, Brushes.Black, 40, 111 + 30)
            line = myReader(9).ToString : e.Graphics.DrawString(line, Font7Bold, Brushes.Black, 40, 111 + 40)
        Else
            line = myReader(1).ToString : e.Graphics.DrawString(line, Font11B, Brushes.Black, 40, 20)
            line = myReader(2).ToString & "   N° " & myReader(3).ToString : e.Graphics.DrawString(line, Font11B, Brushes.Black, 40, 20 + 25)
            line = "CAP " & myReader(4).ToString & " - " & myReader(5).ToString & " - " & myReader(6).ToString : e.Graphics.DrawString(line, Font11B, Brushes.Black, 40, 20 + 50)
            line = "Piva " & myReader(7).ToString & " - CF " & myReader(8).ToString : e.Graphics.DrawString(line, Font11B, Brushes.Black, 40, 20 + 75)
            line = myReader(9).ToString : e.Graphics.DrawString(line, Font11B, Brushes.Black, 40, 20 + 100)
        End If
        ' The reader must be closed before anything else uses objConnection, since a MySQL
        ' connection allows only one open reader at a time.
        myReader.Close()

        line = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 450, 40)
        line = "Via " & TextBox4.Text & " N° " & TextBox5.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 450, 60)
        line = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")" : e.Graphics.DrawString(line, Font11, Brushes.Black, 450, 80)

        line = TextBox8.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 505, 175)
        line = TextBox9.Text : e.Graphics.DrawString(line, Font8, Brushes.Black, 640, 175)

        On Error Resume Next
        ' The date is built from GIORNO plus the month and year combo boxes. If CDate fails under
        ' Resume Next, the assignment is skipped and sDate keeps the default Date value.
        ' Jump-to-LastLine handling is restored right after.
        Dim sDate As Date = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        On Error GoTo LastLine

        line = "Ricevuta Fiscale" : e.Graphics.DrawString(line, Font11, Brushes.Black, 40, 175)
        line = ComboBox7.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 210, 175)
        ' Assigning a Date to a String formats it with the current culture's short date pattern.
        line = sDate : e.Graphics.DrawString(line, Font11, Brushes.Black, 280, 175)
        ' The page marker prints as current page over total pages, for example "2/3".
        line = NumPagParziale & "/" & NumPagine : e.Graphics.DrawString(line, Font11, Brushes.Black, 375, 175)


        line = ComboBox4.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 40, 240)
        ' The "N° sc" line is drawn only when TextBox23 has text, at y=205, just above ComboBox4's
        ' text at y=240.
        If TextBox23.Text <> "" Then line = "N° sc: " & TextBox23.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 40, 205)


        'ESENZIONE IVA
        If ComboBox6.Visible Then
            ' The exemption line is printed only while ComboBox6 is visible on the form.
            line = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text : e.Graphics.DrawString(line, Font11, Brushes.Black, 40, 963)
        End If


        ' Each page starts at the previous ENDC. Pages before the last add 20 rows, and the last
        ' page ends at NumeroRighe. For 45 rows over 3 pages the ranges are 0–19, 20–39 and 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Row i is drawn at y = 280 + i*25 - (NumPagParziale-1)*500, so each page's first row
        ' lands at y=280. For example, i=20 on page 2 gives 280 + 500 - 500 = 280.
        For i = STARTC To ENDC - 1
            ' RIGHEfatte counts the rows already printed across pages. A row is drawn only while
            ' that count is below NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'DESCRIZIONE
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, Font11, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                'CODICE
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, Font11, Brushes.Black, 40, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                'QTA
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, Font11, Brushes.Black, 148, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                'CONTROLLO SE è NECESSARIO O MENO LO ZERO
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    ' A price text with exactly one comma already has decimals: it is printed
                    ' unchanged and moved 20 pixels right. Otherwise ",00" is appended with no
                    ' shift, so "12" prints as "12,00" at x = 580 - 2*5 = 570.
                    Indenta = 20 : PuntoZero = ""
                Else
                    Indenta = 0 : PuntoZero = ",00"
                End If
                'PREZZO 
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & PuntoZero, Font11, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + Indenta, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                'CONTROLLO SE è NECESSARIO O MENO LO ZERO
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    ' The amount column follows the same one-comma rule as the price, aligned from
                    ' a base of x=700.
                    Indenta = 20 : PuntoZero = ""
                Else
                    Indenta = 0 : PuntoZero = ",00"
                End If
                'IMPORTO 
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & PuntoZero, Font11, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + Indenta, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                ' Stored as i+1 so that the guard above counts the rows done so far.
                RIGHEfatte = i + 1
            End If
        Next i

        ' Only the last page gets the VAT breakdown and the totals. Earlier pages carry just the
        ' header and rows.
        If NumPagParziale = NumPagine Then
            'CALCOLO TOTALI E IMPONIBILI ACCORPATI PER VALORE PERCENTUALE DI IVA
            Dim FIVA1TOT As Double = 0
            ' For each of the four rates, the TOT variable sums cell 5, the RIGAIVA variable sums
            ' cell 7, and the IMPON variable holds the computed tax.
            Dim FIVA2TOT As Double = 0
            Dim FIVA3TOT As Double = 0
            Dim FIVA4TOT As Double = 0
            Dim FIVA1IMPON As Double = 0
            Dim FIVA2IMPON As Double = 0
            Dim FIVA3IMPON As Double = 0
            Dim FIVA4IMPON As Double = 0
            Dim RIGAIVA1 As Double = 0
            Dim RIGAIVA2 As Double = 0
            Dim RIGAIVA3 As Double = 0
            Dim RIGAIVA4 As Double = 0
            Dim TotaleDocumento As Double = 0
            Dim TOTALEDOCUMENTOSTRINGA As String = ""
            Dim TOTALEDOCUMENTOBASE As String = ""
            ' The loop walks every row of the grid, not just this page's rows, so the sums cover
            ' the whole document.
            For z = 0 To DataGridView1.RowCount - 1
                ' Cell 6 text is compared with FIVA1 to FIVA4 in order, and the first match wins.
                ' A row whose rate matches none of them adds to no rate group.
                Select Case DataGridView1.Rows(z).Cells(6).Value.ToString
                    Case FIVA1
                        FIVA1TOT = FIVA1TOT + DataGridView1.Rows(z).Cells(5).Value
                        RIGAIVA1 = RIGAIVA1 + DataGridView1.Rows(z).Cells(7).Value
                    Case FIVA2
                        FIVA2TOT = FIVA2TOT + DataGridView1.Rows(z).Cells(5).Value
                        RIGAIVA2 = RIGAIVA2 + DataGridView1.Rows(z).Cells(7).Value
                    Case FIVA3
                        FIVA3TOT = FIVA3TOT + DataGridView1.Rows(z).Cells(5).Value
                        RIGAIVA3 = RIGAIVA3 + DataGridView1.Rows(z).Cells(7).Value
                    Case FIVA4
                        FIVA4TOT = FIVA4TOT + DataGridView1.Rows(z).Cells(5).Value
                        RIGAIVA4 = RIGAIVA4 + DataGridView1.Rows(z).Cells(7).Value
                End Select
                TotaleDocumento = TotaleDocumento + DataGridView1.Rows(z).Cells(7).Value 'TOTALE DOCUMENTO PER VERIFICA QUADRATURA
                ' The per-rate block is drawn once, on the iteration where z equals ENDC - 1. On
                ' the last page that is NumeroRighe - 1, so the printed sums include rows 0
                ' through that index.
                If z = ENDC - 1 Then

                    'FIVA1
                    line = If(FIVA1TOT.ToString.IndexOf(",") < 0, FIVA1TOT.ToString, FIVA1TOT.ToString.Substring(0, FIVA1TOT.ToString.IndexOf(",") + 2))
                    'CONTROLLO SE è NECESSARIO O MENO LO ZERO
                    If UBound(Split(FIVA1TOT, ",")) = 1 Then
                        ' line keeps the text up to one digit after the comma and is used for
                        ' right alignment. A value with one decimal digit gets "0" appended and a
                        ' 10-pixel shift. A value with no comma gets ",00" appended. For 12,5 the
                        ' output is "12,50" at x = 210 - 4*5 + 10 = 200. The check assumes the
                        ' current culture writes a comma as the decimal separator.
                        If FIVA1TOT.ToString.LastIndexOf(",") = FIVA1TOT.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line.LastIndexOf(",") = line.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    ' Only the first rate label also shows ComboBox6's text. The four rate rows
                    ' sit at y=873, 895, 917 and 939.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Font11, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(FIVA1TOT & PuntoZero, Font11, Brushes.Black, 210 - Int(line.ToString.Length) * 5 + Indenta, 873)
                    'CALCOLO Imponibile
                    Indenta = 0 : FIVA1IMPON = "0,00" : e.Graphics.DrawString(FIVA1IMPON & ",00", Font11, Brushes.Black, 300 - Int(FIVA1IMPON.ToString.Length) * 5 + Indenta, 873)

                    'FIVA2
                    line = If(FIVA2TOT.ToString.IndexOf(",") < 0, FIVA2TOT.ToString, FIVA2TOT.ToString.Substring(0, FIVA2TOT.ToString.IndexOf(",") + 2))
                    'CONTROLLO SE è NECESSARIO O MENO LO ZERO
                    If UBound(Split(FIVA2TOT, ",")) = 1 Then
                        If FIVA2TOT.ToString.LastIndexOf(",") = FIVA2TOT.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line.LastIndexOf(",") = line.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", Font11, Brushes.Black, 97, 873 + 22)
                    e.Graphics.DrawString(FIVA2TOT & PuntoZero, Font11, Brushes.Black, 210 - Int(line.ToString.Length) * 5 + Indenta, 873 + 22)
                    'CALCOLO Imponibile
                    FIVA2IMPON = (FIVA2TOT - RIGAIVA2) / 100 * FIVA2
                    ' The tax is (sum of cell 5 - sum of cell 7) / 100 * rate, rounded to two
                    ' decimals away from zero. A computed 0,125 becomes 0,13, where the default
                    ' banker's rounding would give 0,12.
                    FIVA2IMPON = Math.Round(FIVA2IMPON, 2, MidpointRounding.AwayFromZero)
                    ' The tax column gets its own truncated text, line2, so its alignment from a
                    ' base of x=300 does not depend on the amount text in line.
                    Dim line2 As String = If(FIVA2IMPON.ToString.IndexOf(",") < 0, FIVA2IMPON.ToString, FIVA2IMPON.ToString.Substring(0, FIVA2IMPON.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA2IMPON, ",")) = 1 Then
                        If FIVA2IMPON.ToString.LastIndexOf(",") = FIVA2IMPON.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line2.LastIndexOf(",") = line2.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2IMPON & PuntoZero, Font11, Brushes.Black, 300 - Int(line2.ToString.Length) * 5 + Indenta, 873 + 22)

                    'FIVA3
                    line = If(FIVA3TOT.ToString.IndexOf(",") < 0, FIVA3TOT.ToString, FIVA3TOT.ToString.Substring(0, FIVA3TOT.ToString.IndexOf(",") + 2))
                    'CONTROLLO SE è NECESSARIO O MENO LO ZERO
                    If UBound(Split(FIVA3TOT, ",")) = 1 Then
                        If FIVA3TOT.ToString.LastIndexOf(",") = FIVA3TOT.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line.LastIndexOf(",") = line.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", Font11, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(FIVA3TOT & PuntoZero, Font11, Brushes.Black, 210 - Int(line.ToString.Length) * 5 + Indenta, 917)
                    'CALCOLO Imponibile
                    FIVA3IMPON = (FIVA3TOT - RIGAIVA3) / 100 * FIVA3
                    ' The third rate uses the same tax formula and rounding as the second, printed
                    ' at y=917.
                    FIVA3IMPON = Math.Round(FIVA3IMPON, 2, MidpointRounding.AwayFromZero)
                    Dim line3 As String = If(FIVA3IMPON.ToString.IndexOf(",") < 0, FIVA3IMPON.ToString, FIVA3IMPON.ToString.Substring(0, FIVA3IMPON.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA3IMPON, ",")) = 1 Then
                        If FIVA3IMPON.ToString.LastIndexOf(",") = FIVA3IMPON.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line3.LastIndexOf(",") = line3.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3IMPON & PuntoZero, Font11, Brushes.Black, 300 - Int(line3.ToString.Length) * 5 + Indenta, 917)

                    'FIVA4
                    line = If(FIVA4TOT.ToString.IndexOf(",") < 0, FIVA4TOT.ToString, FIVA4TOT.ToString.Substring(0, FIVA4TOT.ToString.IndexOf(",") + 2))
                    'CONTROLLO SE è NECESSARIO O MENO LO ZERO
                    If UBound(Split(line, ",")) = 1 Then
                        ' Here the comma test runs on the truncated line instead of on FIVA4TOT.
                        ' Truncation keeps the comma, so the branch chosen is the same.
                        If FIVA4TOT.ToString.LastIndexOf(",") = FIVA4TOT.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line.LastIndexOf(",") = line.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", Font11, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(FIVA4TOT & PuntoZero, Font11, Brushes.Black, 210 - Int(line.ToString.Length) * 5 + Indenta, 939)
                    'CALCOLO Imponibile
                    FIVA4IMPON = (FIVA4TOT - RIGAIVA4) / 100 * FIVA4
                    ' The fourth rate's tax is computed and rounded in the same way and printed at
                    ' y=939.
                    FIVA4IMPON = Math.Round(FIVA4IMPON, 2, MidpointRounding.AwayFromZero)
                    Dim line4 As String = If(FIVA4IMPON.ToString.IndexOf(",") < 0, FIVA4IMPON.ToString, FIVA4IMPON.ToString.Substring(0, FIVA4IMPON.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA4IMPON, ",")) = 1 Then
                        If FIVA4IMPON.ToString.LastIndexOf(",") = FIVA4IMPON.ToString.Length - 2 Then
                            Indenta = 10 : PuntoZero = "0"
                        ElseIf line4.LastIndexOf(",") = line4.Length - 1 Then
                            Indenta = 20 : PuntoZero = "00"
                        Else
                            Indenta = 10
                            PuntoZero = ""
                        End If
                    Else
                        Indenta = 0 : PuntoZero = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4IMPON & PuntoZero, Font11, Brushes.Black, 300 - Int(line4.ToString.Length) * 5 + Indenta, 939)

                End If
            Next z

            ' The running total from the loop is replaced by the sum of the four RIGAIVA groups,
            ' so only rows matching one of the rates count.
            TotaleDocumento = RIGAIVA1 + RIGAIVA2 + RIGAIVA3 + RIGAIVA4

            line = If(TotaleDocumento.ToString.IndexOf(",") < 0, TotaleDocumento.ToString, TotaleDocumento.ToString.Substring(0, TotaleDocumento.ToString.IndexOf(",") + 2))
            'CONTROLLO SE è NECESSARIO O MENO LO ZERO
            If UBound(Split(TotaleDocumento, ",")) = 1 Then
                If TotaleDocumento.ToString.LastIndexOf(",") = TotaleDocumento.ToString.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf line.LastIndexOf(",") = line.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    Indenta = 10
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            ' This total and the next two are printed on one line at y=807 (755+52), aligned from
            ' bases of x=250, 90 and 700.
            e.Graphics.DrawString(TotaleDocumento & PuntoZero, Font11, Brushes.Black, 250 - Int(line.ToString.Length) * 5 + Indenta, 755 + 52)

            ' This is declared as Object but holds the Double sum of cell 5 across the four rate
            ' groups.
            Dim TotaleImponibili As Object = FIVA1TOT + FIVA2TOT + FIVA3TOT + FIVA4TOT
            TOTALEDOCUMENTOSTRINGA = If(TotaleImponibili.ToString.IndexOf(",") < 0, TotaleImponibili.ToString, TotaleImponibili.ToString.Substring(0, TotaleImponibili.ToString.IndexOf(",") + 2))
            'CONTROLLO SE è NECESSARIO O MENO LO ZERO
            If UBound(Split(TotaleImponibili, ",")) = 1 Then
                If TotaleImponibili.ToString.LastIndexOf(",") = TotaleImponibili.ToString.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf TOTALEDOCUMENTOSTRINGA.LastIndexOf(",") = TOTALEDOCUMENTOSTRINGA.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    Indenta = 10
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TotaleImponibili & PuntoZero, Font11, Brushes.Black, 90 - Int(TOTALEDOCUMENTOSTRINGA.ToString.Length) * 5 + Indenta, 755 + 52)

            ' Text * 1 turns the three extra charges into numbers. A non-numeric box
            ' raises an error and jumps to LastLine, so the totals after this point are not
            ' printed.
            Dim TotaleImponibile As Double = TotaleImponibili - TotaleDocumento + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' For example, with cell-5 sums of 122, cell-7 sums of 100, TextBox15 = 5 and the
            ' other two boxes empty, the value is 122 - 100 + 5 = 27. Its truncated text sets the
            ' alignment.
            TOTALEDOCUMENTOBASE = If(TotaleImponibile.ToString.IndexOf(",") < 0, TotaleImponibile.ToString, TotaleImponibile.ToString.Substring(0, TotaleImponibile.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleImponibile, ",")) = 1 Then
                If TotaleImponibile.ToString.LastIndexOf(",") = TotaleImponibile.ToString.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf TOTALEDOCUMENTOBASE.LastIndexOf(",") = TOTALEDOCUMENTOBASE.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    Indenta = 10
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TotaleImponibile & PuntoZero, Font11, Brushes.Black, 700 - Int(TotaleImponibile.ToString.Length) * 5 + Indenta, 755 + 52)

            ' This adds up the four per-rate tax values and prints the result at y=840 (755+85),
            ' aligned from a base of x=595.
            Dim TotaleImposta As Double = FIVA1IMPON + FIVA2IMPON + FIVA3IMPON + FIVA4IMPON
            line = If(TotaleImposta.ToString.IndexOf(",") < 0, TotaleImposta.ToString, TotaleImposta.ToString.Substring(0, TotaleImposta.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleImposta, ",")) = 1 Then
                If TotaleImposta.ToString.LastIndexOf(",") = TotaleImposta.ToString.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf line.LastIndexOf(",") = line.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    Indenta = 10
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TotaleImposta & PuntoZero, Font11, Brushes.Black, 595 - Int(line.ToString.Length) * 5 + Indenta, 755 + 85)

            Dim TotaleFinale As Object = TotaleImponibile + TotaleImposta
            ' The printed final total is whatever DataGridView3 holds in column 1, row 0. It
            ' replaces the sum assigned on the line before.
            TotaleFinale = DataGridView3(1, 0).Value
            ' The same one-comma rule as the row prices applies here: existing decimals get a
            ' 20-pixel shift, otherwise ",00" is appended.
            If UBound(Split(TotaleFinale, ",")) = 1 Then
                Indenta = 20 : PuntoZero = ""
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TotaleFinale & PuntoZero, Font11, Brushes.Black, 700 - Int(TotaleFinale.ToString.Length) * 5 + Indenta, 755 + 85)

            'MaggiorazioneTasse
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                ' The three extra charges print as typed at fixed x positions (100, 250 and 430)
                ' on y=840, with missing decimals padded. "5,5" becomes "5,50", "5," becomes
                ' "5,00", and "5" becomes "5,00".
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & PuntoZero, Font11, Brushes.Black, 100, 840)
            'TRASPORTO
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                ' The transport charge uses the same padding as the charge above, taken from
                ' TextBox16.
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & PuntoZero, Font11, Brushes.Black, 250, 840)
            'IMBALLO
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                ' The packing charge uses the same padding, taken from TextBox17.
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Indenta = 10 : PuntoZero = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Indenta = 20 : PuntoZero = "00"
                Else
                    PuntoZero = ""
                End If
            Else
                Indenta = 0 : PuntoZero = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & PuntoZero, Font11, Brushes.Black, 430, 840)

            ' Ending the job also resets the paging state for the next print. NumPagine = Int(1 +
            ' rows/20 - 0.01) gives 3 for 45 rows, 2 for 40 rows and 1 for 20 rows.
            e.HasMorePages = False 'HO FINITO DEVO USCIRE
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' More pages remain. ENDC is left where this page stopped, so the next call continues
            ' from that row.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If
        ' The connection is closed after a page that completes, and the next page reopens it at
        ' the top.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Both normal completion and the error path reach this point, so the fonts are disposed either
' way.
LastLine:
        Font8.Dispose()
        Font10.Dispose()
        Font11B.Dispose()
        Font11.Dispose()
        Font16.Dispose()
        Font7Bold.Dispose()
        ' Each On Error statement clears Err, so errors swallowed earlier under Resume Next do not
        ' reach this point. Only a jump from GoTo LastLine leaves Err.Number nonzero here.
        If Err.Number <> 0 Then
            ' The reader may still be open if the error happened between ExecuteReader and its
            ' Close.
            If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim LogFile As String = Application.StartupPath & "\" & "Error.log"

            ' Appends one line per error to Error.log in the application's startup folder,
            ' creating the file if it does not exist. The line holds day/month/year, hour:minute,
            ' the error number and its description.
            System.IO.File.AppendAllText(LogFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

End Class
