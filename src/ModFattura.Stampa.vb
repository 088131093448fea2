' Prints an invoice one page per PrintPage event. The invoice ID and the issuer header come from
' the database through objConnection, while customer data, invoice number, date and line items
' come from the form's controls and DataGridView1. Pages are linked through class fields: STARTC
' and ENDC bound the grid rows of the current page, NumPagParziale and NumPagine count pages, and
' RIGHEfatte tracks rows already drawn. Middle pages print 20 rows and request another page, and
' the last page prints the remaining rows plus the per-rate summary, totals and withholdings, then
' resets the fields for the next job. NumPagine and NumeroRighe must be set before a job's first
' page, because the method sets them only when a job ends.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per page, and the print document's repeated calls are what advance through the
    ''' rows. The fonts created below are disposed at the end on both the normal path and the error
    ''' path.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the handler below is installed, errors are skipped silently, so a failed open or a
        ' missing background image leaves that part out instead of stopping the page.
        On Error Resume Next
        Dim cmds As New OleDbCommand

        ' The connection is opened only if it is closed, and it is closed again before the method
        ' returns, whether the method ends normally or through Err_Handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmds.Connection = objConnection
        Dim Data As Date
        Dim j As Integer = 0

        Dim FSize8 = New Font("Arial", 8)
        Dim FSize10 = New Font("Arial", 10)
        Dim FSize11 = New Font("Arial", 11, FontStyle.Bold)
        Dim FSize10N = New Font("Arial", 10)
        Dim FSize16N = New Font("Arial", 16, FontStyle.Bold)
        Dim FSizeST As New Font("Arial", 7, FontStyle.Bold)

        ' The background image covers 800 by 1200 units from the top-left corner, and every
        ' coordinate below is drawn over it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to Err_Handler, which closes the readers and the connection.
        On Error GoTo Err_Handler
        Dim i As Integer

        Dim ImpBollo, ImpAss, ImpImp, ImpSpe As String
        Dim TotAssicurazioneD, TotImponibileD, TotImponibileA As Double
        Dim TotSpeseD, TotSpeseA As Double
        Dim TotBolloD, TotBolloA As Double
        Dim TotAssicurazioneA As Double
        Dim Iva1, IVA3, IVA4 As Double
        Dim TotImp As Object
        Dim TotImpPS, TotImpPB As String
        Dim TotImp2, TotImp3, TotImp4, TotImpT As Double
        Dim Text, Strin As String
        Dim TotalI As Object
        Dim NLinea As Integer     'Indice numero linee

        ' The number, year and numbering-series combo boxes select the invoice, and only the first
        ' matching row is read. If no row matches, reading column 0 raises an error that jumps to
        ' Err_Handler, and nothing more is printed.
        Text = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)"
        Dim cmdt As New OleDbCommand(Text, objConnection)
        cmdt.Parameters.AddWithValue("Numero", CInt(ComboBox7.Text))
        cmdt.Parameters.AddWithValue("Anno", CInt(ComboBox1.Text))
        cmdt.Parameters.AddWithValue("Numerazione", ComboBox10.Text)
        Dim rdrt As OleDbDataReader

        rdrt = cmdt.ExecuteReader
        rdrt.Read()
        Dim NomeLogo As String
        Dim IDfat As Integer

        IDfat = rdrt(0)
        ' The ID reader is closed before the header query runs on the same connection.
        rdrt.Close()


        ' IDfat is an Integer, so the concatenation yields a plain numeric condition. Column 10 of
        ' the header row holds a logo file path, and columns 1 to 9 supply the issuer lines drawn
        ' below.
        Text = "Select * FROM IntestazioneFattura Where Fattura=" & IDfat
        Dim cmd As New OleDbCommand(Text, objConnection)
        Dim rdr As OleDbDataReader

        rdr = cmd.ExecuteReader
        rdr.Read()
        NomeLogo = rdr(10)

        ' With an existing logo file, the issuer lines shrink to 7-point bold under the 200 by 100
        ' image, from y 111 in 10-unit steps. Without it, the same lines use 11-point bold from y
        ' 20 in 25-unit steps and take the logo's place. In both layouts, column 9 prints only
        ' when it is non-empty.
        If System.IO.File.Exists(NomeLogo) = True Then
            Dim Logo As System.Drawing.Image = System.Drawing.Bitmap.FromFile(NomeLogo)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100)
            ' The bitmap is disposed right after drawing, so the image file is not held between
            ' pages.
            Logo.Dispose()

            Strin = rdr(1).ToString
            e.Graphics.DrawString(Strin, FSizeST, Brushes.Black, 40, 111)
            Strin = rdr(2).ToString & "   N° " & rdr(3).ToString
            e.Graphics.DrawString(Strin, FSizeST, Brushes.Black, 40, 121)
            Strin = "CAP " & rdr(4).ToString & " - " & rdr(5).ToString & " - " & rdr(6).ToString
            e.Graphics.DrawString(Strin, FSizeST, Brushes.Black, 40, 131)
            Strin = "Piva " & rdr(7).ToString & " - CF " & rdr(8).ToString
            e.Graphics.DrawString(Strin, FSizeST, Brushes.Black, 40, 141)
            If rdr(9).ToString <> "" Then
                Strin = "Reg. Sanità N° " & rdr(9).ToString
                e.Graphics.DrawString(Strin, FSizeST, Brushes.Black, 40, 151)
            End If
        Else
            Strin = rdr(1).ToString
            e.Graphics.DrawString(Strin, FSize11, Brushes.Black, 40, 20)
            Strin = rdr(2).ToString & "   N° " & rdr(3).ToString
            e.Graphics.DrawString(Strin, FSize11, Brushes.Black, 40, 45)
            Strin = "CAP " & rdr(4).ToString & " - " & rdr(5).ToString & " - " & rdr(6).ToString
            e.Graphics.DrawString(Strin, FSize11, Brushes.Black, 40, 70)
            Strin = "Piva " & rdr(7).ToString & " - CF " & rdr(8).ToString
            e.Graphics.DrawString(Strin, FSize11, Brushes.Black, 40, 95)
            If rdr(9).ToString <> "" Then
                Strin = "Reg. Sanità N° " & rdr(9).ToString
                e.Graphics.DrawString(Strin, FSize11, Brushes.Black, 40, 120)
            End If
        End If

        rdr.Close()

        Strin = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 450, 40)
        If CheckBox3.Checked = True Then
            Strin = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Strin = TextBox4.Text & " N° " & TextBox5.Text
        End If
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 450, 60)

        Strin = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 450, 80)

        Strin = TextBox8.Text
        ' The customer name and customer code share the y 175 row with the invoice label, number,
        ' date and page counter.
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 505, 175)   'Cliente
        Strin = TextBox9.Text
        e.Graphics.DrawString(Strin, FSize8, Brushes.Black, 640, 175)    'Codice Cliente
        ' The date is built from GIORNO plus the month and year text, then turned into a Date by
        ' Visual Basic's implicit string conversion, so it follows the current culture's date
        ' order. An invalid combination raises an error that Err_Handler catches.
        Data = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Strin = "Fattura"
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 40, 175)
        ' For years before 2013 the number prints with the series only, starting at x 210. Later
        ' years put the year between them and shift the text left 5 units per character. Example:
        ' number 15, year 2014 and no series give "15/2014", 7 characters, drawn at x 175. A
        ' series of a single space counts as none.
        If Int(ComboBox1.Text) < 2013 Then
            If ComboBox10.Text <> " " Then
                Strin = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                Strin = ComboBox7.Text
            End If

            e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 210, 175)     'Numero
        Else
            If ComboBox10.Text <> " " Then
                Strin = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                Strin = ComboBox7.Text & "/" & ComboBox1.Text
            End If

            e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 210 - (Strin.Length * 5), 175)     'Numero
        End If

        Strin = Data
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 280, 175)    'Data
        ' The page counter reads the shared fields, and NumPagParziale is the page being drawn,
        ' starting from 1.
        Strin = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 375, 175)    'Pagina
        Strin = ComboBox4.Text
        e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 40, 240)      'Causale

        ' The optional TextBox23 reference prints only when filled, above the causal line at y
        ' 240.
        If TextBox23.Text <> "" Then
            Strin = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 40, 205)
        End If

        ' The VAT-exemption line near the foot appears only while ComboBox6 is visible, and it
        ' combines the reason with TextBox13.
        If ComboBox6.Visible Then
            Strin = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Strin, FSize10, Brushes.Black, 40, 963)
        End If


        Dim stampa As String


        ' Each call moves the row window: a middle page takes the next 20 rows, and the last page
        ' runs to NumeroRighe. Example: 45 rows over 3 pages give rows 0–19, 20–39 and 40–44,
        ' since the loop stops at ENDC - 1.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        ' Descrizione, Prezzo, Prezzo3 and Prezzo4 are x positions of the line columns. CodiceArt
        ' serves as the 20 rows per page when a row index is turned into a position on the current
        ' page.
        Const CodiceArt As Integer = 20, Descrizione As Integer = 148, Prezzo As Integer = 460, Prezzo3 As Integer = 580, Prezzo4 As Integer = 700
        'Corpo Fattura
        For i = STARTC To ENDC - 1
            ' RIGHEfatte stops rows from being drawn twice. A row prints only while fewer than
            ' NumeroRighe rows are done, and RIGHEfatte moves to i + 1 after each row.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                If DataGridView1.Rows(i).Cells(1).Value <> "0" Then
                    ' Rows are 25 units apart, and subtracting 500 for each earlier page brings
                    ' every page's first row back to y 280. Example: on page 2, i = 20 gives 280 +
                    ' 500 - 500 = 280. Cells 0 and 1 are drawn together unless cell 1 is "0",
                    ' shifted left 5 units per character of cell 1 from x 460.
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, FSize10, Brushes.Black, Prezzo - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + (i * 25) - ((NumPagParziale - 1) * CodiceArt * 25)) 'Codice~Prodotto
                End If


                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, FSize10, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * CodiceArt * 25)) 'Codice Pagina  25 NumeroRighe
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, FSize10, Brushes.Black, Descrizione, 280 + (i * 25) - ((NumPagParziale - 1) * CodiceArt * 25)) 'Codice Articolo
                ' An amount containing exactly one comma already has decimals and is pushed 20
                ' units right. An amount without a comma gets ",00" appended and no shift. Amounts
                ' equal to "0,00" are left blank.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    j = 20
                    stampa = ""
                Else
                    j = 0
                    stampa = ",00"
                End If
                If DataGridView1.Rows(i).Cells(4).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & stampa, FSize10, Brushes.Black, Prezzo3 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + j, 280 + (i * 25) - ((NumPagParziale - 1) * CodiceArt * 25))
                End If


                ' Cell 5 follows the same padding rule, anchored at x 700 instead of 580.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    j = 20
                    stampa = ""
                Else
                    j = 0
                    stampa = ",00"
                End If
                If DataGridView1.Rows(i).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & stampa, FSize10, Brushes.Black, Prezzo4 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + j, 280 + (i * 25) - ((NumPagParziale - 1) * CodiceArt * 25))
                End If
                RIGHEfatte = i + 1 ' RiferimentoFatturato
            End If

        Next

        ' The summary, totals and withholdings are drawn only on the last page, so earlier pages
        ' end after their line items.
        If NumPagParziale = NumPagine Then
            'Codice Totali Fattura
            Iva1 = 0
            TotImp2 = 0
            IVA3 = 0
            IVA4 = 0
            TotImponibileD = 0
            TotSpeseD = 0
            TotBolloD = 0
            TotAssicurazioneD = 0
            TotImpT = 0
            TotImponibileA = 0
            TotSpeseA = 0
            TotBolloA = 0
            TotAssicurazioneA = 0
            TotImpPS = ""
            TotImpPB = ""
            ' Every grid row is summed here, not only this page's rows, grouped by the rate text
            ' in cell 6. Cell 5 goes into that rate's amount total and cell 7 into its second
            ' total. A row whose rate matches none of the four FIVA values adds only to TotImpT.
            For NLinea = 0 To DataGridView1.RowCount - 1
                'TABELLA RIEPILOGO
                Select Case DataGridView1.Rows(NLinea).Cells(6).Value.ToString
                    Case FIVA1
                        Iva1 += DataGridView1.Rows(NLinea).Cells(5).Value
                        TotImponibileA += DataGridView1.Rows(NLinea).Cells(7).Value
                    Case FIVA2
                        TotImp2 += DataGridView1.Rows(NLinea).Cells(5).Value
                        TotSpeseA += DataGridView1.Rows(NLinea).Cells(7).Value
                    Case FIVA3
                        IVA3 += DataGridView1.Rows(NLinea).Cells(5).Value
                        TotBolloA += DataGridView1.Rows(NLinea).Cells(7).Value
                    Case FIVA4
                        IVA4 += DataGridView1.Rows(NLinea).Cells(5).Value
                        TotAssicurazioneA += DataGridView1.Rows(NLinea).Cells(7).Value
                End Select
                TotImpT += DataGridView1.Rows(NLinea).Cells(7).Value
                ' The summary block runs once, on the pass whose index equals ENDC - 1. On the
                ' last page ENDC equals NumeroRighe, so when that matches the grid's row count
                ' this is the final row, with every total complete.
                If NLinea = ENDC - 1 Then

                    ' Each amount uses the same layout rule. ToString is cut to one digit after
                    ' the comma to measure width. A value with one decimal gets "0" appended and
                    ' moves 10 units right, one with two or more decimals moves 10 right
                    ' unchanged, and a whole number gets ",00" with no shift. Example: 12.5 prints
                    ' "12,50" at 210 - 4*5 + 10 = 200, and 12 prints "12,00" at 210 - 2*5 = 200.
                    ' The test relies on ToString writing a comma as the decimal separator.
                    ImpImp = If(Iva1.ToString.IndexOf(",") < 0, Iva1.ToString, Iva1.ToString.Substring(0, Iva1.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva1, ",")) = 1 Then
                        If Iva1.ToString.LastIndexOf(",") = Iva1.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpImp.LastIndexOf(",") = ImpImp.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    ' Only the first rate's label also carries the ComboBox6 text.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FSize10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Iva1 & stampa, FSize10, Brushes.Black, 210 - (Int(ImpImp.ToString.Length) * 5) + j, 873)      ' Imposta Importo da Prodotto a Prodotto
                    j = 0
                    ' Unlike the other three rates, the first rate's tax column is not computed.
                    ' It takes the literal "0,00" converted to Double, which is printed with ",00"
                    ' added.
                    TotImponibileD = "0,00"
                    e.Graphics.DrawString(TotImponibileD & ",00", FSize10, Brushes.Black, 300 - (Int(TotImponibileD.ToString.Length) * 5) + j, 873)
                    '-------------------------------------------IVA  2-----------------------------------------------------------------------------
                    ImpSpe = If(TotImp2.ToString.IndexOf(",") < 0, TotImp2.ToString, TotImp2.ToString.Substring(0, TotImp2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImp2, ",")) = 1 Then
                        If TotImp2.ToString.LastIndexOf(",") = TotImp2.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpSpe.LastIndexOf(",") = ImpSpe.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FSize10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotImp2 & stampa, FSize10, Brushes.Black, 210 - (Int(ImpSpe.ToString.Length) * 5) + j, 895)      ' Imposta Importo da Prodotto a Prodotto
                    ' A rate's tax is that percentage of its cell-5 total minus its cell-7 total,
                    ' rounded to cents with halves going away from zero. Example: totals of 122
                    ' and 22 at rate 22 give (100 / 100) * 22 = 22.
                    TotSpeseD = ((TotImp2 - TotSpeseA) / 100) * FIVA2
                    TotSpeseD = Math.Round(TotSpeseD, 2, MidpointRounding.AwayFromZero)
                    ImpSpe = If(TotSpeseD.ToString.IndexOf(",") < 0, TotSpeseD.ToString, TotSpeseD.ToString.Substring(0, TotSpeseD.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotSpeseD, ",")) = 1 Then
                        If TotSpeseD.ToString.LastIndexOf(",") = TotSpeseD.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpSpe.LastIndexOf(",") = ImpSpe.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    ' Tax figures are anchored at x 300 and amounts at x 210, on summary rows 22
                    ' units apart starting at y 873.
                    e.Graphics.DrawString(TotSpeseD & stampa, FSize10, Brushes.Black, 300 - (Int(ImpSpe.ToString.Length) * 5) + j, 895)
                    '------------------------------------------------------------------------------------------------
                    '-----------------------------------------------IVA 3------------------------------------------------------------------------
                    ImpImp = If(IVA3.ToString.IndexOf(",") < 0, IVA3.ToString, IVA3.ToString.Substring(0, IVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(IVA3, ",")) = 1 Then
                        If IVA3.ToString.LastIndexOf(",") = IVA3.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpImp.LastIndexOf(",") = ImpImp.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", FSize10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(IVA3 & stampa, FSize10, Brushes.Black, 210 - (Int(ImpImp.ToString.Length) * 5) + j, 917)      ' Imposta Importo da Prodotto a Prodotto
                    ' The third rate repeats the same tax computation and padding on the y 917
                    ' row.
                    TotBolloD = ((IVA3 - TotBolloA) / 100) * FIVA3
                    TotBolloD = Math.Round(TotBolloD, 2, MidpointRounding.AwayFromZero)
                    ImpBollo = If(TotBolloD.ToString.IndexOf(",") < 0, TotBolloD.ToString, TotBolloD.ToString.Substring(0, TotBolloD.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotBolloD, ",")) = 1 Then
                        If TotBolloD.ToString.LastIndexOf(",") = TotBolloD.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpBollo.LastIndexOf(",") = ImpBollo.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    e.Graphics.DrawString(TotBolloD & stampa, FSize10, Brushes.Black, 300 - (Int(ImpBollo.ToString.Length) * 5) + j, 917)
                    '------------------------------------------------------------------------------------------------
                    '-------------------------------------IVA  4---------------------------------------------------------
                    ImpAss = If(IVA4.ToString.IndexOf(",") < 0, IVA4.ToString, IVA4.ToString.Substring(0, IVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImpAss, ",")) = 1 Then
                        If IVA4.ToString.LastIndexOf(",") = IVA4.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpAss.LastIndexOf(",") = ImpAss.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", FSize10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(IVA4 & stampa, FSize10, Brushes.Black, 210 - (Int(ImpAss.ToString.Length) * 5) + j, 939)      ' Imposta Importo da Prodotto a Prodotto
                    ' The fourth rate repeats the computation on the y 939 row, and ImpBollo is
                    ' reused only as the width-measuring string.
                    TotAssicurazioneD = ((IVA4 - TotAssicurazioneA) / 100) * FIVA4
                    TotAssicurazioneD = Math.Round(TotAssicurazioneD, 2, MidpointRounding.AwayFromZero)
                    ImpBollo = If(TotAssicurazioneD.ToString.IndexOf(",") < 0, TotAssicurazioneD.ToString, TotAssicurazioneD.ToString.Substring(0, TotAssicurazioneD.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotAssicurazioneD, ",")) = 1 Then
                        If TotAssicurazioneD.ToString.LastIndexOf(",") = TotAssicurazioneD.ToString.Length - 2 Then
                            j = 10
                            stampa = "0"
                        ElseIf ImpBollo.LastIndexOf(",") = ImpBollo.Length - 1 Then
                            j = 20
                            stampa = "00"
                        Else
                            j = 10
                            stampa = ""
                        End If
                    Else
                        j = 0
                        stampa = ",00"
                    End If
                    e.Graphics.DrawString(TotAssicurazioneD & stampa, FSize10, Brushes.Black, 300 - (Int(ImpBollo.ToString.Length) * 5) + j, 939)
                End If
            Next
            ' TotImpT is recomputed from the four per-rate cell-7 totals and replaces the running
            ' sum from the loop, so rows with an unmatched rate drop out of it.
            TotImpT = TotImponibileA + TotSpeseA + TotBolloA + TotAssicurazioneA
            TotImpPS = If(TotImpT.ToString.IndexOf(",") < 0, TotImpT.ToString, TotImpT.ToString.Substring(0, TotImpT.ToString.IndexOf(",") + 2))

            If UBound(Split(TotImpT, ",")) = 1 Then
                If TotImpT.ToString.LastIndexOf(",") = TotImpT.ToString.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TotImpPS.LastIndexOf(",") = TotImpPS.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    j = 10
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            e.Graphics.DrawString(TotImpT & stampa, FSize10, Brushes.Black, 250 - (Int(TotImpPS.ToString.Length) * 5) + j, 807)      ' Imposta Importo da Prodotto a Prodotto

            ' TotImp adds the four cell-5 totals and is drawn at x 90. Because it is declared as
            ' Object, ToString and Split act on the boxed Double.
            TotImp = Iva1 + TotImp2 + IVA3 + IVA4
            TotImpPS = If(TotImp.ToString.IndexOf(",") < 0, TotImp.ToString, TotImp.ToString.Substring(0, TotImp.ToString.IndexOf(",") + 2))

            If UBound(Split(TotImp, ",")) = 1 Then
                If TotImp.ToString.LastIndexOf(",") = TotImp.ToString.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TotImpPS.LastIndexOf(",") = TotImpPS.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    j = 10
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            e.Graphics.DrawString(TotImp & stampa, FSize10, Brushes.Black, 90 - (Int(TotImpPS.ToString.Length) * 5) + j, 807)      ' Imposta Importo da Prodotto a Prodotto

            ' TotImp3 is TotImp minus TotImpT plus the three withholding boxes, where an empty or
            ' blank box counts as 0. Non-numeric text raises a conversion error that Err_Handler
            ' catches.
            TotImp3 = TotImp - TotImpT + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            TotImpPB = If(TotImp3.ToString.IndexOf(",") < 0, TotImp3.ToString, TotImp3.ToString.Substring(0, TotImp3.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImp3, ",")) = 1 Then
                If TotImp3.ToString.LastIndexOf(",") = TotImp3.ToString.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TotImpPB.LastIndexOf(",") = TotImpPB.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    j = 10
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            e.Graphics.DrawString(TotImp3 & stampa, FSize10, Brushes.Black, 700 - (Int(TotImp3.ToString.Length) * 5) + j, 807)      'Imponibile
            ' TotImp4 adds the four tax columns, including TotImponibileD as assigned in the
            ' summary block.
            TotImp4 = TotImponibileD + TotSpeseD + TotBolloD + TotAssicurazioneD
            TotImpPS = If(TotImp4.ToString.IndexOf(",") < 0, TotImp4.ToString, TotImp4.ToString.Substring(0, TotImp4.ToString.IndexOf(",") + 2))

            If UBound(Split(TotImp4, ",")) = 1 Then
                If TotImp4.ToString.LastIndexOf(",") = TotImp4.ToString.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TotImpPS.LastIndexOf(",") = TotImpPS.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    j = 10
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            e.Graphics.DrawString(TotImp4 & stampa, FSize10, Brushes.Black, 595 - (Int(TotImpPS.ToString.Length) * 5) + j, 840)      'Imposta Importo Totale>

            TotalI = TotImp3 + TotImp4
            ' The printed grand total at x 700, y 840 is read from the first row, second column of
            ' DataGridView3. It gets ",00" unless it already holds one comma.
            TotalI = DataGridView3(1, 0).Value

            If UBound(Split(TotalI, ",")) = 1 Then
                j = 20
                stampa = ""
            Else
                j = 0
                stampa = ",00"
            End If

            e.Graphics.DrawString(TotalI & stampa, FSize10, Brushes.Black, 700 - (Int(TotalI.ToString.Length) * 5) + j, 840)      'Totale
            '-------------------------------------------------------------   TRATTENUTE   ----------------------------------------------
            'Imposta TOTALE TRAT
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            ' The withholding boxes print as typed with the same decimal padding. They sit at
            ' fixed x positions 100, 250 and 430, so the j offsets computed for them do not move
            ' the text.
            e.Graphics.DrawString(TextBox15.Text & stampa, FSize10, Brushes.Black, 100, 840)      'Trattenute
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & stampa, FSize10, Brushes.Black, 250, 840)      'Trattenute Enasarco
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    j = 10
                    stampa = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    j = 20
                    stampa = "00"
                Else
                    stampa = ""
                End If
            Else
                j = 0
                stampa = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & stampa, FSize10, Brushes.Black, 430, 840)      'Trattenute Fondo andria

            ' The job ends here, and the fields are reset so a new print starts on page 1.
            ' NumPagine becomes Int(1 + rows / 20 - 0.01): 20 rows give Int(1.99) = 1 page, 21
            ' give 2, 40 give 2, and 41 give 3.
            e.HasMorePages = False


            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0

        Else
            ' Another page is requested and the page number advances, while ENDC already marks
            ' where the next page's rows start.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' Normal execution falls through into Err_Handler with Err.Number at 0, so only the font
        ' disposal runs there.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

Err_Handler:
        ' On an error, each reader that was created is closed, the connection is closed and the
        ' user is told. A line with day/month/year, hour:minute, error number and description is
        ' then added to Error.log in the application's startup folder.
        If Err.Number <> 0 Then
            If rdrt IsNot Nothing Then rdrt.Close()
            If rdr IsNot Nothing Then rdr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        ' Every call creates a fresh set of fonts, so all of them are released here on both the
        ' normal path and the error path.
        FSize8.Dispose()
        FSize10.Dispose()
        FSize11.Dispose()
        FSize10N.Dispose()
        FSize16N.Dispose()
        FSizeST.Dispose()
    End Sub


End Class
