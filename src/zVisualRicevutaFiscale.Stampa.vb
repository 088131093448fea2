' Draws one printed page of a receipt on each PrintPage event of PrintDocument2: a full-page
' background image, the issuer's details from the first DatiFatture row (under a logo when the
' stored logo path exists), the customer and document fields read from the form's controls, and up
' to twenty item rows from DataGridView1. Paging state lives in class-level variables (STARTC,
' ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) that carry over between calls, so they
' must hold first-page values when printing starts. The final page draws the per-rate totals and
' resets that state. Amounts are placed by string length and comma tests, so the layout expects a
' comma as the decimal separator.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports System.IO
Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call does one of two things: it asks for another page by setting HasMorePages True and
    ''' advancing NumPagParziale, or, on the last page, it prints the totals and lets the job end.
    ''' The shared objConnection is opened here if closed and closed again before returning, so
    ''' every page reopens it.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ''''''RICEVUTA FISCALE
        On Error Resume Next

        Dim cmdd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()
        End If
        cmdd.Connection = objConnection
        ' og is a horizontal nudge and og1 a suffix ("0", "00", ",00" or empty), recomputed before
        ' each amount is drawn so that amounts with and without decimals end on the same right
        ' edge.
        Dim og As Integer
        Dim og1 As String
        og = 0

        Dim font9 As New Font("Arial", 8)
        Dim font10 As New Font("Arial", 10)
        Dim font11 As New Font("Arial", 11, FontStyle.Bold)
        Dim font12 As New Font("Arial", 10)
        Dim font16 As New Font("Arial", 16, FontStyle.Bold)

        Dim fontPiccola As New Font("Arial", 7, FontStyle.Bold)

        ' The background is stretched to 800 by 1200 page units from the top-left corner, and
        ' every later string is drawn on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to errorHandler. The rest of the page is then not drawn,
        ' the connection is closed there, and HasMorePages keeps its default of False, so
        ' printing stops.
        On Error GoTo errorHandler
        Dim StrQuery3 As String = "Select * FROM DatiFatture"

        Dim Logo As String

        Dim Cmd3 = New MySqlCommand(StrQuery3, objConnection)
        Dim Dbread3 As MySqlDataReader = Cmd3.ExecuteReader
        ' Only the first row is used. The result of Read is not checked, so an empty table makes
        ' the Item access fail and jumps to errorHandler.
        Dbread3.Read()
        ' Column 10 holds a file path, and columns 1 to 9 hold the text lines drawn below.
        Logo = Dbread3.Item(10)
        'Carico Ragione sociale
        Dim rowCells0 As String
        ' With a logo, the issuer lines go in the small bold font just under the 200 by 100 logo,
        ' at y 111 to 151. Without one, they take the logo's place in the larger bold font at y 20
        ' to 120, 25 apart.
        If System.IO.File.Exists(Logo) = True Then
            Dim ImgLogo As Image = Image.FromFile(Logo)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so it is released
            ' right after drawing.
            ImgLogo.Dispose()
            rowCells0 = Dbread3.Item(1).ToString
            ' 40 + 0 * 20 is always 40; every issuer line starts at x 40.
            e.Graphics.DrawString(rowCells0, fontPiccola, Brushes.Black, 40 + 0 * 20, 111)
            rowCells0 = Dbread3.Item(2).ToString & "   N° " & Dbread3.Item(3).ToString
            e.Graphics.DrawString(rowCells0, fontPiccola, Brushes.Black, 40 + 0 * 20, 121)
            rowCells0 = "CAP " & Dbread3.Item(4).ToString & " - " & Dbread3.Item(5).ToString & " - " & Dbread3.Item(6).ToString
            e.Graphics.DrawString(rowCells0, fontPiccola, Brushes.Black, 40 + 0 * 20, 131)
            rowCells0 = "Piva " & Dbread3.Item(7).ToString & " - CF " & Dbread3.Item(8).ToString
            e.Graphics.DrawString(rowCells0, fontPiccola, Brushes.Black, 40 + 0 * 20, 141)
            rowCells0 = Dbread3.Item(9).ToString
            e.Graphics.DrawString(rowCells0, fontPiccola, Brushes.Black, 40 + 0 * 20, 151)
        Else
            rowCells0 = Dbread3.Item(1).ToString
            e.Graphics.DrawString(rowCells0, font11, Brushes.Black, 40 + 0 * 20, 20)
            rowCells0 = Dbread3.Item(2).ToString & "   N° " & Dbread3.Item(3).ToString
            e.Graphics.DrawString(rowCells0, font11, Brushes.Black, 40 + 0 * 20, 45)

            rowCells0 = "CAP " & Dbread3.Item(4).ToString & " - " & Dbread3.Item(5).ToString & " - " & Dbread3.Item(6).ToString
            e.Graphics.DrawString(rowCells0, font11, Brushes.Black, 40 + 0 * 20, 70)
            rowCells0 = "Piva " & Dbread3.Item(7).ToString & " - CF " & Dbread3.Item(8).ToString
            e.Graphics.DrawString(rowCells0, font11, Brushes.Black, 40 + 0 * 20, 95)
            rowCells0 = Dbread3.Item(9).ToString
            e.Graphics.DrawString(rowCells0, font11, Brushes.Black, 40 + 0 * 20, 120)
        End If
        ' The reader is closed before any other command runs on the same connection, which allows
        ' only one open reader at a time.
        Dbread3.Close()
        'CLIENTE
        rowCells0 = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 450, 40)
        rowCells0 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 450, 60)
        rowCells0 = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 450, 80)
        rowCells0 = TextBox8.Text
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 505, 175)
        rowCells0 = TextBox9.Text
        e.Graphics.DrawString(rowCells0, font9, Brushes.Black, 640, 175)
        ' The date is assembled as day/month/year text and converted to Date through the current
        ' culture, so it is read day first only under a culture that puts the day first; an
        ' invalid combination raises an error that goes to errorHandler.
        Dim Data As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        rowCells0 = "Ricevuta Fiscale"
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 40, 175)
        rowCells0 = ComboBox7.Text
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 210, 175)
        rowCells0 = Data
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 280, 175)
        ' Page counter such as "2/3", taken from the shared paging state.
        rowCells0 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 375, 175)
        rowCells0 = ComboBox4.Text
        e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 40, 240)
        ' The line at y 205 is drawn only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            rowCells0 = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 40, 205)
        End If
        ' The exemption line at y 963 appears only while ComboBox6 is shown on the form.
        If ComboBox6.Visible = True Then
            rowCells0 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(rowCells0, font10, Brushes.Black, 40, 963)
        End If
        ' Chooses the slice of rows for this page: the previous page's ENDC becomes the start, and
        ' the end is either 20 rows further on or, on the last page, the total row count. Example
        ' with 45 rows: the pages cover 0–19, 20–39 and 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        ' Rows are positioned by their absolute index minus 500 units for each earlier page, so
        ' every page starts at y 280 with 25 units per row; row 23 on page 2 lands at 280 + 575 −
        ' 500 = 355.
        For s = STARTC To ENDC - 1
            ' Same as RIGHEfatte < NumeroRighe: a row is drawn only while fewer rows than
            ' NumeroRighe have been printed, and RIGHEfatte then records one past the last index
            ' drawn.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Columns 0 and 1 are joined and right-aligned near x 460 by moving left 5 units
                ' per character of column 1; columns 2 and 3 are left-aligned at x 40 and 148.
                e.Graphics.DrawString(DataGridView1.Rows(s).Cells(0).Value & " " & DataGridView1.Rows(s).Cells(1).Value, font10, Brushes.Black, (460 - Int(DataGridView1.Rows(s).Cells(1).Value.ToString.Length) * 5), 280 + s * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(s).Cells(2).Value, font10, Brushes.Black, 40, 280 + s * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(s).Cells(3).Value, font10, Brushes.Black, 148, 280 + s * 25 - (NumPagParziale - 1) * 20 * 25)


                ' UBound of Split equals 1 only when the text has exactly one comma. In that case
                ' the amount is drawn as is and shifted 20 units right; otherwise ",00" is added.
                ' Example at x 580: "12" draws "12,00" at 570, and "12,5" draws "12,5" at 580.
                If UBound(Split(DataGridView1.Rows(s).Cells(4).Value.ToString, ",")) = 1 Then
                    og = 20
                    og1 = ""
                Else
                    og = 0
                    og1 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(s).Cells(4).Value & og1, font10, Brushes.Black, 580 - Int(DataGridView1.Rows(s).Cells(4).Value.ToString.Length) * 5 + og, 280 + s * 25 - (NumPagParziale - 1) * 20 * 25)

                ' Same rule for column 5, with the right edge near x 700.
                If UBound(Split(DataGridView1.Rows(s).Cells(5).Value.ToString, ",")) = 1 Then
                    og = 20
                    og1 = ""
                Else
                    og = 0
                    og1 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(s).Cells(5).Value & og1, font10, Brushes.Black, 700 - Int(DataGridView1.Rows(s).Cells(5).Value.ToString.Length) * 5 + og, 280 + s * 25 - (NumPagParziale - 1) * 20 * 25)
                RIGHEfatte = s + 1
            End If
        Next
        ' Only the last page carries the totals section and ends the job.
        If NumPagParziale = NumPagine Then  '' ''SE STAMPA L'ULTIMA PAGINA 
            ' The oivaN variables sum column 5. VendutoRegalo, TOTALEivaN3, TOTALEivaN4 and
            ' TOTALEEsenti2 sum column 7 for FIVA1 to FIVA4, in that order.
            Dim oivaNzero, oivaN1, oivaN2, oivaN3, TOTALEivaN1, TOTALEivaN2, TOTALEivaN3, TOTALEivaN4, TOTALEEsenti1, TOTALEEsenti2 As Double
            Dim TotaleFinale, TotaleImport3 As String
            Dim TotaleImport4 As String
            Dim TotaleImport5 As Double
            Dim TotaleFinale1 As String
            Dim TotaleImport As Object
            Dim TOTALENONIMPONIBILE As Object
            Dim TotaleEsenti, Totalegeneralerighe As Double
            Dim Totaleiva1, Totaleiva2, Totaleiva3 As String
            Dim TotaleImport1 As Double
            Dim VendutoRegalo As Double
            Dim TotaleImport7, TotaleFinale2 As String
            oivaNzero = 0
            oivaN3 = 0
            oivaN1 = 0
            oivaN2 = 0
            TotaleImport5 = 0
            TOTALEivaN2 = 0
            TotaleEsenti = 0
            TOTALEivaN3 = 0
            TOTALEivaN4 = 0
            TOTALEivaN1 = 0
            TOTALEEsenti2 = 0
            TOTALEEsenti1 = 0
            VendutoRegalo = 0
            TotaleImport7 = ""
            TotaleFinale2 = ""

            ' Sums run over every row of the grid, not just this page's slice. Column 6 holds the
            ' rate compared with FIVA1 to FIVA4, column 5 is added to that rate's amount total,
            ' and column 7 to its second total; rows matching none of the four rates are left out
            ' of the per-rate totals.
            For x As Integer = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(x).Cells(6).Value.ToString
                    Case FIVA1
                        oivaNzero += DataGridView1.Rows(x).Cells(5).Value
                        VendutoRegalo += DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA2
                        oivaN1 += DataGridView1.Rows(x).Cells(5).Value
                        TOTALEivaN3 += DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA3
                        oivaN2 += DataGridView1.Rows(x).Cells(5).Value
                        TOTALEivaN4 += DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA4
                        oivaN3 += DataGridView1.Rows(x).Cells(5).Value
                        TOTALEEsenti2 += DataGridView1.Rows(x).Cells(7).Value
                End Select

                TotaleEsenti += DataGridView1.Rows(x).Cells(7).Value
                ' The rate rows are drawn once, in the pass whose index is ENDC − 1. On the last
                ' page ENDC equals NumeroRighe, so when that matches the grid's row count, all
                ' rows have been summed by then.
                If x = ENDC - 1 Then
                    ' Formatting used for each total: the text is cut to one digit after the comma
                    ' to measure its width, then padded. 12.5 gives "12,5", which gets "0" and og
                    ' 10, drawing "12,50" at 210 − 20 + 10 = 200. 12 gets ",00" and draws "12,00"
                    ' at 210 − 10 = 200. 12.34 measures "12,3" and draws "12,34" also at 200, so
                    ' all three share one right edge.
                    TotaleImport3 = If(oivaNzero.ToString.IndexOf(",") < 0, oivaNzero.ToString, oivaNzero.ToString.Substring(0, oivaNzero.ToString.IndexOf(",") + 2))
                    If UBound(Split(oivaNzero, ",")) = 1 Then
                        If oivaNzero.ToString.LastIndexOf(",") = oivaNzero.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf TotaleImport3.LastIndexOf(",") = TotaleImport3.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    ' The rate rows sit at y 873, 895, 917 and 939; the amount column ends near x
                    ' 210 and the tax column near x 300.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, font10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(oivaNzero & og1, font10, Brushes.Black, 210 - CInt(TotaleImport3.ToString.Length) * 5 + og, 873)

                    og = 0
                    ' The string is converted to Double through the current culture; with a comma
                    ' decimal separator it becomes 0, and the first rate's tax column prints
                    ' "0,00".
                    TotaleImport5 = "0,00"
                    e.Graphics.DrawString(TotaleImport5 & ",00", font10, Brushes.Black, 300 - CInt(TotaleImport5.ToString.Length) * 5 + og, 873)

                    TotaleImport4 = If(oivaN1.ToString.IndexOf(",") < 0, oivaN1.ToString, oivaN1.ToString.Substring(0, oivaN1.ToString.IndexOf(",") + 2))
                    If UBound(Split(oivaN1, ",")) = 1 Then
                        If oivaN1.ToString.LastIndexOf(",") = oivaN1.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf TotaleImport4.LastIndexOf(",") = TotaleImport4.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", font10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(oivaN1 & og1, font10, Brushes.Black, 210 - CInt(TotaleImport4.ToString.Length) * 5 + og, 895)
                    ' The tax is the rate's percentage of the amount total minus that rate's
                    ' column-7 total, rounded to cents with halves away from zero. Example: 122 −
                    ' 22 = 100 at rate 22 gives 22, printed as "22,00"; 45 at rate 10 gives 4,5,
                    ' printed as "4,50".
                    TOTALEivaN1 = ((oivaN1 - TOTALEivaN3) / 100) * FIVA2
                    TOTALEivaN1 = Math.Round(TOTALEivaN1, 2, MidpointRounding.AwayFromZero)
                    Totaleiva1 = If(TOTALEivaN1.ToString.IndexOf(",") < 0, TOTALEivaN1.ToString, TOTALEivaN1.ToString.Substring(0, TOTALEivaN1.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTALEivaN1, ",")) = 1 Then
                        If TOTALEivaN1.ToString.LastIndexOf(",") = TOTALEivaN1.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf Totaleiva1.LastIndexOf(",") = Totaleiva1.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    e.Graphics.DrawString(TOTALEivaN1 & og1, font10, Brushes.Black, 300 - CInt(Totaleiva1.ToString.Length) * 5 + og, 895)


                    TotaleImport4 = If(oivaN2.ToString.IndexOf(",") < 0, oivaN2.ToString, oivaN2.ToString.Substring(0, oivaN2.ToString.IndexOf(",") + 2))
                    If UBound(Split(oivaN2, ",")) = 1 Then
                        If oivaN2.ToString.LastIndexOf(",") = oivaN2.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf TotaleImport4.LastIndexOf(",") = TotaleImport4.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", font10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(oivaN2 & og1, font10, Brushes.Black, 210 - CInt(TotaleImport4.ToString.Length) * 5 + og, 917)
                    ' Same calculation for rows matching FIVA3, using TOTALEivaN4.
                    TOTALEivaN2 = ((oivaN2 - TOTALEivaN4) / 100) * FIVA3
                    TOTALEivaN2 = Math.Round(TOTALEivaN2, 2, MidpointRounding.AwayFromZero)
                    Totaleiva2 = If(TOTALEivaN2.ToString.IndexOf(",") < 0, TOTALEivaN2.ToString, TOTALEivaN2.ToString.Substring(0, TOTALEivaN2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTALEivaN2, ",")) = 1 Then
                        If TOTALEivaN2.ToString.LastIndexOf(",") = TOTALEivaN2.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf Totaleiva2.LastIndexOf(",") = Totaleiva2.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    e.Graphics.DrawString(TOTALEivaN2 & og1, font10, Brushes.Black, 300 - CInt(Totaleiva2.ToString.Length) * 5 + og, 917)

                    TotaleImport4 = If(oivaN3.ToString.IndexOf(",") < 0, oivaN3.ToString, oivaN3.ToString.Substring(0, oivaN3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleImport4, ",")) = 1 Then
                        If oivaN3.ToString.LastIndexOf(",") = oivaN3.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf TotaleImport4.LastIndexOf(",") = TotaleImport4.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", font10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(oivaN3 & og1, font10, Brushes.Black, 210 - CInt(TotaleImport4.ToString.Length) * 5 + og, 939)
                    ' Same calculation for rows matching FIVA4, using TOTALEEsenti2.
                    TOTALEEsenti1 = ((oivaN3 - TOTALEEsenti2) / 100) * FIVA4
                    TOTALEEsenti1 = Math.Round(TOTALEEsenti1, 2, MidpointRounding.AwayFromZero)
                    Totaleiva3 = If(TOTALEEsenti1.ToString.IndexOf(",") < 0, TOTALEEsenti1.ToString, TOTALEEsenti1.ToString.Substring(0, TOTALEEsenti1.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTALEEsenti1, ",")) = 1 Then
                        If TOTALEEsenti1.ToString.LastIndexOf(",") = TOTALEEsenti1.ToString.Length - 2 Then
                            og = 10
                            og1 = "0"
                        ElseIf Totaleiva3.LastIndexOf(",") = Totaleiva3.Length - 1 Then
                            og = 20
                            og1 = "00"
                        Else
                            og = 10
                            og1 = ""
                        End If
                    Else
                        og = 0
                        og1 = ",00"
                    End If
                    e.Graphics.DrawString(TOTALEEsenti1 & og1, font10, Brushes.Black, 300 - CInt(Totaleiva3.ToString.Length) * 5 + og, 939)

                End If
            Next


            ' TotaleEsenti is rebuilt here from the four column-7 totals, replacing the running
            ' sum kept in the loop, and is printed at y 807.
            TotaleEsenti = VendutoRegalo + TOTALEivaN3 + TOTALEivaN4 + TOTALEEsenti2
            TotaleFinale = If(TotaleEsenti.ToString.IndexOf(",") < 0, TotaleEsenti.ToString, TotaleEsenti.ToString.Substring(0, TotaleEsenti.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleEsenti, ",")) = 1 Then
                If TotaleEsenti.ToString.LastIndexOf(",") = TotaleEsenti.ToString.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TotaleFinale.LastIndexOf(",") = TotaleFinale.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og = 10
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TotaleEsenti & og1, font10, Brushes.Black, 250 - CInt(TotaleFinale.ToString.Length) * 5 + og, 795 + 12)

            ' Sum of the four amount totals, printed near x 90 on the same line.
            TOTALENONIMPONIBILE = oivaNzero + oivaN1 + oivaN2 + oivaN3
            TotaleImport7 = If(TOTALENONIMPONIBILE.ToString.IndexOf(",") < 0, TOTALENONIMPONIBILE.ToString, TOTALENONIMPONIBILE.ToString.Substring(0, TOTALENONIMPONIBILE.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTALENONIMPONIBILE, ",")) = 1 Then
                If TOTALENONIMPONIBILE.ToString.LastIndexOf(",") = TOTALENONIMPONIBILE.ToString.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TotaleImport7.LastIndexOf(",") = TotaleImport7.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og = 10
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TOTALENONIMPONIBILE & og1, font10, Brushes.Black, 90 - CInt(TotaleImport7.ToString.Length) * 5 + og, 795 + 12)

            ' Multiplying by 1 turns the text boxes into numbers. An empty box counts as 0; a
            ' non-numeric one raises an error and goes to errorHandler.
            Totalegeneralerighe = TOTALENONIMPONIBILE - TotaleEsenti + If(TextBox15.Text = "", "0", TextBox15.Text) * 1 + If(TextBox16.Text = "", "0", TextBox16.Text) * 1 + If(TextBox17.Text = "", "0", TextBox17.Text) * 1
            ' Example: amounts of 150, column-7 totals of 10 and boxes holding "5", "" and "2"
            ' give 150 − 10 + 5 + 0 + 2 = 147, printed near x 700.
            TotaleFinale2 = If(Totalegeneralerighe.ToString.IndexOf(",") < 0, Totalegeneralerighe.ToString, Totalegeneralerighe.ToString.Substring(0, Totalegeneralerighe.ToString.IndexOf(",") + 2))
            If UBound(Split(Totalegeneralerighe, ",")) = 1 Then
                If Totalegeneralerighe.ToString.LastIndexOf(",") = Totalegeneralerighe.ToString.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TotaleFinale2.LastIndexOf(",") = TotaleFinale2.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og = 10
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(Totalegeneralerighe & og1, font10, Brushes.Black, 700 - CInt(Totalegeneralerighe.ToString.Length) * 5 + og, 795 + 12)

            ' Total tax: the first rate's fixed 0 plus the three computed taxes, printed at y 840
            ' near x 595.
            TotaleImport1 = TotaleImport5 + TOTALEivaN1 + TOTALEivaN2 + TOTALEEsenti1
            TotaleFinale1 = If(TotaleImport1.ToString.IndexOf(",") < 0, TotaleImport1.ToString, TotaleImport1.ToString.Substring(0, TotaleImport1.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleImport1, ",")) = 1 Then
                If TotaleImport1.ToString.LastIndexOf(",") = TotaleImport1.ToString.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TotaleFinale1.LastIndexOf(",") = TotaleFinale1.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og = 10
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TotaleImport1 & og1, font10, Brushes.Black, 595 - CInt(TotaleFinale1.ToString.Length) * 5 + og, 795 + 45)

            ' The value in column 1, row 0 of DataGridView3 is printed as is, with ",00" added
            ' unless it already has exactly one comma.
            TotaleImport = DataGridView3.Item(1, 0).Value
            If UBound(Split(TotaleImport, ",")) = 1 Then
                og = 20
                og1 = ""
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TotaleImport & og1, font10, Brushes.Black, 700 - CInt(TotaleImport.ToString.Length) * 5 + og, 795 + 45)

            ' For the three text boxes, og is set but their x positions are fixed at 100, 250 and
            ' 430, so only the suffix changes the output: "5" prints as "5,00", "5,5" as "5,50",
            ' and an empty box as ",00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & og1, font10, Brushes.Black, 100, 795 + 45)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & og1, font10, Brushes.Black, 250, 795 + 45)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    og = 10
                    og1 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    og = 20
                    og1 = "00"
                Else
                    og1 = ""
                End If
            Else
                og = 0
                og1 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & og1, font10, Brushes.Black, 430, 795 + 45)

            ' Resets the shared paging state to first-page values so the next print of this
            ' document starts from row 0. NumPagine is the row count divided by 20, rounded up: 20
            ' rows give Int(1.99) = 1, 21 rows give Int(2.04) = 2, and an empty grid gives 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = Me.DataGridView1.Rows.Count
            NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
        Else
            ' Setting HasMorePages makes the print engine raise PrintPage again for the next page,
            ' which reads the advanced NumPagParziale and ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On the normal path the connection is closed here and control falls through into
        ' errorHandler, where Err.Number is 0, so only the fonts are disposed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorHandler:
        If Err.Number <> 0 Then
            ' Dbread3 is Nothing if the error came before the query ran, hence the check before
            ' closing it.
            If Dbread3 IsNot Nothing AndAlso Not Dbread3.IsClosed Then Dbread3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim path As String
            ' Each error is appended as one line to Error.log in the application's startup folder,
            ' holding day/month/year, hour:minute, the error number, the Erl value, the form name
            ' and the description. AppendAllText creates the file when it is missing.
            path = System.Windows.Forms.Application.StartupPath & "\" & "Error.log"

            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
        ' The fonts are disposed on both the normal and the error path, since both reach this
        ' point.
        font9.Dispose()
        font10.Dispose()
        font11.Dispose()
        font12.Dispose()
        font16.Dispose()
        fontPiccola.Dispose()
    End Sub
End Class
