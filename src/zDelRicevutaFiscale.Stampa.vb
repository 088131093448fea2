' Draws one page of a receipt on a PrintDocument page. It lays down a background image, then the
' issuer header read from the first row of DatiFatture, then customer and document fields from the
' form's controls, then up to 20 product rows from DataGridView1. The last page also gets the
' per-rate and overall totals. Paging state is kept in form-level fields (STARTC, ENDC,
' NumPagParziale, NumPagine, RIGHEfatte, NumeroRighe) that persist between PrintPage calls: each
' earlier page advances NumPagParziale and requests another page, and the final page resets them
' for the next run. Amounts are padded and shifted by hand, treating a comma as the decimal
' separator, with TagliaDecimali giving the text whose length sets the shift.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised once per printed page. Every value that must carry from page to page lives in form
    ''' fields, because locals are rebuilt on each call.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the handler switches to On Error GoTo L0, failures here are skipped silently. That
        ' includes opening the connection and drawing the background.
        On Error Resume Next

        Dim Data1 As Date
        Dim II As Integer
        Dim Decimali As Integer
        Dim Vir As String

        Dim objCommand As New MySqlCommand
        ' The connection is closed again at the end of every page, so each page reopens it here.
        If ObjConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = ObjConnection

        ' Decimali is the extra x offset, in points, added when an amount's text is padded to two
        ' decimals.
        Decimali = 0
        Dim fontR As New Font("Arial", 8)
        Dim font As New Font("Arial", 10)
        Dim font11 As New Font("Arial", 11, FontStyle.Bold)
        Dim font1 As New Font("Arial", 10)
        Dim font2 As New Font("Arial", 16, FontStyle.Bold)
        Dim font3 As New Font("Arial", 7, FontStyle.Bold)
        Dim LOGO As String

        ' The background goes first at 800x1200 so everything drawn after it overlays it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any runtime error jumps to L0. There the reader and connection are closed,
        ' paging is reset and the error is logged.
        On Error GoTo L0
        Dim SQLAzienda As String = "Select * FROM DatiFatture"

        Dim SQLCMD As New MySqlCommand(SQLAzienda, ObjConnection)
        ' Only the first row is read. Columns are taken by position 1 to 10, so the column order
        ' of DatiFatture decides what lands where.
        Dim SQLReader As MySqlDataReader = SQLCMD.ExecuteReader

        SQLReader.Read()
        ' Column 10 is used as a file path for the logo image.
        LOGO = SQLReader.Item(10)

        ' With a logo, the issuer lines shrink to bold 7-point text at 10-point spacing, starting
        ' just below the 200x100 logo at y 111. Without one, they use 11-point bold at 25-point
        ' spacing from y 20.
        If File.Exists(LOGO) Then
            Dim imgLogo As Image = Image.FromFile(LOGO)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so it is released
            ' right after drawing.
            imgLogo.Dispose()

            Dim Stringa = SQLReader.Item(1).ToString
            e.Graphics.DrawString(Stringa, font3, Brushes.Black, 40, 111)
            Stringa = SQLReader.Item(2).ToString & "   N° " & SQLReader.Item(3).ToString
            e.Graphics.DrawString(Stringa, font3, Brushes.Black, 40, 121)
            Stringa = "CAP " & SQLReader.Item(4).ToString & " - " & SQLReader.Item(5).ToString & " - " & SQLReader.Item(6).ToString
            e.Graphics.DrawString(Stringa, font3, Brushes.Black, 40, 131)
            Stringa = "Piva " & SQLReader.Item(7).ToString & " - CF " & SQLReader.Item(8).ToString
            e.Graphics.DrawString(Stringa, font3, Brushes.Black, 40, 141)
            Stringa = SQLReader.Item(9).ToString
            e.Graphics.DrawString(Stringa, font3, Brushes.Black, 40, 151)

        Else

            Dim Stringa = SQLReader.Item(1).ToString
            e.Graphics.DrawString(Stringa, font11, Brushes.Black, 40, 20)
            Stringa = SQLReader.Item(2).ToString & "   N° " & SQLReader.Item(3).ToString
            e.Graphics.DrawString(Stringa, font11, Brushes.Black, 40, 45)
            Stringa = "CAP " & SQLReader.Item(4).ToString & " - " & SQLReader.Item(5).ToString & " - " & SQLReader.Item(6).ToString
            e.Graphics.DrawString(Stringa, font11, Brushes.Black, 40, 70)
            Stringa = "Piva " & SQLReader.Item(7).ToString & " - CF " & SQLReader.Item(8).ToString
            e.Graphics.DrawString(Stringa, font11, Brushes.Black, 40, 95)
            Stringa = SQLReader.Item(9).ToString
            e.Graphics.DrawString(Stringa, font11, Brushes.Black, 40, 120)

        End If

        ' The reader is closed here on the normal path. L0 checks IsClosed before closing, so it
        ' is not closed twice.
        SQLReader.Close()

        Dim Stringa3 As String
        Stringa3 = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 450, 40)

        Stringa3 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 450, 60)

        Stringa3 = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 450, 80)

        'RISERVATO
        Stringa3 = TextBox8.Text
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 505, 175)

        Stringa3 = TextBox9.Text
        e.Graphics.DrawString(Stringa3, fontR, Brushes.Black, 640, 175)

        ' The joined text is turned into a Date by implicit conversion under the current culture.
        ' Text that does not parse raises an error that goes to L0.
        Data1 = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Stringa3 = "Ricevuta Fiscale"
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 40, 175)

        Stringa3 = ComboBox7.Text
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 210, 175)

        Stringa3 = Data1
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 280, 175)

        ' Prints the page counter as current/total, for example "2/3".
        Stringa3 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 375, 175)

        'CPAG
        Stringa3 = ComboBox4.Text
        e.Graphics.DrawString(Stringa3, font, Brushes.Black, 40, 240)

        'STAMPA numero scontrino fiscale
        If TextBox23.Text <> "" Then
            Stringa3 = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Stringa3, font, Brushes.Black, 40, 205)
        End If

        ' STAMPA validita 
        If ComboBox6.Visible = True Then
            Stringa3 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Stringa3, font, Brushes.Black, 40, 963)

        End If

        ' Picks this page's row window. Earlier pages advance ENDC by 20, and the final page runs
        ' to NumeroRighe. With 45 rows and NumPagine 3, pages cover rows 0-19, 20-39 and 40-44.
        ' This needs STARTC and ENDC at 0 and NumPagParziale at 1 when a run starts, which the
        ' reset blocks below ensure.
        If NumPagParziale = NumPagine Then      'RIGHE PRODOTTI
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        For II = STARTC To ENDC - 1

            ' This is the same as RIGHEfatte < NumeroRighe. Once every row has been drawn, further
            ' indices are skipped.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                Stringa3 = DataGridView1.Rows(II).Cells(0).Value & " " & DataGridView1.Rows(II).Cells(1).Value
                ' The y position is 280 + II*25 - (NumPagParziale-1)*500, so each page restarts at
                ' y 280. Row 23 on page 2 gives 280 + 575 - 500 = 355. Subtracting 5 points per
                ' character of cell 1 roughly right-aligns it, so a three-character value starts
                ' at x 445.
                e.Graphics.DrawString(Stringa3, font, Brushes.Black, 460 - Int(DataGridView1.Rows(II).Cells(1).Value.ToString.Length) * 5, (280 + II * 25 - (NumPagParziale - 1) * 20 * 25))
                '----------------------------------------------------
                Stringa3 = DataGridView1.Rows(II).Cells(2).Value
                e.Graphics.DrawString(Stringa3, font, Brushes.Black, 40, (280 + II * 25 - (NumPagParziale - 1) * 20 * 25))
                '----------------------------------------------------
                Stringa3 = DataGridView1.Rows(II).Cells(3).Value
                e.Graphics.DrawString(Stringa3, font, Brushes.Black, 148, (280 + II * 25 - (NumPagParziale - 1) * 20 * 25))
                '----------------------------------------------------
                If UBound(Split(DataGridView1.Rows(II).Cells(4).Value.ToString, ",")) = 1 Then
                    Decimali = 20
                    Vir = ""
                Else
                    Decimali = 0
                    Vir = ",00"
                End If

                Stringa3 = (DataGridView1.Rows(II).Cells(4).Value) & Vir
                e.Graphics.DrawString(Stringa3, font, Brushes.Black, 580 - Int(DataGridView1.Rows(II).Cells(4).Value.ToString.Length) * 5 + Decimali, (280 + II * 25 - (NumPagParziale - 1) * 20 * 25))
                '----------------------------------------------------
                If UBound(Split(DataGridView1.Rows(II).Cells(5).Value.ToString, ",")) = 1 Then
                    Decimali = 20
                    Vir = ""
                Else
                    Decimali = 0
                    Vir = ",00"
                End If

                Stringa3 = (DataGridView1.Rows(II).Cells(5).Value) & Vir
                e.Graphics.DrawString(Stringa3, font, Brushes.Black, 700 - Int(DataGridView1.Rows(II).Cells(5).Value.ToString.Length) * 5 + Decimali, (280 + II * 25 - (NumPagParziale - 1) * 20 * 25))

                ' RIGHEfatte records how many rows have been drawn, across all pages of the run.
                RIGHEfatte = II + 1
            End If

        Next

        ' Totals are drawn only on the final page. Any other page just requests the next one.
        If NumPagParziale = NumPagine Then

            Dim TOTNETTO As Double
            Dim ALIQ1 As Double
            Dim ALIQ2 As Double
            Dim ALIQ3 As Double
            Dim iva0 As Double
            Dim TimpMerce As Double
            Dim T1 As Double
            Dim T2 As Double
            Dim T3 As Double
            Dim T4 As Double
            Dim TF1 As Double
            Dim TF2 As Double
            Dim TF3 As Double
            Dim TF4 As Double
            Dim IVATOT As Double

            Dim STRINGA5 As String
            Dim STRINGA4 As String

            ALIQ1 = 0
            ALIQ2 = 0
            ALIQ3 = 0
            iva0 = 0
            T1 = 0
            T2 = 0
            T3 = 0
            T4 = 0
            TimpMerce = 0
            TF1 = 0
            TF2 = 0
            TF3 = 0
            TF4 = 0

            STRINGA5 = ""
            STRINGA4 = ""

            ' Walks every row of the grid, not just this page. It compares the text of cell 6 with
            ' FIVA1 to FIVA4, then adds cell 5 to the matching ALIQ sum and cell 7 to the matching
            ' TF sum. If two of the FIVA values are equal, only the first matching Case takes the
            ' row.
            For II = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(II).Cells(6).Value.ToString
                    Case FIVA1
                        ALIQ1 = ALIQ1 + DataGridView1.Rows(II).Cells(5).Value
                        TF1 = TF1 + DataGridView1.Rows(II).Cells(7).Value
                    Case FIVA2
                        ALIQ2 = ALIQ2 + DataGridView1.Rows(II).Cells(5).Value
                        TF2 = TF2 + DataGridView1.Rows(II).Cells(7).Value
                    Case FIVA3
                        ALIQ3 = ALIQ3 + DataGridView1.Rows(II).Cells(5).Value
                        TF3 = TF3 + DataGridView1.Rows(II).Cells(7).Value
                    Case FIVA4
                        iva0 = iva0 + DataGridView1.Rows(II).Cells(5).Value
                        TF4 = TF4 + DataGridView1.Rows(II).Cells(7).Value

                End Select
                TimpMerce = TimpMerce + DataGridView1.Rows(II).Cells(7).Value

                ' The rate lines are drawn once, when the loop reaches ENDC - 1. On this page ENDC
                ' equals NumeroRighe, so that is the final row and the sums are complete.
                If II = ENDC - 1 Then
                    'SOLO PER OGNI PAGINA

                    Stringa5 = TagliaDecimali(ALIQ1.ToString)
                    ' Stringa5 keeps the value cut two digits past the comma, so 12,357 gives
                    ' "12,35". Its length sets the x shift at about 5 points per character. Values
                    ' with no comma get ",00" appended.
                    If UBound(Split(ALIQ1, ",")) = 1 Then
                        ' A comma in the second-last place means one decimal digit, so "0" is
                        ' appended and the text shifted 10. In the last place, "00" and 20.
                        ' Otherwise two digits are already there. For example, ALIQ1 = 12.5 gives
                        ' "12,5", which is drawn as "12,50" at 210 - 20 + 10 = 200.
                        If Stringa5.LastIndexOf(",") = Stringa5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If Stringa5.LastIndexOf(",") = Stringa5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    ' Only the first rate label also carries the text of ComboBox6.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, font, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(ALIQ1 & Vir, font, Brushes.Black, 210 - Int(Stringa5.ToString.Length) * 5 + Decimali, 873)
                    '---------------------------------------------------------

                    Decimali = 0
                    T1 = "0,00"
                    e.Graphics.DrawString(T1 & ",00", font, Brushes.Black, 300 - Int(T1.ToString.Length) * 5 + Decimali, 873)

                    'SOLO PER OGNI PAGINA
                    Stringa5 = TagliaDecimali(ALIQ2.ToString)
                    If UBound(Split(ALIQ2, ",")) = 1 Then
                        If Stringa5.LastIndexOf(",") = Stringa5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If Stringa5.LastIndexOf(",") = Stringa5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", font, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ALIQ2 & Vir, font, Brushes.Black, 210 - Int(Stringa5.ToString.Length) * 5 + Decimali, 895)
                    '---------------------------------------------------------
                    T2 = ((ALIQ2 - TF2) / 100) * FIVA2

                    ' The tax is the difference ALIQ2 - TF2 taken at FIVA2 percent, rounded half
                    ' away from zero. With ALIQ2 244, TF2 200 and FIVA2 22, that is 44/100*22 =
                    ' 9.68. A value like 0.125 rounds to 0.13.
                    T2 = Math.Round(T2, 2, MidpointRounding.AwayFromZero) 'PER ARROT  2 DECIMALI

                    ' VB names are case-insensitive, so STRINGA5 and Stringa5 are the same
                    ' variable.
                    STRINGA5 = TagliaDecimali(T2.ToString)
                    ' Split receives the Double, which is converted to text under the current
                    ' culture. The comma test only matches where that culture writes a decimal
                    ' comma.
                    If UBound(Split(T2, ",")) = 1 Then
                        If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    e.Graphics.DrawString(T2 & Vir, font, Brushes.Black, 300 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 895)

                    '--------------------------------------------------------------

                    'SOLO PER OGNI PAGINA
                    Stringa5 = TagliaDecimali(ALIQ3.ToString)
                    If UBound(Split(ALIQ3, ",")) = 1 Then
                        If Stringa5.LastIndexOf(",") = Stringa5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If Stringa5.LastIndexOf(",") = Stringa5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", font, Brushes.Black, 90, 917)
                    ' Amount columns end near x 210 for rate bases and near x 300 for tax, each
                    ' shifted left 5 points per character of the truncated text.
                    e.Graphics.DrawString(ALIQ3 & Vir, font, Brushes.Black, 210 - Int(Stringa5.ToString.Length) * 5 + Decimali, 917)
                    '---------------------------------------------------------
                    T3 = ((ALIQ3 - TF3) / 100) * FIVA3
                    ' Same rule as the second rate: (ALIQ3 - TF3) at FIVA3 percent, rounded to two
                    ' decimals.
                    T3 = Math.Round(T3, 2, MidpointRounding.AwayFromZero) 'PER ARROT  2 DECIMALI

                    STRINGA5 = TagliaDecimali(T3.ToString)
                    If UBound(Split(T3, ",")) = 1 Then
                        If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    e.Graphics.DrawString(T3 & Vir, font, Brushes.Black, 300 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 917)
                    '--------------------------------------------------------------
                    STRINGA5 = TagliaDecimali(iva0.ToString)
                    ' The comma test runs on the truncated text. Truncation keeps the comma, so
                    ' the outcome matches testing iva0 itself.
                    If UBound(Split(STRINGA5, ",")) = 1 Then
                        If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", font, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(iva0 & Vir, font, Brushes.Black, 210 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 939)
                    '---------------------------------------------------------
                    T4 = ((iva0 - TF4) / 100) * FIVA4
                    ' Same rule for the fourth rate: (iva0 - TF4) at FIVA4 percent, rounded to two
                    ' decimals.
                    T4 = Math.Round(T4, 2, MidpointRounding.AwayFromZero) 'PER ARROT  2 DECIMALI

                    STRINGA5 = TagliaDecimali(T4.ToString)
                    If UBound(Split(T4, ",")) = 1 Then
                        If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                            Decimali = 10
                            Vir = "0"
                        Else
                            If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                                Decimali = 20
                                Vir = "00"
                            Else
                                Vir = ""
                            End If
                        End If
                    Else
                        Decimali = 0
                        Vir = ",00"
                    End If
                    e.Graphics.DrawString(T4 & Vir, font, Brushes.Black, 300 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 939)

                    '-----------------------------------------------
                End If
            Next

            ' Replaces the running sum from the loop with the four rate buckets. Rows whose cell 6
            ' matches none of FIVA1 to FIVA4 drop out of this total.
            TimpMerce = TF1 + TF2 + TF3 + TF4

            'TIMPMERCE---------------------------------------------
            STRINGA5 = TagliaDecimali(TimpMerce.ToString)
            If UBound(Split(TimpMerce, ",")) = 1 Then
                If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            ' Drawn on the totals row at y 807, ending near x 250.
            e.Graphics.DrawString((TimpMerce) & Vir, font, Brushes.Black, 250 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 807)

            'NETTO-----------------------------------------------

            Dim STRINGA2 As Object
            ' STRINGA2 holds the sum of cell 5 across the four rate buckets, leftmost on the
            ' totals row.
            STRINGA2 = ALIQ1 + ALIQ2 + ALIQ3 + iva0
            STRINGA5 = TagliaDecimali(STRINGA2.ToString)
            'Controllodecimali
            If UBound(Split((STRINGA2), ",")) = 1 Then
                If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            e.Graphics.DrawString((STRINGA2) & Vir, font, Brushes.Black, 90 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 807)

            ' TextBox*1 forces numeric conversion of the three discount boxes. A
            ' non-numeric box raises an error that jumps to L0, so the remaining totals are not
            ' drawn.
            TOTNETTO = STRINGA2 - TimpMerce + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            ' TOTNETTO is STRINGA2 minus TimpMerce plus the three boxes. With 300, 250 and
            ' TextBox15 = "5", that gives 55.
            STRINGA4 = TagliaDecimali(TOTNETTO.ToString)
            If UBound(Split(TOTNETTO, ",")) = 1 Then
                If STRINGA4.LastIndexOf(",") = STRINGA4.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If STRINGA4.LastIndexOf(",") = STRINGA4.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            ' The shift here uses the full text of TOTNETTO, not the truncated STRINGA4.
            e.Graphics.DrawString((TOTNETTO) & Vir, font, Brushes.Black, 700 - Int(TOTNETTO.ToString.Length) * 5 + Decimali, 807)

            ' The tax total adds the four per-rate tax amounts as they were drawn above.
            IVATOT = T1 + T2 + T3 + T4

            STRINGA5 = TagliaDecimali(IVATOT.ToString)
            'Controllodecimali
            If UBound(Split(IVATOT, ",")) = 1 Then
                If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            e.Graphics.DrawString((IVATOT) & Vir, font, Brushes.Black, 595 - Int(STRINGA5.ToString.Length) * 5 + Decimali, 840)
            Dim TOTFATT As Object
            TOTFATT = TOTNETTO + IVATOT

            ' The grand total drawn comes from DataGridView3 at column 1, row 0.
            TOTFATT = DataGridView3.Item(1, 0).Value
            'Ctrdecimali
            If UBound(Split(TOTFATT, ",")) = 1 Then

                Decimali = 20
                Vir = ""
            Else
                Decimali = 0
                Vir = ",00"
            End If
            e.Graphics.DrawString((TOTFATT) & Vir, font, Brushes.Black, 700 - Int(TOTFATT.ToString.Length) * 5 + Decimali, 840)

            'SCONTOI----------------------------------------------------
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                ' The box text is drawn at a fixed x of 100, so only the padding in Vir affects
                ' the output.
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Vir, font, Brushes.Black, 100, 840)

            ' Same padding rule for the second box, drawn at x 250.
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Vir, font, Brushes.Black, 250, 840)

            ' Same padding rule for the third box, drawn at x 430.
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Decimali = 10
                    Vir = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                        Decimali = 20
                        Vir = "00"
                    Else
                        Vir = ""
                    End If
                End If
            Else
                Decimali = 0
                Vir = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Vir, font, Brushes.Black, 430, 840)

            ' The run is complete. The paging fields are primed so the next print starts at page
            ' 1. NumPagine is Int(1 + n/20 - 0.01): 20 rows give 1, 21 give 2 and 0 give 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0

        Else
            ' Asks for another page. The next call draws the following 20 rows under a page number
            ' one higher.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' This is the normal-path close; L0 checks the state again before closing.
        If ObjConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Both the normal path and the error path reach this point. SQLReader can still be Nothing if the
' error came before the query ran, hence the check.
L0:
        If SQLReader IsNot Nothing AndAlso Not SQLReader.IsClosed Then SQLReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        fontR.Dispose()
        font.Dispose()
        font11.Dispose()
        font1.Dispose()
        font2.Dispose()
        font3.Dispose()
        ' Executing On Error GoTo L0 resets Err, so only errors raised after that statement lead
        ' here.
        If Err.Number <> 0 Then
            ' Resets paging so a later print starts again at page 1. HasMorePages stays at its
            ' default of False, so printing stops.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The line is appended to Error.log in the application's startup folder, stamped with
            ' the day/month/year hour:minute of the local clock.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            ' The normal path leaves here after the shared cleanup.
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Keeps the text up to two digits past the first comma, used to measure width. "7,456" gives
    ''' "7,45" and "7,4" stays "7,4".
    ''' </summary>
    Private Function TagliaDecimali(ByVal Valore As String) As String
        Dim Virgola As Integer = Valore.IndexOf(",")
        ' With no comma, only the first character is returned, so "123" gives "1" and callers
        ' shift by a single character.
        If Virgola < 0 Then Return Valore.Substring(0, 1)
        Return Valore.Substring(0, Math.Min(Valore.Length, Virgola + 3))
    End Function
End Class
