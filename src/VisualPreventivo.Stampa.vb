' Prints a quote over one or more pages through the PrintDocument1 PrintPage handler. Each call
' draws a background image, the issuer header from the first DatiPreventivi row, the customer and
' quote fields from the form's controls, and up to 20 rows of DataGridView1. On the last page it
' also sums the rows by rate (FIVA1-FIVA4) and draws the rate table and totals. Paging state
' (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) lives on the form and carries
' from one call to the next, while HasMorePages tells the print system whether to call again.
' Amounts become comma-decimal text padded to two decimals, shifted left 5 units per character to
' line up near a right edge, and any error after the header query jumps to a shared exit that
' reports, logs and resets paging.
Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. For the first page to start at row 0, ENDC must be 0 and
    ''' NumPagParziale 1 before the first call; both the normal last-page path and the error exit
    ''' leave that state behind for the next job.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Errors up to the On Error GoTo below are skipped, so a failed connection open or a
        ' missing background image does not stop the page; errors after it go to L0.
        On Error Resume Next
        Dim sqlC, stringa As String
        Dim cmd3 As New OleDb.OleDbCommand
        ' Opened only when closed and closed again at the end of the page or in the error exit, so
        ' each page opens and closes the connection.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd3.Connection = objConnection
        Dim condizione As Integer
        condizione = 0
        Dim spazio As String
        ' The fonts are built on every page and disposed at L0 on both the normal and the error
        ' path.
        Dim f1 As New Font("Arial", 8)
        Dim f2 As New Font("Arial", 10)
        Dim f3 As New Font("Arial", 11, FontStyle.Bold)
        Dim f4 As New Font("Arial", 10)
        Dim f5 As New Font("Arial", 16, FontStyle.Bold)
        Dim f6 As New Font("Arial", 7, FontStyle.Bold)

        ' Draw an image onto the page.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'IMMAGINI E DATI TESTATA 
        On Error GoTo L0
        ' Only the first row is read, and its columns are taken by position: 1 to 9 give the
        ' issuer lines and 10 the logo path. If the table is empty, Read returns False, reading a
        ' column raises, and the page ends in L0.
        sqlC = "Select * FROM DatiPreventivi"
        Dim cmdC As OleDb.OleDbCommand
        cmdC = New OleDb.OleDbCommand(sqlC, objConnection)
        Dim READERC As OleDb.OleDbDataReader
        READERC = cmdC.ExecuteReader
        READERC.Read()

        Dim strLoc As String
        strLoc = READERC(10)
        ' With a logo file present, the header lines go under the logo in the small bold f6 font,
        ' 10 units apart from y 111. Without one, the same lines use the larger f3 font at 25-unit
        ' steps from y 20 and fill the logo's space.
        If System.IO.File.Exists(strLoc) Then
            Dim logo As Image = Image.FromFile(strLoc)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so disposing right
            ' after drawing releases it before the next page loads it again.
            logo.Dispose()
            stringa = READERC(1).ToString
            e.Graphics.DrawString(stringa, f6, Brushes.Black, 40, 111)
            stringa = READERC(2).ToString & "   N° " & READERC(3).ToString
            e.Graphics.DrawString(stringa, f6, Brushes.Black, 40, 121)
            stringa = "CAP " & READERC(4).ToString & " - " & READERC(5).ToString & " - " & READERC(6).ToString
            e.Graphics.DrawString(stringa, f6, Brushes.Black, 40, 131)
            stringa = "Piva " & READERC(7).ToString & " - CF " & READERC(8).ToString
            e.Graphics.DrawString(stringa, f6, Brushes.Black, 40, 141)
            stringa = READERC(9).ToString
            e.Graphics.DrawString(stringa, f6, Brushes.Black, 40, 151)
        Else
            stringa = READERC(1).ToString
            e.Graphics.DrawString(stringa, f3, Brushes.Black, 40, 20)
            stringa = READERC(2).ToString & "   N° " & READERC(3).ToString
            e.Graphics.DrawString(stringa, f3, Brushes.Black, 40, 45)
            stringa = "CAP " & READERC(4).ToString & " - " & READERC(5).ToString & " - " & READERC(6).ToString
            e.Graphics.DrawString(stringa, f3, Brushes.Black, 40, 70)
            stringa = "Piva " & READERC(7).ToString & " - CF " & READERC(8).ToString
            e.Graphics.DrawString(stringa, f3, Brushes.Black, 40, 95)
            stringa = READERC(9).ToString
            e.Graphics.DrawString(stringa, f3, Brushes.Black, 40, 120)

        End If
        ' The error exit also closes the reader when the jump happens between the query and this
        ' point.
        READERC.Close()
        'DATI CLIENTE
        stringa = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The customer block sits in the right column at x 450, one line every 20 units from y 40.
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 450, 40)
        stringa = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 450, 60)
        stringa = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 450, 80)

        'Stampa Telefono e Mail cliente
        stringa = TextBox8.Text
        ' Phone and mail share the quote line at y 175, and the mail uses the smaller f1 font.
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 505, 175)
        stringa = TextBox9.Text
        e.Graphics.DrawString(stringa, f1, Brushes.Black, 640, 175)

        Dim ndata As Date
        ' Builds day/month/year text from GIORNO and two combo boxes and converts it to Date under
        ' the current culture. Text that does not form a valid date raises and ends the page in
        ' L0. When drawn below, the value is turned back into the culture's short date text.
        ndata = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        'STAMPA 
        stringa = "Preventivo"
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 175)
        stringa = ComboBox7.Text
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 210, 175)
        stringa = ndata
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 280, 175)
        ' Page indicator, for example "2/3" on the second of three pages.
        stringa = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 375, 175)

        'Pagamento
        stringa = ComboBox4.Text
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 240)

        'Validità
        If TextBox23.Text <> "" Then
            stringa = "Validità " & TextBox23.Text
            e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 205)
        End If

        'Iva Esente
        If ComboBox6.Visible = True Then
            stringa = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 963)
        End If

        'DATI TABELLA ELEMENTI 

        If NumPagParziale = NumPagine Then
            ' Sets the row window for this page. Each page before the last takes the next 20 rows,
            ' and the last takes whatever remains up to NumeroRighe. With 45 rows, page 1 gets
            ' 0-19, page 2 gets 20-39 and page 3 gets 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Row y is 280 plus 25 per row index, less 500 (20 rows × 25) for each earlier page, so
        ' the first row of every page lands at y 280. For i = 20 on page 2, 280 + 500 - 500 = 280.
        ' The name x moves left 5 units per character of cell 1.
        For i As Integer = STARTC To ENDC - 1

            ' Equivalent to RIGHEfatte < NumeroRighe, so drawing stops once the count of printed
            ' rows reaches the row total.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                'NOME PRODOTTO
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, f2, Brushes.Black, 460 - (Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5), 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                'CODICE
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, f2, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                'DESCRIZIONE
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, f2, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                'PREZZO UNITARIO
                Dim uben() As String
                ' Price cells with exactly one comma are drawn as they are and shifted 20 right;
                ' any other text gets ",00" appended. For "12", the result is "12,00" at 580 - 2×5
                ' = 570. For "12,5", it stays "12,5" at 580 - 4×5 + 20 = 580.
                uben = Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")
                If UBound(uben, 1) = 1 Then
                    condizione = 20
                    spazio = ""
                Else
                    condizione = 0
                    spazio = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & spazio, f2, Brushes.Black, 580 - (Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5) + condizione, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                'PREZZO NETTO
                Dim unet() As String
                ' The net price column follows the same rule, anchored at x 700.
                unet = Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")
                If UBound(unet, 1) = 1 Then
                    condizione = 20
                    spazio = ""
                Else
                    condizione = 0
                    spazio = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & spazio, f2, Brushes.Black, 700 - (Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5) + condizione, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Records how many rows are done, which the guard above compares with NumeroRighe
                ' on this and later pages.
                RIGHEfatte = i + 1
            End If
        Next

        ' Only the last page gets the rate table and totals. Other pages skip to asking for
        ' another page.
        If NumPagParziale = NumPagine Then


            'PREZZO TOTALE SENZA IVA BENE - NETTO AFFERENTE AD UNA SOLA ALIQUOTA
            Dim benEB1, benFB1, benGB1, benHB1 As Double
            Dim benlung1, netlung1, benlung2, netlung2, benlung3, netlung3, benlung4, netlung4 As Double
            benlung1 = 0
            benlung2 = 0
            benlung3 = 0
            benlung4 = 0
            netlung1 = 0
            netlung2 = 0
            netlung3 = 0
            netlung4 = 0
            Dim totben As Object
            Dim totnet As Double
            totnet = 0
            benEB1 = 0
            benFB1 = 0
            benGB1 = 0
            benHB1 = 0
            Dim SBben, SBnet As String
            SBben = ""
            SBnet = ""

            Dim codice As String
            ' Walks every grid row, not just this page's rows, so the sums cover the whole quote.
            ' Cell 6 holds the rate code, compared as text with FIVA1-FIVA4. Select Case takes the
            ' first matching case, so if two FIVA values are equal only the earlier bucket grows.
            ' A row whose code matches none is added to no bucket.
            For x As Integer = 0 To DataGridView1.RowCount - 1
                codice = DataGridView1.Rows(x).Cells(6).Value.ToString
                Select Case codice
                    Case FIVA1
                        ' Each bucket sums cell 5 into benlungN and cell 7 into the matching
                        ' benXB1, and the tax base below is their difference.
                        benlung1 = benlung1 + DataGridView1.Rows(x).Cells(5).Value
                        benEB1 = benEB1 + DataGridView1.Rows(x).Cells(7).Value


                    Case FIVA2
                        benlung2 = benlung2 + DataGridView1.Rows(x).Cells(5).Value
                        benFB1 = benFB1 + DataGridView1.Rows(x).Cells(7).Value


                    Case FIVA3
                        benlung3 = benlung3 + DataGridView1.Rows(x).Cells(5).Value
                        benGB1 = benGB1 + DataGridView1.Rows(x).Cells(7).Value


                    Case FIVA4
                        benlung4 = benlung4 + DataGridView1.Rows(x).Cells(5).Value
                        benHB1 = benHB1 + DataGridView1.Rows(x).Cells(7).Value


                End Select
                totnet = totnet + DataGridView1.Rows(x).Cells(7).Value

                ' On the last page ENDC equals NumeroRighe, so the rate table is drawn once, at
                ' the last row, after every bucket holds its full sum.
                If x = ENDC - 1 Then

                    ' Assumes a comma decimal separator from ToString under the current culture.
                    ' For example, 1234,5 gives "1234,5" (length 6). Without a comma the whole text is kept.
                    Dim mprezzounit1 As String = If(benlung1.ToString.IndexOf(",") < 0, benlung1.ToString, benlung1.ToString.Substring(0, benlung1.ToString.IndexOf(",") + 2))

                    ' Padding rule used for every amount below. One comma with one digit after it
                    ' gets "0" and a 10 shift; one comma with more digits gets nothing and a 10
                    ' shift; no comma gets ",00" and no shift. For 80,5 the result is "80,50" at
                    ' 210 - 4×5 + 10 = 200. For 80 it is "80,00" at 210 - 2×5 = 200, so both end
                    ' near the same edge.
                    If UBound(Split(benlung1, ",", -1), 1) = 1 Then
                        If benlung1.ToString.LastIndexOf(",") = benlung1.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounit1.LastIndexOf(",") = mprezzounit1.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If

                    ' The first rate row at y 873 is labelled with the rate and the exemption
                    ' reason from ComboBox6.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, f2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(benlung1 & spazio, f2, Brushes.Black, 210 - (Int(mprezzounit1.ToString.Length) * 5) + condizione, 873)

                    condizione = 0
                    ' The first rate gets no tax. netlung1 is set to zero and printed as "0,00" at
                    ' 300 - 1×5 = 295.
                    netlung1 = "0,00"
                    e.Graphics.DrawString(netlung1 & ",00", f2, Brushes.Black, 300 - (Int(netlung1.ToString.Length) * 5) + condizione, 873)

                    ' The rows for rates 2, 3 and 4 repeat this pattern at y 895, 917 and 939: the
                    ' base total is anchored at x 210 and the tax at x 300, each padded by the
                    ' rule above.
                    Dim mprezzounit As String = If(benlung2.ToString.IndexOf(",") < 0, benlung2.ToString, benlung2.ToString.Substring(0, benlung2.ToString.IndexOf(",") + 2))

                    If UBound(Split(benlung2, ",", -1), 1) = 1 Then
                        If benlung2.ToString.LastIndexOf(",") = benlung2.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounit.LastIndexOf(",") = mprezzounit.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", f2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(benlung2 & spazio, f2, Brushes.Black, 210 - (Int(mprezzounit.ToString.Length) * 5) + condizione, 895)
                    ' Tax for the second rate is (sum of cell 5 − sum of cell 7) / 100 × FIVA2.
                    ' With 150 and 50 at 22, (150 − 50) / 100 × 22 = 22, printed as "22,00".
                    netlung2 = (benlung2 - benFB1) / 100 * FIVA2
                    ' Rounds to cents with halves going away from zero, so 0,125 becomes 0,13,
                    ' where the default banker's rounding would give 0,12.
                    netlung2 = Math.Round(netlung2, 2, MidpointRounding.AwayFromZero)

                    Dim mprezzounitn As String = If(netlung2.ToString.IndexOf(",") < 0, netlung2.ToString, netlung2.ToString.Substring(0, netlung2.ToString.IndexOf(",") + 2))

                    If UBound(Split(netlung2, ",", -1), 1) = 1 Then
                        If netlung2.ToString.LastIndexOf(",") = netlung2.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounitn.LastIndexOf(",") = mprezzounitn.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(netlung2 & spazio, f2, Brushes.Black, 300 - (Int(mprezzounitn.ToString.Length) * 5) + condizione, 895)

                    Dim mprezzounitb3 As String = If(benlung3.ToString.IndexOf(",") < 0, benlung3.ToString, benlung3.ToString.Substring(0, benlung3.ToString.IndexOf(",") + 2))

                    If UBound(Split(benlung3, ",", -1), 1) = 1 Then
                        If benlung3.ToString.LastIndexOf(",") = benlung3.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounitb3.LastIndexOf(",") = mprezzounitb3.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", f2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(benlung3 & spazio, f2, Brushes.Black, 210 - (Int(mprezzounitb3.ToString.Length) * 5) + condizione, 917)
                    ' Same formula for the third rate, using benGB1 as the subtracted sum.
                    netlung3 = (benlung3 - benGB1) / 100 * FIVA3
                    netlung3 = Math.Round(netlung3, 2, MidpointRounding.AwayFromZero)

                    Dim mprezzounitb3n As String = If(netlung3.ToString.IndexOf(",") < 0, netlung3.ToString, netlung3.ToString.Substring(0, netlung3.ToString.IndexOf(",") + 2))

                    If UBound(Split(netlung3, ",", -1), 1) = 1 Then
                        If netlung3.ToString.LastIndexOf(",") = netlung3.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounitb3n.LastIndexOf(",") = mprezzounitb3n.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(netlung3 & spazio, f2, Brushes.Black, 300 - (Int(mprezzounitb3n.ToString.Length) * 5) + condizione, 917)


                    Dim mprezzounitb4 As String = If(benlung4.ToString.IndexOf(",") < 0, benlung4.ToString, benlung4.ToString.Substring(0, benlung4.ToString.IndexOf(",") + 2))

                    ' Splitting the truncated text finds the same number of commas as the full
                    ' value would, because the truncation keeps the comma.
                    If UBound(Split(mprezzounitb4, ",", -1), 1) = 1 Then
                        If benlung4.ToString.LastIndexOf(",") = benlung4.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounitb4.LastIndexOf(",") = mprezzounitb4.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", f2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(benlung4 & spazio, f2, Brushes.Black, 210 - (Int(mprezzounitb4.ToString.Length) * 5) + condizione, 939)
                    ' Same formula for the fourth rate, using benHB1.
                    netlung4 = (benlung4 - benHB1) / 100 * FIVA4
                    netlung4 = Math.Round(netlung4, 2, MidpointRounding.AwayFromZero)

                    Dim mprezzounitb4n As String = If(netlung4.ToString.IndexOf(",") < 0, netlung4.ToString, netlung4.ToString.Substring(0, netlung4.ToString.IndexOf(",") + 2))

                    If UBound(Split(netlung4, ",", -1), 1) = 1 Then
                        If netlung4.ToString.LastIndexOf(",") = netlung4.ToString.Length - 2 Then
                            condizione = 10
                            spazio = "0"
                        Else
                            If mprezzounitb4n.LastIndexOf(",") = mprezzounitb4n.Length - 1 Then
                                condizione = 20
                                spazio = "00"
                            Else
                                condizione = 10
                                spazio = ""
                            End If
                        End If
                    Else
                        condizione = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(netlung4 & spazio, f2, Brushes.Black, 300 - (Int(mprezzounitb4n.ToString.Length) * 5) + condizione, 939)



                End If

            Next


            ' Replaces the running total with the sum of the four cell 7 buckets, so rows with an
            ' unmatched rate code drop out of the printed figure. It is drawn on y 807 with its
            ' anchor at x 250.
            totnet = (benEB1 + benFB1 + benGB1 + benHB1)


            Dim prezzounitt As String = If(totnet.ToString.IndexOf(",") < 0, totnet.ToString, totnet.ToString.Substring(0, totnet.ToString.IndexOf(",") + 2))
            If UBound(Split(totnet, ",", -1), 1) = 1 Then
                If totnet.ToString.LastIndexOf(",") = totnet.ToString.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If prezzounitt.LastIndexOf(",") = prezzounitt.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        condizione = 10
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If


            e.Graphics.DrawString(totnet & spazio, f2, Brushes.Black, 250 - (Int(prezzounitt.ToString.Length) * 5) + condizione, 807)

            ' totben is declared as Object but holds the Double sum of the four cell 5 buckets.
            ' Its text is padded like the other amounts and drawn with its anchor at x 90 on y
            ' 807.
            totben = benlung1 + benlung2 + benlung3 + benlung4
            SBben = If(totben.ToString.IndexOf(",") < 0, totben.ToString, totben.ToString.Substring(0, totben.ToString.IndexOf(",") + 2))

            If UBound(Split(totben, ",", -1), 1) = 1 Then
                If totben.ToString.LastIndexOf(",") = totben.ToString.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If SBben.LastIndexOf(",") = SBben.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        condizione = 10
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If

            e.Graphics.DrawString(totben & spazio, f2, Brushes.Black, 90 - (Int(SBben.ToString.Length) * 5) + condizione, 807)


            Dim totsco As Double
            ' Multiplying the TextBox15-17 text by 1 forces numeric conversion. A
            ' non-numeric box raises and the page ends in L0.
            totsco = (totben - totnet + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1))
            ' For bases of 1000, a cell 7 total of 100 and extra boxes of 20, empty and 5, the
            ' result is 1000 − 100 + 20 + 0 + 5 = 925, drawn as "925,00".
            SBnet = If(totsco.ToString.IndexOf(",") < 0, totsco.ToString, totsco.ToString.Substring(0, totsco.ToString.IndexOf(",") + 2))

            If UBound(Split(totsco, ",", -1), 1) = 1 Then
                If totsco.ToString.LastIndexOf(",") = totsco.ToString.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If SBnet.LastIndexOf(",") = SBnet.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        condizione = 10
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If
            ' The x position here uses the length of the full text of totsco rather than the
            ' truncated SBnet.
            e.Graphics.DrawString(totsco & spazio, f2, Brushes.Black, 700 - (Int(totsco.ToString.Length) * 5) + condizione, 807)

            ' tottot is the sum of the four rate taxes, printed with its anchor at x 595 on y 840.
            Dim tottot As Double = netlung1 + netlung2 + netlung3 + netlung4
            Dim SBtot As String = If(tottot.ToString.IndexOf(",") < 0, tottot.ToString, tottot.ToString.Substring(0, tottot.ToString.IndexOf(",") + 2))

            If UBound(Split(tottot, ",", -1), 1) = 1 Then
                If tottot.ToString.LastIndexOf(",") = tottot.ToString.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If SBtot.LastIndexOf(",") = SBtot.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        condizione = 10
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(tottot & spazio, f2, Brushes.Black, 595 - (Int(SBtot.ToString.Length) * 5) + condizione, 840)

            Dim provvigioni As Object
            provvigioni = (totsco + tottot)
            ' The value printed at anchor 700 on y 840 is the cell in column 1 of DataGridView3's
            ' first row, padded with the simpler one-comma rule of the item rows.
            provvigioni = DataGridView3.Item(1, 0).Value

            If UBound(Split(provvigioni, ",", -1), 1) = 1 Then
                condizione = 20
                spazio = ""
            Else
                condizione = 0
                spazio = ",00"
            End If

            e.Graphics.DrawString(provvigioni & spazio, f2, Brushes.Black, 700 - (Int(provvigioni.ToString.Length) * 5) + condizione, 840)


            ' TextBox15, TextBox16 and TextBox17 are echoed at fixed x positions 100, 250 and 430
            ' on y 840 with the padding suffix. A typed 20,5 prints as "20,50" and 20 prints as
            ' "20,00".
            If UBound(Split(TextBox15.Text, ",", -1), 1) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & spazio, f2, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",", -1), 1) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & spazio, f2, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",", -1), 1) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    condizione = 10
                    spazio = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                        condizione = 20
                        spazio = "00"
                    Else
                        spazio = ""
                    End If
                End If
            Else
                condizione = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & spazio, f2, Brushes.Black, 430, 840)


            ' The last page is done: printing stops and the paging state is reset so the next job
            ' starts at row 0 of page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' The page count is Int(1 + rows/20 − 0.01). With 45 rows this gives Int(3.24) = 3,
            ' and with 40 rows Int(2.99) = 2, so an exact multiple of 20 adds no empty page.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' On a page that is not the last, the print system calls this handler again with the
            ' page counter advanced, and ENDC already marks where the next page starts.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' Closing the connection after every page keeps it from staying open between PrintPage
        ' calls.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Normal completion falls through here too. The fonts are disposed in either case, and only a set
' Err.Number takes the error branch.
L0:
        ' Reports and logs the error to Error.log beside the executable, with day/month/year and
        ' hour:minute. Exit Sub leaves HasMorePages as it stood, so printing stops unless it was
        ' already set to True. The paging counters are reset so the next job starts from page 1.
        f1.Dispose()
        f2.Dispose()
        f3.Dispose()
        f4.Dispose()
        f5.Dispose()
        f6.Dispose()
        If Err.Number <> 0 Then
            ' The reader may still be open if the jump came between the query and its Close above.
            If READERC IsNot Nothing AndAlso Not READERC.IsClosed Then READERC.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(logFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))
            RIGHEfatte = 0
            Exit Sub
        End If
    End Sub

End Class
