' Each time the PrintDocument raises PrintPage, this handler draws one page of an invoice. The
' invoice key and the company header come from MySQL; the customer, the numbering and the line
' items come from the form's controls and grids. Paging depends on counters that are not local to
' the handler (NumPagParziale, NumPagine, STARTC, ENDC, RigaI, RIGHEfatte, NumeroRighe), so they
' keep their values from one call to the next and must be set before printing starts. Each call
' draws the next slice of grid rows and asks for another page, until the last page. Only the last
' page gets the per-rate summary and the totals, after which the counters are reset for the next
' print job.
Imports System.Drawing.Printing

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All positions are fixed page coordinates. Amounts are placed near right alignment by moving
    ''' them left 5 units per character of their text.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the GoTo below is armed, any error here (opening the connection, drawing the
        ' background) is skipped and execution continues with the next statement.
        On Error Resume Next
        Dim cmd2 As New MySql.Data.MySqlClient.MySqlCommand
        ' The connection is closed at the end of every page, so each PrintPage call reopens it
        ' here.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd2.Connection = objConnection
        Dim NGiorno As Integer = 0

        Dim FontVoci As New Font("Arial", 8)
        Dim FontPrimaRigaXAnno As New Font("Arial", 10)
        Dim FontPrimaRigaANCheckbox As New Font("Arial", 11, FontStyle.Bold)
        Dim FontAnni As New Font("Arial", 10)
        Dim FontGrande As New Font("Arial", 16, FontStyle.Bold)
        Dim FontIntestazione As New Font("Arial", 7, FontStyle.Bold)
        Dim ImmaginePath As String
        Dim Stringa As String
        Dim stringavirgola As String
        Dim IDfattura As Integer

        ' The background image is stretched to 800 by 1200 and drawn first, so every later string
        ' and image lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error jumps to label 5050, which reports it, logs it and closes
        ' whatever is open; the rest of the page is not drawn.
        On Error GoTo 5050
        Dim sql As String

        ' The invoice key is looked up from the number, year and numbering series in the combo
        ' boxes. Only the first row's first column is read, so when no row matches, reading
        ' Item(0) fails and control goes to the error label.
        sql = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione =@Numerazione)"
        Dim cmd1 As New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmd1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim rs1 = cmd1.ExecuteReader
        rs1.Read()
        IDfattura = rs1.Item(0)
        rs1.Close()

        ' IDfattura is an Integer taken from the previous query, so the concatenated SQL only
        ' receives digits. Column 10 of the header row is a logo file path, and columns 1 to 9
        ' feed the header lines below.
        sql = "Select * FROM IntestazioneFattura Where Fattura=" & IDfattura
        Dim cmd5 As New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
        Dim rs5 = cmd5.ExecuteReader
        rs5.Read()
        ImmaginePath = rs5.Item(10)

        ' When the logo file exists, the header goes in the small bold font under the image,
        ' starting at y 111. When it does not, the same lines use the larger bold font from y 20,
        ' taking the space the logo would fill.
        If System.IO.File.Exists(ImmaginePath) = True Then
            Dim Logo As Image = Bitmap.FromFile(ImmaginePath)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100)
            ' Disposing the image right after drawing releases the file that Bitmap.FromFile keeps
            ' open.
            Logo.Dispose()

            Stringa = rs5.Item(1).ToString()
            e.Graphics.DrawString(Stringa, FontIntestazione, Brushes.Black, 40, 111)

            Stringa = rs5.Item(2).ToString & "   N° " & rs5.Item(3).ToString
            e.Graphics.DrawString(Stringa, FontIntestazione, Brushes.Black, 40, 121)

            Stringa = "CAP " & rs5.Item(4).ToString & " - " & rs5.Item(5).ToString & " - " & rs5.Item(6).ToString
            e.Graphics.DrawString(Stringa, FontIntestazione, Brushes.Black, 40, 131)

            ' Column 7 is the Piva and column 8 the CF. If both are non-blank, both are printed.
            ' If column 8 is blank, only the Piva part is printed, even when column 7 is blank
            ' too. Otherwise only the CF part is printed. Example: column 7 empty and column 8
            ' "ABC" fail both tests and give "CF ABC".
            If rs5.Item(7).ToString().ToString().TrimEnd(" "c) & "" <> "" And rs5.Item(8).ToString().ToString().TrimEnd(" "c) & "" <> "" Then
                Stringa = "Piva " & rs5.Item(7).ToString & " - CF " & rs5.Item(8).ToString
            ElseIf rs5.Item(8).ToString().ToString().TrimEnd(" "c) & "" = "" Then
                Stringa = "Piva " & rs5.Item(7).ToString
            Else
                Stringa = "CF " & rs5.Item(8).ToString
            End If
            e.Graphics.DrawString(Stringa, FontIntestazione, Brushes.Black, 40, 141)

            ' The registration line appears only when column 9 is non-empty; otherwise y 151 stays
            ' blank.
            If rs5.Item(9).ToString() <> "" Then
                Stringa = "Reg. Sanità N° " & rs5.Item(9).ToString()
                e.Graphics.DrawString(Stringa, FontIntestazione, Brushes.Black, 40, 151)
            End If
        Else
            Stringa = rs5.Item(1).ToString()
            e.Graphics.DrawString(Stringa, FontPrimaRigaANCheckbox, Brushes.Black, 40, 20)

            Stringa = rs5.Item(2).ToString & "   N° " & rs5.Item(3).ToString
            e.Graphics.DrawString(Stringa, FontPrimaRigaANCheckbox, Brushes.Black, 40, 45)

            Stringa = "CAP " & rs5.Item(4).ToString & " - " & rs5.Item(5).ToString & " - " & rs5.Item(6).ToString
            e.Graphics.DrawString(Stringa, FontPrimaRigaANCheckbox, Brushes.Black, 40, 70)

            If rs5.Item(7).ToString().ToString().TrimEnd(" "c) & "" <> "" And rs5.Item(8).ToString().ToString().TrimEnd(" "c) & "" <> "" Then
                Stringa = "Piva " & rs5.Item(7).ToString & " - CF " & rs5.Item(8).ToString
            ElseIf rs5.Item(8).ToString().ToString().TrimEnd(" "c) & "" = "" Then
                Stringa = "Piva " & rs5.Item(7).ToString
            Else
                Stringa = "CF " & rs5.Item(8).ToString
            End If
            e.Graphics.DrawString(Stringa, FontPrimaRigaANCheckbox, Brushes.Black, 40, 95)

            If rs5.Item(9).ToString() <> "" Then
                Stringa = "Reg. Sanità N° " & rs5.Item(9).ToString()
                e.Graphics.DrawString(Stringa, FontPrimaRigaANCheckbox, Brushes.Black, 40, 120)
            End If
        End If
        ' The header reader is closed here. Everything drawn afterwards comes from the form's
        ' controls, not from the database.
        rs5.Close()

        ' The customer block at x 450 prints whatever the text boxes hold at print time.
        Stringa = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 450, 40)

        ' CheckBox3 puts "Via" in front of the street; otherwise the street text is printed as
        ' typed.
        If CheckBox3.Checked = True Then
            Stringa = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Stringa = TextBox4.Text & " N° " & TextBox5.Text
        End If
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 450, 60)

        Stringa = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 450, 80)

        Stringa = TextBox8.Text
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 505, 175)

        Stringa = TextBox9.Text
        e.Graphics.DrawString(Stringa, FontVoci, Brushes.Black, 640, 175)

        ' The date text is built from GIORNO, the month combo and the year combo, then parsed by
        ' CDate with the current culture, so the machine's day/month order decides how it is read.
        ' A text that cannot be parsed sends control to the error label.
        Dim tmpData As Date = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        Stringa = "Fattura"
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 40, 175)

        ' Before 2013 the number prints as number/series; from 2013 the year goes between them. A
        ' series of a single space means no series. The later format moves left 5 units per
        ' character: "15/2014/A" has 9 characters and starts at 210 - 45 = 165.
        If Int(ComboBox1.Text) < 2013 Then
            If ComboBox10.Text <> " " Then
                Stringa = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                Stringa = ComboBox7.Text
            End If
            e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 210, 175)
        Else
            If ComboBox10.Text <> " " Then
                Stringa = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                Stringa = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 210 - (Stringa.Length * 5), 175)
        End If

        ' Converting the Date to a String drops the time because it is midnight, so only the date
        ' part is printed.
        Stringa = tmpData
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 280, 175)

        ' The page marker reads current/total, for example 2/3 on the second of three pages.
        Stringa = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 375, 175)

        Stringa = ComboBox4.Text
        e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 40, 240)

        ' Each optional line at y 205 appears only when its control has text or is checked.
        If TextBox23.Text <> "" Then
            Stringa = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 40, 205)
        End If

        If CheckBox4.Checked = True Then
            Stringa = "Iva per Cassa"
            e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 265, 205)
        End If


        ' This line depends on whether ComboBox6 is visible on the form, not on its content.
        If ComboBox6.Visible = True Then
            Stringa = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 40, 963)
        End If

        ' The PictureBox7 image is drawn into a 50 by 30 box at (200,1000), and four lines trace
        ' the same rectangle as a frame.
        If CheckBox5.Checked = True Then
            Stringa = "Prodotto con marcatura"
            e.Graphics.DrawString(Stringa, FontPrimaRigaXAnno, Brushes.Black, 40, 1010)

            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)

            ' SHAPE 
            Dim p1 As New Point(200, 1000)
            Dim p2 As New Point(250, 1000)
            Dim p3 As New Point(250, 1030)
            Dim p4 As New Point(200, 1030)

            e.Graphics.DrawLine(Pens.Black, p1, p2)
            e.Graphics.DrawLine(Pens.Black, p2, p3)
            e.Graphics.DrawLine(Pens.Black, p3, p4)
            e.Graphics.DrawLine(Pens.Black, p4, p1)
        End If

        ' STARTC and ENDC carry over between calls, so each page starts where the previous one
        ' stopped. Middle pages move ENDC forward by RigheAssegnatePerPagina, and the last page
        ' runs to NumeroRighe. With 45 lines and 20 per page, the slices are 0 to 20, 20 to 40,
        ' then 40 to 45.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If
        ' x is a printed-line slot, not a grid row. RigaI walks the grid rows and moves on once
        ' per iteration. A wrapped description increases x inside the loop, so it uses up extra
        ' slots of this page.
        For x As Integer = STARTC To ENDC - 1

            ' This test is the same as RIGHEfatte < NumeroRighe. Once every counted line has been
            ' printed, later iterations draw nothing but still move RigaI on.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The vertical position subtracts the slots of earlier pages, so each page starts
                ' its rows at y 280 in steps of 25. With 20 slots per page, slot 20 on page 2
                ' gives 280 + 500 - 500 = 280.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, FontPrimaRigaXAnno, Brushes.Black, 40, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' A description shorter than 35 characters takes one line; longer ones are cut
                ' into 35-character pieces in the Else branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, FontPrimaRigaXAnno, Brushes.Black, 148, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' An amount with exactly one comma prints as is, moved 20 units right;
                    ' otherwise ",00" is appended. "12,50" has 5 characters and starts at 580 - 25
                    ' + 20 = 575. "12" becomes "12,00" at 580 - 10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        NGiorno = 20
                        stringavirgola = ""
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    ' An amount whose text is exactly "0,00" is left blank.
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + NGiorno, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        NGiorno = 20
                        stringavirgola = ""
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + NGiorno, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    Dim iCalc As Integer
                    Dim iCalc2 As Integer = 0


                    ' A long description takes Int(length / 35) + 1 lines. A 50-character text
                    ' gives 2: the first piece is 35 characters from position 0, the second is the
                    ' remaining 15 from position 35.
                    iCalc = (Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35)) + 1

                    For j As Integer = 0 To iCalc - 1
                        ' Each full 35-character piece moves x to the next slot. The last partial
                        ' piece stays on the current slot, and the amounts are drawn on that same
                        ' slot.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= ((j + 1) * 35) Then
                            iCalc2 = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * j, iCalc2), FontPrimaRigaXAnno, Brushes.Black, 148, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            x = x + 1
                        Else
                            iCalc2 = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (j * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * j, iCalc2), FontPrimaRigaXAnno, Brushes.Black, 148, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next
                    ' RIGHEfatte grows by the same Int(length/35)+1 count that is used when
                    ' NumeroRighe is rebuilt at the end, so the check at the top of the loop stays
                    ' consistent across pages.
                    RIGHEfatte = RIGHEfatte + iCalc

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        NGiorno = 20
                        stringavirgola = ""
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + NGiorno, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        NGiorno = 20
                        stringavirgola = ""
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + NGiorno, 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                End If

                ' Cells 0 and 1 are joined and moved left 5 units per character of cell 1; a cell
                ' 1 of exactly "0" hides the pair. For wrapped rows, x is already at the last
                ' description line.
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, FontPrimaRigaXAnno, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (x * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If
            End If
            RigaI = RigaI + 1
        Next x


        '****************  _ _ I _ V _ A  _____________________________  
        If NumPagParziale = NumPagine Then
            ' The summary is drawn only on the last page and covers every grid row, not just the
            ' rows shown on this page.
            Dim ivai1, ivai2, ivai3, ivai4, Iva1, Iva2, Iva3, Iva4, Im1, Im2, Im3, im4, ImposRid As Double
            Iva1 = 0 : Iva2 = 0 : Iva3 = 0 : Iva4 = 0
            ivai1 = 0 : ivai2 = 0 : ivai3 = 0 : ivai4 = 0
            ImposRid = 0
            Im1 = 0 : Im2 = 0 : Im3 = 0 : im4 = 0
            Dim Stringa1, Stringa2 As String
            Dim StringaIva, StringaValorTot As String
            StringaIva = ""
            StringaValorTot = ""
            ' Rows are grouped by the text of cell 6 matching FIVA1 to FIVA4: cell 5 adds to
            ' Iva1..4 and cell 7 to Im1..4. A row matching none of the four adds to no group. If
            ' two rates are equal, Select Case uses only the first match.
            For y As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(y).Cells(6).Value.ToString
                    Case FIVA1
                        Iva1 = Iva1 + DataGridView1.Rows(y).Cells(5).Value
                        Im1 = Im1 + DataGridView1.Rows(y).Cells(7).Value
                    Case FIVA2
                        Iva2 = Iva2 + DataGridView1.Rows(y).Cells(5).Value
                        Im2 = Im2 + DataGridView1.Rows(y).Cells(7).Value
                    Case FIVA3
                        Iva3 = Iva3 + DataGridView1.Rows(y).Cells(5).Value
                        Im3 = Im3 + DataGridView1.Rows(y).Cells(7).Value
                    Case FIVA4
                        Iva4 = Iva4 + DataGridView1.Rows(y).Cells(5).Value
                        im4 = im4 + DataGridView1.Rows(y).Cells(7).Value
                End Select
                ImposRid = ImposRid + DataGridView1.Rows(y).Cells(7).Value
                ' The drawing sits inside the loop but runs only on the final row, once every
                ' group is complete.
                If y = DataGridView1.RowCount - 1 Then
                    Dim stringarid As String

                    ' Every amount in the summary gets the same padding. The text up to one digit
                    ' after the comma sets the width, and the suffix completes two decimals. 12
                    ' has no comma and becomes "12,00" with NGiorno 0. 12,5 has its comma second
                    ' to last and becomes "12,50" with NGiorno 10. 12,34 takes the last branch: it
                    ' prints as is with NGiorno 10, and its width comes from "12,3". The comma
                    ' tests assume the current culture formats doubles with a comma.
                    stringarid = If(Iva1.ToString.IndexOf(",") < 0, Iva1.ToString, Iva1.ToString.Substring(0, Iva1.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva1, ",")) = 1 Then
                        If Iva1.ToString.LastIndexOf(",") = Iva1.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf stringarid.LastIndexOf(",") = stringarid.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontPrimaRigaXAnno, Brushes.Black, 54, 873)
                    ' The x is 210, minus 5 per character of the trimmed text, plus NGiorno; for
                    ' 12,5 that is 210 - 20 + 10 = 200.
                    e.Graphics.DrawString(Iva1 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 210 - (Int(stringarid.ToString.Length) * 5) + NGiorno, 873)

                    NGiorno = 0
                    ' ivai1 is set from the text "0,00" instead of being computed. The first rate
                    ' line's tax column therefore shows zero, and it adds nothing to TotaleIva.
                    ivai1 = "0,00"
                    e.Graphics.DrawString(ivai1 & ",00", FontPrimaRigaXAnno, Brushes.Black, 300 - (Int(ivai1.ToString.Length) * 5) + NGiorno, 873)


                    Stringa2 = If(Iva2.ToString.IndexOf(",") < 0, Iva2.ToString, Iva2.ToString.Substring(0, Iva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva2, ",")) = 1 Then
                        If Iva2.ToString.LastIndexOf(",") = Iva2.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf Stringa2.LastIndexOf(",") = Stringa2.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FontPrimaRigaXAnno, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(Iva2 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 210 - (Int(Stringa2.ToString.Length) * 5) + NGiorno, 895)

                    ' Each group's tax is (amount - Im) / 100 times the rate, rounded to 2
                    ' decimals with halves away from zero. Iva2 250, Im2 50 and a rate of 10 give
                    ' 20; a raw 0,125 would round to 0,13.
                    ivai2 = ((Iva2 - Im2) / 100) * FIVA2
                    ivai2 = Math.Round(ivai2, 2, System.MidpointRounding.AwayFromZero)
                    Stringa1 = If(ivai2.ToString.IndexOf(",") < 0, ivai2.ToString, ivai2.ToString.Substring(0, ivai2.ToString.IndexOf(",") + 2))
                    If UBound(Split(ivai2, ",")) = 1 Then
                        If ivai2.ToString.LastIndexOf(",") = ivai2.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf Stringa1.LastIndexOf(",") = Stringa1.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(ivai2 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 300 - (Int(Stringa1.ToString.Length) * 5) + NGiorno, 895)


                    Stringarid = If(Iva3.ToString.IndexOf(",") < 0, Iva3.ToString, Iva3.ToString.Substring(0, Iva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva3, ",")) = 1 Then
                        If Iva3.ToString.LastIndexOf(",") = Iva3.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf Stringarid.LastIndexOf(",") = Stringarid.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", FontPrimaRigaXAnno, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(Iva3 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 210 - (Int(Stringarid.ToString.Length) * 5) + NGiorno, 917)

                    ivai3 = ((Iva3 - Im3) / 100) * FIVA3
                    ivai3 = Math.Round(ivai3, 2, System.MidpointRounding.AwayFromZero)
                    Dim StringaIvai3 As String
                    StringaIvai3 = If(ivai3.ToString.IndexOf(",") < 0, ivai3.ToString, ivai3.ToString.Substring(0, ivai3.ToString.IndexOf(",") + 2))
                    If UBound(Split(ivai3, ",")) = 1 Then
                        If ivai3.ToString.LastIndexOf(",") = ivai3.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf StringaIvai3.LastIndexOf(",") = StringaIvai3.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(ivai3 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 300 - (Int(StringaIvai3.ToString.Length) * 5) + NGiorno, 917)

                    Stringarid = If(Iva4.ToString.IndexOf(",") < 0, Iva4.ToString, Iva4.ToString.Substring(0, Iva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(Stringarid, ",")) = 1 Then
                        If Iva4.ToString.LastIndexOf(",") = Iva4.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf Stringarid.LastIndexOf(",") = Stringarid.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", FontPrimaRigaXAnno, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(Iva4 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 210 - (Int(Stringarid.ToString.Length) * 5) + NGiorno, 939)

                    ivai4 = ((Iva4 - im4) / 100) * FIVA4
                    ivai4 = Math.Round(ivai4, 2, System.MidpointRounding.AwayFromZero)
                    Dim StringaIvai4 As String
                    StringaIvai4 = If(ivai4.ToString.IndexOf(",") < 0, ivai4.ToString, ivai4.ToString.Substring(0, ivai4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ivai4, ",")) = 1 Then
                        If ivai4.ToString.LastIndexOf(",") = ivai4.ToString.Length - 2 Then
                            NGiorno = 10
                            stringavirgola = "0"
                        ElseIf StringaIvai4.LastIndexOf(",") = StringaIvai4.Length - 1 Then
                            NGiorno = 20
                            stringavirgola = "00"
                        Else
                            NGiorno = 10
                            stringavirgola = ""
                        End If
                    Else
                        NGiorno = 0
                        stringavirgola = ",00"
                    End If
                    e.Graphics.DrawString(ivai4 & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 300 - (Int(StringaIvai4.ToString.Length) * 5) + NGiorno, 939)

                End If
            Next
            'TRASFORMO LA STRINGA IN VARIABILE DOUBLE PER SOMMARLE E MOSTRARLE SUL FOGLIO
            ImposRid = Im1 + Im2 + Im3 + im4
            ' The figure at y 807 is the sum of the four Im groups, which replaces the running
            ' total from the loop. Rows outside the four rates are therefore left out.
            Dim StringaImposRid As String
            StringaImposRid = If(ImposRid.ToString.IndexOf(",") < 0, ImposRid.ToString, ImposRid.ToString.Substring(0, ImposRid.ToString.IndexOf(",") + 2))
            If UBound(Split(ImposRid, ",")) = 1 Then
                If ImposRid.ToString.LastIndexOf(",") = ImposRid.ToString.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf StringaImposRid.LastIndexOf(",") = StringaImposRid.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    NGiorno = 10
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(ImposRid & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 250 - (Int(StringaImposRid.ToString.Length) * 5) + NGiorno, 807)

            ' iva is an Object holding a Double. The string tests and Split work on its text form,
            ' as for the Double totals.
            Dim iva As Object = Iva1 + Iva2 + Iva3 + Iva4
            StringaIva = If(iva.ToString.IndexOf(",") < 0, iva.ToString, iva.ToString.Substring(0, iva.ToString.IndexOf(",") + 2))
            If UBound(Split(iva, ",")) = 1 Then
                If iva.ToString.LastIndexOf(",") = iva.ToString.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf StringaIva.LastIndexOf(",") = StringaIva.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    NGiorno = 10
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(iva & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 90 - (Int(StringaIva.ToString.Length) * 5) + NGiorno, 807)


            Dim ValorTot As Double
            ' ValorTot is the group total, minus the Im total, plus the three optional boxes. A
            ' blank box counts as 0; any other text becomes a number through the multiplication by
            ' 1, and text that is not numeric jumps to the error label. Example: 300 - 50 + 10 + 0
            ' + 5 = 265.
            ValorTot = iva - ImposRid + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            StringaValorTot = If(ValorTot.ToString.IndexOf(",") < 0, ValorTot.ToString, ValorTot.ToString.Substring(0, ValorTot.ToString.IndexOf(",") + 2))
            If UBound(Split(ValorTot, ",")) = 1 Then
                If ValorTot.ToString.LastIndexOf(",") = ValorTot.ToString.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf StringaValorTot.LastIndexOf(",") = StringaValorTot.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    NGiorno = 10
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            ' This x uses the length of the full ValorTot text, not the trimmed one.
            e.Graphics.DrawString(ValorTot & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 700 - (Int(ValorTot.ToString.Length) * 5) + NGiorno, 807)


            'TOTALE DOCUMENTO
            Dim TotaleIva As Double
            ' TotaleIva adds the four rounded per-rate taxes, so it agrees with the figures
            ' printed on the summary lines.
            TotaleIva = ivai1 + ivai2 + ivai3 + ivai4
            Dim StringaTotaleiva As String
            StringaTotaleiva = If(TotaleIva.ToString.IndexOf(",") < 0, TotaleIva.ToString, TotaleIva.ToString.Substring(0, TotaleIva.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleIva, ",")) = 1 Then
                If TotaleIva.ToString.LastIndexOf(",") = TotaleIva.ToString.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf StringaTotaleiva.LastIndexOf(",") = StringaTotaleiva.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    NGiorno = 10
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(TotaleIva & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 595 - (Int(StringaTotaleiva.ToString.Length) * 5) + NGiorno, 840)

            Dim totale As Object
            totale = ValorTot + TotaleIva
            ' The total printed at y 840 is the first row, second column of DataGridView3.
            totale = DataGridView3(1, 0).Value
            ' The same one-comma rule as the grid amounts decides the suffix and the 20-unit move.
            If UBound(Split(totale, ",")) = 1 Then
                NGiorno = 20
                stringavirgola = ""
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(totale & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 700 - (Int(totale.ToString.Length) * 5) + NGiorno, 840)

            ' These three boxes print at fixed x positions, so only the appended suffix changes
            ' the output: "5" becomes "5,00" and "5,5" becomes "5,50".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    NGiorno = 10
                    stringavirgola = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    NGiorno = 20
                    stringavirgola = "00"
                Else
                    stringavirgola = ""
                End If
            Else
                NGiorno = 0
                stringavirgola = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & stringavirgola, FontPrimaRigaXAnno, Brushes.Black, 430, 840)

            ' The last page is done, so no further page is requested. The counters go back to row
            ' 0 and page 1 so the next print job starts from the top.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For y As Integer = 0 To DataGridView1.Rows.Count - 1
                ' NumeroRighe is rebuilt with the same wrapping rule the loop uses: one line for
                ' each started 35-character piece.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(y).Cells(3).Value.ToString.Length / 35)) + 1
            Next
            ' The page count is Int(1 + lines / per-page - 0.01). 40 lines at 20 per page give
            ' Int(2.99) = 2, and 41 lines give Int(3.04) = 3. The 0.01 keeps an exact multiple
            ' from adding an empty page.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' For a middle page, another PrintPage call follows and draws the next slice of rows.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' The connection is closed after every page, and the next call reopens it at the top.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

5050:   If Err.Number <> 0 Then
            ' This block is reached after a jump from an error and also by falling through after a
            ' normal page, which is why it tests Err.Number. The message box shows the error
            ' number and the form name. The log line is appended to Error.log in the application
            ' folder, and AppendAllText creates the file if it is missing.
            Dim TitoloErrore As String
            TitoloErrore = "Unexpected error" & Err.Number.ToString() & " in Form " & Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(TitoloErrore, vbOKOnly)

            Dim esito As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(esito, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Readers left open by the failed step are closed before the connection, so nothing
            ' stays held for the next page or print job.
            If rs1 IsNot Nothing AndAlso Not rs1.IsClosed Then rs1.Close()
            If rs5 IsNot Nothing AndAlso Not rs5.IsClosed Then rs5.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub
End Class
