' Draws one page of an order printout each time PrintDocument1 raises PrintPage, using the
' DatiOrdinazione header row, the form's customer fields and the lines in DataGridView1.
' Pagination lives in class-level fields (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe,
' RIGHEfatte) that persist between page events: each page takes the next block of twenty grid
' rows, and the last page takes the remainder. Only the last page adds the per-rate VAT breakdown
' and the totals, then resets those fields so the next print job starts again at page 1. Any error
' after the background is drawn jumps to uscita, which closes the reader and the connection, shows
' a message and appends a line to Error.log.
Partial Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form"

    ''' <summary>
    ''' Setting HasMorePages to True makes the framework call this handler again for the next page,
    ''' so every value that must survive between pages is kept in class fields rather than locals.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the next On Error statement, failures are skipped silently. That covers opening
        ' the connection and drawing the background image.
        On Error Resume Next
        Dim DbCmd As New MySql.Data.MySqlClient.MySqlCommand
        Dim Nriga As String, Offset, Offset1 As Integer, tipo_carat As String
        Dim NR1 As Integer
        Dim data As Date
        ' The connection is opened only if it is closed. It is closed again before uscita on
        ' success, or inside uscita on error.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        DbCmd.Connection = objConnection

        Offset = 0

        Dim titleFont As Font = New Font("Arial", 8)
        Dim titleFont1 As Font = New Font("Arial", 10)
        Dim titleFont2 As Font = New Font("Arial", 11, FontStyle.Bold)
        Dim titleFont3 As Font = New Font("Arial", 10)
        Dim titleFont6 As Font = New Font("Arial", 16, FontStyle.Bold)
        Dim titleFont8 As Font = New Font("Arial", 7, FontStyle.Bold)
        ' dimensione della pagina
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any error jumps to uscita. The rest of the page is not drawn, and uscita closes
        ' what is still open.
        On Error GoTo uscita

        ' disegna il logo del foglio carta intestata 
        Dim selcmd As String = "Select * FROM DatiOrdinazione"
        Dim DBcommand As MySql.Data.MySqlClient.MySqlCommand
        DBcommand = New MySql.Data.MySqlClient.MySqlCommand(selcmd, objConnection)
        Dim Dbread4 As MySql.Data.MySqlClient.MySqlDataReader

        ' Only the first row of DatiOrdinazione is used. If the table is empty, Read returns
        ' False, reading a column then throws, and control jumps to uscita.
        Dbread4 = DBcommand.ExecuteReader 'al dataset vengono passati i dati
        Dbread4.Read()
        ' Column 10 holds a file path. When the file exists, the logo fills the top-left corner
        ' and the header shrinks to 7pt bold lines below it. Otherwise the same header lines are
        ' printed larger, from the top.
        Dim LOGO_PATH As String = Dbread4(10)
        If System.IO.File.Exists(LOGO_PATH) Then
            Dim imgLogo As System.Drawing.Image = System.Drawing.Image.FromFile(LOGO_PATH)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' The image is disposed straight after drawing so the file is not held open between
            ' pages.
            imgLogo.Dispose()
            Nriga = Dbread4(1).ToString
            e.Graphics.DrawString(Nriga, titleFont8, Brushes.Black, 40, 111)
            Nriga = Dbread4(2).ToString + "   N° " + Dbread4(3).ToString
            e.Graphics.DrawString(Nriga, titleFont8, Brushes.Black, 40, 121)
            Nriga = "CAP " + Dbread4(4).ToString + " - " + Dbread4(5).ToString + " - " + Dbread4(6).ToString
            e.Graphics.DrawString(Nriga, titleFont8, Brushes.Black, 40, 131)
            Nriga = "Piva " + Dbread4(7).ToString + " - CF " + Dbread4(8).ToString
            e.Graphics.DrawString(Nriga, titleFont8, Brushes.Black, 40, 141)
            Nriga = Dbread4(9).ToString
            e.Graphics.DrawString(Nriga, titleFont8, Brushes.Black, 40, 151)
        Else
            Nriga = Dbread4(1).ToString
            e.Graphics.DrawString(Nriga, titleFont2, Brushes.Black, 40, 20)
            Nriga = Dbread4(2).ToString + "   N° " + Dbread4(3).ToString
            e.Graphics.DrawString(Nriga, titleFont2, Brushes.Black, 40, 45)
            Nriga = "CAP " + Dbread4(4).ToString + " - " + Dbread4(5).ToString + " - " + Dbread4(6).ToString
            e.Graphics.DrawString(Nriga, titleFont2, Brushes.Black, 40, 70)
            Nriga = "Piva " + Dbread4(7).ToString + " - CF " + Dbread4(8).ToString
            e.Graphics.DrawString(Nriga, titleFont2, Brushes.Black, 40, 95)
            Nriga = Dbread4(9).ToString
            e.Graphics.DrawString(Nriga, titleFont2, Brushes.Black, 40, 120)
        End If
        ' The reader must be closed here because uscita only closes it on the error path.
        Dbread4.Close()

        ' dati cliente
        Nriga = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 450, 40)
        Nriga = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 450, 60)
        Nriga = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 450, 80)
        Nriga = TextBox8.Text
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 505, 175)
        Nriga = TextBox9.Text
        e.Graphics.DrawString(Nriga, titleFont, Brushes.Black, 640, 175)
        ' Builds the date text as day/month/year and parses it with CDate under the current
        ' culture. A combination that does not parse throws and goes to uscita.
        data = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        Nriga = "Ordinazione"
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 40, 175)
        Nriga = ComboBox7.Text
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 210, 175)
        ' The Date is turned into text implicitly, so its printed format follows the current
        ' culture's short date pattern.
        Nriga = data
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 280, 175)
        ' Shows the page as current/total, for example 2/3, from the class-level counters.
        Nriga = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 375, 175)

        Nriga = ComboBox4.Text
        e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
            Nriga = "Validità " + TextBox23.Text
            e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 40, 205)
        End If

        ' The exemption line is printed only while ComboBox6 is visible on the form.
        If ComboBox6.Visible Then
            Nriga = "Iva Esente per " + ComboBox6.Text + " : " + TextBox13.Text
            e.Graphics.DrawString(Nriga, titleFont1, Brushes.Black, 40, 963)
        End If

        ' Each page resumes where the previous one stopped. On the last page ENDC jumps to the
        ' total row count; on every other page it advances by twenty. For example, with 45 rows
        ' the pages cover 0–19, 20–39 and 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' ENDC is exclusive, so NR1 runs from STARTC to ENDC - 1.
        For NR1 = STARTC To ENDC - 1

            ' Equivalent to RIGHEfatte < NumeroRighe. RIGHEfatte is set to NR1 + 1 after each
            ' printed row, so once every row has been printed the rest of the loop draws nothing.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The y position subtracts 500 (20 rows × 25) for each earlier page, so each page
                ' starts at y = 280. For example, row 25 on page 2 gives 280 + 625 - 500 = 405,
                ' the sixth slot. The x position moves left 5 units per character as an
                ' approximate right alignment.
                e.Graphics.DrawString(CStr(DataGridView1.Rows(NR1).Cells(0).Value & " " & DataGridView1.Rows(NR1).Cells(1).Value), titleFont1, Brushes.Black, 460 - (Int(DataGridView1.Rows(NR1).Cells(1).Value.ToString.Length) * 5), 280 + (NR1 * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(CStr(DataGridView1.Rows(NR1).Cells(2).Value), titleFont1, Brushes.Black, 40, 280 + (NR1 * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(CStr(DataGridView1.Rows(NR1).Cells(3).Value), titleFont1, Brushes.Black, 148, 280 + (NR1 * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' A value with exactly one comma is printed as is and shifted right 20. Any other
                ' value gets ",00" appended. For example, "12,5" prints at 580 - 20 + 20 = 580,
                ' and "12" prints as "12,00" at 580 - 10 = 570.
                If UBound(Split(DataGridView1.Rows(NR1).Cells(4).Value.ToString, ",")) = 1 Then
                    Offset1 = 20
                    tipo_carat = ""
                Else
                    Offset1 = 0
                    tipo_carat = ",00"
                End If

                e.Graphics.DrawString(CStr(DataGridView1.Rows(NR1).Cells(4).Value & tipo_carat), titleFont1, Brushes.Black, 580 - (Int(DataGridView1.Rows(NR1).Cells(4).Value.ToString.Length) * 5) + Offset1, 280 + (NR1 * 25) - ((NumPagParziale - 1) * 20 * 25))

                If UBound(Split(DataGridView1.Rows(NR1).Cells(5).Value.ToString, ",")) = 1 Then
                    Offset1 = 20
                    tipo_carat = ""
                Else
                    Offset1 = 0
                    tipo_carat = ",00"
                End If
                e.Graphics.DrawString(CStr(DataGridView1.Rows(NR1).Cells(5).Value & tipo_carat), titleFont1, Brushes.Black, 700 - (Int(DataGridView1.Rows(NR1).Cells(5).Value.ToString.Length) * 5) + Offset1, 280 + (NR1 * 25) - ((NumPagParziale - 1) * 20 * 25))
                RIGHEfatte = NR1 + 1
            End If

        Next

        ' Totals are drawn only on the last page, after every line item has been placed.
        If NumPagParziale = NumPagine Then
            Dim TotaleF As Double = 0.0
            Dim E12 As Double = 0
            Dim E22 As Double = 0
            Dim E32 As Double = 0
            Dim E42 As Double = 0
            Dim TOTALE_IVA1 As Double = 0
            Dim TOTALE_IVA2 As Double = 0
            Dim TOTALE_IVA3 As Double = 0
            Dim TOTALE_IVA4 As Double = 0
            Dim FINALE As Double = 0.0
            Dim FINALETOT As Double = 0.0
            Dim TOTALE_IMPOSTA As Double = 0
            Dim TOTALE_IMPONIBILE_N1 As Double = 0
            Dim TOTALE_IMPONIBILE_N2 As Double = 0
            Dim TOTALE_IMPONIBILE_N3 As Double = 0
            Dim TOTALE_IMPONIBILE_N4 As Double = 0
            Dim TOTALE_IMPONIBILET As Double = 0
            Dim ARROT As String = ""
            Dim ARROTD As String = ""

            ' The totals loop walks every grid row, not only those on this page. It sums column 5
            ' into E12..E42 and column 7 into TOTALE_IMPONIBILE_N1..N4, grouped by which of
            ' FIVA1..FIVA4 matches column 6. A row matching none of the four rates adds to no
            ' group.
            For I As Integer = 0 To DataGridView1.RowCount - 1
                Select Case (DataGridView1.Rows(I).Cells(6).Value.ToString)
                    Case FIVA1
                        E12 += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE_N1 = TOTALE_IMPONIBILE_N1 + DataGridView1.Rows(I).Cells(7).Value
                    Case FIVA2
                        E22 += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE_N2 = TOTALE_IMPONIBILE_N2 + DataGridView1.Rows(I).Cells(7).Value
                    Case FIVA3
                        E32 += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE_N3 = TOTALE_IMPONIBILE_N3 + DataGridView1.Rows(I).Cells(7).Value
                    Case FIVA4
                        E42 += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE_N4 = TOTALE_IMPONIBILE_N4 + DataGridView1.Rows(I).Cells(7).Value
                End Select

                TOTALE_IMPONIBILET = TOTALE_IMPONIBILET + DataGridView1.Rows(I).Cells(7).Value

                ' On the last page ENDC equals the row count, so this branch runs on the final
                ' iteration, once all group sums are complete. That is why the breakdown is drawn
                ' from inside the loop.
                If I = ENDC - 1 Then
                    ' ARROT keeps the number text only up to one digit after the comma and is used
                    ' to place the value. The checks below assume the current culture writes the
                    ' decimal separator as a comma.
                    ARROT = If(E12.ToString.IndexOf(",") < 0, E12.ToString, E12.ToString.Substring(0, E12.ToString.IndexOf(",") + 2))
                    ' One decimal digit gets a trailing "0" and a shift of 10. No comma at all
                    ' gets ",00". For example, 12.5 shows as "12,50" at 210 - 20 + 10 = 200, and
                    ' 100 shows as "100,00" at 210 - 15 = 195.
                    If UBound(Split(E12, ",")) = 1 Then
                        If E12.ToString.LastIndexOf(",") = E12.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    ' The first rate row is labelled with ComboBox6's text, and its tax is always
                    ' printed as 0,00.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, titleFont1, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(E12 & tipo_carat, titleFont1, Brushes.Black, 210 - (Int(ARROT.ToString.Length) * 5) + Offset1, 873)
                    Offset1 = 0
                    ' CDbl parses "0,00" with the current culture; under a comma-decimal culture
                    ' this gives 0.
                    TOTALE_IVA1 = CDbl("0,00")
                    e.Graphics.DrawString(TOTALE_IVA1 & ",00", titleFont1, Brushes.Black, 300 - (Int(TOTALE_IVA1.ToString.Length) * 5) + Offset1, 873)

                    ARROT = If(E22.ToString.IndexOf(",") < 0, E22.ToString, E22.ToString.Substring(0, E22.ToString.IndexOf(",") + 2))
                    If UBound(Split(E22, ",")) = 1 Then
                        If E22.ToString.LastIndexOf(",") = E22.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", titleFont1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(E22 & tipo_carat, titleFont1, Brushes.Black, 210 - (Int(ARROT.ToString.Length) * 5) + Offset1, 895)

                    ' Tax is the column 5 sum minus the column 7 sum for the rate, times the rate
                    ' percent, rounded to cents with halves away from zero. For example, (200 -
                    ' 20) / 100 × 22 = 39.6, printed as "39,60".
                    TOTALE_IVA2 = (E22 - TOTALE_IMPONIBILE_N2) / 100 * FIVA2
                    TOTALE_IVA2 = System.Math.Round(TOTALE_IVA2, 2, MidpointRounding.AwayFromZero)
                    ' ARROTD plays the same role for tax amounts that ARROT plays for the group
                    ' sums: it fixes the x position and the padding.
                    ARROTD = If(TOTALE_IVA2.ToString.IndexOf(",") < 0, TOTALE_IVA2.ToString, TOTALE_IVA2.ToString.Substring(0, TOTALE_IVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTALE_IVA2, ",")) = 1 Then
                        If TOTALE_IVA2.ToString.LastIndexOf(",") = TOTALE_IVA2.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROTD.LastIndexOf(",") = ARROTD.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    e.Graphics.DrawString(TOTALE_IVA2 & tipo_carat, titleFont1, Brushes.Black, 300 - (Int(ARROTD.ToString.Length) * 5) + Offset1, 895)

                    ARROT = If(E32.ToString.IndexOf(",") < 0, E32.ToString, E32.ToString.Substring(0, E32.ToString.IndexOf(",") + 2))
                    If UBound(Split(E32, ",")) = 1 Then
                        If E32.ToString.LastIndexOf(",") = E32.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", titleFont1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(E32 & tipo_carat, titleFont1, Brushes.Black, 210 - (Int(ARROT.ToString.Length) * 5) + Offset1, 917)

                    TOTALE_IVA3 = (E32 - TOTALE_IMPONIBILE_N3) / 100 * FIVA3
                    TOTALE_IVA3 = System.Math.Round(TOTALE_IVA3, 2, MidpointRounding.AwayFromZero)
                    ARROTD = If(TOTALE_IVA3.ToString.IndexOf(",") < 0, TOTALE_IVA3.ToString, TOTALE_IVA3.ToString.Substring(0, TOTALE_IVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTALE_IVA3, ",")) = 1 Then
                        If TOTALE_IVA3.ToString.LastIndexOf(",") = TOTALE_IVA3.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROTD.LastIndexOf(",") = ARROTD.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    e.Graphics.DrawString(TOTALE_IVA3 & tipo_carat, titleFont1, Brushes.Black, 300 - (Int(ARROTD.ToString.Length) * 5) + Offset1, 917)

                    ARROT = If(E42.ToString.IndexOf(",") < 0, E42.ToString, E42.ToString.Substring(0, E42.ToString.IndexOf(",") + 2))
                    ' Splitting ARROT gives the same part count as splitting E42, because ARROT
                    ' keeps the comma and one digit after it.
                    If UBound(Split(ARROT, ",")) = 1 Then
                        If E42.ToString.LastIndexOf(",") = E42.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", titleFont1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(E42 & tipo_carat, titleFont1, Brushes.Black, 210 - (Int(ARROT.ToString.Length) * 5) + Offset1, 939)

                    TOTALE_IVA4 = (E42 - TOTALE_IMPONIBILE_N4) / 100 * FIVA4
                    TOTALE_IVA4 = System.Math.Round(TOTALE_IVA4, 2, MidpointRounding.AwayFromZero)
                    ARROTD = If(TOTALE_IVA4.ToString.IndexOf(",") < 0, TOTALE_IVA4.ToString, TOTALE_IVA4.ToString.Substring(0, TOTALE_IVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTALE_IVA4, ",")) = 1 Then
                        If TOTALE_IVA4.ToString.LastIndexOf(",") = TOTALE_IVA4.ToString.Length - 2 Then
                            Offset1 = 10
                            tipo_carat = "0"
                        ElseIf ARROTD.LastIndexOf(",") = ARROTD.Length - 1 Then
                            Offset1 = 20
                            tipo_carat = "00"
                        Else
                            Offset1 = 10
                            tipo_carat = ""
                        End If
                    Else
                        Offset1 = 0
                        tipo_carat = ",00"
                    End If
                    e.Graphics.DrawString(TOTALE_IVA4 & tipo_carat, titleFont1, Brushes.Black, 300 - (Int(ARROTD.ToString.Length) * 5) + Offset1, 939)

                End If

            Next

            ' TOTALE_IMPOSTA is the sum of column 7 over rows that matched one of the four rates.
            TOTALE_IMPOSTA = TOTALE_IMPONIBILE_N1 + TOTALE_IMPONIBILE_N2 + TOTALE_IMPONIBILE_N3 + TOTALE_IMPONIBILE_N4
            ARROT = If(TOTALE_IMPOSTA.ToString.IndexOf(",") < 0, TOTALE_IMPOSTA.ToString, TOTALE_IMPOSTA.ToString.Substring(0, TOTALE_IMPOSTA.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTALE_IMPOSTA, ",")) = 1 Then
                If TOTALE_IMPOSTA.ToString.LastIndexOf(",") = TOTALE_IMPOSTA.ToString.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    Offset1 = 10
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(TOTALE_IMPOSTA & tipo_carat, titleFont1, Brushes.Black, 250 - (Int(ARROT.ToString.Length) * 5) + Offset1, 807)
            ' TotaleF is the sum of column 5 over rows that matched one of the four rates.
            TotaleF = (E12 + E22 + E32 + E42)
            ARROT = If(TotaleF.ToString.IndexOf(",") < 0, TotaleF.ToString, TotaleF.ToString.Substring(0, TotaleF.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleF, ",")) = 1 Then
                If TotaleF.ToString.LastIndexOf(",") = TotaleF.ToString.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    Offset1 = 10
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(TotaleF & tipo_carat, titleFont1, Brushes.Black, 90 - (Int(ARROT.ToString.Length) * 5) + Offset1, 807)

            ' Multiplying Text by 1 converts it to a number with the current culture.
            ' Non-numeric text throws and goes to uscita. For example, 500 - 50 + 10 + 0 + 5 =
            ' 465.
            FINALE = TotaleF - TOTALE_IMPOSTA + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ARROTD = If(FINALE.ToString.IndexOf(",") < 0, FINALE.ToString, FINALE.ToString.Substring(0, FINALE.ToString.IndexOf(",") + 2))
            If UBound(Split(FINALE, ",")) = 1 Then
                If FINALE.ToString.LastIndexOf(",") = FINALE.ToString.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf ARROTD.LastIndexOf(",") = ARROTD.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    Offset1 = 10
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            ' Unlike the other totals, this one is placed using the length of the full FINALE text
            ' rather than the shortened ARROTD.
            e.Graphics.DrawString(FINALE & tipo_carat, titleFont1, Brushes.Black, 700 - (Int(FINALE.ToString.Length) * 5) + Offset1, 807)

            ' FINALETOT adds the four per-rate tax amounts; the first is always zero.
            FINALETOT = TOTALE_IVA1 + TOTALE_IVA2 + TOTALE_IVA3 + TOTALE_IVA4
            ARROT = If(FINALETOT.ToString.IndexOf(",") < 0, FINALETOT.ToString, FINALETOT.ToString.Substring(0, FINALETOT.ToString.IndexOf(",") + 2))
            If UBound(Split(FINALETOT, ",")) = 1 Then
                If FINALETOT.ToString.LastIndexOf(",") = FINALETOT.ToString.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf ARROT.LastIndexOf(",") = ARROT.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    Offset1 = 10
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(FINALETOT & tipo_carat, titleFont1, Brushes.Black, 595 - (Int(ARROT.ToString.Length) * 5) + Offset1, 840)

            Dim TOTALEFINALE As Object = FINALE + FINALETOT
            ' The printed grand total is the value in the second column of DataGridView3's first
            ' row. Its comma check pads it with ",00" in the same way as the line-item values.
            TOTALEFINALE = DataGridView3.Item(1, 0).Value
            If UBound(Split(TOTALEFINALE, ",")) = 1 Then
                Offset1 = 20
                tipo_carat = ""
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(TOTALEFINALE & tipo_carat, titleFont1, Brushes.Black, 700 - (Int(TOTALEFINALE.ToString.Length) * 5) + Offset1, 840)

            ' The three text box amounts are printed as typed, padded to two decimals. Their x
            ' positions are fixed, so Offset1 does not move them.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & tipo_carat, titleFont1, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & tipo_carat, titleFont1, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Offset1 = 10
                    tipo_carat = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Offset1 = 20
                    tipo_carat = "00"
                Else
                    tipo_carat = ""
                End If
            Else
                Offset1 = 0
                tipo_carat = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & tipo_carat, titleFont1, Brushes.Black, 430, 840)

            ' Ending the job here stops further PrintPage calls.
            e.HasMorePages = False

            ' Resets the shared pagination state for the next print job. NumPagine rounds count/20
            ' up by truncating 1 + count/20 - 0.01. For example, 20 rows give Int(1.99) = 1, 21
            ' rows give Int(2.04) = 2, and 0 rows give 0.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else

            ' Asks for another page. The next call starts at the ENDC reached on this page.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If

        ' On success this is the only place the connection is closed; execution then falls into
        ' uscita, where no error is set.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

uscita:
        ' Runs only when an error sent control here. HasMorePages stays False on that path, so the
        ' job ends after this page.
        If Err.Number <> 0 Then
            If Dbread4 IsNot Nothing AndAlso Not Dbread4.IsClosed Then Dbread4.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim file_err = Application.StartupPath + "\Error.log"
            ' Appends one line per error to Error.log in the application's startup folder, with
            ' the day/month/year, the hour:minute, the error number and the description.
            System.IO.File.AppendAllText(file_err, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        ' The fonts are disposed on both the success path and the error path, because both reach
        ' this point.
        titleFont.Dispose()
        titleFont1.Dispose()
        titleFont2.Dispose()
        titleFont3.Dispose()
        titleFont6.Dispose()
        titleFont8.Dispose()
    End Sub
#End Region

End Class
