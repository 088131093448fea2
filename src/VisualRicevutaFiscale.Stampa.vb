' Prints a multi-page receipt, one page per PrintPage call of PrintDocument2. Each page gets a
' background form image, a company header from the first DatiFatture row, customer and document
' data from the form's controls, and a window of product rows from DataGridView1. Pages are
' coordinated through form-level fields (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe,
' RIGHEfatte). Each call moves the row window forward and sets HasMorePages. The last page also
' sums amounts per VAT rate, computes the tax and grand totals, and then resets those fields for
' the next job. Amounts are padded to two decimals by inspecting comma-separated text, and x
' positions are shifted about 5 units per character to approximate right alignment.
Imports System.Drawing.Printing
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Data.Odbc
Imports System.Drawing
Imports System.IO
Imports System.Math
Imports System.Security.Cryptography
Imports System.Drawing.Bitmap
Imports Microsoft.Office.Interop


Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

#Region "STAMPA RICEVUTA DI ACCOMPAGNAMENTO"

    ''' <summary>
    ''' Runs once per page while HasMorePages stays True. Which rows and totals it draws depends
    ''' only on the shared paging fields, not on anything carried in e.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        ' Until the jump handler is set below, a failure while opening the connection or drawing
        ' the background is skipped and the page continues.
        On Error Resume Next

        ' The connection is opened here and closed at the end of each page, so every page reopens
        ' it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As New OleDb.OleDbCommand
        objCommand.Connection = objConnection

        Dim arg As Integer
        Dim arg2 As String
        Dim arg10 As Date
        arg = 0

        ' New fonts are made for every page and disposed at the end. That happens on the error
        ' path too, because the label code falls through to the disposal.
        Dim Font As System.Drawing.Font = New Font("Arial", 8)
        Dim FontBig As System.Drawing.Font = New Font("Arial", 10)
        Dim FontVeryBig As System.Drawing.Font = New Font("Arial", 11, FontStyle.Bold)
        Dim FontBigI As System.Drawing.Font = New Font("Arial", 10)
        Dim FontBigX As System.Drawing.Font = New Font("Arial", 16, FontStyle.Bold)
        Dim BOLD As System.Drawing.Font = New Font("Arial", 7, FontStyle.Bold)

        Dim X As String
        Dim I As Integer
        ' The background goes first so all later text is drawn over it, stretched to 800 by 1200
        ' from the page's top-left corner.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any error jumps to the label. HasMorePages then keeps its default False, so
        ' printing stops, and the paging fields keep whatever values they had.
        On Error GoTo errore_frmricevutafiscale

        ' Only the first row is read, and columns are taken by position, so the table's column
        ' order must match the indexes used below.
        Dim sSQLS As String = "Select * FROM DatiFatture"
        Dim oleDbLocalCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(sSQLS, objConnection)
        Dim oleDBLocalDataReader As OleDb.OleDbDataReader = oleDbLocalCommand.ExecuteReader
        oleDBLocalDataReader.Read()

        Dim LogoAz As String
        ' Column 10 holds a file path. If that file exists, the logo is drawn and the header lines
        ' are set small beneath it. Otherwise the same lines are printed larger at the top.
        LogoAz = CType(oleDBLocalDataReader(10), String)

        If IO.File.Exists(LogoAz) Then
            ' The image is disposed right after drawing so the file is not held open between
            ' pages.
            Dim LogoImg As Image = Image.FromFile(LogoAz)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            LogoImg.Dispose()

            X = oleDBLocalDataReader(1).ToString
            e.Graphics.DrawString(X, BOLD, Brushes.Black, 40, 111)
            X = oleDBLocalDataReader(2).ToString + "   N° " + oleDBLocalDataReader(3).ToString
            e.Graphics.DrawString(X, BOLD, Brushes.Black, 40, 121)
            X = "CAP " + oleDBLocalDataReader(4).ToString + " - " + oleDBLocalDataReader(5).ToString + " - " + oleDBLocalDataReader(6).ToString
            e.Graphics.DrawString(X, BOLD, Brushes.Black, 40, 131)
            X = "Piva " + oleDBLocalDataReader(7).ToString + " - CF " + oleDBLocalDataReader(8).ToString
            e.Graphics.DrawString(X, BOLD, Brushes.Black, 40, 141)
            X = oleDBLocalDataReader(9).ToString
            e.Graphics.DrawString(X, BOLD, Brushes.Black, 40, 151)

        Else
            ' Without a logo, the five header lines are spaced 25 units apart starting at y 20.
            X = oleDBLocalDataReader(1).ToString
            e.Graphics.DrawString(X, FontVeryBig, Brushes.Black, 40, 20)
            X = oleDBLocalDataReader(2).ToString + "   N° " + oleDBLocalDataReader(3).ToString
            e.Graphics.DrawString(X, FontVeryBig, Brushes.Black, 40, 45)
            X = "CAP " + oleDBLocalDataReader(4).ToString + " - " + oleDBLocalDataReader(5).ToString + " - " + oleDBLocalDataReader(6).ToString
            e.Graphics.DrawString(X, FontVeryBig, Brushes.Black, 40, 70)
            X = "Piva " + oleDBLocalDataReader(7).ToString + " - CF " + oleDBLocalDataReader(8).ToString
            e.Graphics.DrawString(X, FontVeryBig, Brushes.Black, 40, 95)
            X = oleDBLocalDataReader(9).ToString
            e.Graphics.DrawString(X, FontVeryBig, Brushes.Black, 40, 120)
        End If


        ' The reader is closed here, before the grid work. The error branch closes it only if a
        ' failure happened before this point.
        oleDBLocalDataReader.Close()

        'DATI CLIENTE
        X = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        ' The customer block sits at x 450, y 40 to 80. TextBox8 and TextBox9 share y 175 with the
        ' document header row.
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 450, 40)
        X = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 450, 60)
        X = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 450, 80)
        X = TextBox8.Text
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 505, 175)
        X = TextBox9.Text
        e.Graphics.DrawString(X, Font, Brushes.Black, 640, 175)

        ' Day, ComboBox9 and ComboBox1 are joined as day/month/year text and converted with the
        ' current culture. Text that is not a valid date sends control to the handler, so nothing
        ' after this is drawn for the page.
        arg10 = CType(giorno & "/" & ComboBox9.Text & "/" & ComboBox1.Text, Date)

        X = "Ricevuta Fiscale"
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 40, 175)
        X = ComboBox7.Text
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 210, 175)
        X = arg10
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 280, 175)
        ' Page counter, for example "2/3" on the second of three pages.
        X = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 375, 175)
        X = ComboBox4.Text
        e.Graphics.DrawString(X, FontBig, Brushes.Black, 40, 240)

        ' Printed 35 units above the ComboBox4 text, and only when the box is not empty.
        If TextBox23.Text <> "" Then
            X = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(X, FontBig, Brushes.Black, 40, 240 - 35)
        End If

        ' The exemption line appears only while ComboBox6 is visible, which ties it to that
        ' control's state on the form.
        If ComboBox6.Visible = True Then
            X = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(X, FontBig, Brushes.Black, 40, 963)
        End If

        ' The previous page's ENDC becomes this page's start. Earlier pages take 20 rows, and the
        ' last page takes the rest up to NumeroRighe. With 45 rows and 3 pages, the windows are
        ' 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' y is 280 + I*25 minus 500 for each earlier page, so each page starts at y 280. On page
        ' 2, row 20 gives 280 + 500 - 500 = 280. This holds only while STARTC equals (page - 1) *
        ' 20.
        For I = STARTC To ENDC - 1
            ' RIGHEfatte counts the rows drawn so far, so this test is just RIGHEfatte <
            ' NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                'STAMPIAMO RIGHE PRODOTTI
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(0).Value & " " & DataGridView1.Rows(I).Cells(1).Value, FontBig, Brushes.Black, 460 - Int(DataGridView1.Rows(I).Cells(1).Value.ToString.Length * 5), 280 + (I * 25) - (((NumPagParziale - 1) * 20) * 25))
                ' Columns 2 and 3 are left-aligned at fixed x. The columns 0-1 text before them
                ' moves left 5 units per character of column 1, so it ends near x 460.
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(2).Value, FontBig, Brushes.Black, 40, 280 + (I * 25) - (((NumPagParziale - 1) * 20) * 25))
                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(3).Value, FontBig, Brushes.Black, 148, 280 + (I * 25) - (((NumPagParziale - 1) * 20) * 25))


                ' A single comma means the text already has decimals, so nothing is appended and x
                ' shifts 20. Without one, ",00" is appended. For example, "12" prints "12,00" at
                ' 580-10 = 570, and "12,50" prints at 580-25+20 = 575.
                If UBound(Split(DataGridView1.Rows(I).Cells(4).Value.ToString, ",")) = 1 Then
                    arg = 20
                    arg2 = ""
                Else
                    arg = 0
                    arg2 = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(4).Value & arg2, FontBig, Brushes.Black, 580 - Int(DataGridView1.Rows(I).Cells(4).Value.ToString.Length * 5) + arg, 280 + (I * 25) - (((NumPagParziale - 1) * 20) * 25))

                If UBound(Split(DataGridView1.Rows(I).Cells(5).Value.ToString, ",")) = 1 Then
                    arg = 20
                    arg2 = ""
                Else
                    arg = 0
                    arg2 = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(I).Cells(5).Value & arg2, FontBig, Brushes.Black, 700 - Int(DataGridView1.Rows(I).Cells(5).Value.ToString.Length * 5) + arg, 280 + (I * 25) - (((NumPagParziale - 1) * 20) * 25))

                ' Records progress so a later call does not draw these rows again.
                RIGHEfatte = I + 1

            End If

        Next

        ' Totals are printed only on the last page.
        If NumPagParziale = NumPagine Then

            Dim EUR1, EUR2, EUR3, EUR4 As Double
            Dim IMP1, IMP2, IMP3, IMP4 As Double
            Dim TOTF1, TOTF2, TOTF3, TOTF4 As Double
            Dim TOTCON, TOTIMP, TOTIVA As Double
            Dim CONTF, TOTAL As Object
            Dim STRTOTIVA, STR As String
            Dim RXR, RXT, RXR3, RXR4, RXI2, RXI3, RXI4, RXC, RXP As String

            EUR1 = 0
            EUR2 = 0
            EUR3 = 0
            EUR4 = 0

            IMP1 = 0
            IMP2 = 0
            IMP3 = 0
            IMP4 = 0

            TOTCON = 0
            TOTF1 = 0
            TOTF2 = 0
            TOTF3 = 0
            TOTF4 = 0

            STRTOTIVA = ""
            STR = ""

            ' Sums every row of the grid, not just this page's window. Column 6 is compared as
            ' text with FIVA1 to FIVA4, and the first match wins. Column 5 goes into that rate's
            ' EUR sum and column 7 into its TOTF sum. Rows matching no rate still add to TOTCON
            ' here.
            For J = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(J).Cells(6).Value.ToString

                    Case FIVA1

                        EUR1 = EUR1 + DataGridView1.Rows(J).Cells(5).Value
                        TOTF1 = TOTF1 + DataGridView1.Rows(J).Cells(7).Value

                    Case FIVA2

                        EUR2 = EUR2 + DataGridView1.Rows(J).Cells(5).Value
                        TOTF2 = TOTF2 + DataGridView1.Rows(J).Cells(7).Value

                    Case FIVA3

                        EUR3 = EUR3 + DataGridView1.Rows(J).Cells(5).Value
                        TOTF3 = TOTF3 + DataGridView1.Rows(J).Cells(7).Value

                    Case FIVA4

                        EUR4 = EUR4 + DataGridView1.Rows(J).Cells(5).Value
                        TOTF4 = TOTF4 + DataGridView1.Rows(J).Cells(7).Value

                End Select

                TOTCON = TOTCON + DataGridView1.Rows(J).Cells(7).Value

                ' Drawing waits until J reaches ENDC - 1. On the last page that is NumeroRighe -
                ' 1, so when NumeroRighe equals the grid's row count the sums are complete.
                If J = ENDC - 1 Then

                    ' Cuts the text to one digit after the comma and is used only for width. If
                    ' there is no comma, the whole text is kept.
                    RXR = If(EUR1.ToString.IndexOf(",") < 0, EUR1.ToString, EUR1.ToString.Substring(0, EUR1.ToString.IndexOf(",") + 2))

                    ' The same scheme is used for every total below. One decimal digit gets "0"
                    ' and a shift of 10, two digits get nothing and a shift of 10, and no comma
                    ' gets ",00" and no shift. Width comes from the truncated text, so 12,5 gives
                    ' x 210-20+10 = 200 (printed "12,50") and 12 gives x 210-10 = 200 (printed
                    ' "12,00"). These checks match decimals only when the culture's separator is a
                    ' comma.
                    If UBound(Split(EUR1, ",")) = 1 Then
                        If EUR1.ToString.LastIndexOf(",") = EUR1.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXR.LastIndexOf(",") = RXR.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If


                    ' The first rate band is labelled with the ComboBox6 text, and its tax column
                    ' is printed as zero.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontBig, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(EUR1 & arg2, FontBig, Brushes.Black, 210 - Int(RXR.ToString.Length * 5) + arg, 873)
                    arg = 0
                    ' The text "0,00" converts to the Double 0, so the next line prints "0,00".
                    IMP1 = "0,00"
                    e.Graphics.DrawString(IMP1 & ",00", FontBig, Brushes.Black, 300 - Int(IMP1.ToString.Length * 5) + arg, 873)

                    ' The second band uses the same padding at y 895.
                    RXT = If(EUR2.ToString.IndexOf(",") < 0, EUR2.ToString, EUR2.ToString.Substring(0, EUR2.ToString.IndexOf(",") + 2))

                    If UBound(Split(EUR2, ",")) = 1 Then
                        If EUR2.ToString.LastIndexOf(",") = EUR2.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXT.LastIndexOf(",") = RXT.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If

                    e.Graphics.DrawString(FIVA2 & "%", FontBig, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(EUR2 & arg2, FontBig, Brushes.Black, 210 - Int(RXT.ToString.Length * 5) + arg, 895)

                    ' Tax is (band sum - column 7 sum) / 100 * rate, rounded to cents with halves
                    ' away from zero. With EUR2 122, TOTF2 100 and FIVA2 22, that is 22 / 100 * 22
                    ' = 4.84.
                    IMP2 = (EUR2 - TOTF2) / 100 * FIVA2
                    IMP2 = Math.Round(IMP2, 2, MidpointRounding.AwayFromZero)

                    RXI2 = If(IMP2.ToString.IndexOf(",") < 0, IMP2.ToString, IMP2.ToString.Substring(0, IMP2.ToString.IndexOf(",") + 2))

                    If UBound(Split(IMP2, ",")) = 1 Then

                        If IMP2.ToString.LastIndexOf(",") = IMP2.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXI2.LastIndexOf(",") = RXI2.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If

                    e.Graphics.DrawString(IMP2 & arg2, FontBig, Brushes.Black, 300 - Int(RXI2.ToString.Length * 5) + arg, 895)

                    ' The third band repeats the pattern at y 917.
                    RXR3 = If(EUR3.ToString.IndexOf(",") < 0, EUR3.ToString, EUR3.ToString.Substring(0, EUR3.ToString.IndexOf(",") + 2))

                    If UBound(Split(EUR3, ",")) = 1 Then
                        If EUR3.ToString.LastIndexOf(",") = EUR3.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXR3.LastIndexOf(",") = RXR3.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", FontBig, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(EUR3 & arg2, FontBig, Brushes.Black, 210 - Int(RXR3.ToString.Length * 5) + arg, 917)

                    ' Same tax formula as the second band, using the third rate.
                    IMP3 = (EUR3 - TOTF3) / 100 * FIVA3
                    IMP3 = Math.Round(IMP3, 2, MidpointRounding.AwayFromZero)

                    RXI3 = If(IMP3.ToString.IndexOf(",") < 0, IMP3.ToString, IMP3.ToString.Substring(0, IMP3.ToString.IndexOf(",") + 2))

                    If UBound(Split(IMP3, ",")) = 1 Then
                        If IMP3.ToString.LastIndexOf(",") = IMP3.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXI3.LastIndexOf(",") = RXI3.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If

                    e.Graphics.DrawString(IMP3 & arg2, FontBig, Brushes.Black, 300 - Int(RXI3.ToString.Length * 5) + arg, 917)

                    ' The fourth band repeats the pattern at y 939.
                    RXR4 = If(EUR4.ToString.IndexOf(",") < 0, EUR4.ToString, EUR4.ToString.Substring(0, EUR4.ToString.IndexOf(",") + 2))

                    If UBound(Split(RXR4, ",")) = 1 Then
                        If EUR4.ToString.LastIndexOf(",") = EUR4.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXR4.LastIndexOf(",") = RXR4.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", FontBig, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(EUR4 & arg2, FontBig, Brushes.Black, 210 - Int(RXR4.ToString.Length * 5) + arg, 939)

                    ' Same tax formula as the second band, using the fourth rate.
                    IMP4 = (EUR4 - TOTF4) / 100 * FIVA4
                    IMP4 = Math.Round(IMP4, 2, MidpointRounding.AwayFromZero)

                    RXI4 = If(IMP4.ToString.IndexOf(",") < 0, IMP4.ToString, IMP4.ToString.Substring(0, IMP4.ToString.IndexOf(",") + 2))

                    If UBound(Split(IMP4, ",")) = 1 Then
                        If IMP4.ToString.LastIndexOf(",") = IMP4.ToString.Length - 2 Then
                            arg = 10
                            arg2 = "0"
                        ElseIf RXI4.LastIndexOf(",") = RXI4.Length - 1 Then
                            arg = 20
                            arg2 = "00"
                        Else
                            arg = 10
                            arg2 = ""
                        End If
                    Else
                        arg = 0
                        arg2 = ",00"
                    End If

                    e.Graphics.DrawString(IMP4 & arg2, FontBig, Brushes.Black, 300 - Int(RXI4.ToString.Length * 5) + arg, 939)

                End If
            Next

            ' Replaces the loop's running total with the four band sums, so rows whose rate
            ' matched none are left out of this figure.
            TOTCON = TOTF1 + TOTF2 + TOTF3 + TOTF4
            RXC = If(TOTCON.ToString.IndexOf(",") < 0, TOTCON.ToString, TOTCON.ToString.Substring(0, TOTCON.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTCON, ",")) = 1 Then

                If TOTCON.ToString.LastIndexOf(",") = TOTCON.ToString.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf RXC.LastIndexOf(",") = RXC.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg = 10
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            ' Printed at x 250 on the y 807 totals line.
            e.Graphics.DrawString(TOTCON & arg2, FontBig, Brushes.Black, 250 - Int(RXC.ToString.Length * 5) + arg, 807)

            ' Held as Object, but it carries the Double sum of the four bands.
            TOTAL = EUR1 + EUR2 + EUR3 + EUR4

            'NO ERRORE CONVERSIONE SU 1VA DOPO VIRGOLA
            STRTOTIVA = If(TOTAL.ToString.IndexOf(",") < 0, TOTAL.ToString, TOTAL.ToString.Substring(0, TOTAL.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTAL, ",")) = 1 Then

                If TOTAL.ToString.LastIndexOf(",") = TOTAL.ToString.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf STRTOTIVA.LastIndexOf(",") = STRTOTIVA.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg = 10
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            ' The band grand total goes at x 90 on the same y 807 line.
            e.Graphics.DrawString(TOTAL & arg2, FontBig, Brushes.Black, 90 - Int(STRTOTIVA.ToString.Length * 5) + arg, 807)

            ' Multiplying by 1 forces the text fields to numbers. Empty text counts as 0; non-numeric
            ' text raises an error and goes to the handler, so nothing after this line is drawn.
            TOTIVA = TOTAL - TOTCON + If(TextBox15.Text = "", "0", TextBox15.Text) * 1 + If(TextBox16.Text = "", "0", TextBox16.Text) * 1 + If(TextBox17.Text = "", "0", TextBox17.Text) * 1
            ' STR is used only for the middle padding case; the x offset below uses the full
            ' TOTIVA text. With TOTAL 122, TOTCON 100 and the three boxes empty, TOTIVA is 22.
            STR = If(TOTIVA.ToString.IndexOf(",") < 0, TOTIVA.ToString, TOTIVA.ToString.Substring(0, TOTIVA.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTIVA, ",")) = 1 Then

                If TOTIVA.ToString.LastIndexOf(",") = TOTIVA.ToString.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf STR.LastIndexOf(",") = STR.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg = 10
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            e.Graphics.DrawString(TOTIVA & arg2, FontBig, Brushes.Black, 700 - Int(TOTIVA.ToString.Length * 5) + arg, 807)

            ' The first band's tax is zero, so this total comes only from bands two to four.
            TOTIMP = IMP1 + IMP2 + IMP3 + IMP4
            RXP = If(TOTIMP.ToString.IndexOf(",") < 0, TOTIMP.ToString, TOTIMP.ToString.Substring(0, TOTIMP.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTIMP, ",")) = 1 Then

                If TOTIMP.ToString.LastIndexOf(",") = TOTIMP.ToString.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf RXP.LastIndexOf(",") = RXP.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg = 10
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            e.Graphics.DrawString(TOTIMP & arg2, FontBig, Brushes.Black, 595 - Int(RXP.ToString.Length * 5) + arg, 840)


            CONTF = TOTIVA + TOTIMP

            ' The printed figure is the value in column 1, row 0 of DataGridView3, which replaces
            ' the sum just above. Only the single-comma test is applied to it.
            CONTF = DataGridView3.Item(1, 0).Value
            If UBound(Split(CONTF, ",")) = 1 Then
                arg = 20
                arg2 = ""
            Else
                arg = 0
                arg2 = ",00"
            End If
            e.Graphics.DrawString(CONTF & arg2, FontBig, Brushes.Black, 700 - Int(CONTF.ToString.Length * 5) + arg, 840)

            ' These three boxes are drawn at fixed x, so only the appended suffix matters here.
            ' The padding rules match the totals above.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & arg2, FontBig, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & arg2, FontBig, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    arg = 10
                    arg2 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    arg = 20
                    arg2 = "00"
                Else
                    arg2 = ""
                End If
            Else
                arg = 0
                arg2 = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & arg2, FontBig, Brushes.Black, 430, 840)

            ' Ends the job and restores the fields so the next print starts at row 0 on page 1.
            ' NumPagine = Int(1 + rows / 20 - 0.01), so 20 rows give 1 page, 21 give 2, 40 give 2
            ' and 45 give 3.
            e.HasMorePages = False

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0

        Else
            ' Asks for another page. The next call sees the incremented counter and moves the row
            ' window forward.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If


        ' Closed on the normal path. The error branch has its own close because the jump skips
        ' this step.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached also on success, where Err.Number is 0 and no error is reported.
errore_frmricevutafiscale:

        ' A non-zero Err.Number means a jump happened. The branch releases the reader and
        ' connection, tells the user, and appends a log line.
        If Err.Number <> 0 Then

            ' The reader is still open only if the failure happened before it was closed after the
            ' header.
            If oleDBLocalDataReader IsNot Nothing AndAlso Not oleDBLocalDataReader.IsClosed Then
                oleDBLocalDataReader.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + _
                       vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            ' The log lives in the application's startup folder and is appended to, never
            ' overwritten.
            Dim StrFileErr As String = Application.StartupPath & "\Error.log"
            Dim StrTextToSave As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & _
                "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & _
                Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & _
                    " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            Call IO.File.AppendAllText(StrFileErr, StrTextToSave)

        Else

        End If

        ' Reached on both paths, so the fonts are released whether or not the page failed.
        Font.Dispose()
        FontBig.Dispose()
        FontVeryBig.Dispose()
        FontBigI.Dispose()
        FontBigX.Dispose()
        BOLD.Dispose()

    End Sub

#End Region


End Class
