' Draws one page of a printed quote each time the form's PrintDocument raises PrintPage, and uses
' HasMorePages to say whether another page follows. Issuer details come from the first record of
' the DatiPreventivi table over the shared MySQL connection, header and recipient text from the
' form's controls, and item rows from DataGridView1 in blocks of twenty per page. The form-level
' fields STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry the paging
' position from one call to the next. They must start at page 1 with zero offsets, and the code
' puts them back to that state after the last page or after an error. Only the last page adds the
' per-rate summary and the totals, and numbers are right-aligned by estimating five units of width
' per character.
Imports MySql.Data.MySqlClient

Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per page. When it sets HasMorePages to True, PrintDocument1 calls it again, and
    ''' ENDC and NumPagParziale, left advanced by this call, tell the next call where to resume.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo below, a failure to open the connection, create a font or draw
        ' the background is skipped and drawing goes on.
        On Error Resume Next
        Dim DATA As Date
        Dim PERC As Integer
        Dim Sep As String
        Dim query As String

        Dim command As New MySqlCommand

        ' Opens the shared connection only when it is closed. The normal path closes it again
        ' before Subend, and the error branch closes it if it is still open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        command.Connection = objConnection

        PERC = 0

        ' Fonts are created on every page and disposed after Subend, on both the normal path and
        ' the error path.
        Dim G As Font = New Font("Arial", 8)
        Dim GT As Font = New Font("Arial", 10)
        Dim Ditta As Font = New Font("Arial", 11, FontStyle.Bold)
        Dim PF As Font = New Font("Arial", 10)
        Dim Mitt As Font = New Font("Arial", 16, FontStyle.Bold)
        Dim DC As Font = New Font("Arial", 7, FontStyle.Bold)

        ' The background image is stretched to 800 by 1200 whatever its own size is, and it is
        ' drawn first so that all the text lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any runtime error leaves the drawing and jumps to Subend, which logs it
        ' and resets the paging state.
        On Error GoTo Subend

        query = "Select * FROM DatiPreventivi"
        Dim CMD As New MySqlCommand(query, objConnection)
        ' Only the first record is read. If the table is empty, reading rd(10) raises an error and
        ' the page ends at Subend.
        Dim rd As MySqlDataReader = CMD.ExecuteReader
        '## LEGGI RECORD
        rd.Read()

        ' Column 10 holds a logo file path. If the file exists, the logo fills a 200 by 100 box at
        ' the top left and the five issuer lines follow below it in small bold type, 10 units
        ' apart from y 111. Otherwise the same lines start at y 20 in a larger font, 25 units
        ' apart.
        Dim PathLogo As String = rd(10)
        If System.IO.File.Exists(PathLogo) = True Then
            Dim logo As System.Drawing.Image = System.Drawing.Image.FromFile(PathLogo)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            logo.Dispose()
            '###########################################################
            Dim Rag_Soc As String = rd(1).ToString
            e.Graphics.DrawString(Rag_Soc, DC, System.Drawing.Brushes.Black, 40, 111) '- Emittente
            Dim VIA As String = rd(2).ToString & "   N° " & rd(3).ToString
            e.Graphics.DrawString(VIA, DC, System.Drawing.Brushes.Black, 40, 121) '- Emittente
            Dim CPClpT As String = "CAP " & rd(4).ToString & " - " & rd(5).ToString & " - " & rd(6).ToString
            e.Graphics.DrawString(CPClpT, DC, System.Drawing.Brushes.Black, 40, 131) '- Emittente
            Dim HPTel As String = "Piva " & rd(7).ToString & " - CF " & rd(8).ToString
            e.Graphics.DrawString(HPTel, DC, System.Drawing.Brushes.Black, 40, 141) '- Emittente
            Dim Email As String = rd(9).ToString
            e.Graphics.DrawString(Email, DC, System.Drawing.Brushes.Black, 40, 151) '- Emittente
        Else
            Dim Rag_Soc As String = rd(1).ToString
            e.Graphics.DrawString(Rag_Soc, Ditta, System.Drawing.Brushes.Black, 40, 20) '- Emittente
            Dim VIA As String = rd(2).ToString & "   N° " & rd(3).ToString
            e.Graphics.DrawString(VIA, Ditta, System.Drawing.Brushes.Black, 40, 45) '- Emittente
            Dim CPClpT As String = "CAP " & rd(4).ToString & " - " & rd(5).ToString & " - " & rd(6).ToString
            e.Graphics.DrawString(CPClpT, Ditta, System.Drawing.Brushes.Black, 40, 70) '- Emittente
            Dim HPTel As String = "Piva " & rd(7).ToString & " - CF " & rd(8).ToString
            e.Graphics.DrawString(HPTel, Ditta, System.Drawing.Brushes.Black, 40, 95) '- Emittente
            Dim Email As String = rd(9).ToString
            e.Graphics.DrawString(Email, Ditta, System.Drawing.Brushes.Black, 40, 120) '- Emittente
        End If
        ' On the normal path the reader is closed here. If an error happens while it is open,
        ' Subend closes it.
        rd.Close()

        Dim clp As String = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(clp, GT, System.Drawing.Brushes.Black, 450, 40) '- Destinatario

        Dim VIacv As String = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(VIacv, GT, System.Drawing.Brushes.Black, 450, 60) '- Indirizzo Destinatario

        Dim CPClpT2 As String = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(CPClpT2, GT, System.Drawing.Brushes.Black, 450, 80) '- CP CL Provincia Destinatario

        Dim NB As String = TextBox8.Text
        e.Graphics.DrawString(NB, GT, System.Drawing.Brushes.Black, 505, 175) '- NUMER.DOC

        Dim Oggetto As String = TextBox9.Text
        e.Graphics.DrawString(Oggetto, G, System.Drawing.Brushes.Black, 640, 175) '- OGGETTO.DOC

        ' Joining the day, month and year text and assigning it to a Date converts it through the
        ' current culture. A combination that does not parse raises an error, which ends at
        ' Subend. The printed date then follows the culture's default format.
        DATA = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        Dim Tito As String = "Preventivo"
        e.Graphics.DrawString(Tito, GT, System.Drawing.Brushes.Black, 40, 175) '- Titolo Documento

        Dim Clifor As String = ComboBox7.Text
        e.Graphics.DrawString(Clifor, GT, System.Drawing.Brushes.Black, 210, 175) '- Cliente Fornitore
        Dim Data2 As String = DATA
        e.Graphics.DrawString(Data2, GT, System.Drawing.Brushes.Black, 280, 175) 'DDATA FATTURA

        ' Prints the page counter as current/total, for example "2/3".
        Dim nrpg As String = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(nrpg, GT, System.Drawing.Brushes.Black, 375, 175) '-NUM PAGINA



        'PAGAMENTO CONTANTI O ASSEGNO
        Dim PAG As String = ComboBox4.Text
        e.Graphics.DrawString(PAG, GT, System.Drawing.Brushes.Black, 40, 240) '-TIPO

        'STAMPA VALIDITA: VALIDITA X GG DAL
        Dim Validita As String
        ' The validity line is printed only when TextBox23 holds text.
        If TextBox23.Text <> "" Then
            Validita = "Validità " & TextBox23.Text
            e.Graphics.DrawString(Validita, GT, System.Drawing.Brushes.Black, 40, 205)
        End If

        'STAMPA ESENZIONE
        Dim ivaesente As String
        ' The exemption line near the bottom, at y 963, is printed only while ComboBox6 is
        ' visible.
        If ComboBox6.Visible = True Then
            ivaesente = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(ivaesente, GT, System.Drawing.Brushes.Black, 40, 963)
        End If

        ' Selects the rows for this page. Every page except the last moves the window on by 20
        ' rows, and the last page runs to NumeroRighe. With 45 rows and 3 pages: rows 0–19, then
        ' 20–39, then 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        Dim i As Integer
        ' Each row's y is 280 + i*25 - (page-1)*500, so every page restarts at y 280. Row 20 on
        ' page 2 gives 280+500-500 = 280. The 20th row of a page sits at 755, above the totals at
        ' y 807.
        For i = STARTC To ENDC - 1
            ' Because RIGHEfatte records how far drawing has got, a row is drawn only while that
            ' count is below NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then 'SE LE RIGHE SONO MINORE DEL LIMITE

                ' Cells 0 and 1 are drawn together, moved left 5 units for each character of cell
                ' 1 to approximate right alignment. A four-character value starts at 460-20 = 440.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, GT, System.Drawing.Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' i riga articolo
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, GT, System.Drawing.Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' QT
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, GT, System.Drawing.Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Exactly one comma marks a decimal value. "12,5" is drawn as it is, 20 units
                ' further right. "12" gets ",00" appended, giving "12,00", with no extra offset.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then 'SE IL VALORE E DECIMALE
                    PERC = 20
                    Sep = ""
                Else
                    PERC = 0
                    Sep = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & Sep, GT, System.Drawing.Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + PERC, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'TOT FATT 
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then 'SE IL VALORE E DECIMALE
                    PERC = 20
                    Sep = ""
                Else
                    PERC = 0
                    Sep = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & Sep, GT, System.Drawing.Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + PERC, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'NETTO
                ' Records how far drawing has reached, which the guard above relies on.
                RIGHEfatte = i + 1
            End If
        Next i

        ' Per-rate sums of column 5. They stay zero on pages that are not the last.
        Dim iv1 As Double = 0
        Dim iv2 As Double = 0
        Dim iv3 As Double = 0
        Dim iv4 As Double = 0
        Dim so0 As Double = 0
        Dim str1 As String = ""
        Dim str2 As String = ""

        ' The summary and totals are drawn only on the final page. Earlier pages go to the else
        ' branch and request another page.
        If NumPagParziale = NumPagine Then
            '## CALCOLO IVA
            Dim i3 As Integer
            Dim imp As String
            Dim imposta1 As Double
            Dim Som, Imps As Object
            Dim imposta2 As Double
            Dim imp2 As String
            Dim imposta3 As Double
            Dim imp3 As String
            Dim imposta4 As Double
            Dim imp4 As String
            Dim imp5 As String
            Dim nettoPag As Double
            Dim T As String
            Dim imposta0 As Double
            Dim imp0 As String
            Dim totaleP As Double
            Dim so11 As Double
            Dim so12 As Double
            Dim so13 As Double
            Dim so14 As Double
            Dim fff As String
            ' Loops over every row in the grid, not only this page's rows. The rate text in column
            ' 6 is matched against FIVA1 to FIVA4, and columns 5 and 7 are added to that rate's
            ' sums. A row whose rate matches none of the four adds nothing to the per-rate sums.
            For i3 = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i3).Cells(6).Value.ToString
                    Case FIVA1
                        iv1 = iv1 + DataGridView1.Rows(i3).Cells(5).Value
                        so11 = so11 + DataGridView1.Rows(i3).Cells(7).Value
                    Case FIVA2
                        iv2 = iv2 + DataGridView1.Rows(i3).Cells(5).Value
                        so12 = so12 + DataGridView1.Rows(i3).Cells(7).Value
                    Case FIVA3
                        iv3 = iv3 + DataGridView1.Rows(i3).Cells(5).Value
                        so13 = so13 + DataGridView1.Rows(i3).Cells(7).Value
                    Case FIVA4
                        iv4 = iv4 + DataGridView1.Rows(i3).Cells(5).Value
                        so14 = so14 + DataGridView1.Rows(i3).Cells(7).Value
                End Select
                so0 = so0 + DataGridView1.Rows(i3).Cells(7).Value
                ' The summary is drawn once, at row ENDC-1. On the last page ENDC is NumeroRighe,
                ' so by then the sums cover rows 0 to ENDC-1.
                If i3 = ENDC - 1 Then


                    ' This number formatting repeats below. It assumes the current culture writes
                    ' a comma as the decimal separator. imp keeps the text up to one digit after
                    ' the comma and is used only to estimate width. "12,5" gets "0" appended and
                    ' becomes "12,50", shifted 10. "12,55" is drawn unchanged, shifted 10. "12"
                    ' becomes "12,00".
                    imp = If(iv1.ToString.IndexOf(",") < 0, iv1.ToString, iv1.ToString.Substring(0, iv1.ToString.IndexOf(",") + 2))
                    If UBound(Split(iv1, ",")) = 1 Then
                        If iv1.ToString.LastIndexOf(",") = iv1.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp.LastIndexOf(",") = imp.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If

                    ' The first rate's row, at y 873, shows the rate followed by the ComboBox6
                    ' text, with the column 5 sum at x≈210.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, GT, System.Drawing.Brushes.Black, 54, 873) 'IVA 1  Imposta
                    e.Graphics.DrawString(iv1 & Sep, GT, System.Drawing.Brushes.Black, 210 - Int(imp.ToString.Length) * 5 + PERC, 873) 'IVA 1  Imposta
                    PERC = 0
                    ' The first rate's tax is a fixed zero. The string is converted to Double
                    ' through the culture, and the zero is printed with ",00" appended as "0,00"
                    ' at x≈300.
                    imposta1 = "0,00"
                    e.Graphics.DrawString(imposta1 & ",00", GT, System.Drawing.Brushes.Black, 300 - Int(imposta1.ToString.Length) * 5 + PERC, 873) 'IVA 5 Imponibile

                    imp2 = If(iv2.ToString.IndexOf(",") < 0, iv2.ToString, iv2.ToString.Substring(0, iv2.ToString.IndexOf(",") + 2))
                    If UBound(Split(iv2, ",")) = 1 Then
                        If iv2.ToString.LastIndexOf(",") = iv2.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp2.LastIndexOf(",") = imp2.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", GT, System.Drawing.Brushes.Black, 97, 895) 'IVA 1 Percentuale
                    e.Graphics.DrawString(iv2 & Sep, GT, System.Drawing.Brushes.Black, 210 - Int(imp2.ToString.Length) * 5 + PERC, 895) 'IVA 1  Imposta

                    ' Tax = (column 5 sum − column 7 sum) / 100 × rate, rounded to two decimals
                    ' with halves going away from zero. With 200, 50 and a rate of 10: 150/100×10
                    ' = 15, printed as "15,00".
                    imposta2 = (iv2 - so12) / 100 * FIVA2
                    imposta2 = Math.Round(imposta2, 2, MidpointRounding.AwayFromZero)
                    imp3 = If(imposta2.ToString.IndexOf(",") < 0, imposta2.ToString, imposta2.ToString.Substring(0, imposta2.ToString.IndexOf(",") + 2))
                    If UBound(Split(imposta2, ",")) = 1 Then
                        If imposta2.ToString.LastIndexOf(",") = imposta2.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp3.LastIndexOf(",") = imp3.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If
                    e.Graphics.DrawString(imposta2 & Sep, GT, System.Drawing.Brushes.Black, 300 - Int(imp3.ToString.Length) * 5 + PERC, 895) 'IVA 5 Imponibile

                    imp4 = If(iv3.ToString.IndexOf(",") < 0, iv3.ToString, iv3.ToString.Substring(0, iv3.ToString.IndexOf(",") + 2))
                    If UBound(Split(iv3, ",")) = 1 Then
                        If iv3.ToString.LastIndexOf(",") = iv3.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp4.LastIndexOf(",") = imp4.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If
                    ' The third rate's row at y 917 uses the same layout as the second at y 895:
                    ' percentage, taxable sum at x≈210, tax at x≈300.
                    e.Graphics.DrawString(FIVA3 & "%", GT, System.Drawing.Brushes.Black, 90, 917) 'IVA 0 Percentuale
                    e.Graphics.DrawString(iv3 & Sep, GT, System.Drawing.Brushes.Black, 210 - Int(imp4.ToString.Length) * 5 + PERC, 917) 'IVA 0  Imposta

                    imposta3 = (iv3 - so13) / 100 * FIVA3
                    imposta3 = Math.Round(imposta3, 2, MidpointRounding.AwayFromZero)
                    imp5 = If(imposta3.ToString.IndexOf(",") < 0, imposta3.ToString, imposta3.ToString.Substring(0, imposta3.ToString.IndexOf(",") + 2))
                    If UBound(Split(imposta3, ",")) = 1 Then
                        If imposta3.ToString.LastIndexOf(",") = imposta3.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp5.LastIndexOf(",") = imp5.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If
                    e.Graphics.DrawString(imposta3 & Sep, GT, System.Drawing.Brushes.Black, 300 - Int(imp5.ToString.Length) * 5 + PERC, 917) 'IVA 0 Imponibile

                    imp0 = If(iv4.ToString.IndexOf(",") < 0, iv4.ToString, iv4.ToString.Substring(0, iv4.ToString.IndexOf(",") + 2))
                    ' The comma test reads the truncated imp0 here instead of iv4. imp0 keeps the
                    ' comma whenever iv4 has one, so the result is the same as in the other
                    ' blocks.
                    If UBound(Split(imp0, ",")) = 1 Then
                        If iv4.ToString.LastIndexOf(",") = iv4.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp0.LastIndexOf(",") = imp0.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", GT, System.Drawing.Brushes.Black, 90, 939) 'IVA 0 Percentuale
                    e.Graphics.DrawString(iv4 & Sep, GT, System.Drawing.Brushes.Black, 210 - Int(imp0.ToString.Length) * 5 + PERC, 939) 'IVA 0  Imposta

                    imposta4 = (iv4 - so14) / 100 * FIVA4
                    imposta4 = Math.Round(imposta4, 2, MidpointRounding.AwayFromZero)

                    ' imp0 is reused to hold the truncated text of the fourth rate's tax, which is
                    ' used for its width on row y 939.
                    imp0 = If(imposta4.ToString.IndexOf(",") < 0, imposta4.ToString, imposta4.ToString.Substring(0, imposta4.ToString.IndexOf(",") + 2))
                    If UBound(Split(imposta4, ",")) = 1 Then
                        If imposta4.ToString.LastIndexOf(",") = imposta4.ToString.Length - 2 Then
                            PERC = 10
                            Sep = "0"
                        Else
                            If imp0.LastIndexOf(",") = imp0.Length - 1 Then
                                PERC = 20
                                Sep = "00"
                            Else
                                PERC = 10
                                Sep = ""
                            End If
                        End If
                    Else
                        PERC = 0
                        Sep = ",00"
                    End If
                    e.Graphics.DrawString(imposta4 & Sep, GT, System.Drawing.Brushes.Black, 300 - Int(imp0.ToString.Length) * 5 + PERC, 939) 'IVA 0 Imponibile
                End If
            Next i3  'NEXT CICLO FOR I


            ' Sum of column 7 across the four rates, drawn on the totals line at y 807 around x
            ' 250.
            totaleP = so11 + so12 + so13 + so14
            T = If(totaleP.ToString.IndexOf(",") < 0, totaleP.ToString, totaleP.ToString.Substring(0, totaleP.ToString.IndexOf(",") + 2))
            If UBound(Split(totaleP, ",")) = 1 Then
                If totaleP.ToString.LastIndexOf(",") = totaleP.ToString.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If T.LastIndexOf(",") = T.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        PERC = 10
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(totaleP & Sep, GT, System.Drawing.Brushes.Black, 250 - Int(T.ToString.Length) * 5 + PERC, 807) ' TOTALE

            ' Som holds the Double sum of the four taxable sums and is drawn at the left of the y
            ' 807 line, around x 90.
            Som = iv1 + iv2 + iv3 + iv4
            str2 = If(Som.ToString.IndexOf(",") < 0, Som.ToString, Som.ToString.Substring(0, Som.ToString.IndexOf(",") + 2))
            If UBound(Split(Som, ",")) = 1 Then
                If Som.ToString.LastIndexOf(",") = Som.ToString.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If str2.LastIndexOf(",") = str2.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        PERC = 10
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(Som & Sep, GT, System.Drawing.Brushes.Black, 90 - Int(str2.ToString.Length) * 5 + PERC, 807) ' TOTALE IMPONIBILE

            ' Multiplying by 1 forces the three text boxes into numbers. A non-numeric
            ' box raises an error, and the code jumps to Subend with the page part drawn.
            nettoPag = Som - totaleP + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' str1 is used only for the comma test. The x position is 700 minus five times the
            ' length of the full nettoPag text.
            str1 = If(nettoPag.ToString.IndexOf(",") < 0, nettoPag.ToString, nettoPag.ToString.Substring(0, nettoPag.ToString.IndexOf(",") + 2))
            If UBound(Split(nettoPag, ",")) = 1 Then
                If nettoPag.ToString.LastIndexOf(",") = nettoPag.ToString.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If str1.LastIndexOf(",") = str1.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        PERC = 10
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(nettoPag & Sep, GT, System.Drawing.Brushes.Black, 700 - Int(nettoPag.ToString.Length) * 5 + PERC, 807) ' TOTALE PAG

            ' Total tax is the sum of the four per-rate taxes, with the first one always zero. It
            ' is drawn at y 840 around x 595.
            imposta0 = imposta1 + imposta2 + imposta3 + imposta4
            fff = If(imposta0.ToString.IndexOf(",") < 0, imposta0.ToString, imposta0.ToString.Substring(0, imposta0.ToString.IndexOf(",") + 2))
            If UBound(Split(imposta0, ",")) = 1 Then
                If imposta0.ToString.LastIndexOf(",") = imposta0.ToString.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If fff.LastIndexOf(",") = fff.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        PERC = 10
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(imposta0 & Sep, GT, System.Drawing.Brushes.Black, 595 - Int(fff.ToString.Length) * 5 + PERC, 840) ' TOTALE IMPOSTA

            Imps = nettoPag + imposta0
            ' The figure finally drawn at 700, 840 is the DataGridView3 cell at column 1, row 0,
            ' which replaces the sum computed just above. It is formatted with the simple
            ' one-comma test.
            Imps = DataGridView3(1, 0).Value
            If UBound(Split(Imps, ",")) = 1 Then 'SE IL VALORE E DECIMALE
                PERC = 20
                Sep = ""
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(Imps & Sep, GT, System.Drawing.Brushes.Black, 700 - Int(Imps.ToString.Length) * 5 + PERC, 840)

            ' TextBox15, 16 and 17 are drawn at fixed x positions (100, 250, 430) on y 840, so
            ' PERC has no effect here. "5" becomes "5,00" and "5,5" becomes "5,50".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then 'SE IL VALORE E DECIMALE
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Sep, GT, System.Drawing.Brushes.Black, 100, 840) 'IVA 0 Imponibile

            If UBound(Split(TextBox16.Text, ",")) = 1 Then 'SE IL VALORE E DECIMALE
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Sep, GT, System.Drawing.Brushes.Black, 250, 840) 'IVA 0 Imponibile

            If UBound(Split(TextBox17.Text, ",")) = 1 Then 'SE IL VALORE E DECIMALE
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    PERC = 10
                    Sep = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                        PERC = 20
                        Sep = "00"
                    Else
                        Sep = ""
                    End If
                End If
            Else
                PERC = 0
                Sep = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Sep, GT, System.Drawing.Brushes.Black, 430, 840) 'IVA 0 Imponibile

            ' After the final page, the paging fields are reset so that the next print job starts
            ' from row 0, page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Number of pages is the floor of 1 + rows/20 − 0.01. 20 rows give Int(1.99) = 1, 21
            ' rows give Int(2.04) = 2, and 0 rows give 0.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0

        Else
            ' More rows remain. PrintDocument calls the handler again for the next page, which
            ' continues from the ENDC set above.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1 'SE VI SONO ALTRE PAGINE MEMORIZZA IL NUM PAG
        End If

        ' On the normal path execution falls straight into Subend with Err.Number at 0, so the
        ' fonts are disposed there and the handler exits without logging.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path reaches this label too, after closing the connection, so the disposals below run
' on every call.
Subend:
        ' On error, the number is shown in a message and a line with date, time, error number,
        ' line and description is appended to Error.log in the startup folder, and the paging
        ' state is reset so the next print starts again from page 1.
        G.Dispose()
        GT.Dispose()
        Ditta.Dispose()
        PF.Dispose()
        Mitt.Dispose()
        DC.Dispose()
        If Err.Number <> 0 Then
            ' The reader may still be open if the error happened between ExecuteReader and its
            ' Close.
            If rd IsNot Nothing AndAlso Not rd.IsClosed Then rd.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' The log file is in the application's startup folder, and each error appends one line
            ' to it.
            Dim pathErrlog As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(pathErrlog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Uses the same page-count formula as the reset after the last page, so a retry lays
            ' out the pages the same way.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
End Class
