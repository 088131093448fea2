' Prints one page per call of a document whose sender header comes from the first row of the
' DatiDDT table, whose recipient and transport details come from the form's text boxes and combo
' boxes, and whose item lines come from DataGridView1 at 20 rows per page. On the last page it
' also sums the rows by VAT rate and prints the taxable amounts, VAT and totals. The form-level
' fields STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry the paging
' position from one PrintPage call to the next, and the last page resets them. The remaining
' handlers stop typing into some combo boxes, and re-run riempidaticlienti when a selection or
' check box changes.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. It draws the fixed header and the current 20-row slice of
    ''' DataGridView1, and then either draws the totals and ends the job or asks for another page.
    ''' Whether it succeeds or fails, it finishes at herr, which releases resources.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo further down, any failure is skipped and drawing continues.
        ' Examples are the connection failing to open or the background picture being missing.
        On Error Resume Next
        Dim cm1 As New OleDbCommand
        ' The connection is opened only when it is closed. It is closed again before herr and once
        ' more inside the cleanup.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cm1.Connection = objConnection
        Dim ii As Integer
        Dim i As Integer
        Dim sSql As String
        Dim LineaStringa As String
        Dim myfont As Font
        Dim myfont1 As Font
        Dim myfont2 As Font
        Dim myfont24 As Font
        Dim myfont3 As Font
        Dim myfont4 As Font
        Dim d As Integer = 0
        Dim filename As String
        Dim ValoreStringa As String
        Dim Esenzione As Double
        Dim ImponibileIVA4 As Double
        Dim ImponibileIVA10 As Double
        Dim ImponibileIVA20 As Double
        Dim IVA0 As Double
        Dim IVA4 As Double
        Dim IVA10 As Double
        Dim IVA20 As Double
        Dim ScontoEsente As Double
        Dim ScontoIVA4 As Double
        Dim ScontoIVA10 As Double
        Dim ScontoIVA20 As Double
        Dim TotaleIVA As Double
        Dim TotaleDocumento As Double
        Dim TotaleImponibili As Object
        Dim TotDocumento As Object
        Dim STRINGAsenzaIVA As String
        Dim IVA4STRINGA As String
        Dim IVA10STRINGA As String
        Dim IVA20STRINGA As String
        Dim TotaleIvaSTRINGA As String
        Dim TotaleImponibiliSTRINGA As String
        Dim TotaleDocumentoSTRINGA As String
        Dim ImponibileIVA4STRINGA As String
        Dim ImponibileIVA10STRINGA As String
        Dim ImponibileIVA20STRINGA As String
        Dim TotImponibile As Double
        Dim TotImponibileSTAMPA1 As String
        Dim RigaExc() As String
        Dim LOGO As Image
        Dim LogoFile As Image

        ' All six fonts are created for every page and disposed at herr, so none of them outlives
        ' a single page.
        myfont = New Drawing.Font("Arial", 8)
        myfont1 = New Drawing.Font("Arial", 10)
        myfont2 = New Drawing.Font("Arial", 11, FontStyle.Bold)
        myfont24 = New Drawing.Font("Arial", 10)
        myfont3 = New Drawing.Font("Arial", 16, FontStyle.Bold)
        myfont4 = New Drawing.Font("Arial", 7, FontStyle.Bold)
        ' The background image is drawn over the full 800x1200 area first, so every later string
        ' is drawn on top of it.
        LOGO = ArcImg.PictureBox1.Image
        e.Graphics.DrawImage(LOGO, 0, 0, 800, 1200)
        ' From here on, any failure jumps to herr, which cleans up and reports the error.
        ' HasMorePages is then left at its default of False, so the print job stops after this
        ' page.
        On Error GoTo herr
        sSql = "Select * FROM DatiDDT"
        cm1 = New OleDbCommand(sSql, objConnection)
        ' Only the first row returned is read. Column 10 holds an image path and columns 1 to 9
        ' hold the sender lines.
        Dim MyReader As OleDbDataReader = cm1.ExecuteReader
        MyReader.Read()
        filename = MyReader.Item(10)
        ' If the image file exists, it is drawn at the top left and the sender lines go beneath it
        ' in the 7pt font, 10 units apart. Otherwise the same lines start near the top in 11pt
        ' bold, 25 units apart.
        If IO.File.Exists(filename) Then
            ' The loaded image stays open until LogoFile is disposed at herr.
            LogoFile = Image.FromFile(filename)
            e.Graphics.DrawImage(LogoFile, 40, 10, 200, 100)
            ValoreStringa = (MyReader.Item(1)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont4, Brushes.Black, 40, 111)
            ValoreStringa = (MyReader.Item(2)).ToString & "   N° " & (MyReader.Item(3)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont4, Brushes.Black, 40, 121)
            ValoreStringa = "CAP " & (MyReader.Item(4)).ToString & " - " & (MyReader.Item(5)).ToString & " - " & (MyReader.Item(6)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont4, Brushes.Black, 40, 131)
            ValoreStringa = "Piva " & (MyReader.Item(7)).ToString & " - CF " & (MyReader.Item(8)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont4, Brushes.Black, 40, 141)
            ValoreStringa = (MyReader.Item(9)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont4, Brushes.Black, 40, 151)
        Else
            ValoreStringa = (MyReader.Item(1)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont2, Brushes.Black, 40, 20)
            ValoreStringa = (MyReader.Item(2)).ToString & "   N° " & (MyReader.Item(3)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont2, Brushes.Black, 40, 45)
            ValoreStringa = "CAP " & (MyReader.Item(4)).ToString & " - " & (MyReader.Item(5)).ToString & " - " & (MyReader.Item(6)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont2, Brushes.Black, 40, 70)
            ValoreStringa = "Piva " & (MyReader.Item(7)).ToString & " - CF " & (MyReader.Item(8)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont2, Brushes.Black, 40, 95)
            ValoreStringa = (MyReader.Item(9)).ToString
            e.Graphics.DrawString(ValoreStringa, myfont2, Brushes.Black, 40, 120)
        End If
        ' The reader is closed here because the connection is shared with the rest of the method
        ' and with the cleanup.
        MyReader.Close()
        ' The recipient block is drawn in the right-hand column at x=450, with one line every 20
        ' units.
        ValoreStringa = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 450, 40)
        ValoreStringa = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 450, 60)
        ValoreStringa = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 450, 80)
        ValoreStringa = TextBox8.Text
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 505, 175)
        ValoreStringa = TextBox9.Text
        e.Graphics.DrawString(ValoreStringa, myfont, Brushes.Black, 640, 175)
        Dim d01 As Date
        ' The three parts are joined with slashes and converted to Date under the current culture.
        ' Text that does not form a valid date raises an error and goes to herr.
        d01 = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        ValoreStringa = "DDT"
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 40, 175)
        ValoreStringa = ComboBox7.Text
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 210, 175)
        ValoreStringa = d01
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 280, 175)
        ' Shows the current page number against the total, for example "2/3".
        ValoreStringa = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 375, 175)

        ValoreStringa = "Motivo del DDT : " & TextBox23.Text
        e.Graphics.DrawString(ValoreStringa, myfont1, Brushes.Black, 280, 235)
        ValoreStringa = "Vettore : " & TextBox26.Text
        e.Graphics.DrawString(ValoreStringa, myfont, Brushes.Black, 40, 205)
        ValoreStringa = "Porto : " & TextBox25.Text
        e.Graphics.DrawString(ValoreStringa, myfont, Brushes.Black, 280, 205)
        ValoreStringa = "Destinazione : " & TextBox24.Text
        e.Graphics.DrawString(ValoreStringa, myfont, Brushes.Black, 505, 205)
        ' The day, month and year are joined without zero padding. For example, day 5 and month 3
        ' give "5/3/" followed by the year.
        ValoreStringa = "Inizio Trasporto : " & DateTimePicker1.Value.Date.Day.ToString & "/" & DateTimePicker1.Value.Date.Month.ToString & "/" & DateTimePicker1.Value.Date.Year.ToString
        e.Graphics.DrawString(ValoreStringa, myfont, Brushes.Black, 40, 240)


        ' Moves the row window forward. A middle page takes the next 20 rows, and the last page
        ' takes everything up to NumeroRighe. With 45 rows, the pages cover 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe

        Else
            STARTC = ENDC
            ENDC = ENDC + 20

        End If

        For ii = STARTC To ENDC - 1


            ' Since RIGHEfatte is set to ii+1 below, this is true only while rows remain, so the
            ' loop never goes past NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The y position restarts at 280 on each page. For example, row 20 on page 2 gives
                ' 280 + 500 - 500 = 280. The x position moves left 5 units per character of cell 1
                ' to roughly right-align it at 460.
                e.Graphics.DrawString(DataGridView1.Rows(ii).Cells(0).Value & " " & DataGridView1.Rows(ii).Cells(1).Value, myfont1, Brushes.Black, 460 - (Int(DataGridView1.Rows(ii).Cells(1).Value.ToString.Length)) * 5, 280 + ii * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(ii).Cells(2).Value, myfont1, Brushes.Black, 40, 280 + ii * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(ii).Cells(3).Value, myfont1, Brushes.Black, 148, 280 + ii * 25 - ((NumPagParziale - 1) * 20 * 25))
                ' Splitting on "," detects a value that already has a decimal part. This assumes
                ' the current culture writes "," as the decimal separator.
                RigaExc = Split(DataGridView1.Rows(ii).Cells(4).Value.ToString, ",")

                ' With exactly one comma, the text prints as it is and shifts 20 units right.
                ' Otherwise ",00" is appended. For example, "12" prints "12,00" at x=570, and
                ' "12,5" prints at 580 - 20 + 20 = 580.
                If UBound(RigaExc) = 1 Then
                    d = 20
                    LineaStringa = ""
                Else
                    d = 0
                    LineaStringa = ",00"

                End If

                e.Graphics.DrawString(DataGridView1.Rows(ii).Cells(4).Value & LineaStringa, myfont1, Brushes.Black, 580 - (Int(DataGridView1.Rows(ii).Cells(4).Value.ToString.Length) * 5) + d, 280 + ii * 25 - ((NumPagParziale - 1) * 20 * 25))
                RigaExc = Split(DataGridView1.Rows(ii).Cells(5).Value.ToString, ",")

                If UBound(RigaExc) = 1 Then
                    d = 20
                    LineaStringa = ""
                Else
                    d = 0
                    LineaStringa = ",00"

                End If

                e.Graphics.DrawString(DataGridView1.Rows(ii).Cells(5).Value & LineaStringa, myfont1, Brushes.Black, 700 - (Int(DataGridView1.Rows(ii).Cells(5).Value.ToString.Length) * 5) + d, 280 + ii * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' Records how many rows have been printed so far; the guard above checks this
                ' value on later pages.
                RIGHEfatte = ii + 1


            End If

        Next

        ' Totals are drawn only on the last page. Earlier pages skip straight to requesting
        ' another page.
        If NumPagParziale = NumPagine Then
            Esenzione = 0
            ImponibileIVA4 = 0
            ImponibileIVA10 = 0
            ImponibileIVA20 = 0
            IVA0 = 0
            IVA4 = 0
            IVA10 = 0
            IVA20 = 0
            TotImponibile = 0
            ScontoEsente = 0
            ScontoIVA4 = 0
            ScontoIVA10 = 0
            ScontoIVA20 = 0
            TotaleImponibiliSTRINGA = ""
            TotaleDocumentoSTRINGA = ""
            ' Walks every row of the grid, not just this page's slice, so the totals cover the
            ' whole document.
            For i = 0 To DataGridView1.RowCount - 1
                ' Cell 6 selects the band. Cell 5 adds to that band's taxable amount and cell 7 to
                ' its discount. A rate other than 0, 4, 10 or 20 adds to no band.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString()

                    Case "0"

                        Esenzione = Esenzione + DataGridView1.Rows(i).Cells(5).Value
                        ScontoEsente = ScontoEsente + DataGridView1.Rows(i).Cells(7).Value

                    Case "4"

                        ImponibileIVA4 = ImponibileIVA4 + DataGridView1.Rows(i).Cells(5).Value
                        ScontoIVA4 = ScontoIVA4 + DataGridView1.Rows(i).Cells(7).Value
                    Case "10"
                        ImponibileIVA10 = ImponibileIVA10 + DataGridView1.Rows(i).Cells(5).Value
                        ScontoIVA10 = ScontoIVA10 + DataGridView1.Rows(i).Cells(7).Value
                    Case "20"
                        ImponibileIVA20 = ImponibileIVA20 + DataGridView1.Rows(i).Cells(5).Value
                        ScontoIVA20 = ScontoIVA20 + DataGridView1.Rows(i).Cells(7).Value

                End Select

                ' This running sum is replaced after the loop by the sum of the four discount
                ' totals, so the value built here is never printed.
                TotImponibile = TotImponibile + DataGridView1.Rows(i).Cells(7).Value
                ' The summary is drawn once, on the iteration for the last row. On the last page
                ' ENDC equals NumeroRighe, so by then every row has been accumulated.
                If i = ENDC - 1 Then
                    ' Keeps at most one digit after the comma and is used only to size the x
                    ' offset. For example, "123,456" becomes "123,4", a length of 5, which gives x
                    ' = 210 - 25 = 185 before d is added.
                    STRINGAsenzaIVA = If(Esenzione.ToString.IndexOf(",") < 0, Esenzione.ToString, Esenzione.ToString.Substring(0, Esenzione.ToString.IndexOf(",") + 2))
                    RigaExc = Split(Esenzione, ",")
                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If
                    e.Graphics.DrawString("Esente " & ComboBox6.Text, myfont1, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Esenzione & LineaStringa, myfont1, Brushes.Black, 210 - (Int(STRINGAsenzaIVA.ToString.Length) * 5) + d, 873)
                    d = 0
                    ' The exempt band's VAT column is printed as a zero value followed by ",00".
                    IVA0 = "0,00"
                    e.Graphics.DrawString(IVA0 & ",00", myfont1, Brushes.Black, 300 - (Int(IVA0.ToString.Length) * 5) + d, 873)
                    ImponibileIVA4STRINGA = If(ImponibileIVA4.ToString.IndexOf(",") < 0, ImponibileIVA4.ToString, ImponibileIVA4.ToString.Substring(0, ImponibileIVA4.ToString.IndexOf(",") + 2))
                    RigaExc = Split(ImponibileIVA4, ",")
                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If
                    e.Graphics.DrawString("4%", myfont1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ImponibileIVA4 & LineaStringa, myfont1, Brushes.Black, 210 - (Int(ImponibileIVA4STRINGA.ToString.Length) * 5) + d, 895)
                    ' VAT is charged on the taxable amount minus the band's discount and rounded
                    ' to 2 decimals, with halves rounded away from zero. For example, 100 taxable
                    ' and 12,5 discount give 87,5 × 4/100 = 3,5.
                    IVA4 = (ImponibileIVA4 - ScontoIVA4) / 100 * 4
                    IVA4 = Math.Round(IVA4, 2, MidpointRounding.AwayFromZero)

                    IVA4STRINGA = If(IVA4.ToString.IndexOf(",") < 0, IVA4.ToString, IVA4.ToString.Substring(0, IVA4.ToString.IndexOf(",") + 2))

                    RigaExc = Split(IVA4, ",")

                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If

                    e.Graphics.DrawString(IVA4 & LineaStringa, myfont1, Brushes.Black, 300 - (Int(IVA4STRINGA.ToString.Length) * 5) + d, 895)

                    ImponibileIVA10STRINGA = If(ImponibileIVA10.ToString.IndexOf(",") < 0, ImponibileIVA10.ToString, ImponibileIVA10.ToString.Substring(0, ImponibileIVA10.ToString.IndexOf(",") + 2))

                    RigaExc = Split(ImponibileIVA10, ",")

                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If

                    e.Graphics.DrawString("10%", myfont1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(ImponibileIVA10 & LineaStringa, myfont1, Brushes.Black, 210 - (Int(ImponibileIVA10STRINGA.ToString.Length) * 5) + d, 917)
                    IVA10 = (ImponibileIVA10 - ScontoIVA10) / 100 * 10
                    IVA10 = Math.Round(IVA10, 2, MidpointRounding.AwayFromZero)
                    IVA10STRINGA = If(IVA10.ToString.IndexOf(",") < 0, IVA10.ToString, IVA10.ToString.Substring(0, IVA10.ToString.IndexOf(",") + 2))
                    RigaExc = Split(IVA10, ",")

                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If

                    e.Graphics.DrawString(IVA10 & LineaStringa, myfont1, Brushes.Black, 300 - (Int(IVA10STRINGA.ToString.Length) * 5) + d, 917)

                    ImponibileIVA20STRINGA = If(ImponibileIVA20.ToString.IndexOf(",") < 0, ImponibileIVA20.ToString, ImponibileIVA20.ToString.Substring(0, ImponibileIVA20.ToString.IndexOf(",") + 2))
                    RigaExc = Split(ImponibileIVA20STRINGA, ",")
                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If
                    e.Graphics.DrawString("20%", myfont1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(ImponibileIVA20 & LineaStringa, myfont1, Brushes.Black, 210 - (Int(ImponibileIVA20STRINGA.ToString.Length) * 5) + d, 939)
                    IVA20 = (ImponibileIVA20 - ScontoIVA20) / 100 * 20
                    IVA20 = Math.Round(IVA20, 2, MidpointRounding.AwayFromZero)
                    IVA20STRINGA = If(IVA20.ToString.IndexOf(",") < 0, IVA20.ToString, IVA20.ToString.Substring(0, IVA20.ToString.IndexOf(",") + 2))
                    RigaExc = Split(IVA20, ",")
                    If UBound(RigaExc) = 1 Then
                        d = 20
                        LineaStringa = ""
                    Else
                        d = 0
                        LineaStringa = ",00"
                    End If
                    e.Graphics.DrawString(IVA20 & LineaStringa, myfont1, Brushes.Black, 300 - (Int(IVA20STRINGA.ToString.Length) * 5) + d, 939)
                End If
            Next

            ' This total of all discounts is printed at x≈250, y=807, between the taxable total
            ' and the document total.
            TotImponibile = ScontoEsente + ScontoIVA4 + ScontoIVA10 + ScontoIVA20

            TotImponibileSTAMPA1 = If(TotImponibile.ToString.IndexOf(",") < 0, TotImponibile.ToString, TotImponibile.ToString.Substring(0, TotImponibile.ToString.IndexOf(",") + 2))
            RigaExc = Split(TotImponibile, ",")
            If UBound(RigaExc) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TotImponibile & LineaStringa, myfont1, Brushes.Black, 250 - (Int(TotImponibileSTAMPA1.ToString.Length) * 5) + d, 807)
            ' The sum of the four taxable amounts is printed at the left of the 807 row.
            TotaleImponibili = Esenzione + ImponibileIVA4 + ImponibileIVA10 + ImponibileIVA20
            TotaleImponibiliSTRINGA = If(TotaleImponibili.ToString.IndexOf(",") < 0, TotaleImponibili.ToString, TotaleImponibili.ToString.Substring(0, TotaleImponibili.ToString.IndexOf(",") + 2))
            RigaExc = Split(TotaleImponibili, ",")
            If UBound(RigaExc) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TotaleImponibili & LineaStringa, myfont1, Brushes.Black, 90 - (Int(TotaleImponibiliSTRINGA.ToString.Length) * 5) + d, 807)
            ' The three extra charges are read with CDbl under the current culture; a blank box
            ' counts as 0. A non-numeric box raises an error, and the handler at herr ends the page there.
            TotaleDocumento = TotaleImponibili - TotImponibile + (If(TextBox15.Text.Trim() = "", 0, CDbl(TextBox15.Text)) * 1) + (If(TextBox16.Text.Trim() = "", 0, CDbl(TextBox16.Text)) * 1) + (If(TextBox17.Text.Trim() = "", 0, CDbl(TextBox17.Text)) * 1)


            ' The x position here uses the full string length, not the shortened copy.
            TotaleDocumentoSTRINGA = If(TotaleDocumento.ToString.IndexOf(",") < 0, TotaleDocumento.ToString, TotaleDocumento.ToString.Substring(0, TotaleDocumento.ToString.IndexOf(",") + 2))
            RigaExc = Split(TotaleDocumento, ",")
            If UBound(RigaExc) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TotaleDocumento & LineaStringa, myfont1, Brushes.Black, 700 - (Int(TotaleDocumento.ToString.Length) * 5) + d, 807)
            TotaleIVA = IVA0 + IVA4 + IVA10 + IVA20
            TotaleIvaSTRINGA = If(TotaleIVA.ToString.IndexOf(",") < 0, TotaleIVA.ToString, TotaleIVA.ToString.Substring(0, TotaleIVA.ToString.IndexOf(",") + 2))
            RigaExc = Split(TotaleIVA, ",")
            If UBound(RigaExc) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TotaleIVA & LineaStringa, myfont1, Brushes.Black, 595 - (Int(TotaleIvaSTRINGA.ToString.Length) * 5) + d, 840)

            ' The computed sum is immediately replaced. The figure printed as the grand total is
            ' the value in row 0, column 1 of DataGridView3.
            TotDocumento = TotaleDocumento + TotaleIVA
            TotDocumento = DataGridView3.Item(1, 0).Value
            RigaExc = Split(TotDocumento, ",")
            If UBound(RigaExc) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TotDocumento & LineaStringa, myfont1, Brushes.Black, 700 - (Int(TotDocumento.ToString.Length) * 5) + d, 840)
            ' The three extra charges are echoed exactly as typed, with ",00" appended when the
            ' text has no single comma. Their x positions are fixed, so d has no effect here.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & LineaStringa, myfont1, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & LineaStringa, myfont1, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                d = 20
                LineaStringa = ""
            Else
                d = 0
                LineaStringa = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & LineaStringa, myfont1, Brushes.Black, 430, 840)

            ' Ends the job, then resets the shared paging fields so the next print starts from the
            ' first row.
            e.HasMorePages = False

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Rounds the page count up by subtracting 0.01 before Int. For example, 20 rows give
            ' Int(1.99)=1, 21 give Int(2.04)=2, and 0 rows give 0.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0

        Else
            ' The printing framework calls this handler again for the next page, which uses the
            ' new page number in its y offsets.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

herr:

        ' Each resource is released only if it was created and is still open, so cleanup works
        ' whatever step failed.
        If MyReader IsNot Nothing AndAlso Not MyReader.IsClosed Then MyReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If LogoFile IsNot Nothing Then LogoFile.Dispose()
        If myfont IsNot Nothing Then myfont.Dispose()
        If myfont1 IsNot Nothing Then myfont1.Dispose()
        If myfont2 IsNot Nothing Then myfont2.Dispose()
        If myfont24 IsNot Nothing Then myfont24.Dispose()
        If myfont3 IsNot Nothing Then myfont3.Dispose()
        If myfont4 IsNot Nothing Then myfont4.Dispose()
        ' On an error, the user is shown a message and a line is appended to Error.log in the
        ' application's startup folder, giving the time, the error number, the Erl value, the form
        ' name and the description.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFilePath1 As String = Application.StartupPath & "\" & "Error.log"
            IO.File.AppendAllText(sFilePath1, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)

            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Setting Handled discards every typed character, so the value can only be chosen from the
    ''' list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress

        e.Handled = True

    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' There is no Handles clause, so this runs only if it is attached with AddHandler.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Also has no Handles clause. Once riempidaticlienti has run, Button6 is enabled only if the
    ''' grid has rows and ComboBox4 is not empty.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        riempidaticlienti()
        ' And evaluates both sides even when the grid is empty; this has no effect here because
        ' both checks are simple reads.
        If DataGridView1.RowCount > 0 And Not ComboBox4.Text = "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Toggling the check box reloads the data through the same routine as the selection handler,
    ''' without changing Button6.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

End Class
