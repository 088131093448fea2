' Draws one page of a printed order each time the print document raises PrintPage: a stretched
' background image, a letterhead from the first row of DatiOrdinazione, the customer and document
' details from the form's controls, and up to 20 rows of DataGridView1. The form fields STARTC,
' ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry the paging state from one call
' to the next, so each call reads the values left by the previous one, including those left at the
' end of the previous job. Pages before the last ask for another page and advance the page number.
' The last page also sums the grid by the four rates on Principale, prints the per-rate, tax, net,
' gross and final totals, and resets the paging fields. The shared connection objConnection is
' opened for the letterhead query and closed before the handler returns, and errors after the
' background jump to a block that shows a message and appends to Error.log.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    'Gestione della pagina da stampare
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Errors here are skipped and execution continues. This covers opening the connection,
        ' creating the fonts and drawing the background.
        On Error Resume Next
        ' A and DecString are scratch values shared by every amount drawn below: each amount sets
        ' them just before its DrawString, A as an extra x shift and DecString as the text
        ' appended to pad the decimals.
        Dim A As Integer
        Dim DecString As String
        Dim Dr As OleDbDataReader
        Dim objCmd4 As OleDbCommand
        Dim FontIntestazione As Font
        Dim FontTesto As Font
        Dim FontLineaDoc As Font
        Dim FontTabellaTitolo As Font
        Dim imgLoc As String
        Dim RigaWord As Integer
        Dim objCMD As New OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCMD.Connection = objConnection

        A = 0

        'Carattere di stampa
        FontIntestazione = New Font("Arial", 8)
        ' FontTesto is used for almost every line, FontLineaDoc and f7b serve the two letterhead
        ' layouts, and FontIntestazione is used only for TextBox9.
        FontTesto = New Font("Arial", 10)
        FontLineaDoc = New Font("Arial", 11, FontStyle.Bold)
        FontTabellaTitolo = New Font("Arial", 10)
        Dim f14b As New Font("Arial", 16, FontStyle.Bold)
        Dim f7b As New Font("Arial", 7, FontStyle.Bold)

        ' The background image is stretched to 800 x 1200 under everything else on the page.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'Stampa intestazione dai dati dell'ordinazione
        On Error GoTo Errore

        Dim SQLString As String
        SQLString = "Select * FROM DatiOrdinazione"
        objCmd4 = New OleDbCommand(SQLString, objConnection)
        Dr = objCmd4.ExecuteReader()
        ' The result of Read is not checked, so with an empty DatiOrdinazione the first column
        ' access raises and control jumps to Errore, leaving the customer block, rows and totals
        ' undrawn.
        Dr.Read()

        ' Column 10 holds an image path. If the file exists, the logo is drawn with small text
        ' lines beneath it. Otherwise the same five letterhead lines are drawn larger at the top
        ' of the page. Only the first row of DatiOrdinazione is read.
        imgLoc = Dr(10)
        ' An empty or missing path takes the text-only branch, because File.Exists returns False
        ' instead of raising.
        If File.Exists(imgLoc) Then
            ' The logo is scaled into a 200 x 100 box at (40, 10) and disposed right after
            ' drawing, so the image file is not kept locked once the page is drawn.
            Dim ImgLogo As Image = Image.FromFile(imgLoc)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ImgLogo.Dispose()

            Dim TESTO_PAGINA As String

            TESTO_PAGINA = Dr(1).ToString
            ' The small lines start at y = 111, just under the logo's bottom edge at 10 + 100, and
            ' step down 10 units each, ending at 151.
            e.Graphics.DrawString(TESTO_PAGINA, f7b, Brushes.Black, 40, 111)

            TESTO_PAGINA = Dr(2).ToString & "   N° " & Dr(3).ToString
            e.Graphics.DrawString(TESTO_PAGINA, f7b, Brushes.Black, 40, 121)

            TESTO_PAGINA = "CAP " & Dr(4).ToString & " - " & Dr(5).ToString & " - " & Dr(6).ToString
            e.Graphics.DrawString(TESTO_PAGINA, f7b, Brushes.Black, 40, 131)

            TESTO_PAGINA = "Piva " & Dr(7).ToString & " - CF " & Dr(8).ToString
            e.Graphics.DrawString(TESTO_PAGINA, f7b, Brushes.Black, 40, 141)

            TESTO_PAGINA = Dr(9).ToString
            e.Graphics.DrawString(TESTO_PAGINA, f7b, Brushes.Black, 40, 151)
        Else
            Dim TESTO_PAGINA As String

            TESTO_PAGINA = Dr(1).ToString
            ' Without a logo the same five lines use the 11-point bold font and a 25-unit step,
            ' from y = 20 down to y = 120.
            e.Graphics.DrawString(TESTO_PAGINA, FontLineaDoc, Brushes.Black, 40, 20)

            TESTO_PAGINA = Dr(2).ToString & "   N° " & Dr(3).ToString
            e.Graphics.DrawString(TESTO_PAGINA, FontLineaDoc, Brushes.Black, 40, 45)

            TESTO_PAGINA = "CAP " & Dr(4).ToString & " - " & Dr(5).ToString & " - " & Dr(6).ToString
            e.Graphics.DrawString(TESTO_PAGINA, FontLineaDoc, Brushes.Black, 40, 70)

            TESTO_PAGINA = "Piva " & Dr(7).ToString & " - CF " & Dr(8).ToString
            e.Graphics.DrawString(TESTO_PAGINA, FontLineaDoc, Brushes.Black, 40, 95)

            TESTO_PAGINA = Dr(9).ToString
            e.Graphics.DrawString(TESTO_PAGINA, FontLineaDoc, Brushes.Black, 40, 120)

        End If
        Dr.Close()

        Dim Testo As String

        'testata
        Testo = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        ' The customer block sits on the right at x = 450, on three lines at y = 40, 60 and 80.
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 450, 40)


        Testo = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 450, 60)

        Testo = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 450, 80)


        Testo = TextBox8.Text
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 505, 175)

        Testo = TextBox9.Text
        e.Graphics.DrawString(Testo, FontIntestazione, Brushes.Black, 640, 175)

        Testo = "Ordinazione"
        ' The document line at y = 175 runs left to right: the word Ordinazione at 40, TextBox1 at
        ' 210, TextBox2 at 280, the page counter at 375, TextBox8 at 505 and TextBox9 at 640 in
        ' the smaller 8-point font.
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 40, 175)

        Testo = TextBox1.Text
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 210, 175)


        Testo = TextBox2.Text
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 280, 175)

        ' This prints the current page over the total page count, both kept in form fields.
        Testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 375, 175)

        ' ComboBox4, which accepts no typing, is printed at y = 240, just above the first row slot
        ' at 280.
        Testo = ComboBox4.Text
        e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 40, 240)

        ' The validity line is printed only when TextBox23 is not empty.
        If TextBox23.Text <> "" Then
            Testo = "Validità " & TextBox23.Text
            e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 40, 205)
        End If

        ' The exemption line is printed on every page whenever ComboBox6 is shown, not only on the
        ' last page.
        If ComboBox6.Visible = True Then
            ' y = 963 puts this line one 24-unit step below the fourth rate line at 939.
            Testo = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Testo, FontTesto, Brushes.Black, 40, 963)
        End If

        ' STARTC and ENDC are form fields that persist between PrintPage calls. Each call moves
        ' the window forward by 20 rows, except the last page, which stops at NumeroRighe. For
        ' example, with 45 rows the pages cover rows 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            ' On the first call ENDC is 0, so STARTC starts at row 0. With a single page of 15
            ' rows, NumPagParziale equals NumPagine at once and the window is 0 to 15.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        'Stampare le righe
        For RigaWord = STARTC To ENDC - 1
            'Se non ho ancora fatto tutte le righe
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' Row Y is 280 + RigaWord*25 minus 500 for each earlier page, so every page
                ' restarts at 280. For example, row 23 on page 2 lands at 280 + 575 - 500 = 355,
                ' the fourth slot.
                e.Graphics.DrawString(DataGridView1.Rows(RigaWord).Cells(0).Value & " " & DataGridView1.Rows(RigaWord).Cells(1).Value, FontTesto, Brushes.Black, 460 - (CInt(DataGridView1.Rows(RigaWord).Cells(1).Value.ToString.Length)) * 5, 280 + RigaWord * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' Like the text just drawn, which is shifted left by 5 units per character of
                ' column 1 alone (a 4-character value starts at 440), column 2 goes at the left
                ' margin x = 40 and column 3 at x = 148, on the same row Y.
                e.Graphics.DrawString(DataGridView1.Rows(RigaWord).Cells(2).Value, FontTesto, Brushes.Black, 40, 280 + RigaWord * 25 - ((NumPagParziale - 1) * 20 * 25))

                e.Graphics.DrawString(DataGridView1.Rows(RigaWord).Cells(3).Value, FontTesto, Brushes.Black, 148, 280 + RigaWord * 25 - ((NumPagParziale - 1) * 20 * 25))


                ' The decimal test splits on a comma, so it relies on a culture whose decimal
                ' separator is a comma. A value with a comma gets no suffix and is shifted 20 to
                ' the right. Any other value gets ",00" appended.
                If UBound(Split(DataGridView1.Rows(RigaWord).Cells(4).Value.ToString, ",")) = 1 Then
                    A = 20
                    DecString = ""
                Else
                    A = 0
                    DecString = ",00"
                End If

                ' The X position right-aligns the value on about 5 units per character. For
                ' example, a 6-character value is drawn at 580 - 30 = 550, plus A.
                e.Graphics.DrawString(DataGridView1.Rows(RigaWord).Cells(4).Value & DecString, FontTesto, Brushes.Black, 580 - (CInt(DataGridView1.Rows(RigaWord).Cells(4).Value.ToString.Length)) * 5 + A, 280 + RigaWord * 25 - ((NumPagParziale - 1) * 20 * 25))
                ' Column 5 gets the same comma test as column 4, but is right-aligned against x =
                ' 700 instead of 580.
                If UBound(Split(DataGridView1.Rows(RigaWord).Cells(5).Value.ToString, ",")) = 1 Then
                    A = 20
                    DecString = ""
                Else
                    A = 0
                    DecString = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(RigaWord).Cells(5).Value & DecString, FontTesto, Brushes.Black, 700 - (CInt(DataGridView1.Rows(RigaWord).Cells(5).Value.ToString.Length)) * 5 + A, 280 + RigaWord * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' RIGHEfatte counts the rows drawn so far. The guard above, RIGHEfatte - 1 <
                ' NumeroRighe - 1, is the same as RIGHEfatte < NumeroRighe, so no row is drawn
                ' once the count reaches the total.
                RIGHEfatte = RigaWord + 1
            End If
        Next


        ' Everything in this branch runs only on the last page: the totals, then the reset of the
        ' paging fields for the next job.
        If NumPagParziale = NumPagine Then
            ' For each rate N, TotaleRigaIvaN sums column 5 of the rows whose column 6 matches
            ' that rate, TotaleRigaIvaN_NoIva sums column 7 of the same rows, and TotaleIvaN holds
            ' the tax worked out from their difference.
            Dim TotaleRigaIva1 As Double
            Dim TotaleRigaIva2 As Double
            Dim TotaleRigaIva3 As Double
            Dim TotaleRigaIva4 As Double
            Dim TotaleIva1 As Double 'Totale Iva
            Dim TotaleIva2 As Double
            Dim TotaleIva3 As Double
            Dim TotaleIva4 As Double
            Dim TOTALEIVA As Double
            Dim TotaleRiga_NoIva As Double
            Dim TotaleRigaIva1_NoIva As Double
            Dim TotaleRigaIva2_NoIva As Double
            Dim TotaleRigaIva3_NoIva As Double
            Dim TotaleRigaIva4_NoIva As Double
            Dim VAR As Object
            Dim StringaTotale As String
            Dim StringaTotaleIva As String
            Dim StringaIva4 As String
            Dim TotaleRigaFINALE As Double
            Dim StringaTotaleFINALE As String
            Dim Xx As Integer

            TotaleRigaIva1 = 0
            TotaleRigaIva2 = 0
            TotaleRigaIva3 = 0
            TotaleRigaIva4 = 0

            TotaleIva1 = 0
            TotaleIva2 = 0
            TotaleIva3 = 0
            TotaleIva4 = 0

            TotaleRiga_NoIva = 0
            TotaleRigaIva1_NoIva = 0
            TotaleRigaIva2_NoIva = 0
            TotaleRigaIva3_NoIva = 0
            TotaleRigaIva4_NoIva = 0

            StringaTotale = ""
            StringaTotaleFINALE = ""

            ' This loop scans every grid row regardless of the page window, so the per-rate sums
            ' cover the whole order, not only the rows on this page.
            For Xx = 0 To DataGridView1.RowCount - 1
                'calcolo se sono 4 aliquote
                Select Case DataGridView1.Rows(Xx).Cells(6).Value.ToString
                    ' Rows are matched by the text of column 6 against the four rate labels on
                    ' Principale. A row with any other text adds to none of the rate sums, and if
                    ' two labels hold the same text only the first matching Case runs.
                    Case Principale.IVA1.Text
                        ' Adding the cell values to a Double converts them at run time, so a cell
                        ' that is not numeric raises and control jumps to Errore.
                        TotaleRigaIva1 = TotaleRigaIva1 + DataGridView1.Rows(Xx).Cells(5).Value
                        TotaleRigaIva1_NoIva = TotaleRigaIva1_NoIva + DataGridView1.Rows(Xx).Cells(7).Value
                    Case Principale.IVA2.Text
                        TotaleRigaIva2 = TotaleRigaIva2 + DataGridView1.Rows(Xx).Cells(5).Value
                        TotaleRigaIva2_NoIva = TotaleRigaIva2_NoIva + DataGridView1.Rows(Xx).Cells(7).Value
                    Case Principale.IVA3.Text
                        TotaleRigaIva3 = TotaleRigaIva3 + DataGridView1.Rows(Xx).Cells(5).Value
                        TotaleRigaIva3_NoIva = TotaleRigaIva3_NoIva + DataGridView1.Rows(Xx).Cells(7).Value
                    Case Principale.IVA4.Text
                        TotaleRigaIva4 = TotaleRigaIva4 + DataGridView1.Rows(Xx).Cells(5).Value
                        TotaleRigaIva4_NoIva = TotaleRigaIva4_NoIva + DataGridView1.Rows(Xx).Cells(7).Value
                End Select
                TotaleRiga_NoIva = TotaleRiga_NoIva + DataGridView1.Rows(Xx).Cells(7).Value

                ' The totals are drawn only once, while handling row ENDC - 1. On the last page
                ' that is the final row, so every row has already been summed. If the grid is
                ' empty, nothing in this block is drawn.
                If Xx = ENDC - 1 Then

                    ' This keeps the integer part, the comma and one decimal digit, and uses that
                    ' length to right-align the value. For example, 1234,56 gives "1234,5": the
                    ' offset is 6*5 = 30, and with A = 10 the value is drawn at x = 190. Without a
                    ' comma, the whole string is kept.
                    StringaTotale = If(TotaleRigaIva1.ToString.IndexOf(",") < 0, TotaleRigaIva1.ToString, (TotaleRigaIva1).ToString.Substring(0, TotaleRigaIva1.ToString.IndexOf(",") + 2))
                    ' Split turns the Double into text first, so this tests for exactly one comma
                    ' in it. A value with one decimal digit, such as 12,5, gets "0" appended to
                    ' print as 12,50, and a whole number gets ",00". A shifts the text right to
                    ' make up for the characters the length measure does not count.
                    If UBound(Split(TotaleRigaIva1, ",")) = 1 Then
                        If TotaleRigaIva1.ToString.LastIndexOf(",") = TotaleRigaIva1.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaTotale.LastIndexOf(",") = StringaTotale.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If

                    ' The four rate rows are drawn 22 units apart at y = 873, 895, 917 and 939,
                    ' with taxable totals right-aligned against x = 210 and tax against x = 300.
                    e.Graphics.DrawString(Principale.IVA1.Text + "% " + ComboBox6.Text, FontTesto, Brushes.Black, 54, 873)

                    e.Graphics.DrawString(TotaleRigaIva1 & DecString, FontTesto, Brushes.Black, 210 - (CInt(StringaTotale.ToString.Length)) * 5 + A, 873)
                    ' Resetting A keeps the zero tax unshifted. Its text "0" has length 1, so
                    ' "0,00" is drawn at x = 300 - 5 = 295.
                    A = 0

                    ' The first rate always prints a tax of zero, and its label carries the
                    ' ComboBox6 text next to the rate.
                    TotaleIva1 = CDbl("0,00")

                    e.Graphics.DrawString(TotaleIva1 & ",00", FontTesto, Brushes.Black, 300 - (CInt(TotaleIva1.ToString.Length)) * 5 + A, 873)

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    StringaTotale = If(TotaleRigaIva2.ToString.IndexOf(",") < 0, TotaleRigaIva2.ToString, (TotaleRigaIva2).ToString.Substring(0, TotaleRigaIva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleRigaIva2, ",")) = 1 Then
                        If TotaleRigaIva2.ToString.LastIndexOf(",") = TotaleRigaIva2.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaTotale.LastIndexOf(",") = StringaTotale.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If


                    ' The labels for rates 2 to 4 carry no ComboBox6 text and start further right,
                    ' at x = 97, 90 and 90.
                    e.Graphics.DrawString(Principale.IVA2.Text + "%", FontTesto, Brushes.Black, 97, 895)

                    e.Graphics.DrawString(TotaleRigaIva2 & DecString, FontTesto, Brushes.Black, 210 - (CInt(StringaTotale.ToString.Length)) * 5 + A, 895)


                    ' The tax is the difference between column 5 and column 7, times the rate,
                    ' divided by 100. For example, 122 - 0 at rate 22 gives 26.84. The result is
                    ' rounded to 2 decimals with midpoint values rounded away from zero.
                    TotaleIva2 = ((TotaleRigaIva2 - TotaleRigaIva2_NoIva) / 100) * CDbl(Principale.IVA2.Text)
                    TotaleIva2 = Math.Round(TotaleIva2, 2, MidpointRounding.AwayFromZero)

                    StringaTotaleIva = If(TotaleIva2.ToString.IndexOf(",") < 0, TotaleIva2.ToString, (TotaleIva2).ToString.Substring(0, TotaleIva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIva2, ",")) = 1 Then
                        If TotaleIva2.ToString.LastIndexOf(",") = TotaleIva2.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaTotaleIva.LastIndexOf(",") = StringaTotaleIva.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If

                    e.Graphics.DrawString(TotaleIva2 & DecString, FontTesto, Brushes.Black, 300 - (CInt(StringaTotaleIva.ToString.Length)) * 5 + A, 895)


                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    StringaTotale = If(TotaleRigaIva3.ToString.IndexOf(",") < 0, TotaleRigaIva3.ToString, (TotaleRigaIva3).ToString.Substring(0, TotaleRigaIva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleRigaIva3, ",")) = 1 Then
                        If TotaleRigaIva3.ToString.LastIndexOf(",") = TotaleRigaIva3.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaTotale.LastIndexOf(",") = StringaTotale.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If


                    e.Graphics.DrawString(Principale.IVA3.Text + "%", FontTesto, Brushes.Black, 90, 917)

                    e.Graphics.DrawString(TotaleRigaIva3 & DecString, FontTesto, Brushes.Black, 210 - (CInt(StringaTotale.ToString.Length)) * 5 + A, 917)

                    ' Rate 3 computes its tax the same way as rate 2. For example, 1000 in column
                    ' 5, 0 in column 7 and a rate text of 10 give 100. CDbl reads the rate text
                    ' with the current culture, so a decimal rate must use the comma.
                    TotaleIva3 = ((TotaleRigaIva3 - TotaleRigaIva3_NoIva) / 100) * CDbl(Principale.IVA3.Text)
                    TotaleIva3 = Math.Round(TotaleIva3, 2, MidpointRounding.AwayFromZero)

                    StringaTotaleIva = If(TotaleIva3.ToString.IndexOf(",") < 0, TotaleIva3.ToString, (TotaleIva3).ToString.Substring(0, TotaleIva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIva3, ",")) = 1 Then
                        If TotaleIva3.ToString.LastIndexOf(",") = TotaleIva3.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaTotaleIva.LastIndexOf(",") = StringaTotaleIva.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If

                    e.Graphics.DrawString(TotaleIva3 & DecString, FontTesto, Brushes.Black, 300 - (CInt(StringaTotaleIva.ToString.Length)) * 5 + A, 917)
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


                    StringaIva4 = If(TotaleRigaIva4.ToString.IndexOf(",") < 0, TotaleRigaIva4.ToString, (TotaleRigaIva4).ToString.Substring(0, TotaleRigaIva4.ToString.IndexOf(",") + 2))


                    ' Here the comma test runs on the trimmed StringaIva4 instead of the full
                    ' total. It gives the same answer, because the trimming always keeps the comma
                    ' when there is one.
                    If UBound(Split(StringaIva4, ",")) = 1 Then
                        If TotaleRigaIva4.ToString.LastIndexOf(",") = TotaleRigaIva4.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaIva4.LastIndexOf(",") = StringaIva4.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA4.Text + "%", FontTesto, Brushes.Black, 90, 939)

                    e.Graphics.DrawString(TotaleRigaIva4 & DecString, FontTesto, Brushes.Black, 210 - (CInt(StringaIva4.ToString.Length)) * 5 + A, 939)

                    TotaleIva4 = ((TotaleRigaIva4 - TotaleRigaIva4_NoIva) / 100) * CDbl(Principale.IVA4.Text)
                    TotaleIva4 = Math.Round(TotaleIva4, 2, MidpointRounding.AwayFromZero)


                    StringaTotaleIva = If(TotaleIva4.ToString.IndexOf(",") < 0, TotaleIva4.ToString, (TotaleIva4).ToString.Substring(0, TotaleIva4.ToString.IndexOf(",") + 2))

                    If UBound(Split(TotaleIva4, ",")) = 1 Then
                        If TotaleIva4.ToString.LastIndexOf(",") = TotaleIva4.ToString.Length - 2 Then
                            A = 10
                            DecString = "0"
                        ElseIf StringaTotaleIva.LastIndexOf(",") = StringaTotaleIva.Length - 1 Then
                            A = 20
                            DecString = "00"
                        Else
                            A = 10
                            DecString = ""
                        End If
                    Else
                        A = 0
                        DecString = ",00"
                    End If

                    e.Graphics.DrawString(TotaleIva4 & DecString, FontTesto, Brushes.Black, 300 - (CInt(StringaTotaleIva.ToString.Length)) * 5 + A, 939)

                End If
            Next

            ' This sum replaces the running total from the loop, so only rows matching one of the
            ' four rates are included.
            TotaleRiga_NoIva = TotaleRigaIva1_NoIva + TotaleRigaIva2_NoIva + TotaleRigaIva3_NoIva + TotaleRigaIva4_NoIva

            ' The net total is drawn on the y = 807 line, right-aligned on x = 250, between the
            ' gross sum at x = 90 and the final total at x = 700.
            StringaTotale = If(TotaleRiga_NoIva.ToString.IndexOf(",") < 0, TotaleRiga_NoIva.ToString, (TotaleRiga_NoIva).ToString.Substring(0, TotaleRiga_NoIva.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleRiga_NoIva, ",")) = 1 Then
                If TotaleRiga_NoIva.ToString.LastIndexOf(",") = TotaleRiga_NoIva.ToString.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf StringaTotale.LastIndexOf(",") = StringaTotale.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    A = 10
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            e.Graphics.DrawString(TotaleRiga_NoIva & DecString, FontTesto, Brushes.Black, 250 - (CInt(StringaTotale.ToString.Length)) * 5 + A, 807)


            ' VAR is an Object holding the gross sum of the four rates, so the subtraction and
            ' string work done on it below are resolved at run time.
            VAR = TotaleRigaIva1 + TotaleRigaIva2 + TotaleRigaIva3 + TotaleRigaIva4


            StringaTotale = If(VAR.ToString.IndexOf(",") < 0, VAR.ToString, (VAR).ToString.Substring(0, VAR.ToString.IndexOf(",") + 2))
            If UBound(Split(VAR, ",")) = 1 Then
                If VAR.ToString.LastIndexOf(",") = VAR.ToString.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf StringaTotale.LastIndexOf(",") = StringaTotale.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    A = 10
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            e.Graphics.DrawString(VAR & DecString, FontTesto, Brushes.Black, 90 - (CInt(StringaTotale.ToString.Length)) * 5 + A, 807)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            TotaleRigaFINALE = VAR - TotaleRiga_NoIva + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))

            ' The final total just computed is the gross minus the net plus the three extra
            ' amounts from TextBox15, TextBox16 and TextBox17, each taken as 0 when blank. For
            ' example, gross 122, net 0 and extras 5, blank and blank give 127. A non-numeric
            ' extra makes CDbl raise.
            StringaTotaleFINALE = If(TotaleRigaFINALE.ToString.IndexOf(",") < 0, TotaleRigaFINALE.ToString, (TotaleRigaFINALE).ToString.Substring(0, TotaleRigaFINALE.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleRigaFINALE, ",")) = 1 Then
                If TotaleRigaFINALE.ToString.LastIndexOf(",") = TotaleRigaFINALE.ToString.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf StringaTotaleFINALE.LastIndexOf(",") = StringaTotaleFINALE.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    A = 10
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            ' Unlike the other totals, this offset uses the length of the full TotaleRigaFINALE
            ' text rather than the trimmed StringaTotaleFINALE.
            e.Graphics.DrawString(TotaleRigaFINALE & DecString, FontTesto, Brushes.Black, 700 - (CInt(TotaleRigaFINALE.ToString.Length)) * 5 + A, 807)

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            TOTALEIVA = TotaleIva1 + TotaleIva2 + TotaleIva3 + TotaleIva4

            StringaTotaleIva = If(TOTALEIVA.ToString.IndexOf(",") < 0, TOTALEIVA.ToString, (TOTALEIVA).ToString.Substring(0, TOTALEIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTALEIVA, ",")) = 1 Then
                If TOTALEIVA.ToString.LastIndexOf(",") = TOTALEIVA.ToString.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf StringaTotaleIva.LastIndexOf(",") = StringaTotaleIva.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    A = 10
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            ' The summed tax goes on the y = 840 line at x = 595, beside the DataGridView3 value
            ' at 700 and the three extras at 100, 250 and 430.
            e.Graphics.DrawString(TOTALEIVA & DecString, FontTesto, Brushes.Black, 595 - (CInt(StringaTotaleIva.ToString.Length)) * 5 + A, 840)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            VAR = DataGridView3.Item(1, 0).Value
            ' The DataGridView3 cell (1, 0) is printed as it stands in the grid. It is padded only
            ' by the simple comma test used for the row amounts: a value with one comma gets no
            ' suffix and is shifted 20 to the right.
            If UBound(Split(VAR, ",")) = 1 Then
                A = 20
                DecString = ""
            Else
                A = 0
                DecString = ",00"
            End If

            e.Graphics.DrawString(VAR & DecString, FontTesto, Brushes.Black, 700 - (CInt(VAR.ToString.Length)) * 5 + A, 840)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                ' The three extras are drawn at fixed x positions, so only DecString changes what
                ' prints. A blank box splits into one empty element, takes the ",00" branch, and
                ' prints as ",00".
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & DecString, FontTesto, Brushes.Black, 100, 840)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & DecString, FontTesto, Brushes.Black, 250, 840)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    A = 10
                    DecString = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    A = 20
                    DecString = "00"
                Else
                    DecString = ""
                End If
            Else
                A = 0
                DecString = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & DecString, FontTesto, Brushes.Black, 430, 840)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            e.HasMorePages = False
            ' Setting STARTC, ENDC and the page number to 0, 0 and 1 makes the next job's first
            ' page start again at row 0 and y = 280.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            ' NumeroRighe is read from the grid as it is now, so rows added or removed before the
            ' next print change where that job's last window ends.
            NumeroRighe = DataGridView1.Rows.Count
            ' NumPagine is the row count divided by 20, rounded up. For example, 40 rows give
            ' Int(2.99) = 2, 41 rows give Int(3.04) = 3, and 0 rows give 0. These resets prepare
            ' the fields for the next print job.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))
            ' Putting RIGHEfatte back to 0 lets the row guard draw rows again in the next job.
            RIGHEfatte = 0

        Else

            ' Setting HasMorePages to True makes PrintDocument raise PrintPage again. The page
            ' number is advanced here, so the next call takes the next window of 20 rows.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If


        ' On the normal path the connection is closed here; the Errore block also closes it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Errore is also reached by normal flow. The message and log entry appear only when Err.Number is
' nonzero.
Errore:
        ' Dr is still Nothing when the error comes before ExecuteReader, so it is tested before
        ' IsClosed is read.
        If Dr IsNot Nothing AndAlso Not Dr.IsClosed Then Dr.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' Any nonzero Err.Number counts as True here. An error before the HasMorePages = True line
        ' leaves it False, so the job ends on this page and the reset of the paging fields is
        ' skipped.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error appends one line to Error.log in the application folder, with
            ' day/month/year, hour:minute, the error number and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            ' Si procede Senza Errori
        End If

        ' This disposal follows the Errore label, so the fonts are released both on the normal
        ' path and after an error jump.
        FontIntestazione.Dispose()
        FontTesto.Dispose()
        FontLineaDoc.Dispose()
        FontTabellaTitolo.Dispose()
        f14b.Dispose()
        f7b.Dispose()

    End Sub


End Class
