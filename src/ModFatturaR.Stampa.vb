' Prints one page of an invoice each time the print document asks for a page. Each page gets a
' background image, a supplier heading read from the database, customer and invoice details from
' the form's controls, and a window of up to 20 grid rows. Paging state lives in form fields
' (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) that each call reads and
' advances, and another page is requested until NumPagParziale reaches NumPagine. On the last page
' it totals the grid by the four rates FIVA1 to FIVA4, draws the tax summary and payment totals,
' and resets the paging fields. An error after setup jumps to L0, which reports and logs it,
' closes readers and the connection, and resets paging.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form
#Region "PrintPage"

    ''' <summary>
    ''' Runs once per printed page; objConnection is opened here if closed and closed again before
    ''' returning, so it is not held open between pages.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _
        PrintDocument2.PrintPage
        ' Until the next On Error statement, failures opening the connection or drawing the
        ' background are passed over, so the page text can still print without them.
        On Error Resume Next
        Dim objCmd As New OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCmd.Connection = objConnection
        ' SpazioPunti is the extra rightward shift added after right-aligning a number, and
        ' puntitot is the padding text appended to it; every formatting branch below sets both
        ' together.
        Dim SpazioPunti As Integer = 0
        Dim Font3 As New Font("Arial", 8)
        Dim Font4 As New Font("Arial", 10)
        Dim Font5 As New Font("Arial", 11, FontStyle.Bold)
        Dim Font6 As New Font("Arial", 10)
        Dim Font7 As New Font("Arial", 16, FontStyle.Bold)
        Dim Font8 As New Font("Arial", 7, FontStyle.Bold)
        ' The background from ArcImg's PictureBox1 is stretched to 800 by 1200 and drawn first, so
        ' every later string lands on top of it.
        e.Graphics.DrawImage(My.Forms.ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error skips the rest of the drawing and goes to L0.
        On Error GoTo L0
        Dim rs3, rs4 As OleDbDataReader
        Dim comT, Cmd3 As OleDbCommand

        'creo il testo dell'intestazione fattura
        Dim i As Integer
        Dim puntitot, fattfo As String

        'codice iva
        Dim TotaleFatt As Object
        Dim StrTF As String
        Dim TotaleImp As Object
        Dim TotaleImp1 As Double
        Dim StrTI1 As String
        Dim TotaleImp2 As Double
        Dim StrTI2 As String
        Dim TotaleImp3 As Double
        Dim StrTI3 As String
        Dim TotaleImp4 As Double
        Dim StrTI4 As String
        Dim TotaleIva1 As Double
        Dim StrTIVA1 As String
        Dim TotaleIva2 As Double
        Dim TotaleIva3 As Double
        Dim TotaleIva4 As Double
        Dim TotaleNet1 As Double
        Dim TotaleNet2 As Double
        Dim TotaleNet3 As Double
        Dim TotaleNet4 As Double
        Dim TotaleNet As Double
        Dim StrTN As String
        Dim TotaleIva, ImponibilePagamento As Double
        Dim StrTIVA, StrTIVA4, StrImPag, StrTotIva As String

        Dim IDFattura As Integer
        Dim strConn As String
        'recupera l'ID della fattura
        strConn = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        ' The invoice is found by number and year from the two combo boxes, limited to rows whose
        ' Numerazione is empty; with no match Read finds no row, reading column 0 fails and
        ' control passes to L0.
        Cmd3 = New OleDbCommand(strConn, objConnection)
        Cmd3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        Cmd3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        rs4 = Cmd3.ExecuteReader
        rs4.Read()
        IDFattura = CInt(rs4(0))
        rs4.Close()
        ' The heading query embeds the integer ID found above, and only the first row returned is
        ' read.
        strConn = "Select * FROM IntestazioneFatturaR Where Fattura=" & CStr(IDFattura)
        comT = New OleDbCommand(strConn, objConnection)
        rs3 = comT.ExecuteReader
        'recupera i dati dell'intestazione
        rs3.Read()
        ' Columns 1 to 6 form the three bold heading lines on the right; columns 7 and 8 go on the
        ' invoice line at y 175 in two font sizes.
        fattfo = rs3(1).ToString
        e.Graphics.DrawString(fattfo, Font5, Brushes.Black, 450, 40)
        fattfo = "Via " & rs3(2).ToString & " N° " & rs3(3).ToString
        e.Graphics.DrawString(fattfo, Font5, Brushes.Black, 450, 60)
        fattfo = "CAP " & rs3(4).ToString & " - " & rs3(5).ToString & " - " & rs3(6).ToString
        e.Graphics.DrawString(fattfo, Font5, Brushes.Black, 450, 80)
        fattfo = rs3(7).ToString
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 505, 175)
        fattfo = rs3(8).ToString
        e.Graphics.DrawString(fattfo, Font3, Brushes.Black, 640, 175)
        ' The registration line is drawn only when column 9 has text.
        If rs3(9).ToString <> "" Then
            fattfo = "Reg. Sanità N° " & rs3(9).ToString
            e.Graphics.DrawString(fattfo, Font5, Brushes.Black, 450, 100)
        End If
        ' The reader is closed here; L0 closes it again only if it is still open.
        rs3.Close()

        'recupera i dati dell'intestazione
        '1
        fattfo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The customer lines from the text boxes stack down the left edge in 25-unit steps from y
        ' 20 to y 95.
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 40, 20)
        '2
        fattfo = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 40, 45)
        '3
        fattfo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 40, 70)
        '4
        fattfo = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 40, 95)
        '5
        Dim DataF As Date
        ' The date text joins GIORNO, the month combo and the year combo with slashes, so CDate
        ' reads the day and month order from the current culture; text that is not a valid date
        ' sends control to L0.
        DataF = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        fattfo = "Fattura"
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 40, 175)

        ' ComboBox10 is compared against a single space, not empty text; any other value is
        ' appended after a slash.
        If ComboBox10.Text <> " " Then
            fattfo = TextBox24.Text & "/" & ComboBox10.Text
        Else
            fattfo = TextBox24.Text
        End If
        ' The x position moves 5 units left per character of TextBox24 only, so the suffix after
        ' the slash is not counted; a 3-character number starts at x 195.
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)

        fattfo = DataF
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 280, 175)
        ' The page counter prints as current page over total, for example 2/3.
        fattfo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 375, 175)

        fattfo = ComboBox4.Text
        e.Graphics.DrawString(fattfo, Font4, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
        End If
        If ComboBox6.Visible = True Then

        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'scrive gli articoli
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If NumPagParziale = NumPagine Then
            ' Each page starts where the previous page ended; the last page runs to NumeroRighe
            ' and the others take 20 rows, so 45 rows over 3 pages print as 0-19, 20-39 and 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Rows sit at 280 plus 25 per row index, minus 500 for each earlier page, so every page
        ' restarts at y 280; row 23 on page 2 lands at 280 + 575 - 500 = 355.
        For i = STARTC To ENDC - 1
            ' RIGHEfatte counts rows already drawn, and no row is drawn once it reaches
            ' NumeroRighe, which keeps the window from running past the last row.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Cells 0 and 1 print together, shifted left 5 units per character of cell 1; this
                ' rough right alignment is used for every number on the page.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, Font4, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + i * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, Font4, Brushes.Black, 40, 280 + i * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, Font4, Brushes.Black, 148, 280 + i * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' Split on the comma has an upper bound of 1 only when the value holds exactly one
                ' comma; such values print as they are, nudged 20 right, while values with no
                ' comma get ",00" appended, so 12 prints as 12,00 and 12,5 stays 12,5.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    SpazioPunti = 20
                    puntitot = ""
                Else
                    SpazioPunti = 0
                    puntitot = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & puntitot, Font4, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + SpazioPunti, 280 + i * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' Cell 5 follows the same rule, right-aligned near x 700.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    SpazioPunti = 20
                    puntitot = ""
                Else
                    SpazioPunti = 0
                    puntitot = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & puntitot, Font4, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + SpazioPunti, 280 + i * 25 - ((NumPagParziale - 1) * 20 * 25))

                ' Holds the index after the last row drawn, which the guard on the next page
                ' compares against.
                RIGHEfatte = i + 1
            End If
        Next
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'fine stampa articoli
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'stampa riepilogo iva
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If NumPagParziale = NumPagine Then

            ' On the last page the per-rate sums start from zero and are rebuilt from every grid
            ' row, not just the rows shown on this page.
            TotaleImp1 = 0
            TotaleImp2 = 0
            TotaleImp3 = 0
            TotaleImp4 = 0
            TotaleIva1 = 0
            TotaleIva2 = 0
            TotaleIva3 = 0
            TotaleIva4 = 0
            TotaleNet = 0
            TotaleNet1 = 0
            TotaleNet2 = 0
            TotaleNet3 = 0
            TotaleNet4 = 0
            StrTF = ""
            StrImPag = ""
            For i = 0 To DataGridView1.RowCount - 1
                ' Cell 6 is matched as text against FIVA1 to FIVA4; a match adds cell 5 to that
                ' rate's taxable total and cell 7 to its cell 7 total, and a row matching none of
                ' the four goes into no per-rate sum.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        TotaleImp1 = TotaleImp1 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleNet1 = TotaleNet1 + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        TotaleImp2 = TotaleImp2 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleNet2 = TotaleNet2 + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        TotaleImp3 = TotaleImp3 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleNet3 = TotaleNet3 + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        TotaleImp4 = TotaleImp4 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleNet4 = TotaleNet4 + DataGridView1.Rows(i).Cells(7).Value

                End Select
                ' This running total takes cell 7 from every row, but it is replaced by the sum of
                ' the four rate totals after the loop.
                TotaleNet = TotaleNet + DataGridView1.Rows(i).Cells(7).Value

                ' The summary block runs when the loop reaches row ENDC - 1, which on this page is
                ' NumeroRighe - 1; when that is the grid's last row, all four sums are complete
                ' before anything is drawn.
                If i = ENDC - 1 Then

                    'scrive i totali
                    StrTI1 = If(TotaleImp1.ToString.IndexOf(",") < 0, TotaleImp1.ToString, TotaleImp1.ToString.Substring(0, TotaleImp1.ToString.IndexOf(",") + 2))

                    ' StrTI1 keeps the digits up to the first decimal, so 123,45 gives 123,4. With
                    ' no comma, the whole text is kept. Its length
                    ' sets the x offset below, and the comma tests assume a comma as the decimal
                    ' separator.
                    If UBound(Split(CStr(TotaleImp1), ",")) = 1 Then
                        ' Inside the one-comma case, a comma second from the end means one decimal
                        ' digit, so "0" is appended and the text moves 10 right: 123,4 prints as
                        ' 123,40 at x 210 - 25 + 10 = 195. Values with two or more decimals print
                        ' as they are, shifted 10. The same ladder recurs for every total below.
                        If TotaleImp1.ToString.LastIndexOf(",") = TotaleImp1.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTI1.LastIndexOf(",") = StrTI1.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        ' With no comma, ",00" is appended without shift, so 150 prints as 150,00.
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If

                    'codice iva
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Font4, Brushes.Black, 54, 873)
                    'imponibile iva
                    e.Graphics.DrawString(TotaleImp1 & puntitot, Font4, Brushes.Black, 210 - Int(StrTI1.ToString.Length) * 5 + SpazioPunti, 873)
                    ' The shift is cleared so the first rate's tax figure is placed by its own
                    ' length alone.
                    SpazioPunti = 0

                    'iva
                    TotaleIva1 = CStr("0,00")
                    ' The first rate's tax is not computed from its rows as the other three are;
                    ' TotaleIva1 takes its value from the text "0,00", and ",00" is appended when
                    ' drawing.
                    e.Graphics.DrawString(TotaleIva1 & ",00", Font4, Brushes.Black, 300 - Int(TotaleIva1.ToString.Length) * 5 + SpazioPunti, 873)
                    'fine codice iva1

                    'codice iva 2
                    'calcola il totale iva
                    'scrive il totale dell'imponibile sulla pagina
                    StrTI2 = If(TotaleImp2.ToString.IndexOf(",") < 0, TotaleImp2.ToString, TotaleImp2.ToString.Substring(0, TotaleImp2.ToString.IndexOf(",") + 2))

                    ' The second rate repeats the same steps one line lower at y 895; each rate
                    ' line sits 22 units below the one before.
                    If UBound(Split(CStr(TotaleImp2), ",")) = 1 Then
                        If TotaleImp2.ToString.LastIndexOf(",") = TotaleImp2.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTI2.LastIndexOf(",") = StrTI2.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If

                    'codice iva
                    e.Graphics.DrawString(FIVA2 & "%", Font4, Brushes.Black, 97, 895)
                    'imponibile iva
                    e.Graphics.DrawString(TotaleImp2 & puntitot, Font4, Brushes.Black, 210 - Int(StrTI2.ToString.Length) * 5 + SpazioPunti, 895)
                    'totale iva
                    'calcolo iva
                    TotaleIva2 = (TotaleImp2 - TotaleNet2) / 100 * FIVA2
                    ' The tax is (taxable total - cell 7 total) / 100 * rate, rounded to 2
                    ' decimals with halves away from zero: 150 and 50 at rate 22 give 22, and a
                    ' raw 12,345 becomes 12,35.
                    TotaleIva2 = System.Math.Round(TotaleIva2, 2, MidpointRounding.AwayFromZero)
                    StrTIVA1 = If(TotaleIva2.ToString.IndexOf(",") < 0, TotaleIva2.ToString, TotaleIva2.ToString.Substring(0, TotaleIva2.ToString.IndexOf(",") + 2))

                    If UBound(Split(CStr(TotaleIva2), ",")) = 1 Then
                        If TotaleIva2.ToString.LastIndexOf(",") = TotaleIva2.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTIVA1.LastIndexOf(",") = StrTIVA1.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If

                    ' The tax figure is right-aligned near x 300 using the length of its truncated
                    ' text.
                    e.Graphics.DrawString(TotaleIva2 & puntitot, Font4, Brushes.Black, 300 - Int(StrTIVA1.ToString.Length) * 5 + SpazioPunti, 895)
                    'fine codice iva 2

                    'codice iva 3
                    'calcola il totale iva
                    'scrive il totale dell'imponibile sulla pagina
                    StrTI3 = If(TotaleImp3.ToString.IndexOf(",") < 0, TotaleImp3.ToString, TotaleImp3.ToString.Substring(0, TotaleImp3.ToString.IndexOf(",") + 2))

                    ' The third rate uses the same steps and rounding as the second, at y 917.
                    If UBound(Split(CStr(TotaleImp3), ",")) = 1 Then
                        If TotaleImp3.ToString.LastIndexOf(",") = TotaleImp3.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTI3.LastIndexOf(",") = StrTI3.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If

                    'codice iva
                    e.Graphics.DrawString(FIVA3 & "%", Font4, Brushes.Black, 90, 917)
                    'imponibile iva
                    e.Graphics.DrawString(TotaleImp3 & puntitot, Font4, Brushes.Black, 210 - Int(StrTI3.ToString.Length) * 5 + SpazioPunti, 917)
                    'totale iva
                    'calcolo iva
                    TotaleIva3 = (TotaleImp3 - TotaleNet3) / 100 * FIVA3
                    TotaleIva3 = System.Math.Round(TotaleIva3, 2, MidpointRounding.AwayFromZero)
                    StrTIVA = If(TotaleIva3.ToString.IndexOf(",") < 0, TotaleIva3.ToString, TotaleIva3.ToString.Substring(0, TotaleIva3.ToString.IndexOf(",") + 2))

                    If UBound(Split(CStr(TotaleIva3), ",")) = 1 Then
                        If TotaleIva3.ToString.LastIndexOf(",") = TotaleIva3.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTIVA.LastIndexOf(",") = StrTIVA.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If

                    e.Graphics.DrawString(TotaleIva3 & puntitot, Font4, Brushes.Black, 300 - Int(StrTIVA.ToString.Length) * 5 + SpazioPunti, 917)
                    'fine codice iva 3

                    'scrive codice iva 4
                    'calcola il totale iva
                    'scrive il totale dell'imponibile sulla pagina
                    StrTI4 = If(TotaleImp4.ToString.IndexOf(",") < 0, TotaleImp4.ToString, TotaleImp4.ToString.Substring(0, TotaleImp4.ToString.IndexOf(",") + 2))

                    ' For the fourth rate the comma count comes from the truncated StrTI4 instead
                    ' of the number; truncation keeps the comma, so the count is the same.
                    If UBound(Split(StrTI4, ",")) = 1 Then
                        If TotaleImp4.ToString.LastIndexOf(",") = TotaleImp4.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTI4.LastIndexOf(",") = StrTI4.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If


                    'codice iva
                    e.Graphics.DrawString(FIVA4 & "%", Font4, Brushes.Black, 90, 939)
                    'imponibile iva
                    e.Graphics.DrawString(TotaleImp4 & puntitot, Font4, Brushes.Black, 210 - Int(StrTI4.ToString.Length) * 5 + SpazioPunti, 939)
                    'totale iva
                    'calcolo iva
                    TotaleIva4 = (TotaleImp4 - TotaleNet4) / 100 * FIVA4
                    ' The fourth rate is taxed and rounded like the second and third, at y 939.
                    TotaleIva4 = System.Math.Round(TotaleIva4, 2, MidpointRounding.AwayFromZero)
                    StrTIVA4 = If(TotaleIva4.ToString.IndexOf(",") < 0, TotaleIva4.ToString, TotaleIva4.ToString.Substring(0, TotaleIva4.ToString.IndexOf(",") + 2))

                    If UBound(Split(CStr(TotaleIva4), ",")) = 1 Then
                        If TotaleIva4.ToString.LastIndexOf(",") = TotaleIva4.ToString.Length - 2 Then
                            SpazioPunti = 10
                            puntitot = "0"
                        ElseIf StrTIVA4.LastIndexOf(",") = StrTIVA4.Length - 1 Then
                            SpazioPunti = 20
                            puntitot = "00"
                        Else
                            SpazioPunti = 10
                            puntitot = ""
                        End If
                    Else
                        SpazioPunti = 0
                        puntitot = ",00"
                    End If

                    e.Graphics.DrawString(TotaleIva4 & puntitot, Font4, Brushes.Black, 300 - Int(StrTIVA4.ToString.Length) * 5 + SpazioPunti, 939)
                    'fine codice iva 4
                End If
            Next

            'totale imponibile

            TotaleNet = TotaleNet1 + TotaleNet2 + TotaleNet3 + TotaleNet4
            ' TotaleNet now holds only the cell 7 sums of rows that matched one of the four rates,
            ' replacing the loop's running total, and prints right-aligned near x 250 on the y 807
            ' line.
            StrTN = If(TotaleNet.ToString.IndexOf(",") < 0, TotaleNet.ToString, TotaleNet.ToString.Substring(0, TotaleNet.ToString.IndexOf(",") + 2))
            If UBound(Split(CStr(TotaleNet), ",")) = 1 Then
                If TotaleNet.ToString.LastIndexOf(",") = TotaleNet.ToString.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf StrTN.LastIndexOf(",") = StrTN.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    SpazioPunti = 10
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If
            e.Graphics.DrawString(TotaleNet & puntitot, Font4, Brushes.Black, 250 - Int(StrTN.ToString.Length) * 5 + SpazioPunti, 807)
            'fine totale imponibile

            'scrive il totale fattura
            TotaleFatt = TotaleImp1 + TotaleImp2 + TotaleImp3 + TotaleImp4
            ' The invoice total is the sum of the four taxable totals, right-aligned near x 90 on
            ' the y 807 line.
            StrTF = If(TotaleFatt.ToString.IndexOf(",") < 0, TotaleFatt.ToString, TotaleFatt.ToString.Substring(0, TotaleFatt.ToString.IndexOf(",") + 2))

            If UBound(Split(CStr(TotaleFatt), ",")) = 1 Then
                If TotaleFatt.ToString.LastIndexOf(",") = TotaleFatt.ToString.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf StrTF.LastIndexOf(",") = StrTF.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    SpazioPunti = 10
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If

            e.Graphics.DrawString(TotaleFatt & puntitot, Font4, Brushes.Black, 90 - Int(StrTF.ToString.Length) * 5 + SpazioPunti, 807)

            ' The payment amount is the cell 5 total minus the cell 7 total, plus TextBox15-17.
            ' The "* 1" forces each text into a number, and non-numeric text jumps to L0.
            ' For example 500 - 100 + 10 + 0 + 5 = 415.
            ImponibilePagamento = TotaleFatt - TotaleNet + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            StrImPag = If(ImponibilePagamento.ToString.IndexOf(",") < 0, ImponibilePagamento.ToString, ImponibilePagamento.ToString.Substring(0, ImponibilePagamento.ToString.IndexOf(",") + 2))

            If UBound(Split(CStr(ImponibilePagamento), ",")) = 1 Then
                If ImponibilePagamento.ToString.LastIndexOf(",") = ImponibilePagamento.ToString.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf StrImPag.LastIndexOf(",") = StrImPag.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    SpazioPunti = 10
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If

            ' Unlike the other totals, the x here uses the full text length instead of the
            ' truncated StrImPag, so extra decimals move it further left.
            e.Graphics.DrawString(ImponibilePagamento & puntitot, Font4, Brushes.Black, 700 - Int(ImponibilePagamento.ToString.Length) * 5 + SpazioPunti, 807)

            ' The total tax adds the four rate taxes, including the first rate's value set above,
            ' and prints right-aligned near x 595 on the y 840 line.
            TotaleIva = TotaleIva1 + TotaleIva2 + TotaleIva3 + TotaleIva4
            StrTotIva = If(TotaleIva.ToString.IndexOf(",") < 0, TotaleIva.ToString, TotaleIva.ToString.Substring(0, TotaleIva.ToString.IndexOf(",") + 2))

            If UBound(Split(CStr(TotaleIva), ",")) = 1 Then
                If TotaleIva.ToString.LastIndexOf(",") = TotaleIva.ToString.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf StrTotIva.LastIndexOf(",") = StrTotIva.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    SpazioPunti = 10
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If

            e.Graphics.DrawString(TotaleIva & puntitot, Font4, Brushes.Black, 595 - Int(StrTotIva.ToString.Length) * 5 + SpazioPunti, 840)

            TotaleImp = ImponibilePagamento + TotaleIva
            ' The figure printed is the value in column 1, row 0 of DataGridView3, which replaces
            ' the sum assigned just before.
            TotaleImp = DataGridView3.Item(1, 0).Value
            ' Only the one-comma test applies to this value: any single comma prints the text as
            ' it is, shifted 20; otherwise ",00" is appended.
            If UBound(Split(CStr(TotaleImp), ",")) = 1 Then
                SpazioPunti = 20
                puntitot = ""
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If
            e.Graphics.DrawString(TotaleImp & puntitot, Font4, Brushes.Black, 700 - Int(TotaleImp.ToString.Length) * 5 + SpazioPunti, 840)

            'totale fattura
            'fine totale fattura

            If UBound(Split(Me.TextBox15.Text, ",")) = 1 Then
                ' TextBox15 to TextBox17 print their typed text with the same decimal padding at
                ' fixed x positions 100, 250 and 430 on the y 840 line; the same texts were added
                ' into the payment amount above.
                If Me.TextBox15.Text.LastIndexOf(",") = Me.TextBox15.Text.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf Me.TextBox15.Text.LastIndexOf(",") = Me.TextBox15.Text.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If
            e.Graphics.DrawString(Me.TextBox15.Text & puntitot, Font4, Brushes.Black, 100, 840)

            If UBound(Split(Me.TextBox16.Text, ",")) = 1 Then
                If Me.TextBox16.Text.LastIndexOf(",") = Me.TextBox16.Text.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf Me.TextBox16.Text.LastIndexOf(",") = Me.TextBox16.Text.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If
            e.Graphics.DrawString(Me.TextBox16.Text & puntitot, Font4, Brushes.Black, 250, 840)

            If UBound(Split(Me.TextBox17.Text, ",")) = 1 Then
                If Me.TextBox17.Text.LastIndexOf(",") = Me.TextBox17.Text.Length - 2 Then
                    SpazioPunti = 10
                    puntitot = "0"
                ElseIf Me.TextBox17.Text.LastIndexOf(",") = Me.TextBox17.Text.Length - 1 Then
                    SpazioPunti = 20
                    puntitot = "00"
                Else
                    puntitot = ""
                End If
            Else
                SpazioPunti = 0
                puntitot = ",00"
            End If
            e.Graphics.DrawString(Me.TextBox17.Text & puntitot, Font4, Brushes.Black, 430, 840)

            ' The last page ends the job, and the paging fields go back to the start so the next
            ' run of this print document begins at page 1 with the first row.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = Me.DataGridView1.Rows.Count
            ' The page count is Int(1 + rows / 20 - 0.01): 20 rows give Int(1.99) = 1, 21 rows
            ' give Int(2.04) = 2, and an empty grid gives Int(0.99) = 0.
            NumPagine = Int(1 + (Me.DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'scrive le pagine successive alla prima
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            e.HasMorePages = True
            ' Other pages request one more page and advance the counter; the row window and
            ' RIGHEfatte carry over to the next call.
            NumPagParziale = NumPagParziale + 1

        End If
        ' The connection is closed after every page and opened again at the start of the next
        ' call.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:
        ' Control reaches L0 either by falling through after a full page or by jumping on an
        ' error, and only a nonzero Err.Number means the latter.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & CInt(Err.Number).ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error adds one line to Error.log in the startup folder with day/month/year,
            ' hour:minute, the error number, Err.Erl, the form name and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Either reader may still be open, or never assigned if the error came early, so each
            ' is checked before closing.
            If rs4 IsNot Nothing AndAlso Not rs4.IsClosed Then rs4.Close()
            If rs3 IsNot Nothing AndAlso Not rs3.IsClosed Then rs3.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' Paging restarts from the first row; NumeroRighe and NumPagine are not recomputed on
            ' this path.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
        Else

        End If
        ' The fonts are disposed on both paths, since the error block falls through to here.
        Font3.Dispose()
        Font4.Dispose()
        Font5.Dispose()
        Font6.Dispose()
        Font7.Dispose()
        Font8.Dispose()
    End Sub

#End Region

End Class
