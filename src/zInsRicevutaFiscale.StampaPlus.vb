' Prints a fiscal receipt page by page, driven by PrintDocument1's PrintPage event. Each call
' draws a background image, an issuer header taken from the first row of DatiFatture, the customer
' and document data typed into the form, and then one band of item line slots taken from
' DataGridView1. A description longer than 34 characters wraps over one slot per 35-character
' chunk. The counters STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte and RigaI
' are not declared here and carry the position from one call to the next. A page that is not the
' last advances them and asks for another page; the last page draws the VAT bands and totals, ends
' the job and rebuilds the counters for the next print.
Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the GoTo below takes over, errors are skipped, so a failed connection open or a
        ' missing background image does not stop the page. A failed open only shows up later, at
        ' the first query, which then goes to Eccezione.
        On Error Resume Next
        'E' l'evento Print Page che viene gestito

        Dim ValoreAddLeft As Integer
        Dim SqlStringDatoFatt, Variabile As String
        Dim Cmd1 As MySql.Data.MySqlClient.MySqlCommand
        Dim MyReader5 As MySql.Data.MySqlClient.MySqlDataReader
        Dim Context As New MySql.Data.MySqlClient.MySqlCommand
        Dim CostDelim As String
        Dim LOGOCLI As String
        ' The shared connection is opened here if needed and closed again before the method
        ' returns, both on the normal path and on the error path.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Context.Connection = objConnection
        ValoreAddLeft = 0


        Dim Fontx As New Font("Arial", 8)
        Dim Font20 As New Font("Arial", 10)
        Dim Font14 As New Font("Arial", 11, FontStyle.Bold)
        Dim Font15 As New Font("Arial", 10)
        Dim Font22 As New Font("Arial", 16, FontStyle.Bold)
        Dim Font16 As New Font("Arial", 7, FontStyle.Bold)

        ''stampa LOGO

        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on any runtime error jumps to Eccezione. That path never sets e.HasMorePages,
        ' so it stays at its default False and the print job stops after this page.
        On Error GoTo Eccezione

        ' Only the first row of DatiFatture is read, and its columns are taken by position: column
        ' 10 holds the logo path and columns 1 to 9 feed the header lines. If the table has no
        ' rows, Read returns False and the first Item access raises an error that goes to
        ' Eccezione.
        SqlStringDatoFatt = "Select * FROM DatiFatture"
        Cmd1 = New MySql.Data.MySqlClient.MySqlCommand(SqlStringDatoFatt, objConnection)
        MyReader5 = Cmd1.ExecuteReader
        MyReader5.Read()

        LOGOCLI = MyReader5.Item(10)
        ' With a logo file, the issuer lines use the 7-point bold font and sit 10 units apart
        ' under the image, from y 111 to 151. Without one, they use 11-point bold at y 20, 45, 70,
        ' 95 and 120.
        If System.IO.File.Exists(LOGOCLI) Then

            Dim imgLogo As Image = Image.FromFile(LOGOCLI)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so it is released
            ' right after drawing.
            imgLogo.Dispose()
            Variabile = MyReader5.Item(1).ToString 'ragione sociale
            e.Graphics.DrawString(Variabile, Font16, Brushes.Black, 40, 71 + 40)
            Variabile = MyReader5.Item(2).ToString & "   N° " & MyReader5.Item(3).ToString 'via
            e.Graphics.DrawString(Variabile, Font16, Brushes.Black, 40, 81 + 40)
            Variabile = "CAP " & MyReader5.Item(4).ToString & " - " & MyReader5.Item(5).ToString & " - " & MyReader5.Item(6).ToString 'citta prov cap
            e.Graphics.DrawString(Variabile, Font16, Brushes.Black, 40, 91 + 40)
            Variabile = "Piva " & MyReader5.Item(7).ToString & " - CF " & MyReader5.Item(8).ToString  'piva cf
            e.Graphics.DrawString(Variabile, Font16, Brushes.Black, 40, 101 + 40)
            Variabile = MyReader5.Item(9).ToString  'telefono
            e.Graphics.DrawString(Variabile, Font16, Brushes.Black, 40, 111 + 40)
        Else
            Variabile = MyReader5.Item(1).ToString 'ragione sociale
            e.Graphics.DrawString(Variabile, Font14, Brushes.Black, 40, 20)
            Variabile = MyReader5.Item(2).ToString & "   N° " & MyReader5.Item(3).ToString 'via
            e.Graphics.DrawString(Variabile, Font14, Brushes.Black, 40, 20 + 25)
            Variabile = "CAP " & MyReader5.Item(4).ToString & " - " & MyReader5.Item(5).ToString & " - " & MyReader5.Item(6).ToString 'citta prov cap
            e.Graphics.DrawString(Variabile, Font14, Brushes.Black, 40, 20 + 50)
            Variabile = "Piva " & MyReader5.Item(7).ToString & " - CF " & MyReader5.Item(8).ToString  'piva cf
            e.Graphics.DrawString(Variabile, Font14, Brushes.Black, 40, 60 + 35)
            Variabile = MyReader5.Item(9).ToString  'telefono
            e.Graphics.DrawString(Variabile, Font14, Brushes.Black, 40, 100 + 20)
        End If
        ' The reader has to be closed before the same connection can run anything else or be
        ' closed.
        MyReader5.Close()

        Variabile = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 450, 40)
        Variabile = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 450, 60)
        Variabile = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 450, 80)

        Variabile = TextBox8.Text
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 450 + 55, 175)
        Variabile = TextBox9.Text
        e.Graphics.DrawString(Variabile, Fontx, Brushes.Black, 450 + 190, 175)
        Variabile = "Ricevuta Fiscale"
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 40, 175)
        Variabile = TextBox1.Text
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 40 + 170, 175)
        Variabile = TextBox2.Text
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 40 + 240, 175)
        ' Page counter written as "current/total", for example "2/3". Both values live outside
        ' this method and stay set between PrintPage calls.
        Variabile = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 335 + 40, 175)

        Variabile = ComboBox4.Text
        e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 40, 240)
        ' The line at y 205 is printed only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            Variabile = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 40, 205)
        End If

        ' The line at y 963 appears only while ComboBox6 is shown. It joins the ComboBox6 text
        ' with TextBox13.
        If ComboBox6.Visible Then
            Variabile = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Variabile, Font20, Brushes.Black, 40, 963)
        End If

        ' STARTC and ENDC mark the band of line slots for this page. With 20 slots per page and 45
        ' counted lines over 3 pages, the pages get slots 0-19, 20-39 and 40-44. The last page
        ' stops at NumeroRighe instead of taking a full band.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC

            ENDC = NumeroRighe
        Else
            STARTC = ENDC

            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        Dim RIGA As Integer
        ' RIGA counts line slots, not grid rows; RigaI is the grid row and goes up by one per
        ' outer pass. Before the first page, RigaI must point at row 0, because this method only
        ' ever increments it.
        For RIGA = STARTC To ENDC - 1

            ' This is the same test as RIGHEfatte < NumeroRighe. Once every counted slot has been
            ' filled, later passes draw nothing but still advance RigaI.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The y position subtracts the slots used by earlier pages. With 20 slots per
                ' page, slot 23 on page 2 lands at 280 + 23*25 - 1*20*25 = 355, the fourth line of
                ' the band.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, Font20, Brushes.Black, 40, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                ' Texts of up to 34 characters take one slot. A text of exactly 35 characters goes
                ' to the wrapping branch and takes two slots, the second one empty.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then   ' righe per le descrizioni articolo prese dalla griglia
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, Font20, Brushes.Black, 40 + 108, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                    ' Amounts are right-aligned by their text length, at about 5 units per
                    ' character. "12,5" has a comma, so nothing is appended and it is drawn at 580
                    ' - 4*5 + 20 = 580. "120" has none, so ",00" is appended and "120,00" starts
                    ' at 580 - 15 = 565. The comma test finds decimals only where the current
                    ' culture writes the decimal separator as a comma.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        ValoreAddLeft = 20
                        CostDelim = ""
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & CostDelim, Font20, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + ValoreAddLeft, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        ValoreAddLeft = 20
                        CostDelim = ""
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & CostDelim, Font20, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + ValoreAddLeft, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    ' A single-slot row counts once toward the slots already used.
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    Dim NumRigheDescr, NumCaratDescr, ii As Integer

                    ' Wraps the description at 35 characters per line. An 80 character text gives
                    ' Int(80/35)+1 = 3 lines: characters 0-34, 35-69 and 70-79.
                    NumRigheDescr = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    NumCaratDescr = 0
                    For ii = 0 To NumRigheDescr - 1
                        ' Each full 35-character chunk advances RIGA, so the next chunk goes on
                        ' the next slot. The last, shorter chunk stays on the current slot, and
                        ' that is where the prices and the left columns of this row are drawn.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= (ii + 1) * 35 Then
                            NumCaratDescr = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * ii, NumCaratDescr), Font20, Brushes.Black, 40 + 108, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            ' Changing the For variable here makes the outer loop skip the slots
                            ' already used by the wrapped text.
                            RIGA = RIGA + 1
                        Else
                            ' A 70-character text reaches this branch with 70 - 2*35 = 0
                            ' characters left, so its third slot shows only the prices.
                            NumCaratDescr = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (ii * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * ii, NumCaratDescr), Font20, Brushes.Black, 40 + 108, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                        End If
                    Next

                    ' All slots of the wrapped row are counted. This matches the Int(length/35)+1
                    ' used when NumeroRighe is rebuilt at the end of the job.
                    RIGHEfatte = RIGHEfatte + NumRigheDescr
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        ValoreAddLeft = 20
                        CostDelim = ""
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & CostDelim, Font20, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + ValoreAddLeft, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        ValoreAddLeft = 20
                        CostDelim = ""
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & CostDelim, Font20, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + ValoreAddLeft, 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                End If
                ' Cells 0 and 1 are joined and right-aligned near x 460, using the length of cell
                ' 1, on the row's last slot.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, Font20, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + RIGA * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
            End If
            ' RigaI moves to the next grid row once per outer pass. The extra slots of a wrapped
            ' row are skipped through RIGA, so they do not advance RigaI.
            RigaI = RigaI + 1
        Next

        Dim Totvendita1, Totvendita2, Totvendita3, Totvendita4 As Double
        Dim Totnetto1, Totnetto2, Totnetto3, Totnetto4 As Double
        Dim ImportoStr As String
        Dim ImportoIvaDbl, ImportoDbl2, ImportoDbl3, ImportoDbl4 As Double
        ' Totals are drawn only on the last page; earlier pages carry only item lines.
        If NumPagParziale = NumPagine Then

            Totvendita1 = 0
            Totvendita2 = 0
            Totvendita3 = 0
            Totvendita4 = 0
            ImportoIvaDbl = 0
            ImportoDbl2 = 0
            ImportoDbl3 = 0
            ImportoDbl4 = 0
            Dim TotaleFatturatoLordo As Double
            TotaleFatturatoLordo = 0
            Totnetto1 = 0
            Totnetto2 = 0
            Totnetto3 = 0
            Totnetto4 = 0
            Dim ImportoTotale1 As String
            Dim ImportoTotaleStr As String
            Dim ResoString As String
            ImportoTotaleStr = ""
            ResoString = ""
            ' RIGA is reused here as a grid row index over every row, not only the rows printed on
            ' this page. If the grid is empty, the loop body never runs and the rate table is not
            ' drawn.
            For RIGA = 0 To DataGridView1.RowCount - 1
                ' Each row's rate text in cell 6 is compared with the four rate labels on
                ' Principale, and the first matching Case wins. A row that matches none adds to no
                ' band but still adds its cell 7 to TotaleFatturatoLordo below.
                Select Case DataGridView1.Rows(RIGA).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        Totvendita1 = Totvendita1 + DataGridView1.Rows(RIGA).Cells(5).Value
                        Totnetto1 = Totnetto1 + DataGridView1.Rows(RIGA).Cells(7).Value
                    Case Principale.IVA2.Text
                        Totvendita2 = Totvendita2 + DataGridView1.Rows(RIGA).Cells(5).Value
                        Totnetto2 = Totnetto2 + DataGridView1.Rows(RIGA).Cells(7).Value
                    Case Principale.IVA3.Text
                        Totvendita3 = Totvendita3 + DataGridView1.Rows(RIGA).Cells(5).Value
                        Totnetto3 = Totnetto3 + DataGridView1.Rows(RIGA).Cells(7).Value
                    Case Principale.IVA4.Text
                        Totvendita4 = Totvendita4 + DataGridView1.Rows(RIGA).Cells(5).Value
                        Totnetto4 = Totnetto4 + DataGridView1.Rows(RIGA).Cells(7).Value
                End Select
                TotaleFatturatoLordo = TotaleFatturatoLordo + DataGridView1.Rows(RIGA).Cells(7).Value
                '''riga tabella iva righe 26-27-28-29
                If RIGA = DataGridView1.RowCount - 1 Then 'last

                    ' Keeps the integer part, the comma and the first decimal: "12,75" becomes
                    ' "12,7". With no comma, the whole text is kept:
                    ' "120" stays "120".
                    ImportoTotale1 = If(Totvendita1.ToString.IndexOf(",") < 0, Totvendita1.ToString, Totvendita1.ToString.Substring(0, Totvendita1.ToString.IndexOf(",") + 2))
                    ' Worked trace: 12.5 gives "12,5", whose comma sits at Length-2, so "0" is
                    ' appended and "12,50" is printed at 210 - 4*5 + 10 = 200. 12.75 keeps its two
                    ' decimals and gets no suffix. 120 has no comma and prints as "120,00" at 210
                    ' - 15 = 195.
                    If UBound(Split(Totvendita1, ",")) = 1 Then

                        If Totvendita1.ToString.LastIndexOf(",") = Totvendita1.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoTotale1.LastIndexOf(",") = ImportoTotale1.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    ' The first band's label carries the ComboBox6 text, the same text shown in
                    ' the line at y 963.
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, Font20, Brushes.Black, 54, 837 + 36)
                    e.Graphics.DrawString(Totvendita1 & CostDelim, Font20, Brushes.Black, 210 - (Int(ImportoTotale1.ToString.Length) * 5) + ValoreAddLeft, 873)

                    ValoreAddLeft = 0
                    ' The first band prints no computed tax. The value is zero, is drawn as "0,00"
                    ' and enters the tax sum below as zero.
                    ImportoIvaDbl = "0,00"
                    e.Graphics.DrawString(ImportoIvaDbl & ",00", Font20, Brushes.Black, 300 - (Int(ImportoIvaDbl.ToString.Length) * 5) + ValoreAddLeft, 873)

                    ImportoTotale1 = If(Totvendita2.ToString.IndexOf(",") < 0, Totvendita2.ToString, Totvendita2.ToString.Substring(0, Totvendita2.ToString.IndexOf(",") + 2))

                    If UBound(Split(Totvendita2, ",")) = 1 Then

                        If Totvendita2.ToString.LastIndexOf(",") = Totvendita2.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoTotale1.LastIndexOf(",") = ImportoTotale1.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", Font20, Brushes.Black, 40 + 57, 837 + 58)
                    e.Graphics.DrawString(Totvendita2 & CostDelim, Font20, Brushes.Black, 210 - (Int(ImportoTotale1.ToString.Length) * 5) + ValoreAddLeft, 837 + 58)

                    ' The tax is the rate percent of the gap between the band's cell-5 and cell-7
                    ' totals. With totals of 122 and 22 and a rate of 22, the result is (122 - 22)
                    ' / 100 * 22 = 22.
                    ImportoDbl2 = (Totvendita2 - Totnetto2) / 100 * CDbl(Principale.IVA2.Text)
                    ' The tax is rounded to cents, with midpoints away from zero, before
                    ' formatting, so the suffix checks see at most two decimals.
                    ImportoDbl2 = Math.Round(ImportoDbl2, 2, MidpointRounding.AwayFromZero)
                    ImportoStr = If(ImportoDbl2.ToString.IndexOf(",") < 0, ImportoDbl2.ToString, ImportoDbl2.ToString.Substring(0, ImportoDbl2.ToString.IndexOf(",") + 2))

                    If UBound(Split(ImportoDbl2, ",")) = 1 Then 'Then solo se ha la virgola
                        If ImportoDbl2.ToString.LastIndexOf(",") = ImportoDbl2.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoStr.LastIndexOf(",") = ImportoStr.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If

                    e.Graphics.DrawString(ImportoDbl2 & CostDelim, Font20, Brushes.Black, 300 - (Int(ImportoStr.ToString.Length) * 5) + ValoreAddLeft, 837 + 58)

                    ImportoTotale1 = If(Totvendita3.ToString.IndexOf(",") < 0, Totvendita3.ToString, Totvendita3.ToString.Substring(0, Totvendita3.ToString.IndexOf(",") + 2))

                    If UBound(Split(Totvendita3, ",")) = 1 Then
                        If Totvendita3.ToString.LastIndexOf(",") = Totvendita3.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoTotale1.LastIndexOf(",") = ImportoTotale1.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", Font20, Brushes.Black, 40 + 50, 837 + 80)
                    e.Graphics.DrawString(Totvendita3 & CostDelim, Font20, Brushes.Black, 210 - (Int(ImportoTotale1.ToString.Length) * 5) + ValoreAddLeft, 837 + 80)

                    ' Same formula and rounding as the second band, using the third rate.
                    ImportoDbl3 = (Totvendita3 - Totnetto3) / 100 * CDbl(Principale.IVA3.Text)

                    ImportoDbl3 = Math.Round(ImportoDbl3, 2, MidpointRounding.AwayFromZero)
                    ImportoStr = If(ImportoDbl3.ToString.IndexOf(",") < 0, ImportoDbl3.ToString, ImportoDbl3.ToString.Substring(0, ImportoDbl3.ToString.IndexOf(",") + 2))

                    If UBound(Split(ImportoDbl3, ",")) = 1 Then
                        If ImportoDbl3.ToString.LastIndexOf(",") = ImportoDbl3.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoStr.LastIndexOf(",") = ImportoStr.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If

                    e.Graphics.DrawString(ImportoDbl3 & CostDelim, Font20, Brushes.Black, 300 - (Int(ImportoStr.ToString.Length) * 5) + ValoreAddLeft, 837 + 80)
                    ImportoTotale1 = If(Totvendita4.ToString.IndexOf(",") < 0, Totvendita4.ToString, Totvendita4.ToString.Substring(0, Totvendita4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImportoTotale1, ",")) = 1 Then
                        If Totvendita4.ToString.LastIndexOf(",") = Totvendita4.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoTotale1.LastIndexOf(",") = ImportoTotale1.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", Font20, Brushes.Black, 40 + 50, 837 + 102)
                    e.Graphics.DrawString(Totvendita4 & CostDelim, Font20, Brushes.Black, 210 - (Int(ImportoTotale1.ToString.Length) * 5) + ValoreAddLeft, 837 + 102)

                    ' Same formula and rounding again, using the fourth rate.
                    ImportoDbl4 = (Totvendita4 - Totnetto4) / 100 * CDbl(Principale.IVA4.Text)

                    ImportoDbl4 = Math.Round(ImportoDbl4, 2, MidpointRounding.AwayFromZero)
                    ImportoStr = If(ImportoDbl4.ToString.IndexOf(",") < 0, ImportoDbl4.ToString, ImportoDbl4.ToString.Substring(0, ImportoDbl4.ToString.IndexOf(",") + 2))

                    If UBound(Split(ImportoDbl4, ",")) = 1 Then
                        If ImportoDbl4.ToString.LastIndexOf(",") = ImportoDbl4.ToString.Length - 2 Then
                            ValoreAddLeft = 10
                            CostDelim = "0"
                        ElseIf ImportoStr.LastIndexOf(",") = ImportoStr.Length - 1 Then
                            ValoreAddLeft = 20
                            CostDelim = "00"
                        Else
                            ValoreAddLeft = 10
                            CostDelim = ""
                        End If
                    Else
                        ValoreAddLeft = 0
                        CostDelim = ",00"
                    End If

                    e.Graphics.DrawString(ImportoDbl4 & CostDelim, Font20, Brushes.Black, 300 - (Int(ImportoStr.ToString.Length) * 5) + ValoreAddLeft, 837 + 102)


                End If
            Next
            ' The running total from the loop is replaced by the sum of the four band totals of
            ' cell 7. Rows whose rate matched no band are therefore left out of the printed
            ' figure.
            TotaleFatturatoLordo = Totnetto1 + Totnetto2 + Totnetto3 + Totnetto4
            ImportoTotale1 = If(TotaleFatturatoLordo.ToString.IndexOf(",") < 0, TotaleFatturatoLordo.ToString, TotaleFatturatoLordo.ToString.Substring(0, TotaleFatturatoLordo.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleFatturatoLordo, ",")) = 1 Then
                If TotaleFatturatoLordo.ToString.LastIndexOf(",") = TotaleFatturatoLordo.ToString.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf ImportoTotale1.LastIndexOf(",") = ImportoTotale1.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    ValoreAddLeft = 10
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If

            ' The row at y 807 holds three figures: this cell-7 sum at x 250, the cell-5 sum at x
            ' 90 and the computed difference at x 700.
            e.Graphics.DrawString(TotaleFatturatoLordo & CostDelim, Font20, Brushes.Black, 250 - (Int(ImportoTotale1.ToString.Length) * 5) + ValoreAddLeft, 807)

            Dim ImportoTotaleDbl As Object

            ' The sum is held in an Object that wraps a Double. The ToString, Split and
            ' subtraction that follow convert it back.
            ImportoTotaleDbl = (Totvendita1 + Totvendita2 + Totvendita3 + Totvendita4)


            ImportoTotaleStr = If(ImportoTotaleDbl.ToString.IndexOf(",") < 0, ImportoTotaleDbl.ToString, ImportoTotaleDbl.ToString.Substring(0, ImportoTotaleDbl.ToString.IndexOf(",") + 2))
            If UBound(Split(ImportoTotaleDbl, ",")) = 1 Then
                If ImportoTotaleDbl.ToString.LastIndexOf(",") = ImportoTotaleDbl.ToString.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf ImportoTotaleStr.LastIndexOf(",") = ImportoTotaleStr.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    ValoreAddLeft = 10
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If
            e.Graphics.DrawString(ImportoTotaleDbl & CostDelim, Font20, Brushes.Black, 90 - (Int(ImportoTotaleStr.ToString.Length) * 5) + ValoreAddLeft, 807)

            ''''''''''''''''''''''''''riga caratteristiche pagamento
            Dim ResoDouble As Double
            ' CDbl fails on a non-numeric payment box. That jumps to Eccezione, and the
            ' page ends without the rest of the totals.
            ResoDouble = ImportoTotaleDbl - TotaleFatturatoLordo + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))
            ' ResoDouble is the cell-5 total minus the cell-7 total plus the three payment boxes,
            ' with blank boxes counting as zero. For example, 122 - 100 + 50 + 0 + 0 = 72.
            ResoString = If(ResoDouble.ToString.IndexOf(",") < 0, ResoDouble.ToString, ResoDouble.ToString.Substring(0, ResoDouble.ToString.IndexOf(",") + 2))

            If UBound(Split(ResoDouble, ",")) = 1 Then
                If ResoDouble.ToString.LastIndexOf(",") = ResoDouble.ToString.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf ResoString.LastIndexOf(",") = ResoString.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    ValoreAddLeft = 10
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If
            ' The x position is based on the full text length of ResoDouble, not on the shortened
            ' ResoString.
            e.Graphics.DrawString(ResoDouble & CostDelim, Font20, Brushes.Black, 700 - (Int(ResoDouble.ToString.Length) * 5) + ValoreAddLeft, 807)

            Dim ImportoTotaleFatturatoLordoStr As String
            Dim ImportoTotaleFatturatoLordoDbl As Double
            ' The tax sum adds the four band amounts, the first of which is zero, and is drawn at
            ' x 595, y 840.
            ImportoTotaleFatturatoLordoDbl = ImportoIvaDbl + ImportoDbl2 + ImportoDbl3 + ImportoDbl4
            ImportoTotaleFatturatoLordoStr = If(ImportoTotaleFatturatoLordoDbl.ToString.IndexOf(",") < 0, ImportoTotaleFatturatoLordoDbl.ToString, ImportoTotaleFatturatoLordoDbl.ToString.Substring(0, ImportoTotaleFatturatoLordoDbl.ToString.IndexOf(",") + 2))
            If UBound(Split(ImportoTotaleFatturatoLordoDbl, ",")) = 1 Then
                If ImportoTotaleFatturatoLordoDbl.ToString.LastIndexOf(",") = ImportoTotaleFatturatoLordoDbl.ToString.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf ImportoTotaleFatturatoLordoStr.LastIndexOf(",") = ImportoTotaleFatturatoLordoStr.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    ValoreAddLeft = 10
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If

            e.Graphics.DrawString(ImportoTotaleFatturatoLordoDbl & CostDelim, Font20, Brushes.Black, 595 - (Int(ImportoTotaleFatturatoLordoStr.ToString.Length) * 5) + ValoreAddLeft, 807 + 33)
            Dim ImportoTotaleUnica As Object


            ImportoTotaleUnica = (ResoDouble + ImportoTotaleFatturatoLordoDbl)
            ' The printed grand total comes from the first row, second column of DataGridView3;
            ' the sum assigned just above is replaced.
            ImportoTotaleUnica = DataGridView3.Item(1, 0).Value

            ' Only one comma test applies here: text with a decimal part gets no suffix and a
            ' 20-unit shift, and whole text gets ",00".
            If UBound(Split(ImportoTotaleUnica, ",")) = 1 Then
                ValoreAddLeft = 20
                CostDelim = ""
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If

            e.Graphics.DrawString(ImportoTotaleUnica & CostDelim, Font20, Brushes.Black, 700 - (Int(ImportoTotaleUnica.ToString.Length) * 5) + ValoreAddLeft, 840)
            ' The payment boxes print their typed text padded to two decimals: "12,5" becomes
            ' "12,50", "12," becomes "12,00" and "12" becomes "12,00". Their x positions are fixed
            ' at 100, 250 and 430, so the computed offset does not affect where they are drawn.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & CostDelim, Font20, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & CostDelim, Font20, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    ValoreAddLeft = 10
                    CostDelim = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    ValoreAddLeft = 20
                    CostDelim = "00"
                Else
                    CostDelim = ""
                End If
            Else
                ValoreAddLeft = 0
                CostDelim = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & CostDelim, Font20, Brushes.Black, 430, 840)
            ' Ends the print job after this page.
            e.HasMorePages = False


            '''numeratore
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            Dim RigaConteggio As Integer
            For RigaConteggio = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(RigaConteggio).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Rounds up to whole pages. With 20 slots per page, 40 slots give Int(1 + 1.99) = 2
            ' pages and 41 slots give Int(1 + 2.04) = 3. An empty grid gives Int(0.99) = 0.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
            '''''''''''''''''''''''''''''
        Else
            ' Asks the print system for another PrintPage call, which draws the next band of
            ' slots.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On the error path the connection is closed at Eccezione.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Eccezione:
        ' Also reached on success, when Err.Number is 0 and nothing happens here. After an error,
        ' the reader and connection are closed and the counters are reset so a new print starts at
        ' page 1. The user then gets a message, and a line with the date and error details is
        ' appended to Error.log in the application folder.
        If Err.Number <> 0 Then
            If MyReader5 IsNot Nothing AndAlso Not MyReader5.IsClosed Then MyReader5.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\" & "Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        ' The fonts are created on every page and disposed here on both the normal and the error
        ' path.
        Fontx.Dispose()
        Font20.Dispose()
        Font14.Dispose()
        Font15.Dispose()
        Font22.Dispose()
        Font16.Dispose()
    End Sub
End Class
