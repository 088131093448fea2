' Prints one page of an invoice each time PrintDocument2 raises PrintPage. It reads the issuer
' header from MySQL by invoice number, year and series, and takes customer data, line items and
' totals from the form's text boxes, combo boxes and grids. Pagination depends on counters kept
' outside the method (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte), which
' persist between calls, so they must hold their starting values before the first page is printed.
' Each page prints up to 20 grid rows and asks for another page until the last one, where the VAT
' summary and document totals are drawn and the counters are reset. Amount formatting assumes a
' comma decimal separator, and right alignment shifts x left by five units per character. Any
' error after the background image is drawn jumps to one handler that resets the counters, closes
' the readers and connection, shows a message and appends a line to Error.log.
Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. The engine calls it again whenever e.HasMorePages is left True,
    ''' and each call opens the shared connection if it is closed, so every page runs its own
    ''' queries.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        ' Errors are ignored only until the background image is drawn. From the On Error GoTo L0
        ' onward, every failure goes to the common handler instead.
        On Error Resume Next

        Dim mycommand5 As New MySql.Data.MySqlClient.MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycommand5.Connection = objConnection


        Dim OkStampaRighe As Integer
        Dim DATA As Date
        Dim Z As Integer
        OkStampaRighe = 0
        Dim Spazio1 As String
        Dim mycommand6 As MySql.Data.MySqlClient.MySqlCommand
        Dim mycommand7 As MySql.Data.MySqlClient.MySqlCommand
        Dim MyreaderM As MySql.Data.MySqlClient.MySqlDataReader
        Dim MyreaderD As MySql.Data.MySqlClient.MySqlDataReader
        Dim sqlM As String
        Dim font1, font2, font3, font4, font5, font6 As System.Drawing.Font
        ' Six fonts are created on every page and disposed at the end of the method, on both the
        ' normal path and the error path.
        font1 = New Font("Arial", 8)
        font2 = New Font("Arial", 10)
        font3 = New Font("Arial", 11, FontStyle.Bold)
        font4 = New Font("Arial", 10)
        font5 = New Font("Arial", 16, FontStyle.Bold)
        font6 = New Font("Arial", 7, FontStyle.Bold)

        Dim NomeLogo As String
        Dim NumFatt As Integer
        Dim FileName As String

        ' The archived page image fills the page at 800 by 1200 units and is drawn first, so all
        ' later text prints on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        On Error GoTo L0

        ' The invoice is identified by three combo boxes: number, year and series. Only the first
        ' matching row's ID is used.
        FileName = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione =@Numerazione)"

        mycommand6 = New MySql.Data.MySqlClient.MySqlCommand(FileName, objConnection)
        mycommand6.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        mycommand6.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        mycommand6.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)
        MyreaderD = mycommand6.ExecuteReader
        ' The return value of Read is not checked. If no row matches, reading column 0 raises an
        ' error and printing goes to L0.
        MyreaderD.Read()


        ' NumFatt is the key used in the next query to find this invoice's header row in
        ' IntestazioneFattura.
        NumFatt = MyreaderD(0)


        MyreaderD.Close()

        'Carico Dati azienda gestione per pagina
        sqlM = "Select * FROM IntestazioneFattura Where Fattura=" & NumFatt
        mycommand7 = New MySql.Data.MySqlClient.MySqlCommand(sqlM, objConnection)
        MyreaderM = mycommand7.ExecuteReader
        ' Only the first header row is read, and its columns are used by position from 1 to 10.
        ' Reordering the table's columns would change what gets printed.
        MyreaderM.Read()

        ' Column 10 holds a logo file path. Whether that file exists decides which of the two
        ' header layouts is used.
        NomeLogo = MyreaderM(10)


        ' With a logo, the image takes the top-left corner at 200 by 100, and the issuer lines
        ' follow below it in the small bold font, 10 units apart starting at y 111. Without a
        ' logo, the same lines are drawn from y 20 in the 11-point bold font, 25 units apart.
        If (System.IO.File.Exists(NomeLogo)) Then

            Dim ImgLogo As Image = Image.FromFile(NomeLogo)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ' The logo image is disposed right after drawing, which releases the file it was
            ' loaded from.
            ImgLogo.Dispose()
            Spazio1 = MyreaderM.Item(1).ToString
            e.Graphics.DrawString(Spazio1, font6, Brushes.Black, 40, 111)

            Spazio1 = MyreaderM.Item(2).ToString & "   N° " & MyreaderM.Item(3).ToString
            e.Graphics.DrawString(Spazio1, font6, Brushes.Black, 40, 121)


            ' The postal code line joins six pieces: "CAP ", column 4, " - ", column 5, " - " and
            ' column 6.
            Dim Stringa(5) As String
            Stringa(0) = "CAP "
            Stringa(1) = MyreaderM.Item(4).ToString
            Stringa(2) = " - "
            Stringa(3) = MyreaderM.Item(5).ToString
            Stringa(4) = " - "
            Stringa(5) = MyreaderM.Item(6).ToString
            Spazio1 = String.Concat(Stringa)
            e.Graphics.DrawString(Spazio1, font6, Brushes.Black, 40, 131)

            ' If both tax identifiers (columns 7 and 8) are non-blank, both are printed. If column
            ' 8 is blank, only "Piva" and column 7 are printed, even when column 7 is also blank.
            ' Otherwise only "CF" and column 8 are printed.
            If MyreaderM.Item(7).ToString.ToString.TrimEnd(" ") <> "" And MyreaderM.Item(8).ToString.ToString.TrimEnd(" ") <> "" Then
                Spazio1 = "Piva " & MyreaderM.Item(7).ToString & " - CF " & MyreaderM.Item(8).ToString
            Else
                If MyreaderM.Item(8).ToString.ToString.TrimEnd(" ") = "" Then
                    Spazio1 = "Piva " & MyreaderM.Item(7).ToString
                Else
                    Spazio1 = "CF " & MyreaderM.Item(8).ToString
                End If

            End If
            e.Graphics.DrawString(Spazio1, font6, Brushes.Black, 40, 141)

            ' The registration line is drawn only when column 9 is not empty. No other line moves
            ' up to fill its place when it is missing.
            If MyreaderM.Item(9).ToString <> "" Then
                Spazio1 = "Reg. Sanità N° " & MyreaderM.Item(9).ToString
                e.Graphics.DrawString(Spazio1, font6, Brushes.Black, 40, 151)

            End If
        Else

            ' This is the layout without a logo. It prints the same fields and applies the same
            ' identifier rules as the logo branch above, but with the larger font and wider
            ' spacing.
            Spazio1 = MyreaderM.Item(1).ToString
            e.Graphics.DrawString(Spazio1, font3, Brushes.Black, 40, 20)

            Spazio1 = MyreaderM.Item(2).ToString & "   N° " & MyreaderM.Item(3).ToString
            e.Graphics.DrawString(Spazio1, font3, Brushes.Black, 40, 45)

            Dim Stringa(5) As String
            Stringa(0) = "CAP "
            Stringa(1) = MyreaderM.Item(4).ToString
            Stringa(2) = " - "
            Stringa(3) = MyreaderM.Item(5).ToString
            Stringa(4) = " - "
            Stringa(5) = MyreaderM.Item(6).ToString
            Spazio1 = String.Concat(Stringa)
            e.Graphics.DrawString(Spazio1, font3, Brushes.Black, 40, 70)

            If MyreaderM.Item(7).ToString.ToString.TrimEnd(" ") <> "" And MyreaderM.Item(8).ToString.ToString.TrimEnd(" ") <> "" Then
                Spazio1 = "Piva " & MyreaderM.Item(7).ToString & " - CF " & MyreaderM.Item(8).ToString
            Else
                If MyreaderM.Item(8).ToString.ToString.TrimEnd(" ") = "" Then
                    Spazio1 = "Piva " & MyreaderM.Item(7).ToString
                Else
                    Spazio1 = "CF " & MyreaderM.Item(8).ToString
                End If

            End If
            e.Graphics.DrawString(Spazio1, font3, Brushes.Black, 40, 95)

            If MyreaderM.Item(9).ToString <> "" Then
                Spazio1 = "Reg. Sanità N° " & MyreaderM.Item(9).ToString
                e.Graphics.DrawString(Spazio1, font3, Brushes.Black, 40, 120)

            End If
        End If

        ' The header reader must be closed before any later command runs on the same connection.
        MyreaderM.Close()

        ' The customer name block is three text boxes separated by spaces, drawn at x 450 on the
        ' right-hand side.
        Dim stringa2(4) As String
        stringa2(0) = TextBox20.Text
        stringa2(1) = " "
        stringa2(2) = TextBox19.Text
        stringa2(3) = " "
        stringa2(4) = TextBox21.Text
        Spazio1 = String.Concat(stringa2)

        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 450, 40)


        'Indirizzo_Cliente
        If CheckBox2.Checked = True Then
            ' When CheckBox2 is ticked, the street line gets a "Via " prefix. Otherwise the street
            ' text is printed as typed.
            Spazio1 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            Spazio1 = TextBox4.Text & " N° " & TextBox5.Text
        End If


        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 450, 60)

        ' The city line has the form TextBox7 - TextBox3 (TextBox22). For example, "20100",
        ' "Milano" and "MI" give "20100 - Milano (MI)".
        Dim stringa3(5) As String
        stringa3(0) = TextBox7.Text
        stringa3(1) = " - "
        stringa3(2) = TextBox3.Text
        stringa3(3) = " ("
        stringa3(4) = TextBox22.Text
        stringa3(5) = ")"
        Spazio1 = String.Concat(stringa3)

        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 450, 80)


        Spazio1 = TextBox8.Text
        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 505, 175)

        Spazio1 = TextBox9.Text
        e.Graphics.DrawString(Spazio1, font1, Brushes.Black, 640, 175)

        ' The date string joins GIORNO, the month combo and the year combo with slashes. CDate
        ' parses it with the current culture's date order, and text that is not a valid date goes
        ' to L0.
        Dim _data As String = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        DATA = CDate(_data)

        Spazio1 = "Fattura"
        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 40, 175)
        ' Invoices dated before 2013 show number/series (or just the number), drawn from x 210.
        ' Later invoices also include the year and are right-aligned by shifting left five units
        ' per character. For example, "15/2024/A" has 9 characters and starts at x 165.
        If Int(ComboBox1.Text) < 2013 Then
            ' A series combo holding a single space means "no series". An empty string does not
            ' count as no series and would still add a trailing slash.
            If ComboBox11.Text <> " " Then
                Spazio1 = ComboBox7.Text & "/" & ComboBox11.Text
            Else
                Spazio1 = ComboBox7.Text
            End If
            e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 210, 175)
        Else
            If ComboBox11.Text <> " " Then
                Dim stringapre(4) As String
                stringapre(0) = ComboBox7.Text
                stringapre(1) = "/"
                stringapre(2) = ComboBox1.Text
                stringapre(3) = "/"
                stringapre(4) = ComboBox11.Text
                Spazio1 = String.Concat(stringapre)
            Else
                Spazio1 = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 210 - (Spazio1.Length * 5), 175)

        End If
        ' Assigning the Date to a String uses the current culture's short date format. The date is
        ' drawn as a new string, not copied from the combo text.
        Spazio1 = DATA
        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 280, 175)

        ' The page counter reads current page / total pages, using the counters kept between
        ' calls.
        Spazio1 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 375, 175)

        Spazio1 = ComboBox4.Text
        e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 40, 240)

        ' The optional lines at y 205 appear only when their source has a value. Nothing else on
        ' the page moves when they are absent.
        If TextBox23.Text <> "" Then
            Spazio1 = "N° sc: " & TextBox23.Text


            e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 40, 205)
        End If
        If CheckBox4.Checked = True Then
            Spazio1 = "Iva per Cassa"

            e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 265, 205)
        End If

        ' The exemption note is tied to whether ComboBox6 is visible, not to its content. The same
        ' ComboBox6 text also labels the first VAT rate row in the summary.
        If ComboBox6.Visible = True Then
            Spazio1 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text

            e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 40, 963)
        End If
        ' When CheckBox5 is ticked, PictureBox7's image is drawn at 200,1000 at 50 by 30. The four
        ' lines then draw a border on exactly that rectangle, with corners at (200,1000) and
        ' (250,1030).
        If CheckBox5.Checked = True Then
            Spazio1 = "Prodotto con marcatura"
            e.Graphics.DrawString(Spazio1, font2, Brushes.Black, 40, 1010)
            e.Graphics.DrawImage(Me.PictureBox7.Image, 200, 1000, 50, 30)
            Dim Rect1 As Point = New Point(200, 1000)
            Dim Rect2 As Point = New Point(250, 1000)
            Dim Rect3 As Point = New Point(250, 1030)
            Dim Rect4 As Point = New Point(200, 1030)
            e.Graphics.DrawLine(Pens.Black, Rect1, Rect2)
            e.Graphics.DrawLine(Pens.Black, Rect2, Rect3)
            e.Graphics.DrawLine(Pens.Black, Rect3, Rect4)
            e.Graphics.DrawLine(Pens.Black, Rect4, Rect1)
        End If
        ' Each page prints grid rows from STARTC up to ENDC minus 1. A middle page advances ENDC
        ' by 20; the last page runs to NumeroRighe. For example, with 45 rows: page 1 prints 0–19,
        ' page 2 prints 20–39, and page 3 prints 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC

            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20

        End If


        For Z = STARTC To ENDC - 1

            ' This is the same as RIGHEfatte < NumeroRighe. RIGHEfatte is set to Z+1 after each
            ' row, so no row beyond the known count is printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' Columns 0 and 1 are printed together and right-aligned near x 460, but only when
                ' column 1 is not the text "0".
                If DataGridView1.Rows(Z).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(Z).Cells(0).Value & " " & DataGridView1.Rows(Z).Cells(1).Value, font2, Brushes.Black, 460 - (Int(CType(DataGridView1.Rows(Z).Cells(1).Value.ToString.Length, Integer)) * 5), 280 + (Z * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                ' The y position is 280 + Z*25 - (page-1)*500, so each page restarts at y 280. For
                ' example, row 20 on page 2 gives 280 + 500 - 500 = 280.
                e.Graphics.DrawString(DataGridView1.Rows(Z).Cells(2).Value, font2, Brushes.Black, 40, 280 + (Z * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(Z).Cells(3).Value, font2, Brushes.Black, 148, 280 + (Z * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' A value containing exactly one comma is printed as it is, shifted 20 units
                ' right. Otherwise ",00" is appended with no shift. For example, "5" becomes
                ' "5,00" at 580 - 5 = 575, while "5,5" stays as it is at 580 - 15 + 20 = 585.
                If UBound(Split(DataGridView1.Rows(Z).Cells(4).Value.ToString, ",")) = 1 Then

                    OkStampaRighe = 20
                    NomeLogo = ""
                Else

                    OkStampaRighe = 0
                    NomeLogo = ",00"
                End If
                ' A column 4 value of exactly "0,00" is left blank. A zero written any other way,
                ' such as "0", is still printed.
                If DataGridView1.Rows(Z).Cells(4).Value <> "0,00" Then

                    e.Graphics.DrawString(DataGridView1.Rows(Z).Cells(4).Value & NomeLogo, font2, Brushes.Black, 580 - (Int(CType(DataGridView1.Rows(Z).Cells(4).Value.ToString.Length, Integer)) * 5) + OkStampaRighe, 280 + (Z * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If
                ' Column 5 follows the same comma rule as column 4, right-aligned against x 700
                ' instead of 580.
                If UBound(Split(DataGridView1.Rows(Z).Cells(5).Value.ToString, ",")) = 1 Then

                    OkStampaRighe = 20
                    NomeLogo = ""
                Else

                    OkStampaRighe = 0
                    NomeLogo = ",00"
                End If
                If DataGridView1.Rows(Z).Cells(5).Value <> "0,00" Then

                    e.Graphics.DrawString(DataGridView1.Rows(Z).Cells(5).Value & NomeLogo, font2, Brushes.Black, 700 - (Int(CType(DataGridView1.Rows(Z).Cells(5).Value.ToString.Length, Integer)) * 5) + OkStampaRighe, 280 + (Z * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If
                RIGHEfatte = Z + 1

            End If
        Next
        ' Only the last page draws the VAT summary and totals. All earlier pages skip to the else
        ' branch and request another page.
        If NumPagParziale = NumPagine Then

            Dim Totaleimposta1, Totaleimposta2, Totaleimposta3, Totaleimposta4 As Double
            Dim TotaleImponibile1, TotaleImponibile2, TotaleImponibile3, TotaleImponibile4 As Double
            Dim TotaleIVA1, TotaleIVA2, TotaleIVA3, TotaleIVA4 As Double
            Dim TotaleImposta As Double
            Dim TotaleIvaFinale As Double
            Dim SpazioIva As String
            Dim SpazioIvaA As String
            Dim SpazioIvaB As String
            Dim OkS1, OkS2, OkS3, OkS4 As String
            TotaleImponibile1 = 0
            TotaleImponibile2 = 0
            TotaleImponibile3 = 0
            TotaleImponibile4 = 0
            TotaleIVA1 = 0
            TotaleIVA2 = 0
            TotaleIVA3 = 0
            TotaleIVA4 = 0
            Totaleimposta2 = 0
            Totaleimposta3 = 0
            Totaleimposta4 = 0
            TotaleIvaFinale = 0
            TotaleImposta = 0
            Dim x As Integer = 0
            SpazioIvaB = ""
            SpazioIva = ""
            ' Every grid row is scanned, not just this page's rows, so the totals cover the whole
            ' invoice. Column 6 picks the rate bucket, column 5 is added to that bucket's taxable
            ' amount, and column 7 to that bucket's tax amount.
            For x = 0 To DataGridView1.RowCount - 1

                Select Case CType(DataGridView1.Rows(x).Cells(6).Value.ToString, String)
                    ' Rows whose column 6 matches none of FIVA1 to FIVA4 still add column 7 to the
                    ' running TotaleImposta. That running value is replaced after the loop.
                    Case FIVA1
                        TotaleImponibile1 = TotaleImponibile1 + DataGridView1.Rows(x).Cells(5).Value
                        TotaleIvaFinale = TotaleIvaFinale + DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA2
                        TotaleImponibile2 = TotaleImponibile2 + DataGridView1.Rows(x).Cells(5).Value
                        Totaleimposta2 = Totaleimposta2 + DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA3
                        TotaleImponibile3 = TotaleImponibile3 + DataGridView1.Rows(x).Cells(5).Value
                        Totaleimposta3 = Totaleimposta3 + DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA4
                        TotaleImponibile4 = TotaleImponibile4 + DataGridView1.Rows(x).Cells(5).Value
                        Totaleimposta4 = Totaleimposta4 + DataGridView1.Rows(x).Cells(7).Value

                End Select
                TotaleImposta = TotaleImposta + DataGridView1.Rows(x).Cells(7).Value
                ' The summary rows are drawn once, while the loop is at row ENDC minus 1. Rows
                ' after that index would not appear in the drawn per-rate figures.
                If x = ENDC - 1 Then
                    ' OkS1 keeps the integer part, the comma and one decimal digit, and its length
                    ' drives the x shift. For example, 12 gives "12,00" at 210 - 10 + 0 = 200,
                    ' "12,5" gives "12,50" at 210 - 20 + 10 = 200, and "12,75" also starts at 200.
                    ' Values with the same integer part therefore line up.
                    OkS1 = If(TotaleImponibile1.ToString.IndexOf(",") < 0, TotaleImponibile1.ToString, TotaleImponibile1.ToString.Substring(0, TotaleImponibile1.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleImponibile1, ",")) = 1 Then

                        ' A comma in the second-to-last position means only one decimal digit, so
                        ' "0" is appended.
                        If TotaleImponibile1.ToString.LastIndexOf(",") = TotaleImponibile1.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf OkS1.LastIndexOf(",") = OkS1.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If

                    ' The first rate row always prints zero tax, labelled with the rate and
                    ' ComboBox6's text.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, font2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TotaleImponibile1 & NomeLogo, font2, Brushes.Black, 210 - (Int(CType(OkS1.ToString.Length, Integer)) * 5) + OkStampaRighe, 873)


                    OkStampaRighe = 0
                    ' TotaleIVA1 is parsed from the literal "0,00" under the current culture. It
                    ' is then printed with ",00" appended at a fixed shift.
                    TotaleIVA1 = CType("0,00", Double)
                    e.Graphics.DrawString(TotaleIVA1 & ",00", font2, Brushes.Black, 300 - (Int(CType(TotaleIVA1.ToString.Length, Integer)) * 5) + OkStampaRighe, 873)

                    ' The second, third and fourth rate rows repeat the same padding and alignment
                    ' rules at y 895, 917 and 939. Taxable amounts are aligned against x 210 and
                    ' tax against x 300.
                    OkS2 = If(TotaleImponibile2.ToString.IndexOf(",") < 0, TotaleImponibile2.ToString, TotaleImponibile2.ToString.Substring(0, TotaleImponibile2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleImponibile2, ",")) = 1 Then

                        If TotaleImponibile2.ToString.LastIndexOf(",") = TotaleImponibile2.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf OkS2.LastIndexOf(",") = OkS2.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", font2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotaleImponibile2 & NomeLogo, font2, Brushes.Black, 210 - (Int(CType(OkS2.ToString.Length, Integer)) * 5) + OkStampaRighe, 895)
                    ' Tax is computed as (taxable minus the bucket's column-7 sum) / 100 * rate,
                    ' rounded to 2 decimals with halves going away from zero. For example, a
                    ' result of 1.125 is rounded to 1.13.
                    TotaleIVA2 = (TotaleImponibile2 - Totaleimposta2) / 100 * FIVA2
                    TotaleIVA2 = Math.Round(TotaleIVA2, 2, MidpointRounding.AwayFromZero)
                    SpazioIvaA = If(TotaleIVA2.ToString.IndexOf(",") < 0, TotaleIVA2.ToString, TotaleIVA2.ToString.Substring(0, TotaleIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIVA2, ",")) = 1 Then

                        If TotaleIVA2.ToString.LastIndexOf(",") = TotaleIVA2.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf SpazioIvaA.LastIndexOf(",") = SpazioIvaA.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If

                    ' SpazioIvaA is reused here as the truncated form of TotaleIVA2 and later for
                    ' TotaleIVA4, so its value depends on which block ran last.
                    e.Graphics.DrawString(TotaleIVA2 & NomeLogo, font2, Brushes.Black, 300 - (Int(CType(SpazioIvaA.ToString.Length, Integer)) * 5) + OkStampaRighe, 895)

                    OkS3 = If(TotaleImponibile3.ToString.IndexOf(",") < 0, TotaleImponibile3.ToString, TotaleImponibile3.ToString.Substring(0, TotaleImponibile3.ToString.IndexOf(",") + 2))

                    If UBound(Split(TotaleImponibile3, ",")) = 1 Then

                        If TotaleImponibile3.ToString.LastIndexOf(",") = TotaleImponibile3.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf OkS3.LastIndexOf(",") = OkS3.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", font2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TotaleImponibile3 & NomeLogo, font2, Brushes.Black, 210 - (Int(CType(OkS3.ToString.Length, Integer)) * 5) + OkStampaRighe, 917)
                    TotaleIVA3 = (TotaleImponibile3 - Totaleimposta3) / 100 * FIVA3
                    TotaleIVA3 = Math.Round(TotaleIVA3, 2, MidpointRounding.AwayFromZero)
                    SpazioIvaB = If(TotaleIVA3.ToString.IndexOf(",") < 0, TotaleIVA3.ToString, TotaleIVA3.ToString.Substring(0, TotaleIVA3.ToString.IndexOf(",") + 2))

                    If UBound(Split(TotaleIVA3, ",")) = 1 Then

                        If TotaleIVA3.ToString.LastIndexOf(",") = TotaleIVA3.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf SpazioIvaB.LastIndexOf(",") = SpazioIvaB.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If
                    e.Graphics.DrawString(TotaleIVA3 & NomeLogo, font2, Brushes.Black, 300 - (Int(CType(SpazioIvaB.ToString.Length, Integer)) * 5) + OkStampaRighe, 917)
                    OkS4 = If(TotaleImponibile4.ToString.IndexOf(",") < 0, TotaleImponibile4.ToString, TotaleImponibile4.ToString.Substring(0, TotaleImponibile4.ToString.IndexOf(",") + 2))

                    ' This condition splits OkS4, the truncated string, rather than the number
                    ' itself. Because OkS4 keeps the comma, the branch it picks matches the other
                    ' rate blocks.
                    If UBound(Split(OkS4, ",")) = 1 Then

                        If TotaleImponibile4.ToString.LastIndexOf(",") = TotaleImponibile4.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf OkS4.LastIndexOf(",") = OkS4.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", font2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotaleImponibile4 & NomeLogo, font2, Brushes.Black, 210 - (Int(CType(OkS4.ToString.Length, Integer)) * 5) + OkStampaRighe, 939)
                    TotaleIVA4 = (TotaleImponibile4 - Totaleimposta4) / 100 * FIVA4
                    TotaleIVA4 = Math.Round(TotaleIVA4, 2, MidpointRounding.AwayFromZero)

                    SpazioIvaA = If(TotaleIVA4.ToString.IndexOf(",") < 0, TotaleIVA4.ToString, TotaleIVA4.ToString.Substring(0, TotaleIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIVA4, ",")) = 1 Then

                        If TotaleIVA4.ToString.LastIndexOf(",") = TotaleIVA4.ToString.Length - 2 Then
                            OkStampaRighe = 10
                            NomeLogo = "0"
                        ElseIf SpazioIvaA.LastIndexOf(",") = SpazioIvaA.Length - 1 Then
                            OkStampaRighe = 20
                            NomeLogo = "00"
                        Else
                            OkStampaRighe = 10
                            NomeLogo = ""
                        End If

                    Else

                        OkStampaRighe = 0
                        NomeLogo = ",00"
                    End If

                    e.Graphics.DrawString(TotaleIVA4 & NomeLogo, font2, Brushes.Black, 300 - (Int(CType(SpazioIvaA.ToString.Length, Integer)) * 5) + OkStampaRighe, 939)
                End If
            Next



            ' The running TotaleImposta is replaced with the sum of the four buckets' column-7
            ' totals, so rows that match no rate are dropped from this figure.
            TotaleImposta = TotaleIvaFinale + Totaleimposta2 + Totaleimposta3 + Totaleimposta4
            SpazioIvaA = If(TotaleImposta.ToString.IndexOf(",") < 0, TotaleImposta.ToString, TotaleImposta.ToString.Substring(0, TotaleImposta.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleImposta, ",")) = 1 Then

                If TotaleImposta.ToString.LastIndexOf(",") = TotaleImposta.ToString.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf SpazioIvaA.LastIndexOf(",") = SpazioIvaA.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    OkStampaRighe = 10
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If

            ' The column-7 total is drawn right-aligned against x 250 at y 807, using the same
            ' padding rule.
            e.Graphics.DrawString(TotaleImposta & NomeLogo, font2, Brushes.Black, 250 - (Int(CType(SpazioIvaA.ToString.Length, Integer)) * 5) + OkStampaRighe, 807)


            Dim TotaleC As Object
            ' TotaleC is typed Object and holds a Double. Converting it to string and splitting on
            ' the comma behaves exactly as it does for the Double totals.
            TotaleC = TotaleImponibile1 + TotaleImponibile2 + TotaleImponibile3 + TotaleImponibile4
            SpazioIvaB = If(TotaleC.ToString.IndexOf(",") < 0, TotaleC.ToString, TotaleC.ToString.Substring(0, TotaleC.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleC, ",")) = 1 Then

                If TotaleC.ToString.LastIndexOf(",") = TotaleC.ToString.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf SpazioIvaB.LastIndexOf(",") = SpazioIvaB.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    OkStampaRighe = 10
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If

            ' The summed taxable amount is drawn right-aligned against x 90 on the same totals
            ' line.
            e.Graphics.DrawString((TotaleC & NomeLogo), font2, Brushes.Black, 90 - (Int(CType(SpazioIvaB.ToString.Length, Integer)) * 5) + OkStampaRighe, 807)

            Dim TotaleDoc As Double
            ' The three expense boxes are converted with CType under the current culture. A
            ' non-numeric box raises and jumps to L0.
            TotaleDoc = TotaleC - TotaleImposta + If(TextBox15.Text.Trim = "", 0, CType(TextBox15.Text, Double)) + If(TextBox16.Text.Trim = "", 0, CType(TextBox16.Text, Double)) + If(TextBox17.Text.Trim = "", 0, CType(TextBox17.Text, Double))


            ' The document total is TotaleC minus TotaleImposta, plus the three expense boxes. For
            ' example, 100 - 10 + 5 + 0 + 0 = 95, which is printed as "95,00".
            SpazioIva = If(TotaleDoc.ToString.IndexOf(",") < 0, TotaleDoc.ToString, TotaleDoc.ToString.Substring(0, TotaleDoc.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleDoc, ",")) = 1 Then


                If TotaleDoc.ToString.LastIndexOf(",") = TotaleDoc.ToString.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf SpazioIva.LastIndexOf(",") = SpazioIva.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    OkStampaRighe = 10
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If

            ' The x shift here uses the full TotaleDoc string, not its truncated form. A value
            ' with more than one decimal digit therefore starts further left than the other
            ' totals.
            e.Graphics.DrawString((TotaleDoc & NomeLogo), font2, Brushes.Black, 700 - (Int(CType(TotaleDoc.ToString.Length, Integer)) * 5) + OkStampaRighe, 807)

            ' The computed tax total is the sum of the four rate buckets' TotaleIVA values, of
            ' which the first is always zero. It is drawn against x 595 at y 840.
            Totaleimposta1 = TotaleIVA1 + TotaleIVA2 + TotaleIVA3 + TotaleIVA4
            SpazioIvaB = If(Totaleimposta1.ToString.IndexOf(",") < 0, Totaleimposta1.ToString, Totaleimposta1.ToString.Substring(0, Totaleimposta1.ToString.IndexOf(",") + 2))

            If UBound(Split(Totaleimposta1, ",")) = 1 Then

                If Totaleimposta1.ToString.LastIndexOf(",") = Totaleimposta1.ToString.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf SpazioIvaB.LastIndexOf(",") = SpazioIvaB.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    OkStampaRighe = 10
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If
            e.Graphics.DrawString((Totaleimposta1 & NomeLogo), font2, Brushes.Black, 595 - (Int(CType(SpazioIvaB.ToString.Length, Integer)) * 5) + OkStampaRighe, 840)

            Dim DocAcc As Object
            DocAcc = TotaleDoc + Totaleimposta1

            DocAcc = DataGridView3.Item(1, 0).Value
            If UBound(Split(DocAcc, ",")) = 1 Then

                OkStampaRighe = 20
                NomeLogo = ""
            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If
            e.Graphics.DrawString(DocAcc & NomeLogo, font2, Brushes.Black, 700 - (Int(CType(DocAcc.ToString.Length, Integer)) * 5) + OkStampaRighe, 840)

            ' The three expense boxes get the same suffix rules but are drawn at fixed x positions
            ' 100, 250 and 430. The OkStampaRighe values chosen here do not move them.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & NomeLogo, font2, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then

                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & NomeLogo, font2, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then

                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    OkStampaRighe = 10
                    NomeLogo = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    OkStampaRighe = 20
                    NomeLogo = "00"
                Else
                    NomeLogo = ""
                End If

            Else

                OkStampaRighe = 0
                NomeLogo = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & NomeLogo, font2, Brushes.Black, 430, 840)

            ' Ending the job resets the counters so the next print starts at page 1, row 0.
            ' NumPagine is recomputed as Int(1 + rows/20 - 0.01): 20 rows give 1 page and 21 rows
            ' give 2.
            e.HasMorePages = False

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0



        Else
            ' More pages are requested and the page number is advanced. STARTC and ENDC stay as
            ' they are, so the next call continues from ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' The connection is closed after every page and reopened at the start of the next call.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The normal path also reaches this label. There, Err.Number is 0, so only the fonts are disposed.
L0:


        If Err.Number <> 0 Then
            ' On error, the counters are reset so a reprint starts from page 1. Because
            ' HasMorePages was not set to True on this path, the current job stops.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            ' Either reader may still be open, depending on where the failure happened, so each is
            ' closed only if it exists and is open.
            If MyreaderD IsNot Nothing AndAlso Not MyreaderD.IsClosed Then MyreaderD.Close()
            If MyreaderM IsNot Nothing AndAlso Not MyreaderM.IsClosed Then MyreaderM.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log file is Error.log in the application's startup folder. One line is appended
            ' per failure, holding the day/month/year, hour:minute, error number, Erl, form name
            ' and description.
            Dim LOGFILE As String = Application.StartupPath & "\" & "Error.log"
            Dim stringaLog(17) As String
            stringaLog(0) = System.DateTime.Now().Day.ToString
            stringaLog(1) = "/"
            stringaLog(2) = System.DateTime.Now().Month.ToString
            stringaLog(3) = "/"
            stringaLog(4) = System.DateTime.Now().Year.ToString
            stringaLog(5) = " Ora:"
            stringaLog(6) = Date.Now.Hour
            stringaLog(7) = ":"
            stringaLog(8) = System.DateTime.Now().Minute
            stringaLog(9) = " - Error Number: "
            stringaLog(10) = Err.Number
            stringaLog(11) = " Line:"
            stringaLog(12) = Err.Erl
            stringaLog(13) = " in Form "
            stringaLog(14) = Me.Name.ToString
            stringaLog(15) = " - Descrizione Tecnica: "
            stringaLog(16) = Err.Description
            stringaLog(17) = vbCrLf
            ' AppendAllText creates the file if needed. If this write fails, no further handler
            ' runs inside this method.
            System.IO.File.AppendAllText(LOGFILE, String.Concat(stringaLog))

        Else
        End If
        ' All six fonts are disposed here on both paths, because both the normal flow and the
        ' error handler end at this point.
        font1.Dispose()
        font2.Dispose()
        font3.Dispose()
        font4.Dispose()
        font5.Dispose()
        font6.Dispose()


    End Sub


End Class
