' Prints a multi-page transport document (DDT) and handles a few combo box events on the same
' form. PrintPage draws one page per call: a background image, a sender header from the first row
' of DatiDDT, recipient and transport fields from the form's text boxes, up to 20 rows of
' DataGridView1, and, on the last page only, the totals broken down by VAT rate. The page range
' and counters (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) are form fields
' that persist between PrintPage calls. They must hold their starting values before printing
' begins, and the last page sets them back to those values for the next print.
Imports MySql.Data.MySqlClient
Partial Public Class zInsDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The PrintDocument calls this once per page for as long as the previous call set
    ''' e.HasMorePages to True, so each call works out its own row range from the shared counters.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo further down, errors are skipped, so a failed connection open or
        ' a missing background image does not stop the page from being drawn.
        On Error Resume Next

        'Settaggi della connessione
        'apro la connessione al database
        Dim objCommand As New MySqlCommand
        ' The connection is closed again at the end of the page, or at Errore1 after an error.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'Assegno la connessione aperta al command...
        objCommand.Connection = objConnection


        'Variabile contatore
        Dim I As Integer
        'Variabile decimali
        Dim decimali As Integer = 0
        Dim decimali2 As String
        Dim STE As New Font("Arial", 8)
        Dim NormalFont As New Font("Arial", 10)
        Dim BoldFont As New Font("Arial", 11, FontStyle.Bold)
        Dim NormalFont35 As New Font("Arial", 10)
        Dim TestoGrande As New Font("Arial", 16, FontStyle.Bold)
        Dim TestoPiccolo As New Font("Arial", 7, FontStyle.Bold)
        ' The background picture is stretched to 800 by 1200 units, and every later coordinate on
        ' the page is placed against it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to Errore1, which closes the reader and the connection,
        ' shows a message and appends to Error.log. The fonts are still disposed after that.
        On Error GoTo Errore1
        Dim selectCommand As String = "Select * FROM DatiDDT"
        Dim cmd As New MySqlCommand(selectCommand, objConnection)
        ' Only the first row is read. If DatiDDT is empty, reading a column fails and control goes
        ' to Errore1.
        Dim datareader As MySqlDataReader = cmd.ExecuteReader()
        datareader.Read()
        ' Column 10 holds a logo file path. When the file exists, columns 1 to 9 are printed in
        ' 7-point bold below the logo at 10-unit spacing. Otherwise they are printed in 11-point
        ' bold from the top at 25-unit spacing.
        Dim LogoDDT As String = datareader(10).ToString
        If IO.File.Exists(LogoDDT) = True Then
            Dim LogoImg As Image = Image.FromFile(LogoDDT)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            LogoImg.Dispose()

            Dim myString As String = datareader(1).ToString()
            e.Graphics.DrawString(myString, TestoPiccolo, Brushes.Black, 40, 111)
            myString = datareader(2).ToString() + "   N° " + datareader(3).ToString()
            e.Graphics.DrawString(myString, TestoPiccolo, Brushes.Black, 40, 121)
            myString = "CAP " + datareader(4).ToString() + " - " + datareader(5).ToString() + " - " + datareader(6).ToString()
            e.Graphics.DrawString(myString, TestoPiccolo, Brushes.Black, 40, 131)
            myString = "Piva " + datareader(7).ToString() + " - CF " + datareader(8).ToString()
            e.Graphics.DrawString(myString, TestoPiccolo, Brushes.Black, 40, 141)
            myString = "Reg. Sanità N° " + datareader(9).ToString()
            e.Graphics.DrawString(myString, TestoPiccolo, Brushes.Black, 40, 151)
        Else

            Dim myString As String = datareader(1).ToString()
            e.Graphics.DrawString(myString, BoldFont, Brushes.Black, 40, 20)
            myString = datareader(2).ToString() + "   N° " + datareader(3).ToString()
            e.Graphics.DrawString(myString, BoldFont, Brushes.Black, 40, 45)
            myString = "CAP " + datareader(4).ToString() + " - " + datareader(5).ToString() + " - " + datareader(6).ToString()
            e.Graphics.DrawString(myString, BoldFont, Brushes.Black, 40, 70)
            myString = "Piva " + datareader(7).ToString() + " - CF " + datareader(8).ToString()
            e.Graphics.DrawString(myString, BoldFont, Brushes.Black, 40, 95)
            myString = "Reg. Sanità N° " + datareader(9).ToString()
            e.Graphics.DrawString(myString, BoldFont, Brushes.Black, 40, 120)
        End If


        datareader.Close()

        Dim testo As String = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 450, 40)
        testo = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 450, 60)
        testo = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 450, 80)
        testo = TextBox8.Text
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 505, 175)
        testo = TextBox9.Text
        e.Graphics.DrawString(testo, STE, Brushes.Black, 640, 175)
        testo = "DDT"
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 40, 175)
        testo = TextBox1.Text
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 210, 175)
        testo = TextBox2.Text
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 280, 175)
        ' The page label is current/total, for example "2/3".
        testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 375, 175)
        testo = "Motivo del DDT : " & TextBox23.Text
        e.Graphics.DrawString(testo, NormalFont, Brushes.Black, 280, 235)
        testo = "Vettore : " & TextBox26.Text
        e.Graphics.DrawString(testo, STE, Brushes.Black, 40, 205)
        testo = "Porto : " & TextBox25.Text
        e.Graphics.DrawString(testo, STE, Brushes.Black, 280, 205)
        testo = "Destinazione : " & TextBox24.Text
        e.Graphics.DrawString(testo, STE, Brushes.Black, 505, 205)
        ' Day and month are not zero-padded, so a single-digit day prints as one digit.
        testo = "Inizio Trasporto : " + _
                DateTimePicker1.Value.Date.Day.ToString() + _
                "/" + _
                DateTimePicker1.Value.Date.Month.ToString() + _
                "/" + _
                DateTimePicker1.Value.Date.Year.ToString()

        e.Graphics.DrawString(testo, STE, Brushes.Black, 40, 240)
        testo = "Timbro e Firma"
        e.Graphics.DrawString(testo, STE, Brushes.Black, 390, 860)
        ' This picks the rows for this page. With 45 rows and 3 pages, page 1 gets 0–20, page 2
        ' gets 20–40, and page 3 gets 40 up to NumeroRighe, which is 45. ENDC must be 0 before the
        ' first page.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        For I = STARTC To ENDC - 1

            ' This is the same as RIGHEfatte < NumeroRighe. RIGHEfatte is set to I + 1 after each
            ' printed row.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' The y value restarts at 280 on every page: 280 + I*25 - (page-1)*500. For row I
                ' = 20 on page 2 that gives 280 + 500 - 500 = 280. The x value shifts left 5 units
                ' per character of cell 1 to roughly right-align it.
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(0).Value & " " & DataGridView1.Rows(I).Cells(1).Value, NormalFont, Brushes.Black, 460 - Int(DataGridView1.Rows(I).Cells(1).Value.ToString.Length) * 5, 280 + I * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(2).Value, NormalFont, Brushes.Black, 40, 280 + I * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(3).Value, NormalFont, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * 20 * 25)
                ' Splitting on the comma gives an upper bound of 1 only when the text has exactly
                ' one comma. That value is printed as is, moved 20 units right. Any other text
                ' gets ",00" appended and no shift.
                If UBound(Split(DataGridView1.Rows(I).Cells(4).Value.ToString, ",")) = 1 Then
                    decimali = 20
                    decimali2 = ""
                Else
                    decimali = 0
                    decimali2 = ",00"
                End If
                ' Cell 4 is right-aligned near x 580. For "12", x = 580 - 10 = 570 and the text is
                ' "12,00". For "12,5", x = 580 - 20 + 20 = 580 and the text is unchanged.
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(4).Value & decimali2, NormalFont, Brushes.Black, 580 - Int(DataGridView1.Rows(I).Cells(4).Value.ToString.Length) * 5 + decimali, 280 + I * 25 - (NumPagParziale - 1) * 20 * 25)
                If UBound(Split(DataGridView1.Rows(I).Cells(5).Value.ToString, ",")) = 1 Then
                    decimali = 20
                    decimali2 = ""
                Else
                    decimali = 0
                    decimali2 = ",00"
                End If
                ' Cell 5 uses the same rule near x 700. The same cell is summed per VAT rate in
                ' the totals below.
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(5).Value & decimali2, NormalFont, Brushes.Black, 700 - Int(DataGridView1.Rows(I).Cells(5).Value.ToString.Length) * 5 + decimali, 280 + I * 25 - (NumPagParziale - 1) * 20 * 25)
                RIGHEfatte = I + 1
            End If
        Next
        ' Totals are drawn only on the last page. That branch also resets the paging state, while
        ' the other branch asks for another page.
        If NumPagParziale = NumPagine Then
            Dim Esente As Double = 0
            Dim _4 As Double = 0
            Dim iva10 As Double = 0
            Dim iva20 As Double = 0
            Dim Esente1 As Double = 0
            Dim stringaIva4 As String
            Dim iva4 As Double = 0
            Dim stringaIva10 As String
            Dim iva101 As Double = 0
            Dim stringaIva20 As String
            Dim iva201 As Double = 0
            Dim STRINGAESE As String
            Dim STRINGA4 As String
            Dim STRINGA10 As String
            Dim STRINGA20 As String
            Dim ESE As Double
            Dim TotaleTotale As Double
            Dim SommaTotali As Object
            Dim TotaleFinale As Object
            Dim TotaleImpo As String = ""
            Dim TotaleESE As String = ""
            Dim IMPONIBILETOTALE As Double = 0
            Dim IMPOSTATOTALE As Double = 0
            Dim TOT4 As Double = 0
            Dim TOT10 As Double = 0
            Dim TOT20 As Double = 0

            ' This loop covers every grid row, not only this page's rows, so the totals span the
            ' whole document.
            For I = 0 To DataGridView1.RowCount - 1
                ' The rate comes from the text of cell 6. "0" and "Esente" both go into the exempt
                ' group. Text matching none of the cases adds nothing to any group, but still adds
                ' cell 7 to IMPONIBILETOTALE at the next step.
                Select Case DataGridView1.Rows(I).Cells(6).Value.ToString
                    Case "0"
                        Esente = Esente + DataGridView1.Rows(I).Cells(5).Value
                        IMPOSTATOTALE = IMPOSTATOTALE + DataGridView1.Rows(I).Cells(7).Value

                    Case "Esente"
                        Esente = Esente + DataGridView1.Rows(I).Cells(5).Value
                        IMPOSTATOTALE = IMPOSTATOTALE + DataGridView1.Rows(I).Cells(7).Value
                    Case "4"
                        _4 = _4 + DataGridView1.Rows(I).Cells(5).Value
                        TOT4 = TOT4 + DataGridView1.Rows(I).Cells(7).Value
                    Case "10"
                        iva10 = iva10 + DataGridView1.Rows(I).Cells(5).Value
                        TOT10 = TOT10 + DataGridView1.Rows(I).Cells(7).Value
                    Case "20"
                        iva20 = iva20 + DataGridView1.Rows(I).Cells(5).Value
                        TOT20 = TOT20 + DataGridView1.Rows(I).Cells(7).Value
                End Select
                IMPONIBILETOTALE = IMPONIBILETOTALE + DataGridView1.Rows(I).Cells(7).Value
                If I = ENDC - 1 Then
                    ' The text is cut one character after the comma and is used only to estimate
                    ' width. For example, "123,45" becomes "123,4". With no comma, the whole text is kept.
                    STRINGAESE = If(Esente.ToString.IndexOf(",") < 0, Esente.ToString, Esente.ToString.Substring(0, Esente.ToString.IndexOf(",") + 2))
                    If UBound(Split(Esente, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    ' The four rate lines sit at y 873, 895, 917 and 939. Taxable amounts are
                    ' right-aligned near x 210 and tax amounts near x 300, using the same comma
                    ' rule as the rows.
                    e.Graphics.DrawString("Esente " & ComboBox6.Text, NormalFont, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Esente & decimali2, NormalFont, Brushes.Black, 210 - Int(STRINGAESE.ToString.Length) * 5 + decimali, 873)
                    decimali = 0
                    Esente1 = "0,00"
                    ' The exempt line's tax column always shows a zero amount.
                    e.Graphics.DrawString(Esente1 & ",00", NormalFont, Brushes.Black, 300 - Int(Esente1.ToString.Length) * 5 + decimali, 873)
                    STRINGA4 = If(_4.ToString.IndexOf(",") < 0, _4.ToString, _4.ToString.Substring(0, _4.ToString.IndexOf(",") + 2))
                    If UBound(Split(_4, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    e.Graphics.DrawString("4%", NormalFont, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(_4 & decimali2, NormalFont, Brushes.Black, 210 - Int(STRINGA4.ToString.Length) * 5 + decimali, 895)
                    ' The tax is the rate applied to the difference between the group's cell 5 sum
                    ' and its cell 7 sum. For example, _4 = 104 and TOT4 = 4 give (100 / 100) * 4
                    ' = 4.
                    iva4 = ((_4 - TOT4) / 100) * 4
                    ' Rounding is to 2 decimals with halves away from zero, so 1.125 becomes 1.13
                    ' rather than 1.12.
                    iva4 = Math.Round(iva4, 2, MidpointRounding.AwayFromZero)
                    stringaIva4 = If(iva4.ToString.IndexOf(",") < 0, iva4.ToString, iva4.ToString.Substring(0, iva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva4, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    e.Graphics.DrawString(iva4 & decimali2, NormalFont, Brushes.Black, 300 - Int(stringaIva4.ToString.Length) * 5 + decimali, 895)
                    STRINGA10 = If(iva10.ToString.IndexOf(",") < 0, iva10.ToString, iva10.ToString.Substring(0, iva10.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva10, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    e.Graphics.DrawString("10%", NormalFont, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(iva10 & decimali2, NormalFont, Brushes.Black, 210 - Int(STRINGA10.ToString.Length) * 5 + decimali, 917)
                    ' The 10% line follows the same steps as the 4% line: tax = (cell 5 sum - cell
                    ' 7 sum) / 100 * 10, rounded to 2 decimals.
                    iva101 = ((iva10 - TOT10) / 100) * 10
                    iva101 = Math.Round(iva101, 2, MidpointRounding.AwayFromZero)
                    stringaIva10 = If(iva101.ToString.IndexOf(",") < 0, iva101.ToString, iva101.ToString.Substring(0, iva101.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva101, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    e.Graphics.DrawString(iva101 & decimali2, NormalFont, Brushes.Black, 300 - Int(stringaIva10.ToString.Length) * 5 + decimali, 917)
                    STRINGA20 = If(iva20.ToString.IndexOf(",") < 0, iva20.ToString, iva20.ToString.Substring(0, iva20.ToString.IndexOf(",") + 2))
                    If UBound(Split(STRINGA20, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    e.Graphics.DrawString("20%", NormalFont, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(iva20 & decimali2, NormalFont, Brushes.Black, 210 - Int(STRINGA20.ToString.Length) * 5 + decimali, 939)
                    ' The 20% line follows the same steps, with the rate as 20.
                    iva201 = ((iva20 - TOT20) / 100) * 20
                    iva201 = Math.Round(iva201, 2, MidpointRounding.AwayFromZero)
                    stringaIva20 = If(iva201.ToString.IndexOf(",") < 0, iva201.ToString, iva201.ToString.Substring(0, iva201.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva201, ",")) = 1 Then
                        decimali = 20
                        decimali2 = ""
                    Else
                        decimali = 0
                        decimali2 = ",00"
                    End If
                    e.Graphics.DrawString(iva201 & decimali2, NormalFont, Brushes.Black, 300 - Int(stringaIva20.ToString.Length) * 5 + decimali, 939)

                End If

            Next


            ' The value printed at x 250 is the sum of cell 7 over the exempt, 4, 10 and 20
            ' groups. This replaces the running total kept in the loop, so rows with another cell
            ' 6 text do not count here.
            IMPONIBILETOTALE = IMPOSTATOTALE + TOT4 + TOT10 + TOT20
            Dim TOTALESTRINGA As String = If(IMPONIBILETOTALE.ToString.IndexOf(",") < 0, IMPONIBILETOTALE.ToString, IMPONIBILETOTALE.ToString.Substring(0, IMPONIBILETOTALE.ToString.IndexOf(",") + 2))
            If UBound(Split(IMPONIBILETOTALE, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(IMPONIBILETOTALE & decimali2, NormalFont, Brushes.Black, 250 - Int(TOTALESTRINGA.ToString.Length) * 5 + decimali, 807)
            ' SommaTotali is the sum of cell 5 over the four rate groups. It is printed
            ' right-aligned near x 90 on the same line.
            SommaTotali = Esente + _4 + iva10 + iva20
            TotaleESE = If(SommaTotali.ToString.IndexOf(",") < 0, SommaTotali.ToString, SommaTotali.ToString.Substring(0, SommaTotali.ToString.IndexOf(",") + 2))
            If UBound(Split(SommaTotali, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(SommaTotali & decimali2, NormalFont, Brushes.Black, 90 - Int(TotaleESE.ToString.Length) * 5 + decimali, 807)
            ' An empty box counts as 0. Non-numeric text raises an error and jumps to Errore1, so
            ' the remaining totals are not printed.
            TotaleTotale = SommaTotali - IMPONIBILETOTALE + (If(TextBox15.Text.Trim() = "", 0, CDbl(TextBox15.Text)) * 1) + (If(TextBox16.Text.Trim() = "", 0, CDbl(TextBox16.Text)) * 1) + (If(TextBox17.Text.Trim() = "", 0, CDbl(TextBox17.Text)) * 1)
            TotaleImpo = If(TotaleTotale.ToString.IndexOf(",") < 0, TotaleTotale.ToString, TotaleTotale.ToString.Substring(0, TotaleTotale.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleTotale, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(TotaleTotale & decimali2, NormalFont, Brushes.Black, 700 - Int(TotaleTotale.ToString.Length) * 5 + decimali, 807)
            ' ESE adds the four printed tax amounts, including the fixed zero for exempt rows. It
            ' is placed near x 595.
            ESE = Esente1 + iva4 + iva101 + iva201
            TotaleESE = If(ESE.ToString.IndexOf(",") < 0, ESE.ToString, ESE.ToString.Substring(0, ESE.ToString.IndexOf(",") + 2))
            If UBound(Split(ESE, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(ESE & decimali2, NormalFont, Brushes.Black, 595 - Int(TotaleESE.ToString.Length) * 5 + decimali, 840)

            TotaleFinale = TotaleTotale + ESE
            ' The final total that gets printed is read from the first row, second column of
            ' DataGridView3, which replaces the sum computed on the previous line.
            TotaleFinale = DataGridView3.Item(1, 0).Value
            If UBound(Split(TotaleFinale, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(TotaleFinale & decimali2, NormalFont, Brushes.Black, 700 - Int(TotaleFinale.ToString.Length) * 5 + decimali, 840)
            ' The three text box amounts are printed exactly as typed, at fixed x positions with
            ' no width shift. ",00" is appended only when the text has no single comma.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & decimali2, NormalFont, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & decimali2, NormalFont, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                decimali = 20
                decimali2 = ""
            Else
                decimali = 0
                decimali2 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & decimali2, NormalFont, Brushes.Black, 430, 840)

            ' This resets the state for the next print. NumPagine = Int(1 + rows/20 - 0.01), so 20
            ' rows give 1 page, 21 rows give 2 pages, and 0 rows give 0 pages.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Setting HasMorePages makes the PrintDocument call this handler again, and the next
            ' call prints the next 20 rows.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On success, execution falls through to Errore1 with Err.Number at 0, so only the font
        ' disposal runs there.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Errore1:
        ' Err.Number is not 0 only when an error jumped here after On Error GoTo Errore1 took
        ' effect.
        If Err.Number <> 0 Then
            If datareader IsNot Nothing AndAlso Not datareader.IsClosed Then datareader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
            ' Each error appends one line to Error.log in the application's startup folder. The
            ' line holds an unpadded day/month/year and hour:minute stamp, then the error number,
            ' Err.Erl, the form name and the error description.
            IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString & _
                                                                     "/" & _
                                                                     Date.Now.Month.ToString & _
                                                                     "/" & _
                                                                     Date.Now.Year.ToString & _
                                                                     " Ora:" & Date.Now.Hour & _
                                                                     ":" & Date.Now.Minute & _
                                                                     " - Error Number: " & Err.Number & _
                                                                     " Line:" & Err.Erl & _
                                                                     " in Form " & Me.Name.ToString & _
                                                                     " - Descrizione Tecnica: " & Err.Description & _
                                                                     vbNewLine)
        Else
        End If
        ' The fonts are disposed on both the success path and the error path, because both reach
        ' this point.
        STE.Dispose()
        NormalFont.Dispose()
        BoldFont.Dispose()
        NormalFont35.Dispose()
        TestoGrande.Dispose()
        TestoPiccolo.Dispose()
    End Sub
    ''' <summary>
    ''' Marking every key press as handled stops typed characters, so the value can only change by
    ''' picking from the list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress

    End Sub
    ''' <summary>
    ''' Choosing a customer enables Button3 and calls riempidaticlienti before Button6's state is
    ''' worked out.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        ' Button6 is enabled only when the grid has at least one row and ComboBox4 has text. Both
        ' conditions are always evaluated, because this uses And rather than AndAlso.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
End Class
