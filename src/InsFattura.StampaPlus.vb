' Draws one page of an invoice each time the print document asks for a page, and is called again
' while it sets HasMorePages. Each page gets a background image, a company header from the first
' row of DatiFatture, the customer and document fields from the form's controls, and the grid
' lines that fall in this page's window. On the last page it also draws the per-rate summary, the
' charges and the totals, then resets the paging counters for the next print run. The counters
' STARTC, ENDC, RigaI, RIGHEfatte, NumPagParziale, NumPagine and NumeroRighe live outside the
' method and carry state from one page to the next. They must hold the values that the last-page
' reset leaves before the first page is printed.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. Pagination depends on the class-level counters above, and the
    ''' method moves them forward by one page window per call.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler switches to GoTo L0, an error is skipped and execution goes on with
        ' the next statement. A failed open or a missing background image therefore does not stop
        ' the page.
        On Error Resume Next

        Dim objCmd As New OleDbCommand
        Dim SupData As Integer
        Dim QuarterPerRow As Integer
        Dim linea As Integer
        Dim Quarter As String
        Dim header10Font, testo11Font As Font
        Dim headerFont, testoFont, infoFont, infoBoldFont As Font
        Dim logoPath As String
        Dim sqlDati As String
        Dim cmdDati As OleDbCommand
        Dim drDati As OleDbDataReader

        ' These are accumulators for the four rate groups: a Cells(5) sum, a Cells(7) sum and a
        ' computed tax per group. They are zeroed again before use on the last page.
        Dim ImponibileIVA1, TotaleIVA1, ImportoParzialeIVA1 As Double
        Dim ImponibileIVA2, TotaleIVA2, ImportoParzialeIVA2 As Double
        Dim ImponibileIVA3, TotaleIVA3, ImportoParzialeIVA3 As Double
        Dim ImponibileIVA4, TotaleIVA4, ImportoParzialeIVA4 As Double
        ' ValoreControllo2 carries the text appended to an amount so that it prints with two
        ' decimals, and SupData carries the matching horizontal nudge.
        Dim ValoreControllo1, ValoreControllo2, ValoreControllo3 As String
        Dim ValoreAccontoIVA2, ValoreAccontoIVA3, ValoreAccontoIVA4 As String
        Dim PagamentoConta As Object
        Dim ValoreConta, ValoreSconto, ValoreImposte As String
        Dim TotaleImposte As Double
        Dim TotaleFattura As Object
        Dim x, i As Integer
        Dim indiceRiga, rigaConta As Integer

        Dim TotaleIvad As Double
        Dim ValoreAcconto As String

        ' Opened here if closed, and closed at the end.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection

        ' SupData is the extra x offset added to right-aligned amounts. A formatting block that
        ' leaves it unset reuses whatever value the previous block left.
        SupData = 0
        ' The fonts are created on every page and disposed at the end of the method on both the
        ' normal path and the error path.
        testoFont = New Font("Arial", 8)
        infoFont = New Font("Arial", 10)
        infoBoldFont = New Font("Arial", 11, FontStyle.Bold)
        header10Font = New Font("Arial", 10)
        headerFont = New Font("Arial", 16, FontStyle.Bold)
        testo11Font = New Font("Arial", 7, FontStyle.Bold)

        ' The background is drawn first at 800 by 1200, so all later text prints over it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any error jumps to L0. That skips the rest of the drawing, and the error
        ' branch there closes the reader and the connection and reports the error.
        On Error GoTo L0

        ' Only the first row is used, and its columns are read by position. Column 10 is a logo
        ' file path, and columns 1 to 9 feed the header lines.
        sqlDati = "Select * FROM DatiFatture"
        cmdDati = New OleDbCommand(sqlDati, objConnection)
        drDati = cmdDati.ExecuteReader()
        ' The result of Read is not checked. On an empty table the read of column 10 raises an
        ' error and jumps to L0.
        drDati.Read()
        logoPath = CType(drDati(10), String)
        ' With a readable logo path, the logo goes at the top left and the header lines go under
        ' it in the small bold font, 10 units apart. Without one, the same lines are drawn larger
        ' from y 20, 25 apart.
        If System.IO.File.Exists(logoPath) Then
            Dim logoImg As System.Drawing.Image = System.Drawing.Image.FromFile(logoPath)
            e.Graphics.DrawImage(logoImg, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so disposing it
            ' right after drawing releases the file.
            logoImg.Dispose()
            Quarter = drDati(1).ToString
            e.Graphics.DrawString(Quarter, testo11Font, Brushes.Black, 40, 111)
            Quarter = drDati(2).ToString & "   N° " & drDati(3).ToString
            e.Graphics.DrawString(Quarter, testo11Font, Brushes.Black, 40, 121)
            Quarter = "CAP " & drDati(4).ToString & " - " & drDati(5).ToString & " - " & drDati(6).ToString
            e.Graphics.DrawString(Quarter, testo11Font, Brushes.Black, 40, 131)
            Quarter = "Piva " & drDati(7).ToString & " - CF " & drDati(8).ToString
            e.Graphics.DrawString(Quarter, testo11Font, Brushes.Black, 40, 141)
            ' The column 9 line is printed only when that column has text.
            If drDati(9).ToString <> "" Then
                Quarter = "Reg. Sanità N° " & drDati(9).ToString
                e.Graphics.DrawString(Quarter, testo11Font, Brushes.Black, 40, 151)
            End If
        Else
            Quarter = drDati(1).ToString
            e.Graphics.DrawString(Quarter, infoBoldFont, Brushes.Black, 40, 20)
            Quarter = drDati(2).ToString & "   N° " & drDati(3).ToString
            e.Graphics.DrawString(Quarter, infoBoldFont, Brushes.Black, 40, 45)
            Quarter = "CAP " & drDati(4).ToString & " - " & drDati(5).ToString & " - " & drDati(6).ToString
            e.Graphics.DrawString(Quarter, infoBoldFont, Brushes.Black, 40, 70)
            Quarter = "Piva " & drDati(7).ToString & " - CF " & drDati(8).ToString
            e.Graphics.DrawString(Quarter, infoBoldFont, Brushes.Black, 40, 95)
            If drDati(9).ToString <> "" Then
                Quarter = "Reg. Sanità N° " & drDati(9).ToString
                e.Graphics.DrawString(Quarter, infoBoldFont, Brushes.Black, 40, 120)
            End If
        End If
        ' The reader is closed here, but the connection stays open until the end of the page.
        drDati.Close()

        ' The customer block starts at x 450. Its first line joins three boxes with spaces.
        Quarter = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 450, 40)

        ' CheckBox2 decides whether the street line gets a "Via " prefix.
        If CheckBox2.Checked Then
            Quarter = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Quarter = TextBox4.Text & " N° " & TextBox5.Text
        End If
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 450, 60)

        Quarter = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 450, 80)

        Quarter = TextBox8.Text
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 505, 175)

        Quarter = TextBox9.Text
        e.Graphics.DrawString(Quarter, testoFont, Brushes.Black, 640, 175)

        Quarter = "Fattura"
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 40, 175)

        ' This branch keys on the last four characters of TextBox2 read as a number, compared with
        ' 2013. A text shorter than four characters, or non-numeric, raises an error and jumps to
        ' L0.
        If Int(TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)) < 2013 Then
            If ComboBox7.Text <> " " Then
                ' A single space in ComboBox7 counts as no suffix. Otherwise the suffix is
                ' appended after a slash.
                Quarter = TextBox1.Text & "/" & ComboBox7.Text
            Else
                Quarter = TextBox1.Text
            End If
            e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 210, 175)
        Else
            If ComboBox7.Text <> " " Then
                ' In this branch the number also carries the four characters from TextBox2, for
                ' example "15/2014" or "15/2014/A".
                Quarter = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4) & "/" & ComboBox7.Text
            Else
                Quarter = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)
            End If
            ' The x position shrinks by 5 per character, so the text roughly ends at x 210. For
            ' example, "15/2014" has 7 characters, giving x = 210 - 35 = 175.
            e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 210 - (Quarter.Length * 5), 175)
        End If

        Quarter = TextBox2.Text
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 280, 175)

        ' Prints the current page over the total, such as "2/3".
        Quarter = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 375, 175)

        Quarter = ComboBox4.Text
        e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
            Quarter = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 40, 205)
        End If

        ' The exemption line at y 963 is printed only while ComboBox6 is visible.
        If ComboBox6.Visible = True Then
            Quarter = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Quarter, infoFont, Brushes.Black, 40, 963)
        End If

        ' The page window covers line indexes from STARTC up to but not including ENDC. It starts
        ' where the previous page ended. With 20 lines per page, page 2 covers 20 to 39, and the
        ' last page stops at NumeroRighe.
        If NumPagParziale = NumPagine Then

            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' linea counts printed lines and RigaI counts grid rows. The y position is 280 + linea*25
        ' - (page-1)*RigheAssegnatePerPagina*25, so each page's first line lands at y 280. For
        ' example, page 2 with 20 lines per page and linea 20 gives 280 + 500 - 500 = 280.
        For linea = STARTC To ENDC - 1

            ' A row is drawn only while fewer lines have been printed than NumeroRighe. When this
            ' test fails, RigaI still moves on below.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value(), infoFont, Brushes.Black, 40, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))

                '1
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value(), infoFont, Brushes.Black, 148, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                    '2
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        SupData = 20
                        ValoreControllo2 = ""
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If

                    ' An amount whose text is exactly "0,00" is left blank.
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value() & ValoreControllo2, infoFont, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + SupData, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                    End If

                    '3
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        SupData = 20
                        ValoreControllo2 = ""
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value() & ValoreControllo2, infoFont, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + SupData, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                    End If

                    ' This line count must grow as the counting at the end of the last page does,
                    ' so that the RIGHEfatte test stays in step with NumeroRighe.
                    RIGHEfatte = RIGHEfatte + 1
                Else

                    ' Lines needed for a long description. With 71 characters, Int(70/35)+1 = 3
                    ' lines of up to 35.
                    QuarterPerRow = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / 35) + 1

                    x = 0
                    ' Each pass draws one 35-character chunk. After every full chunk, linea is
                    ' advanced inside the loop. Visual Basic continues the outer For from the
                    ' changed value, so the chunks use up lines of the page window, and the
                    ' amounts below land on the last chunk's line.
                    For i = 0 To QuarterPerRow - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (i + 1) * 35 Then
                            x = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * i, x), infoFont, Brushes.Black, 148, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                            linea = linea + 1
                        Else
                            ' The final chunk takes whatever remains. For 71 characters the chunks
                            ' are 0 to 34, 35 to 69, and then 1 character, since 71 - 70 = 1.
                            x = (DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length) - (i * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * i, x), infoFont, Brushes.Black, 148, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))

                        End If
                    Next
                    ' The line count grows by the number of chunks, which matches the per-row
                    ' count used for NumeroRighe.
                    RIGHEfatte = RIGHEfatte + QuarterPerRow
                    '2
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        SupData = 20
                        ValoreControllo2 = ""
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value() & ValoreControllo2, infoFont, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + SupData, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                    End If

                    '3
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        SupData = 20
                        ValoreControllo2 = ""
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value() & ValoreControllo2, infoFont, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + SupData, 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                    End If
                End If

                ' Cells 0 and 1 are drawn together, right-aligned near x 460 by the length of cell
                ' 1. They are skipped when cell 1 is "0".
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value(), infoFont, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + linea * 25 - ((NumPagParziale - 1) * (RigheAssegnatePerPagina) * 25))
                End If

            End If
            ' RigaI moves one row per outer pass. A row with three chunks uses linea values 0, 1
            ' and 2 but only one RigaI step.
            RigaI = RigaI + 1
        Next

        ' The rate summary and the totals are drawn only on the last page, and they sum over the
        ' whole grid, not just this page's rows.
        If NumPagParziale = NumPagine Then
            ImponibileIVA1 = 0 : ImponibileIVA2 = 0 : ImponibileIVA3 = 0 : ImponibileIVA4 = 0
            ImportoParzialeIVA1 = 0 : ImportoParzialeIVA2 = 0 : ImportoParzialeIVA3 = 0 : ImportoParzialeIVA4 = 0
            TotaleIvad = 0 : TotaleIVA1 = 0 : TotaleIVA2 = 0 : TotaleIVA3 = 0 : TotaleIVA4 = 0
            ValoreConta = "" : ValoreSconto = ""


            'IVA//////////////////////////////////////

            For indiceRiga = 0 To (DataGridView1.RowCount - 1)
                ' Rows are grouped by matching the text of Cells(6) against the four rate texts on
                ' Principale. A row that matches none adds to no group.
                Select Case (DataGridView1.Rows(indiceRiga).Cells(6).Value.ToString)
                    Case Principale.IVA1.Text
                        ImponibileIVA1 = ImponibileIVA1 + DataGridView1.Rows(indiceRiga).Cells(5).Value
                        TotaleIVA1 = TotaleIVA1 + DataGridView1.Rows(indiceRiga).Cells(7).Value
                    Case Principale.IVA2.Text
                        ImponibileIVA2 = ImponibileIVA2 + DataGridView1.Rows(indiceRiga).Cells(5).Value
                        TotaleIVA2 = TotaleIVA2 + DataGridView1.Rows(indiceRiga).Cells(7).Value
                    Case Principale.IVA3.Text
                        ImponibileIVA3 = ImponibileIVA3 + DataGridView1.Rows(indiceRiga).Cells(5).Value
                        TotaleIVA3 = TotaleIVA3 + DataGridView1.Rows(indiceRiga).Cells(7).Value
                    Case Principale.IVA4.Text
                        ImponibileIVA4 = ImponibileIVA4 + DataGridView1.Rows(indiceRiga).Cells(5).Value
                        TotaleIVA4 = TotaleIVA4 + DataGridView1.Rows(indiceRiga).Cells(7).Value
                End Select
                ' This running sum is replaced after the loop by the sum of the four groups, so
                ' rows matching no rate do not count in the printed figure.
                TotaleIvad = TotaleIvad + DataGridView1.Rows(indiceRiga).Cells(7).Value
                ' The table is drawn only on the final pass, after every row has been added. An
                ' empty grid draws no rate table.
                If indiceRiga = (DataGridView1.RowCount - 1) Then

                    ' The text is cut to one digit after the comma and is used only to measure
                    ' width. This formatting assumes the current culture writes a comma as the
                    ' decimal separator.
                    ValoreAcconto = If(ImponibileIVA1.ToString.IndexOf(",") < 0, ImponibileIVA1.ToString, (ImponibileIVA1.ToString.Substring(0, ImponibileIVA1.ToString.IndexOf(",") + 2)))

                    ' One decimal digit gets "0" appended with a nudge of 10, and no comma gets
                    ' ",00" appended. With 12,5, the measure "12,5" has 4 characters, so "12,50"
                    ' is drawn at 210 - 20 + 10 = 200. With 12, "12,00" is drawn at 210 - 10 =
                    ' 200.
                    If UBound(Split(ImponibileIVA1, ",")) = 1 Then
                        If ImponibileIVA1.ToString.LastIndexOf(",") = (ImponibileIVA1.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreAcconto.LastIndexOf(",") = (ValoreAcconto.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If

                    ' The first rate's label also carries the ComboBox6 text, and its tax column
                    ' is fixed rather than computed.
                    e.Graphics.DrawString(Principale.IVA1.Text & "%" & ComboBox6.Text, infoFont, Brushes.Black, 97, 873)
                    e.Graphics.DrawString(ImponibileIVA1 & ValoreControllo2, infoFont, Brushes.Black, 210 - (Int(ValoreAcconto.ToString.Length) * 5) + SupData, 873)
                    SupData = 0
                    ' Assigning "0,00" to the Double leaves zero, so "0,00" is drawn at 300 - 5 =
                    ' 295, and zero is what enters the tax total.
                    ImportoParzialeIVA1 = "0,00"
                    e.Graphics.DrawString(ImportoParzialeIVA1 & ",00", infoFont, Brushes.Black, 300 - (Int(ImportoParzialeIVA1.ToString.Length) * 5) + SupData, 873)
                    ValoreAccontoIVA2 = If(ImponibileIVA2.ToString.IndexOf(",") < 0, ImponibileIVA2.ToString, (ImponibileIVA2.ToString.Substring(0, ImponibileIVA2.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ImponibileIVA2, ",")) = 1 Then

                        If ImponibileIVA2.ToString.LastIndexOf(",") = (ImponibileIVA2.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreAccontoIVA2.LastIndexOf(",") = (ValoreAccontoIVA2.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA2.Text & "%", infoFont, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ImponibileIVA2 & ValoreControllo2, infoFont, Brushes.Black, 210 - (Int(ValoreAccontoIVA2.ToString.Length) * 5) + SupData, 895)
                    ' Tax is the group's Cells(5) sum minus its Cells(7) sum, divided by 100 and
                    ' multiplied by the rate text, then rounded to cents with halves away from
                    ' zero. For example, (200 - 20) / 100 * 22 = 39,6, which prints as "39,60".
                    ImportoParzialeIVA2 = (ImponibileIVA2 - TotaleIVA2) / 100 * Principale.IVA2.Text
                    ImportoParzialeIVA2 = Math.Round(ImportoParzialeIVA2, 2, MidpointRounding.AwayFromZero)
                    ' The truncated text sets the width for right-aligning the tax at x 300.
                    Dim ValoreAccontoImponibileIVA2 As String = If(ImportoParzialeIVA2.ToString.IndexOf(",") < 0, ImportoParzialeIVA2.ToString, ImportoParzialeIVA2.ToString.Substring(0, ImportoParzialeIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImportoParzialeIVA2, ",")) = 1 Then
                        If ImportoParzialeIVA2.ToString.LastIndexOf(",") = (ImportoParzialeIVA2.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreAccontoImponibileIVA2.LastIndexOf(",") = (ValoreAccontoImponibileIVA2.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If
                    e.Graphics.DrawString(ImportoParzialeIVA2 & ValoreControllo2, infoFont, Brushes.Black, 300 - (Int(ValoreAccontoImponibileIVA2.ToString.Length) * 5) + SupData, 895)

                    ValoreAccontoIVA3 = If(ImponibileIVA3.ToString.IndexOf(",") < 0, ImponibileIVA3.ToString, (ImponibileIVA3.ToString.Substring(0, ImponibileIVA3.ToString.IndexOf(",") + 2)))
                    If UBound(Split(ImponibileIVA3, ",")) = 1 Then
                        If ImponibileIVA3.ToString.LastIndexOf(",") = (ImponibileIVA3.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreAccontoIVA3.LastIndexOf(",") = (ValoreAccontoIVA3.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If
                    ' The labels for rates 3 and 4 start at x 90, while those for rates 1 and 2
                    ' start at x 97.
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", infoFont, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(ImponibileIVA3 & ValoreControllo2, infoFont, Brushes.Black, 210 - (Int(ValoreAccontoIVA3.ToString.Length) * 5) + SupData, 917)
                    ImportoParzialeIVA3 = (ImponibileIVA3 - TotaleIVA3) / 100 * Principale.IVA3.Text
                    ImportoParzialeIVA3 = Math.Round(ImportoParzialeIVA3, 2, MidpointRounding.AwayFromZero)
                    ValoreControllo1 = If(ImportoParzialeIVA3.ToString.IndexOf(",") < 0, ImportoParzialeIVA3.ToString, ImportoParzialeIVA3.ToString.Substring(0, ImportoParzialeIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImportoParzialeIVA3, ",")) = 1 Then
                        If ImportoParzialeIVA3.ToString.LastIndexOf(",") = (ImportoParzialeIVA3.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreControllo1.LastIndexOf(",") = (ValoreControllo1.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If
                    e.Graphics.DrawString(ImportoParzialeIVA3 & ValoreControllo2, infoFont, Brushes.Black, 300 - (Int(ValoreControllo1.ToString.Length) * 5) + SupData, 917)

                    ValoreAccontoIVA4 = If(ImponibileIVA4.ToString.IndexOf(",") < 0, ImponibileIVA4.ToString, (ImponibileIVA4.ToString.Substring(0, ImponibileIVA4.ToString.IndexOf(",") + 2)))
                    ' The truncated text keeps the comma, so splitting it gives the same comma
                    ' count as splitting the full value.
                    If UBound(Split(ValoreAccontoIVA4, ",")) = 1 Then
                        If ImponibileIVA4.ToString.LastIndexOf(",") = (ImponibileIVA4.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreAccontoIVA4.LastIndexOf(",") = (ValoreAccontoIVA4.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", infoFont, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(ImponibileIVA4 & ValoreControllo2, infoFont, Brushes.Black, 210 - (Int(ValoreAccontoIVA4.ToString.Length) * 5) + SupData, 939)
                    ImportoParzialeIVA4 = (ImponibileIVA4 - TotaleIVA4) / 100 * Principale.IVA4.Text
                    ImportoParzialeIVA4 = Math.Round(ImportoParzialeIVA4, 2, MidpointRounding.AwayFromZero)
                    ValoreControllo3 = If(ImportoParzialeIVA4.ToString.IndexOf(",") < 0, ImportoParzialeIVA4.ToString, ImportoParzialeIVA4.ToString.Substring(0, ImportoParzialeIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImportoParzialeIVA4, ",")) = 1 Then
                        If ImportoParzialeIVA4.ToString.LastIndexOf(",") = (ImportoParzialeIVA4.ToString.Length - 2) Then
                            SupData = 10
                            ValoreControllo2 = "0"
                        ElseIf ValoreControllo3.LastIndexOf(",") = (ValoreControllo3.Length - 1) Then
                            SupData = 20
                            ValoreControllo2 = "00"
                        Else
                            ValoreControllo2 = ""
                        End If
                    Else
                        SupData = 0
                        ValoreControllo2 = ",00"
                    End If
                    e.Graphics.DrawString(ImportoParzialeIVA4 & ValoreControllo2, infoFont, Brushes.Black, 300 - (Int(ValoreControllo3.ToString.Length) * 5) + SupData, 939)
                End If
            Next

            'IVA////////////////////////////////////////

            TotaleIvad = TotaleIVA1 + TotaleIVA2 + TotaleIVA3 + TotaleIVA4

            ' TotalePagato is only the width measure for right-aligning this total near x 250 at y
            ' 807.
            Dim TotalePagato As String = If(TotaleIvad.ToString.IndexOf(",") < 0, TotaleIvad.ToString, TotaleIvad.ToString.Substring(0, TotaleIvad.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleIvad, ",")) = 1 Then
                If TotaleIvad.ToString.LastIndexOf(",") = (TotaleIvad.ToString.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf TotalePagato.LastIndexOf(",") = (TotalePagato.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If

            e.Graphics.DrawString(TotaleIvad & ValoreControllo2, infoFont, Brushes.Black, 250 - (Int(TotalePagato.ToString.Length) * 5) + SupData, 807)

            ' The Object holds the Double sum of the four taxable groups. It is printed
            ' right-aligned near x 90 on the same row.
            PagamentoConta = ImponibileIVA1 + ImponibileIVA2 + ImponibileIVA3 + ImponibileIVA4

            ValoreConta = If(PagamentoConta.ToString.IndexOf(",") < 0, PagamentoConta.ToString, (PagamentoConta.ToString.Substring(0, PagamentoConta.ToString.IndexOf(",") + 2)))

            If UBound(Split(PagamentoConta, ",")) = 1 Then
                If PagamentoConta.ToString.LastIndexOf(",") = (PagamentoConta.ToString.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf ValoreConta.LastIndexOf(",") = (ValoreConta.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If
            e.Graphics.DrawString(PagamentoConta & ValoreControllo2, infoFont, Brushes.Black, 90 - (Int(ValoreConta.ToString.Length) * 5) + SupData, 807)

            Dim PagamentoConta2 As Double

            ' Multiplying by 1 forces the three text boxes to numbers. A non-numeric box
            ' raises an error and jumps to L0. The result is the taxable total minus the Cells(7)
            ' total plus the three charges.
            PagamentoConta2 = PagamentoConta - TotaleIvad + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            ' ValoreSconto follows the same one-decimal cut, and its ending picks the suffix for
            ' the net amount.
            ValoreSconto = If(PagamentoConta2.ToString.IndexOf(",") < 0, PagamentoConta2.ToString, PagamentoConta2.ToString.Substring(0, PagamentoConta2.ToString.IndexOf(",") + 2))
            If UBound(Split(PagamentoConta2, ",")) = 1 Then
                If PagamentoConta2.ToString.LastIndexOf(",") = (PagamentoConta2.ToString.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf ValoreSconto.LastIndexOf(",") = (ValoreSconto.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If
            ' The net amount is right-aligned near x 700, using the length of its full text.
            e.Graphics.DrawString(PagamentoConta2 & ValoreControllo2, infoFont, Brushes.Black, 700 - (Int(PagamentoConta2.ToString.Length) * 5) + SupData, 807)

            ' Total tax adds the four group taxes, where the first group contributes zero.
            TotaleImposte = ImportoParzialeIVA1 + ImportoParzialeIVA2 + ImportoParzialeIVA3 + ImportoParzialeIVA4
            ValoreImposte = If(TotaleImposte.ToString.IndexOf(",") < 0, TotaleImposte.ToString, TotaleImposte.ToString.Substring(0, TotaleImposte.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleImposte, ",")) = 1 Then
                If TotaleImposte.ToString.LastIndexOf(",") = (TotaleImposte.ToString.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf ValoreImposte.LastIndexOf(",") = (ValoreImposte.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If
            e.Graphics.DrawString(TotaleImposte & ValoreControllo2, infoFont, Brushes.Black, 595 - (Int(ValoreImposte.ToString.Length) * 5) + SupData, 840)

            TotaleFattura = PagamentoConta2 + TotaleImposte
            ' The printed invoice total is the cell at column 1, row 0 of DataGridView3, and that
            ' value replaces the sum on the line above.
            TotaleFattura = DataGridView3.Item(1, 0).Value

            ' The total uses the simpler rule: one comma means print it as it is with a nudge of
            ' 20, otherwise append ",00".
            If UBound(Split(TotaleFattura, ",")) = 1 Then
                SupData = 20
                ValoreControllo2 = ""
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If
            e.Graphics.DrawString(TotaleFattura & ValoreControllo2, infoFont, Brushes.Black, 700 - (Int(TotaleFattura.ToString.Length) * 5) + SupData, 840)

            ' The three charges are printed as typed, from fixed x positions of 100, 250 and 430,
            ' with only the suffix padding to two decimals. A text ending in a comma gets "00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & ValoreControllo2, infoFont, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & ValoreControllo2, infoFont, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 2) Then
                    SupData = 10
                    ValoreControllo2 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 1) Then
                    SupData = 20
                    ValoreControllo2 = "00"
                Else
                    ValoreControllo2 = ""
                End If
            Else
                SupData = 0
                ValoreControllo2 = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & ValoreControllo2, infoFont, Brushes.Black, 430, 840)
            ' Stopping here ends the print job after this page.
            e.HasMorePages = False

            ' Resets the counters for the next print run and recounts NumeroRighe from the grid
            ' using the same chunk rule as the page loop.
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : NumeroRighe = 0
            For rigaConta = 0 To DataGridView1.Rows.Count - 1
                ' Each grid row counts one line per started group of 35 characters, at least one.
                ' A 40-character description counts 2.
                NumeroRighe = NumeroRighe + (Fix((DataGridView1.Rows(rigaConta).Cells(3).Value.ToString.Length - 1) / (35)) + 1)
            Next
            ' This rounds up to whole pages for typical counts. With 20 lines per page, 40 lines
            ' give Int(2,99) = 2 pages and 41 lines give Int(3,04) = 3. Zero lines give 0.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0 : RigaI = 0
        Else
            ' The print document raises PrintPage again, and STARTC, ENDC, RigaI and RIGHEfatte
            ' carry on from where this page stopped.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If

        ' On success the connection is closed here and execution falls into L0 with Err.Number at
        ' zero, so only the font disposal runs.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        ' The error path shows a message, appends a log line, closes what is open and resets
        ' paging.
        If (Err.Number <> 0) Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrorFilePath As String = Application.StartupPath & "\Error.log"
            ' Each log entry records day/month/year, hour and minute, the error number, Err.Erl,
            ' the form name and the description, and ends with a line break.
            IO.File.AppendAllText(ErrorFilePath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If drDati IsNot Nothing AndAlso Not drDati.IsClosed Then drDati.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Paging restarts at page 1 on the next print, but NumeroRighe and NumPagine keep
            ' their current values.
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
        Else
        End If
        ' Disposing the fonts here covers both the success path and the error path, since both
        ' reach this point.
        testoFont.Dispose() : infoFont.Dispose() : infoBoldFont.Dispose() : header10Font.Dispose() : headerFont.Dispose() : testo11Font.Dispose()

    End Sub

End Class
