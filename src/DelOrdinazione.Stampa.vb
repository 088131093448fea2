' Draws one printed page of an order document each time the print document raises its PrintPage
' event. Page 1 and every later page get the same header: a background image, company details read
' from the first DatiOrdinazione row, and customer, date and page fields taken from the form's
' controls. Then up to 20 rows of DataGridView1 are drawn. On the last page only, the rows are
' grouped by VAT rate to print taxable amounts, taxes and grand totals. Form-level counters
' (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) carry the position from one
' call to the next and are reset after the last page.
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb.OleDbCommand
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports Microsoft.Office.Interop


Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per page. Pages continue while it sets e.HasMorePages to True. Coordinates are in
    ''' the printer's default units, with amounts right-aligned roughly by subtracting 5 units per
    ''' character from a fixed right edge.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Until the On Error GoTo below, any error is skipped. So a failed connection open or a
        ' missing background image does not stop the page from being drawn.
        On Error Resume Next

        Dim mycon As New OleDbCommand

        ' The connection is opened only when closed, because the end of each page closes it again.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycon.Connection = objConnection

        Dim OraOrd As Date
        Dim Scta As Integer
        Dim Test2 As String
        Dim Test3 As String
        Dim Vuoto As String
        Dim cmdIntest As OleDbCommand
        Dim drIntest As OleDbDataReader
        Dim myfontIntest As System.Drawing.Font
        Dim myfontArt As System.Drawing.Font
        Dim myfontTot As System.Drawing.Font
        Dim myfontRagSoc As System.Drawing.Font
        Dim myfontTitolo As System.Drawing.Font
        Dim myfontScta As System.Drawing.Font
        Dim Loghino As String
        Dim strSQLIntest As String

        Scta = 0
        myfontIntest = New Font("Arial", 8)
        myfontArt = New Font("Arial", 10)
        myfontTot = New Font("Arial", 11, FontStyle.Bold)
        myfontRagSoc = New Font("Arial", 10)
        myfontTitolo = New Font("Arial", 16, FontStyle.Bold)
        myfontScta = New Font("Arial", 7, FontStyle.Bold)

        'Print header
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' Everything drawn after the full-page background (800x1200 at the origin) lands on top of
        ' it. From here on, any runtime error jumps to L0, which disposes the fonts, reports the
        ' error and logs it.
        On Error GoTo L0
        ' Recupera i dati dell'Ordinazione da stampare
        strSQLIntest = "Select * FROM DatiOrdinazione"
        cmdIntest = New OleDbCommand(strSQLIntest, objConnection)
        drIntest = cmdIntest.ExecuteReader
        ' Only the first row is used. Columns are read by position: 1 to 9 give the header text
        ' lines and 10 holds the path of a logo file.
        drIntest.Read()

        Loghino = drIntest(10)

        ' With a logo, the company lines shrink to the 7pt bold font and stack under the image at
        ' 10-unit steps from y 111. Without one, they use the 11pt bold font from y 20 in 25-unit
        ' steps.
        If File.Exists(Loghino) Then
            Dim imgLogo As Image = Image.FromFile(Loghino)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            imgLogo.Dispose()
            Vuoto = drIntest(1).ToString()
            e.Graphics.DrawString(Vuoto, myfontScta, System.Drawing.Brushes.Black, 40, 111)
            Vuoto = drIntest(2).ToString() & "   N° " & drIntest(3).ToString()
            e.Graphics.DrawString(Vuoto, myfontScta, System.Drawing.Brushes.Black, 40, 121)
            Vuoto = "CAP " & drIntest(4).ToString() & " - " & drIntest(5).ToString() & " - " & drIntest(6).ToString()
            e.Graphics.DrawString(Vuoto, myfontScta, System.Drawing.Brushes.Black, 40, 131)
            Vuoto = "Piva " & drIntest(7).ToString() & " - CF " & drIntest(8).ToString()
            e.Graphics.DrawString(Vuoto, myfontScta, System.Drawing.Brushes.Black, 40, 141)
            Vuoto = drIntest(9).ToString()
            e.Graphics.DrawString(Vuoto, myfontScta, System.Drawing.Brushes.Black, 40, 151)
        Else
            Vuoto = drIntest(1).ToString()
            e.Graphics.DrawString(Vuoto, myfontTot, System.Drawing.Brushes.Black, 40, 20)
            Vuoto = drIntest(2).ToString() & "   N° " & drIntest(3).ToString()
            e.Graphics.DrawString(Vuoto, myfontTot, System.Drawing.Brushes.Black, 40, 45)
            Vuoto = "CAP " & drIntest(4).ToString() & " - " & drIntest(5).ToString() & " - " & drIntest(6).ToString()
            e.Graphics.DrawString(Vuoto, myfontTot, System.Drawing.Brushes.Black, 40, 70)
            Vuoto = "Piva " & drIntest(7).ToString() & " - CF " & drIntest(8).ToString()
            e.Graphics.DrawString(Vuoto, myfontTot, System.Drawing.Brushes.Black, 40, 95)
            Vuoto = drIntest(9).ToString()
            e.Graphics.DrawString(Vuoto, myfontTot, System.Drawing.Brushes.Black, 40, 120)
        End If

        ' The reader is closed as soon as the header is drawn. If an error hits before this point,
        ' the L0 block closes it instead.
        drIntest.Close()

        ' Cliente
        Vuoto = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 450, 40)
        ' Indirizzo Cliente
        Vuoto = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 450, 60)
        Vuoto = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 450, 80)
        ' Punto Ordinante
        Vuoto = TextBox8.Text
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 505, 175)
        Vuoto = TextBox9.Text
        e.Graphics.DrawString(Vuoto, myfontIntest, System.Drawing.Brushes.Black, 640, 175)
        ' Tipo Documento e Validità
        OraOrd = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Vuoto = "Ordinazione"
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 40, 175)
        Vuoto = ComboBox7.Text
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 210, 175)
        ' OraOrd is built by joining GIORNO, ComboBox9 and ComboBox1 with slashes and converting
        ' the result to a Date under the current culture. An unparsable combination raises an
        ' error and ends the page at L0.
        Vuoto = OraOrd
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 280, 175)

        ' Pagine
        Vuoto = (NumPagParziale & "/" & NumPagine)
        ' The page counter prints as "current/total", for example "2/3".
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 375, 175)
        ' E-mail e Validità offerta
        Vuoto = ComboBox4.Text
        e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 40, 240)

        ' The validity line is printed only when TextBox23 is not empty.
        If TextBox23.Text <> "" Then
            Vuoto = "Validità " & TextBox23.Text
            e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 40, 205)
        End If

        ' Note IVA Esente
        Dim Temp As String
        ' The VAT-exemption note appears only while ComboBox6 is visible, near the bottom of the
        ' page at y 963.
        If ComboBox6.Visible = True Then
            Vuoto = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Vuoto, myfontRagSoc, System.Drawing.Brushes.Black, 40, 963)
        End If

        ' Numero delle pagine da Stampare
        If NumPagParziale = NumPagine Then
            ' Each page continues from where the previous one stopped, because ENDC carries over.
            ' Inner pages take 20 rows. The last page takes everything up to NumeroRighe. Example:
            ' with 45 rows, page 3 gets rows 40 to 44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Each row's y is 280 + 25*r, minus 500 for every earlier page, so every page starts its
        ' list at y 280. Example: on page 2, r = 21 gives 280 + 525 - 500 = 305.
        For r = STARTC To ENDC - 1
            ' This is the same as RIGHEfatte < NumeroRighe, so rows already printed on a previous
            ' call are not drawn again.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Stampa Dettaglio articoli
                ' Descrizione Articolo
                e.Graphics.DrawString((DataGridView1.Rows(r).Cells(0).Value & " " & DataGridView1.Rows(r).Cells(1).Value), myfontArt, System.Drawing.Brushes.Black, 460 - Int(DataGridView1.Rows(r).Cells(1).Value.ToString.Length) * 5, 280 + (r * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Quantità
                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(2).Value, myfontArt, System.Drawing.Brushes.Black, 40, 280 + (r * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Sconto
                e.Graphics.DrawString(DataGridView1.Rows(r).Cells(3).Value, myfontArt, System.Drawing.Brushes.Black, 148, 280 + (r * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Prezzo Unitario
                If UBound(Split(DataGridView1.Rows(r).Cells(4).Value.ToString(), ",")) = 1 Then
                    ' A value with exactly one comma already has decimals and is shifted 20 units
                    ' right. Otherwise ",00" is appended. Example: "12" prints "12,00" at x 580 -
                    ' 10 = 570.
                    Scta = 20
                    Test2 = ""
                Else
                    Scta = 0
                    Test2 = ",00"
                End If
                e.Graphics.DrawString((DataGridView1.Rows(r).Cells(4).Value & Test2), myfontArt, System.Drawing.Brushes.Black, (580 - Int(DataGridView1.Rows(r).Cells(4).Value.ToString.Length) * 5) + Scta, 280 + (r * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Importo Totale
                If UBound(Split(DataGridView1.Rows(r).Cells(5).Value.ToString(), ",")) = 1 Then
                    Scta = 20
                    Test2 = ""
                Else
                    Scta = 0
                    Test2 = ",00"
                End If
                e.Graphics.DrawString((DataGridView1.Rows(r).Cells(5).Value & Test2), myfontArt, System.Drawing.Brushes.Black, (700 - Int(DataGridView1.Rows(r).Cells(5).Value.ToString.Length) * 5) + Scta, 280 + (r * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' This records how many rows have been drawn, which the guard above uses on later
                ' calls.
                RIGHEfatte = r + 1
            End If

        Next r

        ' Only the last page prints the VAT summary and totals. Earlier pages just advance the
        ' page counter.
        If NumPagParziale = NumPagine Then
            ' Each of these starts at 0, because As New Double applies to every name in the list.
            Dim TotFIVA1, TotFIVA2, TotFIVA3, TotFIVA4, IvaFIVA1, TotScta, TotIva, Reso, TotTot, TotImponUnico, ScontoFIVA2, ScontoFIVA3, ScontoFIVA4 As New Double
            Temp = ""
            Test3 = ""
            For g = 0 To DataGridView1.RowCount - 1
                ' Rows are grouped by comparing column 6 with the four rates FIVA1 to FIVA4.
                ' Column 5 is summed as each rate's amount and column 7 as the per-rate figure
                ' later subtracted. A row matching no rate adds to none of the groups.
                Select Case DataGridView1.Rows(g).Cells(6).Value.ToString
                    Case Is = FIVA1
                        TotFIVA1 += DataGridView1.Rows(g).Cells(5).Value
                        TotImponUnico += DataGridView1.Rows(g).Cells(7).Value
                    Case Is = FIVA2
                        TotFIVA2 += DataGridView1.Rows(g).Cells(5).Value
                        ScontoFIVA2 += DataGridView1.Rows(g).Cells(7).Value
                    Case Is = FIVA3
                        TotFIVA3 += DataGridView1.Rows(g).Cells(5).Value
                        ScontoFIVA3 += DataGridView1.Rows(g).Cells(7).Value
                    Case Is = FIVA4
                        TotFIVA4 += DataGridView1.Rows(g).Cells(5).Value
                        ScontoFIVA4 += DataGridView1.Rows(g).Cells(7).Value
                End Select
                TotTot += DataGridView1.Rows(g).Cells(7).Value

                ' The summary is drawn once, when g reaches the last row of this page. On the last
                ' page that is row NumeroRighe - 1, so the sums already cover every row.
                If g = ENDC - 1 Then

                    ' Temp keeps the text up to one digit after the comma and is used only for
                    ' positioning. Example: 12,34 gives "12,3". A value with no comma gives just
                    ' its first character, because IndexOf returns -1.
                    Temp = CStr(TotFIVA1.ToString.Substring(0, TotFIVA1.ToString.IndexOf(",") + 2))
                    ' The padding rule, shown with a comma-decimal culture: "12,5" ends one digit
                    ' after the comma, so "0" is appended and x shifts 10 ("12,50"). "12,34" gets
                    ' nothing and shifts 10. "12" gets ",00" and no shift.
                    If UBound(Split(TotFIVA1, ",")) = 1 Then
                        If TotFIVA1.ToString.LastIndexOf(",") = TotFIVA1.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    ' The FIVA1 row is labelled with the rate and ComboBox6's text, and its tax is
                    ' always printed as zero.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, myfontArt, System.Drawing.Brushes.Black, 54, 873)
                    e.Graphics.DrawString(CStr(TotFIVA1) & Test2, myfontArt, System.Drawing.Brushes.Black, 210 - Int(Temp.ToString.Length) * 5 + Scta, 873)
                    Scta = 0
                    ' The string "0,00" is converted to a Double here, giving zero under a
                    ' comma-decimal culture. The line below re-adds ",00" for display.
                    IvaFIVA1 = "0,00"
                    e.Graphics.DrawString(CStr(IvaFIVA1) & ",00", myfontArt, System.Drawing.Brushes.Black, 300 - Int(IvaFIVA1.ToString.Length) * 5 + Scta, 873)

                    Temp = CStr(TotFIVA2.ToString.Substring(0, TotFIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotFIVA2, ",")) = 1 Then
                        If TotFIVA2.ToString.LastIndexOf(",") = TotFIVA2.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", myfontArt, System.Drawing.Brushes.Black, 97, 895)
                    e.Graphics.DrawString(CStr(TotFIVA2) & Test2, myfontArt, System.Drawing.Brushes.Black, 210 - Int(Temp.ToString.Length) * 5 + Scta, 895)
                    ' Tax for the FIVA2 group is the group amount minus its column-7 sum, times
                    ' the rate over 100, rounded to 2 decimals with halves away from zero.
                    ' Example: (100 - 10) / 100 * 22 = 19,8, printed "19,80".
                    TotScta = (TotFIVA2 - ScontoFIVA2) / 100 * FIVA2
                    TotScta = System.Math.Round(TotScta, 2, System.MidpointRounding.AwayFromZero)
                    ' TempScta plays the same positioning role for the tax that Temp plays for the
                    ' amount.
                    Dim TempScta = CStr(TotScta.ToString.Substring(0, TotScta.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotScta, ",")) = 1 Then
                        If TotScta.ToString.LastIndexOf(",") = TotScta.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf TempScta.LastIndexOf(",") = TempScta.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    e.Graphics.DrawString(CStr(TotScta) & Test2, myfontArt, System.Drawing.Brushes.Black, 300 - Int(TempScta.ToString.Length) * 5 + Scta, 895)

                    ' The FIVA3 row repeats the FIVA2 layout 22 units lower, at y 917.
                    Temp = CStr(TotFIVA3.ToString.Substring(0, TotFIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotFIVA3, ",")) = 1 Then
                        If TotFIVA3.ToString.LastIndexOf(",") = TotFIVA3.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", myfontArt, System.Drawing.Brushes.Black, 90, 917)
                    e.Graphics.DrawString(CStr(TotFIVA3) & Test2, myfontArt, System.Drawing.Brushes.Black, 210 - Int(Temp.ToString.Length) * 5 + Scta, 917)
                    ' This is the FIVA3 tax, computed with the same formula and rounding as the
                    ' FIVA2 tax above.
                    TotIva = (TotFIVA3 - ScontoFIVA3) / 100 * FIVA3
                    TotIva = System.Math.Round(TotIva, 2, System.MidpointRounding.AwayFromZero)
                    Dim TempIva = CStr(TotIva.ToString.Substring(0, TotIva.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIva, ",")) = 1 Then
                        If TotIva.ToString.LastIndexOf(",") = TotIva.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf TempIva.LastIndexOf(",") = TempIva.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    e.Graphics.DrawString(CStr(TotIva) & Test2, myfontArt, System.Drawing.Brushes.Black, 300 - Int(TempIva.ToString.Length) * 5 + Scta, 917)

                    Temp = CStr(TotFIVA4.ToString.Substring(0, TotFIVA4.ToString.IndexOf(",") + 2))
                    ' Temp is split here instead of the value. The result is the same, because
                    ' Temp contains the comma exactly when the value does.
                    If UBound(Split(Temp, ",")) = 1 Then
                        If TotFIVA4.ToString.LastIndexOf(",") = TotFIVA4.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", myfontArt, System.Drawing.Brushes.Black, 90, 939)
                    e.Graphics.DrawString(CStr(TotFIVA4) & Test2, myfontArt, System.Drawing.Brushes.Black, 210 - Int(Temp.ToString.Length) * 5 + Scta, 939)
                    ' This is the FIVA4 tax, on the row at y 939, with the same formula and
                    ' rounding.
                    Reso = (TotFIVA4 - ScontoFIVA4) / 100 * FIVA4
                    Reso = System.Math.Round(Reso, 2, System.MidpointRounding.AwayFromZero)
                    Dim TempReso = CStr(Reso.ToString.Substring(0, Reso.ToString.IndexOf(",") + 2))
                    If UBound(Split(Reso, ",")) = 1 Then
                        If Reso.ToString.LastIndexOf(",") = Reso.ToString.Length - 2 Then
                            Scta = 10
                            Test2 = "0"
                        ElseIf TempReso.LastIndexOf(",") = TempReso.Length - 1 Then
                            Scta = 20
                            Test2 = "00"
                        Else
                            Scta = 10
                            Test2 = ""
                        End If
                    Else
                        Scta = 0
                        Test2 = ",00"
                    End If
                    e.Graphics.DrawString(CStr(Reso) & Test2, myfontArt, System.Drawing.Brushes.Black, 300 - Int(TempReso.ToString.Length) * 5 + Scta, 939)
                End If

            Next g


            ' Totale dei Totali
            TotTot = TotImponUnico + ScontoFIVA2 + ScontoFIVA3 + ScontoFIVA4
            ' By this point TotTot has been replaced by the column-7 sums of the four rate groups
            ' only, so rows with an unmatched rate are dropped from it.
            Temp = CStr(TotTot.ToString.Substring(0, TotTot.ToString.IndexOf(",") + 2))
            If UBound(Split(TotTot, ",")) = 1 Then
                If TotTot.ToString.LastIndexOf(",") = TotTot.ToString.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Scta = 10
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            ' This total prints at x 250 and the taxable sum next to it at x 90, both at y 807.
            e.Graphics.DrawString(CStr(TotTot) & Test2, myfontArt, System.Drawing.Brushes.Black, 250 - Int(Temp.ToString.Length) * 5 + Scta, 807)

            Dim Imponibile
            ' The taxable amount is the sum of column 5 over the four rate groups.
            Imponibile = TotFIVA1 + TotFIVA2 + TotFIVA3 + TotFIVA4
            Temp = CStr(Imponibile.ToString.Substring(0, Imponibile.ToString.IndexOf(",") + 2))
            If UBound(Split(Imponibile, ",")) = 1 Then
                If Imponibile.ToString.LastIndexOf(",") = Imponibile.ToString.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Scta = 10
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(Imponibile & Test2, myfontArt, System.Drawing.Brushes.Black, 90 - Int(Temp.ToString.Length) * 5 + Scta, 807)

            ' Totale con sconti e maggiorazioni
            Dim TotParz As Double
            ' Each text box is turned into a number by multiplying by 1 under the current culture.
            ' A non-numeric box raises an error and jumps to L0, so nothing below it
            ' prints.
            TotParz = Imponibile - TotTot + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' Test3 is only used to pick the padding. The x position below is computed from the
            ' full TotParz text length instead.
            Test3 = CStr(TotParz.ToString.Substring(0, TotParz.ToString.IndexOf(",") + 2))
            If UBound(Split(TotParz, ",")) = 1 Then
                If TotParz.ToString.LastIndexOf(",") = TotParz.ToString.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf Test3.LastIndexOf(",") = Test3.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Scta = 10
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(CStr(TotParz) & Test2, myfontArt, System.Drawing.Brushes.Black, 700 - Int(TotParz.ToString.Length) * 5 + Scta, 807)
            Dim TotImpSc As Double
            ' The tax total adds the four group taxes, the first of which is always zero.
            TotImpSc = IvaFIVA1 + TotScta + TotIva + Reso
            Temp = CStr(TotImpSc.ToString.Substring(0, TotImpSc.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImpSc, ",")) = 1 Then
                If TotImpSc.ToString.LastIndexOf(",") = TotImpSc.ToString.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf Temp.LastIndexOf(",") = Temp.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Scta = 10
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(CStr(TotImpSc) & Test2, myfontArt, System.Drawing.Brushes.Black, 595 - Int(Temp.ToString.Length) * 5 + Scta, 840)

            Dim ImpSomma
            ImpSomma = TotParz + TotImpSc
            ' The printed figure is the value in DataGridView3's first row, second column. It
            ' replaces the sum computed just above.
            ImpSomma = DataGridView3.Item(1, 0).Value
            If UBound(Split(ImpSomma, ",")) = 1 Then
                Scta = 20
                Test2 = ""
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(ImpSomma & Test2, myfontArt, System.Drawing.Brushes.Black, 700 - Int(ImpSomma.ToString.Length) * 5 + Scta, 840)

            ' The three adjustment boxes are padded with the same comma rule but drawn at fixed x
            ' positions (100, 250, 430), so Scta does not affect them.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Test2, myfontArt, System.Drawing.Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Test2, myfontArt, System.Drawing.Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Scta = 10
                    Test2 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Scta = 20
                    Test2 = "00"
                Else
                    Test2 = ""
                End If
            Else
                Scta = 0
                Test2 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Test2, myfontArt, System.Drawing.Brushes.Black, 430, 840)

            ' After the last page, every counter is reset so the next print run starts from row 0
            ' on page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' This is the page count for 20 rows per page. Example: 20 rows gives Int(1.99) = 1,
            ' 21 rows gives Int(2.04) = 2, and 0 rows gives 0.
            NumPagine = (Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01)))
            RIGHEfatte = 0
        Else
            ' Requesting another page makes the event fire again with the next page number. ENDC
            ' is kept so the next call starts where this one stopped.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed at the end of every page, and the next call opens it again.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        ' L0 is reached both by falling through normally and by the error jump, so the fonts are
        ' disposed on every page either way.
        myfontIntest.Dispose()
        myfontArt.Dispose()
        myfontTot.Dispose()
        myfontRagSoc.Dispose()
        myfontTitolo.Dispose()
        myfontScta.Dispose()
        ' With no error recorded, the method ends here, after the fonts are freed.
        If Err.Number = 0 Then
            Exit Sub
        End If
        ' On the error path, the reader and connection may still be open, so both are closed
        ' before reporting.
        If drIntest IsNot Nothing AndAlso Not drIntest.IsClosed Then drIntest.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' The message shows the error number and the form name, and asks the user to report the
        ' error to the software supplier.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim fs As String = Application.StartupPath & "\Error.log"
        ' One line is appended to Error.log in the application's startup folder, with
        ' day/month/year, hour:minute, the error number, the failing location, the form name and
        ' the error description.
        IO.File.AppendAllText(fs, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

    End Sub

End Class
