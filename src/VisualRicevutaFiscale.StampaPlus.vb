' Draws one page of a receipt each time the print document raises PrintPage. Seller details come
' from the first row of the DatiFatture table, and customer, date and line-item data come from the
' form's controls. Item rows from DataGridView1 fill fixed 25-pixel slots, and descriptions of 35
' characters or more wrap across several slots. Page-to-page state lives outside the method:
' STARTC, ENDC, RigaI, RIGHEfatte, NumPagParziale, NumPagine and NumeroRighe must be set before
' printing starts, and most are reset here after the last page. Only the last page prints the
' totals block, which groups rows by the rate in column 6 and pads amounts to two decimals,
' placing them at right-aligned positions estimated at about 5 pixels per character.
Imports System.Data.OleDb
Imports System.IO


Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once per printed page; everything is drawn on e.Graphics for that page. Another call
    ''' follows only when HasMorePages is set to True near the end of the method.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage ' Printing event goes here. This controls the PrintPage event.
        ' Until error handling is switched below, errors are skipped, so a failed connection open
        ' or a missing background image does not stop the page.
        On Error Resume Next

        Dim Data As DateTime
        Dim PiccoloBordo As Integer
        Dim RigheConBordi As Integer
        Dim a, EuroCent As String
        Dim ComandoSQL As OleDbCommand
        Dim LeggiDati As OleDbDataReader

        Dim ComandoSQL2 As New OleDbCommand


        ' The shared connection is opened on every page event and closed again at the end of the
        ' normal path or in ErrorHandler.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ComandoSQL2.Connection = objConnection

        ' PiccoloBordo is an extra rightward shift added to an amount's x position; each amount
        ' block below sets it before drawing.
        PiccoloBordo = 0

        Dim FontNumeriPiccolo As New Font("Arial", 8)
        Dim FontNumeriMedio As New Font("Arial", 10)
        Dim FontDatiVenditoreStretto As New Font("Arial", 11, FontStyle.Bold)
        Dim FontDatiVenditoreLargo As New Font("Arial", 10)
        Dim FontNumeroDelForm As New Font("Arial", 16, FontStyle.Bold)
        Dim FontRegimeVenditore As New Font("Arial", 7, FontStyle.Bold)

        ' The background goes down first at the origin, scaled to 800 by 1200, so all later text
        ' is drawn over it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on any error jumps to ErrorHandler. An error raised before HasMorePages is set
        ' leaves it at its default False, so the print job ends with this page.
        On Error GoTo ErrorHandler
        Dim strConenct As String = "Select * FROM DatiFatture"
        ComandoSQL = New OleDbCommand(strConenct, objConnection)
        LeggiDati = ComandoSQL.ExecuteReader
        ' Only the first row is read. If the table is empty, Read returns False and the column
        ' access below raises, which goes to ErrorHandler.
        LeggiDati.Read()
        Dim ConfrontoLogo As String

        ' Column 10 is treated as a file path for the logo; columns 1 to 9 become the seller lines
        ' printed below.
        ConfrontoLogo = LeggiDati(10)

        ' When the logo file exists, the seller lines use a 7-point bold font in 10-pixel steps
        ' under the 200x100 logo. Otherwise they use 11-point bold in 25-pixel steps from the top.
        If IO.File.Exists(ConfrontoLogo) Then
            Dim Logo As Image = Bitmap.FromFile(ConfrontoLogo)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100)
            ' The image is disposed right after drawing because Bitmap.FromFile keeps the file
            ' open for as long as the image lives.
            Logo.Dispose()
            a = LeggiDati(1).ToString
            e.Graphics.DrawString(a, FontRegimeVenditore, Brushes.Black, 40, 111)
            a = LeggiDati(2).ToString & "   N° " & LeggiDati(3).ToString
            e.Graphics.DrawString(a, FontRegimeVenditore, Brushes.Black, 40, 121)
            a = "CAP " & LeggiDati(4).ToString & " - " & LeggiDati(5).ToString & " - " & LeggiDati(6).ToString
            e.Graphics.DrawString(a, FontRegimeVenditore, Brushes.Black, 40, 131)
            a = "Piva " & LeggiDati(7).ToString & " - CF " & LeggiDati(8).ToString
            e.Graphics.DrawString(a, FontRegimeVenditore, Brushes.Black, 40, 141)
            a = LeggiDati(9).ToString
            e.Graphics.DrawString(a, FontRegimeVenditore, Brushes.Black, 40, 151)
        Else
            a = LeggiDati(1).ToString
            e.Graphics.DrawString(a, FontDatiVenditoreStretto, Brushes.Black, 40, 20)
            a = LeggiDati(2).ToString & "   N° " & LeggiDati(3).ToString
            e.Graphics.DrawString(a, FontDatiVenditoreStretto, Brushes.Black, 40, 20 + 25)
            a = "CAP " & LeggiDati(4).ToString & " - " & LeggiDati(5).ToString & " - " & LeggiDati(6).ToString
            e.Graphics.DrawString(a, FontDatiVenditoreStretto, Brushes.Black, 40, 20 + 50)
            a = "Piva " & LeggiDati(7).ToString & " - CF " & LeggiDati(8).ToString
            e.Graphics.DrawString(a, FontDatiVenditoreStretto, Brushes.Black, 40, 20 + 75)
            a = LeggiDati(9).ToString
            e.Graphics.DrawString(a, FontDatiVenditoreStretto, Brushes.Black, 40, 20 + 100)
        End If
        ' Closes the reader on the normal path; ErrorHandler closes it if an error happened while
        ' it was still open.
        LeggiDati.Close()


        a = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 450, 20 + 20)
        a = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 450, 20 + 40)
        a = TextBox7.Text & " - " & TextBox3.Text & " " & "(" & TextBox22.Text & ")"
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 450, 20 + 60)

        a = TextBox8.Text
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 505, 20 + 155)

        a = TextBox9.Text
        e.Graphics.DrawString(a, FontNumeriPiccolo, Brushes.Black, 640, 20 + 155)

        ' The day, month and year text is turned into a DateTime by implicit conversion using the
        ' current culture. Text that does not form a valid date raises an error and goes to
        ' ErrorHandler.
        Data = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        a = "Ricevuta Fiscale"
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 40, 20 + 155)
        a = ComboBox7.Text
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 190 + 20, 20 + 155)

        'DATA RICEVUTA
        a = Data
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 280, 20 + 155)
        ' Prints the page counter as current/total, for example "2/3".
        a = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 375, 20 + 155)
        a = ComboBox4.Text
        e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 40, 20 + 220)

        'NUMERO SCONTRINO
        If TextBox23.Text <> "" Then
            a = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 40, 20 + 185)
        End If

        'IVA ESENTE
        If ComboBox6.Visible = True Then
            a = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(a, FontDatiVenditoreLargo, Brushes.Black, 40, 943 + 20)
        End If


        Dim I, N1Riga, GruppoCorrente As Integer

        ' Sets this page's slot window [STARTC, ENDC). With 20 slots per page and NumeroRighe 45,
        ' page 1 covers 0 to 20, page 2 covers 20 to 40, and the last page covers 40 to 45.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        For I = STARTC To ENDC - 1

            ' Same as RIGHEfatte < NumeroRighe. RIGHEfatte counts the slots already filled, so
            ' drawing stops once every counted slot is used, while RigaI still moves on below.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Rebases the slot index to the top of the current page. With 20 slots per page on
                ' page 2, I = 23 gives 280 + 575 - 500 = 355, which is the fourth slot on the
                ' page.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, FontNumeriMedio, Brushes.Black, 40, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                'Controllare se campo descrizione è troppo lungo ed eventualmente mandarlo a capo
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, FontNumeriMedio, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    'STAMPA DEL PREZZO'

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        PiccoloBordo = 20
                        EuroCent = ""
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & EuroCent, FontNumeriMedio, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + PiccoloBordo, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                    ' Same rule as the price column, applied to column 5 and right-aligned near x
                    ' 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        PiccoloBordo = 20
                        EuroCent = ""
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & EuroCent, FontNumeriMedio, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + PiccoloBordo, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    ' A short description uses exactly one slot.
                    RIGHEfatte = RIGHEfatte + 1

                Else 'Se è troppo lungo gestire la stampa
                    ' A long description is cut into 35-character chunks. A length of 80 gives
                    ' Int(80/35)+1 = 3 lines of 35, 35 and 10 characters.
                    RigheConBordi = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35)) + 1
                    N1Riga = 0 'SONO CORRETTI
                    ' Each full 35-character chunk advances I, so the next chunk drops one slot.
                    ' The last partial chunk stays at the current I, and the outer Next moves past
                    ' it. A length of 80 fills slots I, I+1 and I+2, and the outer loop resumes at
                    ' I+3.
                    For GruppoCorrente = 0 To RigheConBordi - 1
                        ' When the length is an exact multiple of 35, the final chunk has length
                        ' 0. For example, a length of 70 gives an empty third line, which keeps
                        ' the slot count equal to RigheConBordi.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= ((GruppoCorrente + 1) * 35) Then
                            N1Riga = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * GruppoCorrente, N1Riga), FontNumeriMedio, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            I = I + 1
                        Else
                            N1Riga = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (GruppoCorrente * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * GruppoCorrente, N1Riga), FontNumeriMedio, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                        End If
                    Next
                    ' Adds one per chunk, which equals the number of slots the description
                    ' consumed.
                    RIGHEfatte = RIGHEfatte + RigheConBordi

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        PiccoloBordo = 20
                        EuroCent = ""
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & EuroCent, FontNumeriMedio, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + PiccoloBordo, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        PiccoloBordo = 20
                        EuroCent = ""
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & EuroCent, FontNumeriMedio, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + PiccoloBordo, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)


                End If

                'STAMPARE UNITA' DI MISURA
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, FontNumeriMedio, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

            End If
            ' Advances once per loop pass, even when drawing was skipped at the top, and keeps its
            ' value for the next page.
            RigaI = RigaI + 1

        Next


        '############################# STAMPARE TOTALI ###############################
        '**********************************************************************************
        Dim ParzTot1, ImpVend1 As Double
        Dim ParzTot2, ImpVend2 As Double
        Dim ParzTot3, ImpVend3 As Double
        Dim ParzTot4, ImpVend4 As Double
        Dim ImpVend5 As Double
        Dim TotoneIVA1, TotoneIVA2, TotoneIVA3, TotoneIVA4 As Double
        Dim TotoneIVA, ValoreContanti As Double
        Dim StrParz1, StrParz2, StrParz3, StrParz4 As String
        Dim StrIVA2, StrIVA3, StrIVA4, StrImpVend As String
        Dim TotAppo As Integer
        Dim TotioneIVA, Tot0ne, StrContanti As String
        Dim TotaleFinale As Object


        ' Totals are drawn only on the last page. Earlier pages end with HasMorePages set to True
        ' below.
        If NumPagParziale = NumPagine Then ' STAMPA TUTTI I TOTALI SE SEI ALL'ULTIMA PAGINA

            ParzTot1 = 0
            ParzTot2 = 0
            ParzTot3 = 0
            ParzTot4 = 0
            TotoneIVA1 = 0
            TotoneIVA2 = 0
            TotoneIVA3 = 0
            TotoneIVA4 = 0
            ImpVend1 = 0
            ImpVend2 = 0
            ImpVend3 = 0
            ImpVend4 = 0
            ImpVend5 = 0
            Tot0ne = ""
            StrContanti = ""


            ' Sums every grid row, not just this page's rows. Column 5 goes into ParzTot1 to
            ' ParzTot4 and column 7 into ImpVend2 to ImpVend5; each sum is chosen by which of
            ' FIVA1 to FIVA4 equals column 6, and the ImpVend index is one higher than the
            ' matching rate's.
            For TotAppo = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(TotAppo).Cells(6).Value.ToString
                    Case FIVA1
                        ParzTot1 = ParzTot1 + DataGridView1.Rows(TotAppo).Cells(5).Value
                        ImpVend2 = ImpVend2 + DataGridView1.Rows(TotAppo).Cells(7).Value
                    Case FIVA2
                        ParzTot2 = ParzTot2 + DataGridView1.Rows(TotAppo).Cells(5).Value
                        ImpVend3 = ImpVend3 + DataGridView1.Rows(TotAppo).Cells(7).Value
                    Case FIVA3
                        ParzTot3 = ParzTot3 + DataGridView1.Rows(TotAppo).Cells(5).Value
                        ImpVend4 = ImpVend4 + DataGridView1.Rows(TotAppo).Cells(7).Value
                    Case FIVA4
                        ParzTot4 = ParzTot4 + DataGridView1.Rows(TotAppo).Cells(5).Value
                        ImpVend5 = ImpVend5 + DataGridView1.Rows(TotAppo).Cells(7).Value
                End Select

                ' Every row adds column 7 here, even rows whose rate matches none of the four
                ' cases.
                ImpVend1 = ImpVend1 + DataGridView1.Rows(TotAppo).Cells(7).Value

                ' The totals are drawn only on the final iteration, after every row has been
                ' summed. An empty grid never reaches this block.
                If TotAppo = DataGridView1.RowCount - 1 Then

                    ' StrParz1 keeps the text only up to one digit after the comma and is used to
                    ' estimate width. For example, 12.5 becomes "12,5" with "0" appended and x =
                    ' 210 - 20 + 10 = 200, and 12 becomes "12,00" with x = 210 - 10 = 200, so both
                    ' start at the same point.
                    StrParz1 = If(ParzTot1.ToString.IndexOf(",") < 0, ParzTot1.ToString, ParzTot1.ToString.Substring(0, ParzTot1.ToString.IndexOf(",") + 2))

                    ' With one comma, a single decimal digit gets "0" appended, a trailing comma
                    ' gets "00", and two or more digits get nothing. With no comma, ",00" is
                    ' appended.
                    If UBound(Split(ParzTot1, ",")) = 1 Then
                        If ParzTot1.ToString.LastIndexOf(",") = (ParzTot1.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrParz1.LastIndexOf(",") = (StrParz1.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    ' The first rate row shows the ComboBox6 text next to the rate, and its tax is
                    ' not computed from the sums; it is always printed as zero.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontNumeriMedio, Brushes.Black, 54, 767 + 106)
                    e.Graphics.DrawString(ParzTot1 & EuroCent, FontNumeriMedio, Brushes.Black, 210 - Int(StrParz1.ToString.Length) * 5 + PiccoloBordo, 767 + 106)
                    PiccoloBordo = 0
                    TotoneIVA1 = "0,00"
                    e.Graphics.DrawString(TotoneIVA1 & ",00", FontNumeriMedio, Brushes.Black, 300 - Int(TotoneIVA1.ToString.Length) * 5 + PiccoloBordo, 767 + 106)


                    ' Second rate row, drawn 22 pixels below the first with the same padding
                    ' rules.
                    StrParz2 = If(ParzTot2.ToString.IndexOf(",") < 0, ParzTot2.ToString, ParzTot2.ToString.Substring(0, ParzTot2.ToString.IndexOf(",") + 2))

                    If UBound(Split(ParzTot2, ",")) = 1 Then
                        If ParzTot2.ToString.LastIndexOf(",") = (ParzTot2.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrParz2.LastIndexOf(",") = (StrParz2.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FontNumeriMedio, Brushes.Black, 97, 767 + 128)
                    e.Graphics.DrawString(ParzTot2 & EuroCent, FontNumeriMedio, Brushes.Black, 210 - Int(StrParz2.ToString.Length) * 5 + PiccoloBordo, 767 + 128)
                    ' The tax is the group's column-5 total minus its column-7 total, times the
                    ' rate over 100. For example, 150 minus 30 at a rate of 10 gives 12.
                    TotoneIVA2 = ((ParzTot2 - ImpVend3) / 100) * FIVA2
                    ' Rounds to cents with halves rounded away from zero before the padding rules
                    ' are applied.
                    TotoneIVA2 = Math.Round(TotoneIVA2, 2, MidpointRounding.AwayFromZero)
                    StrIVA2 = If(TotoneIVA2.ToString.IndexOf(",") < 0, TotoneIVA2.ToString, TotoneIVA2.ToString.Substring(0, TotoneIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotoneIVA2, ",")) = 1 Then
                        If TotoneIVA2.ToString.LastIndexOf(",") = (TotoneIVA2.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrIVA2.LastIndexOf(",") = (StrIVA2.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(TotoneIVA2 & EuroCent, FontNumeriMedio, Brushes.Black, 300 - Int(StrIVA2.ToString.Length) * 5 + PiccoloBordo, 767 + 128)


                    ' Third rate row: same sum, tax and padding steps, 22 pixels lower.
                    StrParz3 = If(ParzTot3.ToString.IndexOf(",") < 0, ParzTot3.ToString, ParzTot3.ToString.Substring(0, ParzTot3.ToString.IndexOf(",") + 2))
                    If UBound(Split(ParzTot3, ",")) = 1 Then
                        If ParzTot3.ToString.LastIndexOf(",") = (ParzTot3.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrParz3.LastIndexOf(",") = (StrParz3.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", FontNumeriMedio, Brushes.Black, 90, 767 + 150)
                    e.Graphics.DrawString(ParzTot3 & EuroCent, FontNumeriMedio, Brushes.Black, 210 - Int(StrParz3.ToString.Length) * 5 + PiccoloBordo, 767 + 150)

                    TotoneIVA3 = ((ParzTot3 - ImpVend4) / 100) * FIVA3
                    TotoneIVA3 = Math.Round(TotoneIVA3, 2, MidpointRounding.AwayFromZero)
                    StrIVA3 = If(TotoneIVA3.ToString.IndexOf(",") < 0, TotoneIVA3.ToString, TotoneIVA3.ToString.Substring(0, TotoneIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotoneIVA3, ",")) = 1 Then
                        If TotoneIVA3.ToString.LastIndexOf(",") = (TotoneIVA3.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrIVA3.LastIndexOf(",") = (StrIVA3.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(TotoneIVA3 & EuroCent, FontNumeriMedio, Brushes.Black, 300 - Int(StrIVA3.ToString.Length) * 5 + PiccoloBordo, 767 + 150)

                    ' Fourth rate row: same steps again, on the lowest line of the block.
                    StrParz4 = If(ParzTot4.ToString.IndexOf(",") < 0, ParzTot4.ToString, ParzTot4.ToString.Substring(0, ParzTot4.ToString.IndexOf(",") + 2))

                    If UBound(Split(StrParz4, ",")) = 1 Then
                        If ParzTot4.ToString.LastIndexOf(",") = (ParzTot4.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrParz4.LastIndexOf(",") = (StrParz4.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", FontNumeriMedio, Brushes.Black, 90, 767 + 172)
                    e.Graphics.DrawString(ParzTot4 & EuroCent, FontNumeriMedio, Brushes.Black, 210 - Int(StrParz4.ToString.Length) * 5 + PiccoloBordo, 767 + 172)

                    TotoneIVA4 = ((ParzTot4 - ImpVend5) / 100) * FIVA4
                    TotoneIVA4 = Math.Round(TotoneIVA4, 2, MidpointRounding.AwayFromZero)
                    StrIVA4 = If(TotoneIVA4.ToString.IndexOf(",") < 0, TotoneIVA4.ToString, TotoneIVA4.ToString.Substring(0, TotoneIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotoneIVA4, ",")) = 1 Then
                        If TotoneIVA4.ToString.LastIndexOf(",") = (TotoneIVA4.ToString.Length - 2) Then
                            PiccoloBordo = 10
                            EuroCent = "0"
                        ElseIf StrIVA4.LastIndexOf(",") = (StrIVA4.Length - 1) Then
                            PiccoloBordo = 20
                            EuroCent = "00"
                        Else
                            EuroCent = ""
                        End If
                    Else
                        PiccoloBordo = 0
                        EuroCent = ",00"
                    End If
                    e.Graphics.DrawString(TotoneIVA4 & EuroCent, FontNumeriMedio, Brushes.Black, 300 - Int(StrIVA4.ToString.Length) * 5 + PiccoloBordo, 767 + 172)
                End If
            Next

            ' Replaces the running sum from the loop with the four group sums, so rows that
            ' matched no rate are left out of the printed value.
            ImpVend1 = ImpVend2 + ImpVend3 + ImpVend4 + ImpVend5
            StrImpVend = If(ImpVend1.ToString.IndexOf(",") < 0, ImpVend1.ToString, ImpVend1.ToString.Substring(0, ImpVend1.ToString.IndexOf(",") + 2))

            If UBound(Split(ImpVend1, ",")) = 1 Then
                If ImpVend1.ToString.LastIndexOf(",") = (ImpVend1.ToString.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf StrImpVend.LastIndexOf(",") = (StrImpVend.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            ' Drawn on the summary line at y 807, right-aligned near x 250.
            e.Graphics.DrawString(ImpVend1 & EuroCent, FontNumeriMedio, Brushes.Black, 250 - Int(StrImpVend.ToString.Length) * 5 + PiccoloBordo, 767 + 40)

            ' Grand total of the four groups. It is held in an Object but carries the Double sum,
            ' and its comma checks work on its string form.
            TotaleFinale = ParzTot1 + ParzTot2 + ParzTot3 + ParzTot4
            Tot0ne = If(TotaleFinale.ToString.IndexOf(",") < 0, TotaleFinale.ToString, TotaleFinale.ToString.Substring(0, TotaleFinale.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleFinale, ",")) = 1 Then
                If TotaleFinale.ToString.LastIndexOf(",") = (TotaleFinale.ToString.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf Tot0ne.LastIndexOf(",") = (Tot0ne.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            e.Graphics.DrawString(TotaleFinale & EuroCent, FontNumeriMedio, Brushes.Black, 90 - Int(Tot0ne.ToString.Length) * 5 + PiccoloBordo, 767 + 40)

            ' Multiplying by 1 forces a numeric conversion of the text boxes. A
            ' non-numeric box raises an error and jumps to ErrorHandler.
            ValoreContanti = TotaleFinale - ImpVend1 + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            StrContanti = If(ValoreContanti.ToString.IndexOf(",") < 0, ValoreContanti.ToString, ValoreContanti.ToString.Substring(0, ValoreContanti.ToString.IndexOf(",") + 2))
            If UBound(Split(ValoreContanti, ",")) = 1 Then
                If ValoreContanti.ToString.LastIndexOf(",") = (ValoreContanti.ToString.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf StrContanti.LastIndexOf(",") = (StrContanti.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            ' Unlike the other totals, this x position uses the full string length rather than the
            ' one-decimal truncation.
            e.Graphics.DrawString(ValoreContanti & EuroCent, FontNumeriMedio, Brushes.Black, 700 - Int(ValoreContanti.ToString.Length) * 5 + PiccoloBordo, 767 + 40)

            ' Sum of the four per-rate tax amounts, printed at x 595 on the second summary line.
            TotoneIVA = TotoneIVA1 + TotoneIVA2 + TotoneIVA3 + TotoneIVA4
            TotioneIVA = If(TotoneIVA.ToString.IndexOf(",") < 0, TotoneIVA.ToString, TotoneIVA.ToString.Substring(0, TotoneIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(TotoneIVA, ",")) = 1 Then
                If TotoneIVA.ToString.LastIndexOf(",") = (TotoneIVA.ToString.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf TotioneIVA.LastIndexOf(",") = (TotioneIVA.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            e.Graphics.DrawString(TotoneIVA & EuroCent, FontNumeriMedio, Brushes.Black, 595 - Int(TotioneIVA.ToString.Length) * 5 + PiccoloBordo, 767 + 73)

            Dim TotAppoggio
            TotAppoggio = ValoreContanti + TotoneIVA
            ' The value printed here is the first row, second column of DataGridView3.
            TotAppoggio = DataGridView3.Item(1, 0).Value

            ' Uses the simpler one-comma rule of the item lines, with no check on how many decimal
            ' digits follow the comma.
            If UBound(Split(TotAppoggio, ",")) = 1 Then
                PiccoloBordo = 20
                EuroCent = ""
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            e.Graphics.DrawString(TotAppoggio & EuroCent, FontNumeriMedio, Brushes.Black, 700 - Int(TotAppoggio.ToString.Length) * 5 + PiccoloBordo, 767 + 73)

            ' The three text-box amounts are printed as typed, padded to two decimals. Their x
            ' positions are fixed at 100, 250 and 430, so PiccoloBordo does not move them.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & EuroCent, FontNumeriMedio, Brushes.Black, 100, 767 + 73)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & EuroCent, FontNumeriMedio, Brushes.Black, 250, 767 + 73)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 2) Then
                    PiccoloBordo = 10
                    EuroCent = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 1) Then
                    PiccoloBordo = 20
                    EuroCent = "00"
                Else
                    EuroCent = ""
                End If
            Else
                PiccoloBordo = 0
                EuroCent = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & EuroCent, FontNumeriMedio, Brushes.Black, 430, 767 + 73)

            ' Last page, so the print job stops after this call.
            e.HasMorePages = False


            ' Resets the shared page state so the next print run starts from the first page with a
            ' freshly counted slot total.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For I = 0 To DataGridView1.Rows.Count - 1
                ' Uses the same Int(length/35)+1 slot rule as the drawing loop, so the counted
                ' slots match the slots the loop fills.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(I).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' The -0.01 keeps an exact multiple from adding a page. With 20 slots per page, 40
            ' slots give Int(2.99) = 2 pages and 45 slots give Int(3.24) = 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
        Else 'Non sei all'ultima pagina quindi non stampare i totali
            ' Requests another PrintPage call. STARTC, ENDC, RigaI and RIGHEfatte carry over to
            ' continue the item list on the next page.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' Normal-path close. After it, execution falls through into ErrorHandler with no pending
        ' error.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached by both paths. On the normal path Err.Number is 0, so only the font disposal below runs.
ErrorHandler:  ' Error-handling routine.
        If Err.Number <> 0 Then
            ' Shows the error number and form name to the user before logging.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the application's startup folder, with
            ' the current date and time, the error number, the form name and the description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Closes the reader and connection only if the error left them open.
            If LeggiDati IsNot Nothing AndAlso Not LeggiDati.IsClosed Then LeggiDati.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
        ' All six fonts are disposed on both paths, because each page event creates them anew.
        FontNumeriPiccolo.Dispose()
        FontNumeriMedio.Dispose()
        FontDatiVenditoreStretto.Dispose()
        FontDatiVenditoreLargo.Dispose()
        FontNumeroDelForm.Dispose()
        FontRegimeVenditore.Dispose()
    End Sub

End Class
