' Draws one page of an invoice each time the PrintPage event fires, reading the issuer's header
' from the first DatiFatture row and the customer, number, date and line items from the form's
' controls and DataGridView1. Paging state lives in class fields: STARTC and ENDC bound the slot
' range for the page, RigaI is the next grid row, RIGHEfatte counts printed lines, and
' NumPagParziale is compared with NumPagine to decide whether this is the last page. Only the last
' page prints the rate summary and totals, then resets those fields and recomputes NumeroRighe and
' NumPagine so a following print starts again at page 1. Errors jump to L0, which logs them and
' resets the paging fields.
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Partial Public Class zInsFattura
 
#Region "Funzioni Proprie"
    ''' <summary>
    ''' Each call prints exactly one page and sets e.HasMorePages; which page and which rows are
    ''' printed comes from NumPagParziale, STARTC, ENDC and RigaI as the previous call left them, so
    ''' pages must be printed in order within one print job.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo below, errors are skipped silently, so a failure opening the
        ' connection or drawing the background does not stop the page; that On Error statement
        ' clears Err, so such skipped errors never reach the report at L0.
        On Error Resume Next
        Dim CarS As Integer
        Dim CarD As String
        Dim cmd2 As MySqlCommand
        Dim myReader As MySqlDataReader
        Dim cmd1 As New MySqlCommand
        Dim FontMont, FontNorm, FontInd, FontInt, FontTit, FontAgen As Font
        Dim ImpTerzi, TotPagato As Double
        Dim RowN As Integer
        Dim PercIVA1, PercIVA2, PercIVA3, PercIVA4 As Double
        Dim IVA1, IVA2, IVA3, IVA4 As Double
        Dim y, x As Integer
        Dim SplittaTesto, SplittaRighe As Integer
        Dim BeginLine As String
        Dim b As String
        Dim s As String
        Dim PercFine As Double
        Dim ArrotPerd As Double
        Dim Immondizia As Double
        Dim Totale As Object

        ' The connection is opened here when needed and closed again either before L0 or in the
        ' error block, so each page opens and closes it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd1.Connection = objConnection

        CarS = 00
        FontNorm = New Font("Arial", 8)
        FontInd = New Font("Arial", 10)
        FontInt = New Font("Arial", 11, FontStyle.Bold)
        FontMont = New Font("Arial", 10)
        FontTit = New Font("Arial", 16, FontStyle.Bold)
        FontAgen = New Font("Arial", 7, FontStyle.Bold)

        ' The background image is stretched to 800 by 1200 units and drawn first, so every string
        ' drawn afterwards lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        On Error GoTo L0
        cmd2 = New MySqlCommand("Select * FROM DatiFatture", objConnection)
        ' Only the first row of DatiFatture is read; column 10 holds a logo file path and columns
        ' 1 to 9 the issuer's name, address, postal code, tax codes and registration number.
        myReader = cmd2.ExecuteReader()
        myReader.Read()
        b = myReader(10)
        ' With a logo file present, the issuer lines go below it in the 7-point font; without one
        ' they take the logo's place in the 11-point font, so both branches print the same fields
        ' at different positions.
        If System.IO.File.Exists(b) = True Then
            Dim LogoImg As Image = Image.FromFile(b)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            LogoImg.Dispose()

            s = myReader(1).ToString
            e.Graphics.DrawString(s, FontAgen, Brushes.Black, 40, 111)
            s = myReader(2).ToString & "   " & "N° " & myReader(3).ToString
            e.Graphics.DrawString(s, FontAgen, Brushes.Black, 40, 121)
            s = "CAP " & myReader(4).ToString & " - " & myReader(5).ToString & " - " & myReader(6).ToString
            e.Graphics.DrawString(s, FontAgen, Brushes.Black, 40, 131)
            ' Both tax codes are printed when both are non-blank; otherwise only one is printed,
            ' and when both are blank the line reads "Piva " alone.
            If myReader(7).ToString.ToString.TrimEnd(" ") <> "" And myReader(8).ToString.ToString.TrimEnd(" ") <> "" Then
                s = "Piva " & myReader(7).ToString & " - " & "CF " & myReader(8).ToString
            Else
                If myReader(8).ToString.ToString.TrimEnd(" ") = "" Then
                    s = "Piva " & myReader(7).ToString
                Else
                    s = "CF " & myReader(8).ToString
                End If
            End If
            e.Graphics.DrawString(s, FontAgen, Brushes.Black, 40, 141)

            If myReader(9).ToString <> "" Then
                s = "Reg. Sanità N° " & myReader(9).ToString
                e.Graphics.DrawString(s, FontAgen, Brushes.Black, 40, 151)
            End If
        Else
            s = myReader(1).ToString : e.Graphics.DrawString(s, FontInt, Brushes.Black, 40, 20)
            s = myReader(2).ToString & "   " & "N° " & myReader(3).ToString
            e.Graphics.DrawString(s, FontInt, Brushes.Black, 40, 45)
            s = "CAP " & myReader(4).ToString & " - " & myReader(5).ToString & " - " & myReader(6).ToString : e.Graphics.DrawString(s, FontInt, Brushes.Black, 40, 70)

            If myReader(7).ToString.ToString.TrimEnd(" ") <> "" And myReader(8).ToString.ToString.TrimEnd(" ") <> "" Then
                s = "Piva " & myReader(7).ToString & " - " & "CF " & myReader(8).ToString
            Else
                If myReader(8).ToString.ToString.TrimEnd(" ") = "" Then
                    s = "Piva " & myReader(7).ToString
                Else
                    s = "CF " & myReader(8).ToString
                End If
            End If

            e.Graphics.DrawString(s, FontInt, Brushes.Black, 40, 95)

            If myReader(9).ToString <> "" Then
                s = "Reg. Sanità N° " & myReader(9).ToString
                e.Graphics.DrawString(s, FontInt, Brushes.Black, 40, 120)
            End If
        End If
        myReader.Close()

        ' Customer name and address block at x 450; CheckBox2 decides whether "Via " is put before
        ' the street.
        s = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(s, FontInd, Brushes.Black, 450, 40)
        If CheckBox2.Checked = True Then
            s = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            s = TextBox4.Text & " N° " & TextBox5.Text
        End If
        e.Graphics.DrawString(s, FontInd, Brushes.Black, 450, 60)
        s = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")" : e.Graphics.DrawString(s, FontInd, Brushes.Black, 450, 80)
        s = TextBox8.Text : e.Graphics.DrawString(s, FontInd, Brushes.Black, 505, 175)
        s = TextBox9.Text : e.Graphics.DrawString(s, FontNorm, Brushes.Black, 640, 175)

        s = "Fattura" : e.Graphics.DrawString(s, FontInd, Brushes.Black, 40, 175)
        ' The year is the last four characters of TextBox2; text shorter than four characters or
        ' not numeric raises an error and jumps to L0. Before 2013 the number is printed without
        ' the year; from 2013 the year is added and the string moves left 5 units per character,
        ' so "12/2014" (7 characters) starts at x 175. ComboBox7 holding a single space means no
        ' suffix is appended.
        If Int(TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)) < 2013 Then
            If ComboBox7.Text <> " " Then
                s = TextBox1.Text & "/" & ComboBox7.Text : e.Graphics.DrawString(s, FontInd, Brushes.Black, 210, 175)
            Else
                s = TextBox1.Text : e.Graphics.DrawString(s, FontInd, Brushes.Black, 210, 175)
            End If
        Else
            If ComboBox7.Text <> " " Then
                s = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4) & "/" & ComboBox7.Text
            Else
                s = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)
            End If
            e.Graphics.DrawString(s, FontInd, Brushes.Black, 210 - (s.Length * 5), 175)
        End If

        s = TextBox2.Text : e.Graphics.DrawString(s, FontInd, Brushes.Black, 280, 175)

        ' Current page over total pages, both taken from the class fields.
        s = NumPagParziale & "/" & NumPagine : e.Graphics.DrawString(s, FontInd, Brushes.Black, 375, 175)

        s = ComboBox4.Text : e.Graphics.DrawString(s, FontInd, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
            s = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(s, FontInd, Brushes.Black, 40, 205)
        End If

        If CheckBox3.Checked = True Then
            s = "Iva per Cassa"
            e.Graphics.DrawString(s, FontInd, Brushes.Black, 265, 205)
        End If

        ' The exemption line at y 963 appears only while ComboBox6 is visible, combining its text
        ' with TextBox13.
        If ComboBox6.Visible = True Then
            s = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text : e.Graphics.DrawString(s, FontInd, Brushes.Black, 40, 963)
        End If

        ' When CheckBox4 is ticked, the PictureBox7 image is drawn in a 50 by 30 box at (200,
        ' 1000) and framed by four lines along the same edges.
        If CheckBox4.Checked = True Then
            s = "Prodotto con marcatura" : e.Graphics.DrawString(s, FontInd, Brushes.Black, 40, 1010)
            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)
            Dim firstBox = New Point(200, 1000)
            Dim secondBox = New Point(250, 1000)
            Dim threeBox = New Point(250, 1030)
            Dim fourBox = New Point(200, 1030)
            e.Graphics.DrawLine(Pens.Black, firstBox, secondBox)
            e.Graphics.DrawLine(Pens.Black, secondBox, threeBox)
            e.Graphics.DrawLine(Pens.Black, threeBox, fourBox)
            e.Graphics.DrawLine(Pens.Black, fourBox, firstBox)
        End If

        ' Slots run on across pages: each page starts where the previous one ended, and the last
        ' page ends at NumeroRighe. With 20 slots per page and 45 lines, page 1 covers slots 0 to
        ' 19, page 2 covers 20 to 39 and page 3 covers 40 to 44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' y is a slot number counted over the whole invoice; subtracting (page - 1) times
        ' slots-per-page times 25 maps it onto this page, so slot 25 on page 2 with 20 slots per
        ' page is drawn at 280 + 625 - 500 = 405. The wrap branch advances y itself, so a long
        ' description uses several slots and fewer grid rows fit on the page.
        For y = STARTC To ENDC - 1
            ' RIGHEfatte counts lines already printed across pages; once it reaches NumeroRighe no
            ' more text is drawn, though RigaI still advances for the remaining slots.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, FontInd, Brushes.Black, 40, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, FontInd, Brushes.Black, 148, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' An amount with exactly one comma already has decimals and is shifted 20
                    ' units right; without a comma ",00" is appended and no shift is applied.
                    ' Subtracting 5 units per character right-aligns roughly: "12,50" goes to 580
                    ' - 25 + 20 = 575, and "12" becomes "12,00" at 580 - 10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        CarS = 20 : CarD = ""
                    Else
                        CarS = 00 : CarD = ",00"
                    End If

                    ' An amount whose text is exactly "0,00" is left blank.
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & CarD, FontInd, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + CarS, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    ' Same formatting for column 5, right-aligned near x 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        CarS = 20 : CarD = ""
                    Else
                        CarS = 00 : CarD = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & CarD, FontInd, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + CarS, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If

                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ' Wrapped line count: 80 characters gives Int(79/35)+1 = 3 lines of 35, 35 and
                    ' 10 characters. The amounts below are drawn at the final y, so they sit on
                    ' the last wrapped line.
                    SplittaRighe = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / 35) + 1
                    SplittaTesto = 0
                    ' Each full 35-character chunk is drawn on its own slot and moves y down one;
                    ' the last, shorter chunk stays on the current slot, which is where the
                    ' amounts are drawn next.
                    For x = 0 To SplittaRighe - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > ((x + 1) * 35) Then
                            SplittaTesto = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * x, SplittaTesto), FontInd, Brushes.Black, 148, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            y = y + 1
                        Else
                            SplittaTesto = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (x * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * x, SplittaTesto), FontInd, Brushes.Black, 148, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next
                    ' RIGHEfatte grows by the number of wrapped lines, keeping the guard above in
                    ' step with NumeroRighe, which counts descriptions the same way.
                    RIGHEfatte = RIGHEfatte + SplittaRighe
                    
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        CarS = 20 : CarD = ""
                    Else
                        CarS = 00 : CarD = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & CarD, FontInd, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + CarS, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        CarS = 20 : CarD = ""
                    Else
                        CarS = 00 : CarD = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & CarD, FontInd, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + CarS, 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                End If

                ' Columns 0 and 1 are drawn together, right-aligned by the length of column 1, and
                ' skipped when column 1 is "0"; they use the final y, so a wrapped row gets them
                ' on its last line.
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, FontInd, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (y * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If
            End If
            ' RigaI advances once per loop pass, so each grid row is printed once; the extra slots
            ' of a wrapped row are consumed through y.
            RigaI = RigaI + 1
        Next

        ' Only the last page prints the summary by rate and the totals, then resets the paging
        ' state.
        If NumPagParziale = NumPagine Then
            IVA1 = 0 : ImpTerzi = 0 : IVA2 = 0 : TotPagato = 0 : PercIVA1 = 0 : PercIVA2 = 0 : PercFine = 0 : ArrotPerd = 0 : PercIVA3 = 0 : PercIVA4 = 0 : IVA3 = 0 : IVA4 = 0
            Dim aimp As Double = 0 : Dim bimp As Double = 0 : Dim cimp As Double = 0 : Dim dimp As Double = 0
            Dim Arrot, Bollo As String : Bollo = "" : Arrot = ""
            ' Rows are grouped by matching column 6 against the four rate labels on Principale:
            ' column 5 is summed into IVA1 to IVA4 and column 7 into aimp to dimp. A row whose
            ' rate matches none of the four labels joins no group.
            For RowN = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(RowN).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        IVA1 = IVA1 + DataGridView1.Rows(RowN).Cells(5).Value
                        aimp = aimp + DataGridView1.Rows(RowN).Cells(7).Value
                    Case Principale.IVA2.Text
                        IVA2 = IVA2 + DataGridView1.Rows(RowN).Cells(5).Value
                        bimp = bimp + DataGridView1.Rows(RowN).Cells(7).Value
                    Case Principale.IVA3.Text
                        IVA3 = IVA3 + DataGridView1.Rows(RowN).Cells(5).Value
                        cimp = cimp + DataGridView1.Rows(RowN).Cells(7).Value
                    Case Principale.IVA4.Text
                        IVA4 = IVA4 + DataGridView1.Rows(RowN).Cells(5).Value
                        dimp = dimp + DataGridView1.Rows(RowN).Cells(7).Value
                End Select
                ' This running total is replaced below by the sum of the four groups' column-7
                ' totals.
                TotPagato = TotPagato + DataGridView1.Rows(RowN).Cells(7).Value
                ' The group lines are drawn on the last pass of the loop, once all sums are
                ' complete; with an empty grid the loop never runs and no group line is drawn.
                If RowN = DataGridView1.RowCount - 1 Then
                    ' Pattern repeated for every total below: BeginLine keeps the text up to the
                    ' first digit after the comma and sets the alignment offset. One decimal digit
                    ' gets "0" and a 10-unit shift, more digits get no suffix and a 10-unit shift,
                    ' no comma gets ",00". So 12.5 prints "12,50" at 210 - 20 + 10 = 200 and 12
                    ' prints "12,00" at 210 - 10 = 200. The checks look for a comma, so they work
                    ' as intended only where ToString writes a comma as decimal separator.
                    BeginLine = If(IVA1.ToString.IndexOf(",") < 0, IVA1.ToString, IVA1.ToString.Substring(0, IVA1.ToString.IndexOf(",") + 2))
                    If UBound(Split(CStr(IVA1), ",")) = 1 Then
                        If IVA1.ToString.LastIndexOf(",") = IVA1.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    ' The first group's label also carries ComboBox6's text.
                    e.Graphics.DrawString(Principale.IVA1.Text & "%" & ComboBox6.Text, FontInd, Brushes.Black, 97, 873)
                    e.Graphics.DrawString(CStr(IVA1) & CarD, FontInd, Brushes.Black, 210 - (Int(BeginLine.ToString.Length) * 5) + CarS, 873)
                    ' For the first group the second column prints ImpTerzi, set to zero, followed
                    ' by ",00".
                    CarS = 00 : ImpTerzi = "0,00"
                    e.Graphics.DrawString(ImpTerzi & ",00", FontInd, Brushes.Black, 300 - (Int(ImpTerzi.ToString.Length) * 5) + CarS, 873)
                    BeginLine = If(IVA2.ToString.IndexOf(",") < 0, IVA2.ToString, IVA2.ToString.Substring(0, IVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(CStr(IVA2), ",")) = 1 Then
                        If IVA2.ToString.LastIndexOf(",") = IVA2.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", FontInd, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(CStr(IVA2) & CarD, FontInd, Brushes.Black, 210 - (Int(BeginLine.ToString.Length) * 5) + CarS, 895)
                    ' Per-group amount: the column-5 total minus the column-7 total, divided by
                    ' 100, times the rate label, rounded to 2 decimals with halves away from zero.
                    ' IVA2 = 122, bimp = 22 and a label of 22 give 100 / 100 * 22 = 22. The label
                    ' text is converted to a number here, so a non-numeric label raises an error
                    ' and jumps to L0.
                    PercIVA2 = ((IVA2 - bimp) / 100) * Principale.IVA2.Text
                    PercIVA2 = Math.Round(PercIVA2, 2, MidpointRounding.AwayFromZero)
                    Dim ArroPerc As String = If(PercIVA2.ToString.IndexOf(",") < 0, PercIVA2.ToString, PercIVA2.ToString.Substring(0, PercIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(CStr(PercIVA2), ",")) = 1 Then
                        If PercIVA2.ToString.LastIndexOf(",") = PercIVA2.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf ArroPerc.LastIndexOf(",") = ArroPerc.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    e.Graphics.DrawString(CStr(PercIVA2) & CarD, FontInd, Brushes.Black, 300 - (Int(ArroPerc.ToString.Length) * 5) + CarS, 895)
                    BeginLine = If(IVA3.ToString.IndexOf(",") < 0, IVA3.ToString, IVA3.ToString.Substring(0, IVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(CStr(IVA3), ",")) = 1 Then
                        If IVA3.ToString.LastIndexOf(",") = IVA3.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    ' Labels for groups three and four start at x 90, not 97.
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", FontInd, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(CStr(IVA3) & CarD, FontInd, Brushes.Black, 210 - (Int(BeginLine.ToString.Length) * 5) + CarS, 917)
                    ' Same computation for the third group and, below, the fourth; PercIVA1 is
                    ' never computed and keeps the 0 from the reset above.
                    PercIVA3 = ((IVA3 - cimp) / 100) * Principale.IVA3.Text
                    PercIVA3 = Math.Round(PercIVA3, 2, MidpointRounding.AwayFromZero)
                    Dim ArroPerc1 As String = If(PercIVA3.ToString.IndexOf(",") < 0, PercIVA3.ToString, PercIVA3.ToString.Substring(0, PercIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(CStr(PercIVA3), ",")) = 1 Then
                        If PercIVA3.ToString.LastIndexOf(",") = PercIVA3.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf ArroPerc1.LastIndexOf(",") = ArroPerc1.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    e.Graphics.DrawString(CStr(PercIVA3) & CarD, FontInd, Brushes.Black, 300 - (Int(ArroPerc1.ToString.Length) * 5) + CarS, 917)
                    BeginLine = If(IVA4.ToString.IndexOf(",") < 0, IVA4.ToString, IVA4.ToString.Substring(0, IVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(BeginLine, ",")) = 1 Then
                        If IVA4.ToString.LastIndexOf(",") = IVA4.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", FontInd, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(CStr(IVA4) & CarD, FontInd, Brushes.Black, 210 - (Int(BeginLine.ToString.Length) * 5) + CarS, 939)
                    PercIVA4 = ((IVA4 - dimp) / 100) * Principale.IVA4.Text
                    PercIVA4 = Math.Round(PercIVA4, 2, MidpointRounding.AwayFromZero)
                    Dim ArroPerc2 As String = If(PercIVA4.ToString.IndexOf(",") < 0, PercIVA4.ToString, PercIVA4.ToString.Substring(0, PercIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(CStr(PercIVA4), ",")) = 1 Then
                        If PercIVA4.ToString.LastIndexOf(",") = PercIVA4.ToString.Length - 2 Then
                            CarS = 10 : CarD = "0"
                        ElseIf ArroPerc2.LastIndexOf(",") = ArroPerc2.Length - 1 Then
                            CarS = 20 : CarD = "00"
                        Else
                            CarS = 10
                            CarD = ""
                        End If
                    Else
                        CarS = 00 : CarD = ",00"
                    End If
                    e.Graphics.DrawString(CStr(PercIVA4) & CarD, FontInd, Brushes.Black, 300 - (Int(ArroPerc2.ToString.Length) * 5) + CarS, 939)
                    
                End If
            Next
            ' The printed total is the sum of the four groups' column-7 totals, so rows that
            ' matched no rate do not count.
            TotPagato = aimp + bimp + cimp + dimp
            BeginLine = If(TotPagato.ToString.IndexOf(",") < 0, TotPagato.ToString, TotPagato.ToString.Substring(0, TotPagato.ToString.IndexOf(",") + 2))
            If UBound(Split(CStr(TotPagato), ",")) = 1 Then
                If TotPagato.ToString.LastIndexOf(",") = TotPagato.ToString.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarS = 10
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(CStr(TotPagato) & CarD, FontInd, Brushes.Black, 250 - (Int(BeginLine.ToString.Length) * 5) + CarS, 807)
            ' Arrot is a String, so the column-5 sum is kept as its text and converted back to a
            ' number when PercFine subtracts from it.
            Arrot = IVA1 + IVA2 + IVA3 + IVA4
            BeginLine = If(Arrot.ToString.IndexOf(",") < 0, Arrot.ToString, Arrot.ToString.Substring(0, Arrot.ToString.IndexOf(",") + 2))
            If UBound(Split(CStr(Arrot), ",")) = 1 Then
                If Arrot.ToString.LastIndexOf(",") = Arrot.ToString.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarS = 10
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(Arrot & CarD, FontInd, Brushes.Black, 90 - (Int(BeginLine.ToString.Length) * 5) + CarS, 807)
            ' CDbl of a non-numeric TextBox15, 16 or 17 throws, and the totals for this
            ' page stop at L0.
            PercFine = (Arrot - TotPagato) + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))
            ' PercFine is the column-5 sum minus the column-7 sum, plus TextBox15 to TextBox17
            ' with blank boxes counting as 0: sums of 122 and 100 with boxes "2", blank, blank
            ' print "24,00".
            BeginLine = If(PercFine.ToString.IndexOf(",") < 0, PercFine.ToString, PercFine.ToString.Substring(0, PercFine.ToString.IndexOf(",") + 2))
            If UBound(Split(CStr(PercFine), ",")) = 1 Then
                If PercFine.ToString.LastIndexOf(",") = PercFine.ToString.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarS = 10
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            ' Unlike the other totals, the offset here uses the full text length of PercFine, not
            ' BeginLine.
            e.Graphics.DrawString(PercFine & CarD, FontInd, Brushes.Black, 700 - (Int(PercFine.ToString.Length) * 5) + CarS, 807)
            ' Sum of the four per-group amounts, printed at 595, 840; the first addend is always
            ' 0.
            Immondizia = (PercIVA1 + PercIVA2 + PercIVA3 + PercIVA4)
            BeginLine = If(Immondizia.ToString.IndexOf(",") < 0, Immondizia.ToString, Immondizia.ToString.Substring(0, Immondizia.ToString.IndexOf(",") + 2))
            If UBound(Split(CStr(Immondizia), ",")) = 1 Then
                If Immondizia.ToString.LastIndexOf(",") = Immondizia.ToString.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf BeginLine.LastIndexOf(",") = BeginLine.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarS = 10
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(Immondizia & CarD, FontInd, Brushes.Black, 595 - (Int(BeginLine.ToString.Length) * 5) + CarS, 840)
            ' Totale is read from the second column of DataGridView3's first row and gets the same
            ' one-comma rule as the grid amounts.
            Totale = DataGridView3(1, 0).Value
            If UBound(Split(CStr(Totale), ",")) = 1 Then
                CarS = 20 : CarD = ""
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(Totale & CarD, FontInd, Brushes.Black, 700 - (Int(Totale.ToString.Length) * 5) + CarS, 840)
            ' TextBox15 to TextBox17 are printed as typed at fixed x positions, with only a "0" or
            ' ",00" suffix added; CarS does not move them.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & CarD, FontInd, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & CarD, FontInd, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    CarS = 10 : CarD = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    CarS = 20 : CarD = "00"
                Else
                    CarD = ""
                End If
            Else
                CarS = 00 : CarD = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & CarD, FontInd, Brushes.Black, 430, 840)

            ' State for the next print job: the range and page counter start over, and NumeroRighe
            ' and NumPagine are recomputed from the grid as it is now.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For x = 0 To DataGridView1.Rows.Count - 1
                ' Each grid row counts one line per started group of 35 characters, at least one. An
                ' 80-character description counts 3.
                NumeroRighe = NumeroRighe + Fix((DataGridView1.Rows(x).Cells(3).Value.ToString.Length - 1) / 35) + 1
            Next

            ' Subtracting 0.01 before Int approximates rounding up: 40 lines at 20 per page give
            ' Int(1 + 2 - 0.01) = 2 pages, 41 lines give Int(3.04) = 3, and 0 lines give 0.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Another PrintPage event follows and resumes from ENDC and RigaI as left here.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed here on the normal path, and at L0 after an error.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:

        ' Reached on every path; Err.Number is nonzero only after an error under On Error GoTo L0.
        ' The error is shown, appended with date and time to Error.log in the startup folder, and
        ' the reader, connection and paging fields are reset so the next print starts at page 1.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Filesalvadati As String
            Filesalvadati = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(Filesalvadati, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
        End If
        ' Fonts are disposed on both the normal and the error path, since execution falls through
        ' L0 to here.
        FontMont.Dispose() : FontNorm.Dispose() : FontInd.Dispose() : FontInt.Dispose() : FontTit.Dispose() : FontAgen.Dispose()

    End Sub
#End Region
 
End Class
