' Draws one page of an invoice each time the print engine raises PrintPage. Every page gets a
' background image, a company header from the first row of the DatiFatture table, customer and
' document fields from the form's controls, and up to 20 item rows from DataGridView1. Only the
' last page adds the totals for the four VAT rates read from Principale and the grand totals.
' Pagination lives in class fields (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe,
' RIGHEfatte) that persist between calls. They must start at ENDC = 0 and NumPagParziale = 1, and
' the last page or the error path at L0 puts them back there for the next print job.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing


Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per printed page until HasMorePages is left False. Each call decides from
    ''' NumPagParziale and NumPagine whether it is drawing an intermediate page or the last one, and
    ''' moves the shared row window forward before drawing rows.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Up to the On Error GoTo below, a failure is ignored and execution continues with the
        ' next line. So a failed connection open or a missing background image does not stop the
        ' page.
        On Error Resume Next
        Dim xFont8 As System.Drawing.Font

        Dim xFont10 As System.Drawing.Font
        Dim xFont11 As System.Drawing.Font
        Dim xFont12 As System.Drawing.Font
        Dim xFont16 As System.Drawing.Font
        Dim xFont7B As System.Drawing.Font
        Dim sSQL As String
        Dim objCommand As New MySqlCommand
        Dim myReader As MySqlDataReader
        Dim objCommand1 As MySqlCommand
        Dim Percorso As String
        Dim Stringa As String
        Dim sDecimali As String

        ' The shared connection is opened only if it is closed, and it is closed again at the end
        ' of every call. So each page reopens it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        Dim iAdddecimal As Integer
        iAdddecimal = 0
        ' Fonts are created on every page and disposed at the end. xFont12 is built at size 10,
        ' the same size as xFont10. xFont16 is created but not drawn with here.
        xFont8 = New System.Drawing.Font("Arial", 8)
        xFont10 = New System.Drawing.Font("Arial", 10)
        xFont11 = New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        xFont12 = New System.Drawing.Font("Arial", 10)
        xFont16 = New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        xFont7B = New System.Drawing.Font("Arial", 7, FontStyle.Bold)


        ' Drawn first so that every later string and image paints over it. It is stretched to 800
        ' x 1200 from the top-left corner of the page.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)


        ' From here on an error jumps straight to L0. That skips the rest of the page, including
        ' the HasMorePages setting; L0 closes the reader and the connection.
        On Error GoTo L0

        ' Only the first row of DatiFatture is read, because Read is called once. If the table is
        ' empty, Read returns False, the Item access that follows throws, and control jumps to L0.
        ' Columns are taken by position, so the table's column order matters: column 1 is the
        ' first header line, 2 and 3 form the street line, 4 to 6 follow "CAP", 7 and 8 follow
        ' "Piva" and "CF", 9 is the health registration number and 10 is the logo file path.
        sSQL = "Select * FROM DatiFatture"
        objCommand1 = New MySqlCommand(sSQL, objConnection)
        myReader = objCommand1.ExecuteReader()
        myReader.Read()
        Percorso = CType(myReader.Item(10), String)
        ' With an existing logo file, the header is drawn in small bold text under a 200 x 100
        ' logo, 10 units apart starting at y 111. Without one, no logo is drawn and the same lines
        ' use the larger 11-point bold font, 25 units apart starting at y 20.
        If IO.File.Exists(Percorso) Then
            ' Image.FromFile keeps the file locked until the image is disposed. That is why it is
            ' released right after drawing.
            Dim LogoImg As Image = Image.FromFile(Percorso)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            LogoImg.Dispose()
            Stringa = myReader.Item(1).ToString
            e.Graphics.DrawString(Stringa, _
                                      xFont7B, _
                                      Brushes.Black, _
                                      40, _
                                      111)

            Stringa = (myReader.Item(2).ToString) & _
                            "   N° " & _
                                            (myReader.Item(3).ToString)
            e.Graphics.DrawString(Stringa, _
                                      xFont7B, _
                                      Brushes.Black, _
                                      40, _
                                      121)
            Stringa = "CAP " & (myReader.Item(4).ToString) & _
                                           " - " & (myReader.Item(5).ToString) & " - " & _
                                           (myReader.Item(6).ToString)
            e.Graphics.DrawString(Stringa, _
                                      xFont7B, _
                                      Brushes.Black, _
                                      40, _
                                      131)

            ' Choice of tax-ID line. When both VAT number and fiscal code are non-blank, both are
            ' printed. When the fiscal code is blank, only "Piva" and column 7 are printed, even
            ' if that is blank too. Otherwise only the fiscal code is printed. TrimEnd removes
            ' trailing spaces only, so a value made only of spaces counts as blank.
            If (myReader.Item(7).ToString.ToString.TrimEnd(" "c) = "") = False And (myReader.Item(8).ToString.ToString.TrimEnd(" "c) = "") = False Then
                Stringa = "Piva " & (myReader.Item(7).ToString) & _
                                                " - CF " & (myReader.Item(8).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont7B, _
                                          Brushes.Black, _
                                          40, _
                                          141)

            ElseIf (myReader.Item(8).ToString.ToString.TrimEnd(" "c) = "") = True Then
                Stringa = "Piva " & (myReader.Item(7).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont7B, _
                                          Brushes.Black, _
                                          40, _
                                          141)
            Else

                Stringa = "CF " & (myReader.Item(8).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont7B, _
                                          Brushes.Black, _
                                          40, _
                                          141)

            End If
            ' Printed only when column 9 is non-empty. This test does not trim, so a value of
            ' spaces still prints the label.
            If (myReader.Item(9).ToString) <> "" Then
                Stringa = "Reg. Sanità N° " & (myReader.Item(9).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont7B, _
                                          Brushes.Black, _
                                          40, _
                                          151)

            End If
        Else

            Stringa = myReader.Item(1).ToString
            e.Graphics.DrawString(Stringa, _
                                      xFont11, _
                                      Brushes.Black, _
                                      40, _
                                      20)

            Stringa = (myReader.Item(2).ToString) & _
                            "   N° " & _
                                            (myReader.Item(3).ToString)
            e.Graphics.DrawString(Stringa, _
                                      xFont11, _
                                      Brushes.Black, _
                                      40, _
                                      45)
            Stringa = "CAP " & (myReader.Item(4).ToString) & _
                                           " - " & (myReader.Item(5).ToString) & _
                                           " - " & (myReader.Item(6).ToString)
            e.Graphics.DrawString(Stringa, _
                                      xFont11, _
                                      Brushes.Black, _
                                      40, _
                                      70)

            ' Same three-way choice as in the logo branch, drawn at y 95 in the larger font.
            If (myReader.Item(7).ToString.ToString.TrimEnd(" "c) = "") = False And (myReader.Item(8).ToString.ToString.TrimEnd(" "c) = "") = False Then
                Stringa = "Piva " & (myReader.Item(7).ToString) & _
                                                " - CF " & (myReader.Item(8).ToString)

                e.Graphics.DrawString(Stringa, _
                                          xFont11, _
                                          Brushes.Black, _
                                          40, _
                                          95)
            ElseIf (myReader.Item(8).ToString.ToString.TrimEnd(" "c) = "") = True Then
                Stringa = "Piva " & (myReader.Item(7).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont11, _
                                          Brushes.Black, _
                                          40, _
                                          95)
            Else

                Stringa = "CF " & (myReader.Item(8).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont11, _
                                          Brushes.Black, _
                                          40, _
                                          95)

            End If

            ' Same rule as in the logo branch: no trimming, so only a truly empty value suppresses
            ' the line.
            If (myReader.Item(9).ToString) <> "" Then
                Stringa = "Reg. Sanità N° " & (myReader.Item(9).ToString)
                e.Graphics.DrawString(Stringa, _
                                          xFont11, _
                                          Brushes.Black, _
                                          40, _
                                          120)

            End If
        End If


        ' The reader must be closed before the connection is closed at the end of the method. On
        ' the error path, L0 closes it instead if it is still open.
        myReader.Close()
        ' END LOGO ANAGRAFICA
        Stringa = (TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text)
        e.Graphics.DrawString(Stringa, _
                                      xFont10, _
                                      Brushes.Black, _
                                      450, _
                                      40)
        ' When CheckBox2 is ticked, "Via " is put in front of the street text. Otherwise the
        ' street is printed exactly as typed.
        If CheckBox2.Checked = True Then
            Stringa = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Stringa = TextBox4.Text & " N° " & TextBox5.Text
        End If

        e.Graphics.DrawString(Stringa, _
                                      xFont10, _
                                      Brushes.Black, _
                                      450, _
                                      60)
        Stringa = (TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")")
        e.Graphics.DrawString(Stringa, _
                                      xFont10, _
                                      Brushes.Black, _
                                      450, _
                                      80)
        ' TextBox8 and TextBox9 share the document line at y 175 with the label, number, date and
        ' page counter. TextBox9 uses the smaller 8-point font.
        Stringa = TextBox8.Text
        e.Graphics.DrawString(Stringa, _
                                      xFont10, _
                                      Brushes.Black, _
                                      505, _
                                      175)
        Stringa = TextBox9.Text
        e.Graphics.DrawString(Stringa, _
                                      xFont8, _
                                      Brushes.Black, _
                                      640, _
                                      175)
        Stringa = "Fattura"
        e.Graphics.DrawString(Stringa, _
                                     xFont10, _
                                     Brushes.Black, _
                                     40, _
                                     175)
        ' The year is the last four characters of the date text in TextBox2, which is also printed
        ' at x 280. A date shorter than four characters makes Substring throw and jumps to L0.
        ' Before 2013 the number is printed without the year. From 2013 on it becomes number/year,
        ' for example "15/2014". Only a ComboBox7 text of exactly one space counts as no suffix.
        ' Any other text, empty included, is added after a further slash.
        If Int(TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)) < 2013 Then
            If ComboBox7.Text <> " " Then
                Stringa = TextBox1.Text & "/" & ComboBox7.Text
            Else
                Stringa = TextBox1.Text
            End If

            e.Graphics.DrawString(Stringa, _
                                         xFont10, _
                                         Brushes.Black, _
                                         210, _
                                         175)
        Else
            If ComboBox7.Text <> " " Then
                Stringa = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4) & "/" & ComboBox7.Text
            Else
                Stringa = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)
            End If

            ' The number is roughly right-aligned by moving left 5 units per character. For
            ' example, "15/2014" has 7 characters and starts at 210 - 35 = 175. The pre-2013
            ' branch draws at a fixed 210 instead.
            e.Graphics.DrawString(Stringa, _
                                        xFont10, _
                                        Brushes.Black, _
                                        210 - Stringa.Length * 5, _
                                        175)

        End If

        Stringa = TextBox2.Text
        e.Graphics.DrawString(Stringa, _
                                     xFont10, _
                                     Brushes.Black, _
                                     280, _
                                     175)

        ' Page counter as current/total, for example "2/3", taken from the shared pagination
        ' fields.
        Stringa = (NumPagParziale & "/" & NumPagine)
        e.Graphics.DrawString(Stringa, _
                                     xFont10, _
                                     Brushes.Black, _
                                     375, _
                                     175)


        Stringa = ComboBox4.Text
        e.Graphics.DrawString(Stringa, _
                                  xFont10, _
                                  Brushes.Black, _
                                  40, _
                                  240)
        ' The "N° sc:" line is drawn only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            Stringa = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Stringa, _
                                           xFont10, _
                                           Brushes.Black, _
                                           40, _
                                           205)
        End If

        If CheckBox3.Checked = True Then
            Stringa = "Iva per Cassa"
            e.Graphics.DrawString(Stringa, _
                                           xFont10, _
                                           Brushes.Black, _
                                           265, _
                                           205)
        End If
        ' The exemption line near the bottom depends on ComboBox6 being visible, not on its value.
        ' TextBox13 is appended after a colon.
        If ComboBox6.Visible = True Then
            Stringa = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Stringa, _
                                          xFont10, _
                                          Brushes.Black, _
                                          40, _
                                          963)

        End If
        ' When CheckBox4 is ticked, the label is drawn and PictureBox7's image is squeezed into a
        ' 50 x 30 box at (200, 1000). The four lines that follow frame that same rectangle.
        If CheckBox4.Checked = True Then
            Stringa = "Prodotto con marcatura"
            e.Graphics.DrawString(Stringa, _
                                       xFont10, _
                                       Brushes.Black, _
                                       40, _
                                       1010)

            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)

            Dim p1 As New Point(200, 1000)
            Dim p2 As New Point(250, 1000)
            Dim p3 As New Point(250, 1030)
            Dim p4 As New Point(200, 1030)
            e.Graphics.DrawLine(Pens.Black, p1, p2)
            e.Graphics.DrawLine(Pens.Black, p2, p3)
            e.Graphics.DrawLine(Pens.Black, p3, p4)
            e.Graphics.DrawLine(Pens.Black, p4, p1)

        End If

        ' Each page covers rows STARTC to ENDC - 1, and ENDC must be 0 when the job starts.
        ' Intermediate pages move the window forward by 20 rows, and the last page runs it to
        ' NumeroRighe. For example, with 45 rows and NumPagine = 3, the pages cover rows 0-19,
        ' 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        ' The guard reduces to RIGHEfatte < NumeroRighe. RIGHEfatte is set to the row just drawn
        ' plus one, so once every grid row has been printed, any further iterations draw nothing.
        For RigaI As Integer = STARTC To ENDC - 1
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                'DESCRIZIONE
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & _
                    DataGridView1.Rows(RigaI).Cells(1).Value, _
                            xFont10, _
                            Brushes.Black, _
                            460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, _
                            280 + (RigaI * 25) - ((NumPagParziale - 1) * 20 * 25))

                End If

                'QTA

                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, _
                              xFont10, _
                              Brushes.Black, _
                              40, _
                              280 + (RigaI * 25) - ((NumPagParziale - 1) * 20 * 25))

                'UM

                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, _
                              xFont10, _
                              Brushes.Black, _
                              148, _
                              280 + (RigaI * 25) - ((NumPagParziale - 1) * 20 * 25))

                'PREZZO UNITARIO IVATO
                If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",", , CompareMethod.Binary), 1) = 1 Then
                    iAdddecimal = 20
                    sDecimali = ""
                Else

                    iAdddecimal = 0
                    sDecimali = ",00"
                End If

                ' A unit price of exactly "0,00" is left blank. "0" or "0,0" is still printed.
                If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then


                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & sDecimali, _
                              xFont10, _
                              Brushes.Black, _
                              580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + iAdddecimal, _
                              280 + (RigaI * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If
                'PREZZO TOT. NO IVA


                If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",", , CompareMethod.Binary), 1) = 1 Then
                    iAdddecimal = 20
                    sDecimali = ""
                Else

                    iAdddecimal = 0
                    sDecimali = ",00"
                End If
                If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & sDecimali, _
                            xFont10, _
                            Brushes.Black, _
                            700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + iAdddecimal, _
                            280 + (RigaI * 25) - ((NumPagParziale - 1) * 20 * 25))

                End If
                ' Records how far printing has got, for the guard above. It is not reset between
                ' pages, only at the end of the job or in L0.
                RIGHEfatte = RigaI + 1

            End If
        Next


        ''STAMPA REGISTRO IVA
        'CALCOLA SCARICO E TOTALE
        If NumPagParziale = NumPagine Then
            'STAMPA LE QTA PER TOTALI
            Dim Iva1 As Double = 0
            Dim Iva2 As Double = 0
            Dim Iva3 As Double = 0
            Dim Iva4 As Double = 0
            Dim ZSCARICO As Double = 0
            Dim ZSCARICO2 As Double = 0
            Dim ZSCARICO3 As Double = 0
            Dim ZSCARICO4 As Double = 0
            Dim Iva0TOT As Double = 0
            Dim Iva1DEDUC As Double = 0
            Dim Iva2DEDUC As Double = 0
            Dim Iva3DEDUC As Double = 0
            Dim Iva4DEDUC As Double = 0
            Dim ZCALCOLATOZ2 As String = ""
            Dim STRINGA6 As String = ""
            Dim STRINGA1 As String
            Dim STRINGA2 As String
            Dim OBJ As Object
            Dim OBJ1 As Double
            Dim ZCALCOLATOZ As String
            Dim STRINGA3 As String
            Dim ZCALCOLATOZ1 As String
            Dim STRINGA4 As String
            Dim STRINGA5 As String
            Dim ZCALCOLATOZ3 As String
            Dim STRINGA7 As String
            Dim ZCALCOLATOZIVATOT As Double


            ' Rows are grouped by comparing cell 6 as text with the four rate texts on Principale.
            ' Cell 5 is added to that rate's taxable amount and cell 7 to its deduction. A row
            ' whose rate text matches none of the four is not counted in any rate total. When two
            ' rate texts are equal, only the first matching Case receives the row.
            For Y As Integer = 0 To DataGridView1.RowCount - 1

                Select Case CStr(DataGridView1.Rows(Y).Cells(6).Value.ToString)
                    Case Principale.IVA1.Text
                        Iva1 = Iva1 + DataGridView1.Rows(Y).Cells(5).Value
                        Iva1DEDUC = Iva1DEDUC + DataGridView1.Rows(Y).Cells(7).Value
                    Case Principale.IVA2.Text
                        Iva2 = Iva2 + DataGridView1.Rows(Y).Cells(5).Value
                        Iva2DEDUC = Iva2DEDUC + DataGridView1.Rows(Y).Cells(7).Value
                    Case Principale.IVA3.Text
                        Iva3 = Iva3 + DataGridView1.Rows(Y).Cells(5).Value
                        Iva3DEDUC = Iva3DEDUC + DataGridView1.Rows(Y).Cells(7).Value
                    Case Principale.IVA4.Text
                        Iva4 = Iva4 + DataGridView1.Rows(Y).Cells(5).Value
                        Iva4DEDUC = Iva4DEDUC + DataGridView1.Rows(Y).Cells(7).Value

                End Select
                Iva0TOT = Iva0TOT + DataGridView1.Rows(Y).Cells(7).Value
                ' ENDC equals NumeroRighe on the last page, so this block runs once, at the final
                ' row, after every row has been added to the sums. The number formatting from here
                ' on assumes the current culture writes a comma as the decimal separator.
                If Y = ENDC - 1 Then

                    ' STRINGA1 keeps the integer part and one decimal digit (123,456 becomes
                    ' "123,4"). It is used only to measure width for the x position. With no
                    ' comma, the whole text is kept. The check below
                    ' reads Iva1 itself, so only a value with one decimal digit gets a "0".
                    STRINGA1 = If(Iva1.ToString.IndexOf(",") < 0, Iva1.ToString, Iva1.ToString.Substring(0, Iva1.ToString.IndexOf(",") + 2))


                    ' SCARICO DELL'IVA

                    If UBound(Split(Iva1, ",", , CompareMethod.Binary), 1) = 1 Then

                        If Iva1.ToString.LastIndexOf(",") = Iva1.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf STRINGA1.LastIndexOf(",") = STRINGA1.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"

                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else

                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    ' Only the first rate's label has ComboBox6's text appended after the percent
                    ' sign. The other three labels show just the rate.
                    e.Graphics.DrawString(Principale.IVA1.Text & "%" & ComboBox6.Text, _
                                             xFont10, _
                                             Brushes.Black, _
                                             97, _
                                             873)

                    e.Graphics.DrawString(Iva1 & sDecimali, _
                                             xFont10, _
                                             Brushes.Black, _
                                             210 - Int(STRINGA1.ToString.Length) * 5 + iAdddecimal, _
                                             873)
                    ' The first rate's tax is never computed. ZSCARICO is set to zero, printed as
                    ' "0,00" at x 295, and contributes 0 to the total tax below.
                    iAdddecimal = 0
                    'SCARICO IVA
                    ZSCARICO = "0,00"
                    e.Graphics.DrawString(ZSCARICO & ",00", _
                                           xFont10, _
                                           Brushes.Black, _
                                           300 - Int(ZSCARICO.ToString.Length) * 5 + iAdddecimal, _
                                           873)

                    ' TOTALI IVA
                    STRINGA2 = If(Iva2.ToString.IndexOf(",") < 0, Iva2.ToString, Iva2.ToString.Substring(0, Iva2.ToString.IndexOf(",") + 2))

                    If UBound(Split(Iva2, ",", , CompareMethod.Binary), 1) = 1 Then

                        If Iva2.ToString.LastIndexOf(",") = Iva2.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf STRINGA2.LastIndexOf(",") = STRINGA2.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"
                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else

                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", _
                                                        xFont10, _
                                                        Brushes.Black, _
                                                        97, _
                                                        895)

                    e.Graphics.DrawString(Iva2 & sDecimali, _
                                                          xFont10, _
                                                          Brushes.Black, _
                                                          210 - Int(STRINGA2.ToString.Length) * 5 + iAdddecimal, _
                                                          895)

                    'SCARICO IVA 2
                    ZSCARICO2 = ((Iva2 - Iva2DEDUC) / 100) * Principale.IVA2.Text
                    ' Rounds to cents with halves going away from zero, for example 0,125 → 0,13.
                    ' The same rounding is done for the third and fourth rates.
                    ZSCARICO2 = Math.Round(ZSCARICO2, 2, MidpointRounding.AwayFromZero)
                    ZCALCOLATOZ = If(ZSCARICO2.ToString.IndexOf(",") < 0, ZSCARICO2.ToString, ZSCARICO2.ToString.Substring(0, ZSCARICO2.ToString.IndexOf(",") + 2))

                    If UBound(Split(ZSCARICO2, ",", , CompareMethod.Binary), 1) = 1 Then

                        If ZSCARICO2.ToString.LastIndexOf(",") = ZSCARICO2.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf ZCALCOLATOZ.LastIndexOf(",") = ZCALCOLATOZ.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"
                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else
                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    e.Graphics.DrawString(ZSCARICO2 & sDecimali, _
                                         xFont10, _
                                         Brushes.Black, _
                                         300 - Int(ZCALCOLATOZ.ToString.Length) * 5 + iAdddecimal, _
                                         895)

                    ' Third rate: taxable amount and tax on the row at y 917, with the same
                    ' formatting rules as the second rate.
                    STRINGA3 = If(Iva3.ToString.IndexOf(",") < 0, Iva3.ToString, Iva3.ToString.Substring(0, Iva3.ToString.IndexOf(",") + 2))

                    If UBound(Split(Iva3, ",", , CompareMethod.Binary), 1) = 1 Then

                        If Iva3.ToString.LastIndexOf(",") = Iva3.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf STRINGA3.LastIndexOf(",") = STRINGA3.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"
                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else

                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", _
                                            xFont10, _
                                            Brushes.Black, _
                                            90, _
                                            917)

                    e.Graphics.DrawString(Iva3 & sDecimali, _
                                             xFont10, _
                                             Brushes.Black, _
                                             210 - Int(STRINGA3.ToString.Length) * 5 + iAdddecimal, _
                                             917)

                    ' SCARICO DELL'IVA

                    ZSCARICO3 = ((Iva3 - Iva3DEDUC) / 100) * Principale.IVA3.Text
                    ZSCARICO3 = Math.Round(ZSCARICO3, 2, MidpointRounding.AwayFromZero)
                    ZCALCOLATOZ1 = If(ZSCARICO3.ToString.IndexOf(",") < 0, ZSCARICO3.ToString, ZSCARICO3.ToString.Substring(0, ZSCARICO3.ToString.IndexOf(",") + 2))

                    If UBound(Split(ZSCARICO3, ",", , CompareMethod.Binary), 1) = 1 Then

                        If ZSCARICO3.ToString.LastIndexOf(",") = ZSCARICO3.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf ZCALCOLATOZ1.LastIndexOf(",") = ZCALCOLATOZ1.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"
                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else

                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    e.Graphics.DrawString(ZSCARICO3 & sDecimali, _
                                             xFont10, _
                                             Brushes.Black, _
                                             300 - Int(ZCALCOLATOZ1.ToString.Length) * 5 + iAdddecimal, _
                                             917)

                    ' Fourth rate: taxable amount and tax on the row at y 939. Its comma test is
                    ' done on the shortened STRINGA4 text, which has the same number of commas as
                    ' Iva4's text.
                    STRINGA4 = If(Iva4.ToString.IndexOf(",") < 0, Iva4.ToString, Iva4.ToString.Substring(0, Iva4.ToString.IndexOf(",") + 2))

                    If UBound(Split(STRINGA4, ",", , CompareMethod.Binary), 1) = 1 Then

                        If Iva4.ToString.LastIndexOf(",") = Iva4.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf STRINGA4.LastIndexOf(",") = STRINGA4.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"
                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else
                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", _
                                             xFont10, _
                                             Brushes.Black, _
                                             90, _
                                               939)

                    e.Graphics.DrawString(Iva4 & sDecimali, _
                                           xFont10, _
                                           Brushes.Black, _
                                           210 - Int(STRINGA4.ToString.Length) * 5 + iAdddecimal, _
                                           939)

                    'SCARICO IVA 4
                    ZSCARICO4 = ((Iva4 - Iva4DEDUC) / 100) * Principale.IVA4.Text
                    ZSCARICO4 = Math.Round(ZSCARICO4, 2, MidpointRounding.AwayFromZero)
                    ZCALCOLATOZ3 = If(ZSCARICO4.ToString.IndexOf(",") < 0, ZSCARICO4.ToString, ZSCARICO4.ToString.Substring(0, ZSCARICO4.ToString.IndexOf(",") + 2))

                    If UBound(Split(ZSCARICO4, ",", , CompareMethod.Binary), 1) = 1 Then

                        If ZSCARICO4.ToString.LastIndexOf(",") = ZSCARICO4.ToString.Length - 2 Then
                            iAdddecimal = 10
                            sDecimali = "0"
                        ElseIf ZCALCOLATOZ3.LastIndexOf(",") = ZCALCOLATOZ3.Length - 1 Then
                            iAdddecimal = 20
                            sDecimali = "00"
                        Else
                            iAdddecimal = 10
                            sDecimali = ""
                        End If
                    Else

                        iAdddecimal = 0
                        sDecimali = ",00"
                    End If
                    e.Graphics.DrawString(ZSCARICO4 & sDecimali, _
                                                        xFont10, _
                                                        Brushes.Black, _
                                                        300 - Int(ZCALCOLATOZ3.ToString.Length) * 5 + iAdddecimal, _
                                                        939)

                End If
            Next
            ' Total deductions over the four rates, drawn at y 807 around x 250. The running sum
            ' built in the loop is replaced here, so rows with an unmatched rate no longer count.
            Iva0TOT = Iva1DEDUC + Iva2DEDUC + Iva3DEDUC + Iva4DEDUC
            STRINGA5 = If(Iva0TOT.ToString.IndexOf(",") < 0, Iva0TOT.ToString, Iva0TOT.ToString.Substring(0, Iva0TOT.ToString.IndexOf(",") + 2))

            If UBound(Split(Iva0TOT, ",", , CompareMethod.Binary), 1) = 1 Then

                If Iva0TOT.ToString.LastIndexOf(",") = Iva0TOT.ToString.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    iAdddecimal = 10
                    sDecimali = ""
                End If
            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If
            e.Graphics.DrawString(Iva0TOT & sDecimali, _
                                                xFont10, _
                                                Brushes.Black, _
                                                250 - Int(STRINGA5.ToString.Length) * 5 + iAdddecimal, _
                                                807)

            ' Sum of the four taxable totals, drawn at the left of the y 807 row near x 90. OBJ is
            ' reused below for the grand total.
            OBJ = CDbl(Iva1 + Iva2 + Iva3 + Iva4)
            ZCALCOLATOZ2 = If(OBJ.ToString.IndexOf(",") < 0, OBJ.ToString, OBJ.ToString.Substring(0, OBJ.ToString.IndexOf(",") + 2))

            If UBound(Split(OBJ, ",", , CompareMethod.Binary), 1) = 1 Then

                If OBJ.ToString.LastIndexOf(",") = OBJ.ToString.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf ZCALCOLATOZ2.LastIndexOf(",") = ZCALCOLATOZ2.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    iAdddecimal = 10
                    sDecimali = ""
                End If
            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If
            e.Graphics.DrawString(OBJ & sDecimali, _
                                                xFont10, _
                                                Brushes.Black, _
                                                90 - Int(ZCALCOLATOZ2.ToString.Length) * 5 + iAdddecimal, _
                                                807)
            ' Net total minus deductions plus the three amounts in TextBox15-17. For example, 1000
            ' - 100 + 20 + 5 + 0,5 = 925,5. CDbl of a non-numeric box fails and jumps to
            ' L0.
            OBJ1 = CDbl(OBJ - Iva0TOT + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text)))
            ' Formatted with the same padding rule. Unlike the other totals, the x shift here uses
            ' the full text length of OBJ1 rather than the shortened STRINGA6.
            STRINGA6 = If(OBJ1.ToString.IndexOf(",") < 0, OBJ1.ToString, OBJ1.ToString.Substring(0, OBJ1.ToString.IndexOf(",") + 2))


            If UBound(Split(OBJ1, ",", , CompareMethod.Binary), 1) = 1 Then

                If OBJ1.ToString.LastIndexOf(",") = OBJ1.ToString.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf STRINGA6.LastIndexOf(",") = STRINGA6.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    iAdddecimal = 10
                    sDecimali = ""
                End If
            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If
            e.Graphics.DrawString(OBJ1 & sDecimali, _
                                              xFont10, _
                                              Brushes.Black, _
                                              700 - Int(OBJ1.ToString.Length) * 5 + iAdddecimal, _
                                              807)
            'totale iva

            ZCALCOLATOZIVATOT = ZSCARICO + ZSCARICO2 + ZSCARICO3 + ZSCARICO4
            STRINGA7 = If(ZCALCOLATOZIVATOT.ToString.IndexOf(",") < 0, ZCALCOLATOZIVATOT.ToString, ZCALCOLATOZIVATOT.ToString.Substring(0, ZCALCOLATOZIVATOT.ToString.IndexOf(",") + 2))

            If UBound(Split(ZCALCOLATOZIVATOT, ",", , CompareMethod.Binary), 1) = 1 Then

                If ZCALCOLATOZIVATOT.ToString.LastIndexOf(",") = ZCALCOLATOZIVATOT.ToString.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf STRINGA7.LastIndexOf(",") = STRINGA7.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    iAdddecimal = 10
                    sDecimali = ""
                End If
            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If
            e.Graphics.DrawString(ZCALCOLATOZIVATOT & sDecimali, _
                                              xFont10, _
                                              Brushes.Black, _
                                              595 - Int(STRINGA7.ToString.Length) * 5 + iAdddecimal, _
                                              840)


            'TOTALE
            OBJ = (OBJ1 + ZCALCOLATOZIVATOT)
            ' The grand total printed at x 700 is the value in column 1 of the first row of
            ' DataGridView3. It is not a value computed in this method. A value with exactly one
            ' comma is printed as is, and anything else gets ",00".
            OBJ = (DataGridView3.Item(1, 0).Value)
            If UBound(Split(OBJ, ",", , CompareMethod.Binary), 1) = 1 Then
                iAdddecimal = 20
                sDecimali = ""
            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If
            e.Graphics.DrawString(OBJ & sDecimali, _
                                                xFont10, _
                                                Brushes.Black, _
                                                700 - Int(OBJ.ToString.Length) * 5 + iAdddecimal, _
                                                840)

            'SCORPORO RIVALSA
            If UBound(Split(TextBox15.Text, ",", , CompareMethod.Binary), 1) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    sDecimali = ""
                End If

            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If


            e.Graphics.DrawString(TextBox15.Text & sDecimali, _
                                                xFont10, _
                                                Brushes.Black, _
                                                100, _
                                                840)
            'RIVALSA IVA
            If UBound(Split(TextBox16.Text, ",", , CompareMethod.Binary), 1) = 1 Then

                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    sDecimali = ""
                End If

            Else

                iAdddecimal = 0
                sDecimali = ",00"
            End If



            e.Graphics.DrawString(TextBox16.Text & sDecimali, _
                                             xFont10, _
                                             Brushes.Black, _
                                             250, _
                                             840)
            'ARROTONDAMENTO

            If UBound(Split(TextBox17.Text, ",", , CompareMethod.Binary), 1) = 1 Then

                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    iAdddecimal = 10
                    sDecimali = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    iAdddecimal = 20
                    sDecimali = "00"
                Else
                    sDecimali = ""
                End If

            Else

                iAdddecimal = 0
                sDecimali = ",00"


            End If
            e.Graphics.DrawString(TextBox17.Text & sDecimali, _
                                              xFont10, _
                                              Brushes.Black, _
                                              430, _
                                              840)
            ' END STAMPA REGISTRO IVA

            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
            RigaI = 0

        Else

            ' Asks the print engine to call this handler again for the next page. Only the page
            ' number moves here; the row window moves at the start of the next call.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' Runs on the normal path; after a jump to L0 the connection is closed there.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Reached both after normal completion (Err.Number is 0, so nothing happens) and after a jump on
' error. On error it shows a message, appends a line to Error.log in the application folder, and
' resets the row and page counters. The log line writes date and time without leading zeros, for
' example 9:05 becomes "9:5". NumeroRighe and NumPagine are not reset here.
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & _
                "Contattare il Fornitore del Software per segnalare l'errore.", , )
            Dim Messaggio As String
            Dim sPercorsoServer As String
            sPercorsoServer = Application.StartupPath & "\" & "Error.log"
            Messaggio = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
                    Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(sPercorsoServer, Messaggio)
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
        End If
        ' Closes the reader only if the jump to L0 happened before it was closed. Both connection
        ' and fonts are released on every path, since every path goes through L0.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        xFont8.Dispose() : xFont10.Dispose() : xFont11.Dispose() : xFont12.Dispose() : xFont16.Dispose() : xFont7B.Dispose()

    End Sub

End Class
