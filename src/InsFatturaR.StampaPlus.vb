' Prints a multi-page invoice from this form, one page per PrintPage call. Each page draws the
' background image, the company header from the first DatiFatture row, the customer and document
' fields from the form's controls, and a slice of DataGridView1's rows, with long descriptions
' wrapped onto extra lines. STARTC, ENDC, NumPagParziale, RIGHEfatte and RigaI are form fields
' that carry the position from one call to the next, so they must be at their start values (ENDC
' 0, NumPagParziale 1) before the first page, and NumPagine must match NumeroRighe. The last page
' adds the per-rate totals, the document totals and the three extra charges, then resets the
' paging state for the next print. An error ends the page at L0, where the state is reset and the
' error is shown and logged.
#Region "Imports"

Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Font
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

#End Region

Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

#Region "Stampa"

    ''' <summary>
    ''' Runs once per printed page. STARTC, ENDC, NumPagParziale, RIGHEfatte and RigaI are form
    ''' fields, so they carry the layout from one page to the next. Only the last page resets them.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the jump to L0 is set up below, errors are skipped silently. After that, any error
        ' jumps to L0, where it is shown and logged. The rest of the page is then not drawn and
        ' HasMorePages stays False, so the print job ends.
        On Error Resume Next
        Dim COMMD7 As New OleDb.OleDbCommand
        ' The shared connection is opened here and closed after a page that completes.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Six fonts are created on every call and all are disposed at the end of the method. Both
        ' the normal path and the error path reach that point, so they are freed either way.
        Dim Linea As Integer, STR As String, ANSI, ANSI2, ANSI3, ANSI4, ANSI5, ANSI6 As Font
        COMMD7.Connection = objConnection
        Linea = 0
        ANSI = New Font("Arial", 8)
        ANSI2 = New Font("Arial", 10)
        ANSI3 = New Font("Arial", 11, FontStyle.Bold)
        ANSI4 = New Font("Arial", 10)
        ANSI5 = New Font("Arial", 16, FontStyle.Bold)
        ANSI6 = New Font("Arial", 7, FontStyle.Bold)

#Region "Intestazione"

        ' The background image is drawn first, so all text lies on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        On Error GoTo L0
        Dim Comm4 As String = "Select * FROM DatiFatture"
        Dim COMM4c As New OleDb.OleDbCommand(Comm4, objConnection)
        ' If ExecuteReader fails, Record4 stays Nothing. The handler at L0 checks for that before
        ' it tries to close the reader.
        Dim Record4 As OleDb.OleDbDataReader = COMM4c.ExecuteReader()
        ' Only the first row of DatiFatture is read. Columns are taken by position 1-9, so the
        ' table's column order matters.
        Record4.Read()

        ' Column 0 is never printed. A DBNull column prints as empty text, because DBNull.ToString
        ' returns an empty string.
        STR = Record4.Item(1).ToString
#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".
        e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 40)

        STR = "Via " & Record4.Item(2).ToString & " N° " & Record4.Item(3).ToString
        e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 60)

        STR = "CAP " & Record4.Item(4).ToString & " - " & Record4.Item(5).ToString & " - " & Record4.Item(6).ToString
        e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 80)

        STR = Record4.Item(7).ToString
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 505, 175)

        STR = Record4.Item(8).ToString
        e.Graphics.DrawString(STR, ANSI, Brushes.Black, 640, 175)

        ' The "Reg. Sanità" line is printed only when column 9 has a value.
        If Record4.Item(9).ToString <> "" Then
            STR = "Reg. Sanità N° " & Record4.Item(9).ToString
            e.Graphics.DrawString(STR, ANSI3, Brushes.Black, 450, 100)
        End If
        ' The reader is closed before any row is drawn, so an error later in the page finds it
        ' already closed and L0 leaves it alone.
        Record4.Close()

#Region "Mittente"
        ' The customer block comes straight from the form's text boxes, 25 units apart starting at
        ' y = 20. An empty box still leaves its literal separators, such as " - " or "()".
        STR = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 20)

        STR = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 45)


        STR = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 70)

        STR = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 95)
#End Region
#Disable Warning BC42016 ' Conversione implicita da "Double" a "String".

        STR = "Fattura"
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 175)

        ' The comparison is with a single space, not an empty string. Any other text adds "/" and
        ' the combo text to the number.
        If ComboBox7.Text <> " " Then
            STR = TextBox24.Text & "/" & ComboBox7.Text
        Else
            STR = TextBox24.Text
        End If
        ' The number is roughly right-aligned at 5 units per character. Text "123" starts at x =
        ' 195.
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)

        STR = TextBox2.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 280, 175)

#Disable Warning BC42016 ' Conversione implicita da "Integer" a "String".
        ' NumPagParziale is the 1-based number of the current page, so the second of three pages
        ' prints "2/3".
        STR = NumPagParziale & "/" & NumPagine

#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 375, 175)


        STR = ComboBox4.Text
        e.Graphics.DrawString(STR, ANSI2, Brushes.Black, 40, 240)
#End Region

        If TextBox23.Text <> "" Then
        End If
        If ComboBox6.Visible = True Then

        End If


        ' This page prints lines STARTC up to ENDC - 1. With 20 lines per page and NumeroRighe =
        ' 45, the pages cover 0-20, 20-40 and 40-45.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ' NumeroRighe counts printed lines, not grid rows, so a wrapped description uses up
            ' several of the RigheAssegnatePerPagina slots on a page.
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        Dim STR00, STR01, STR02, STR03, STR05, STR06, STR07 As String
        Dim ALIQUOTA_IVA01, TOTALE_IMPONIBILE, TOTALE_RIGA As Double
        Dim I, ULT_RIGA As Integer


        For I = STARTC To ENDC - 1

            ' RIGHEfatte counts lines already drawn. Once every line is drawn, nothing more is
            ' printed, but RigaI still moves on.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then '- 1

                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, ANSI2, Brushes.Black, 40, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' A description shorter than 35 characters fits on one line. Any description of 35
                ' characters or more goes to the wrapping branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, ANSI2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' With one comma, the value is printed as it is, moved 20 to the right.
                    ' Without a comma, ",00" is added. The x position is 580 minus 5 units per
                    ' character of the original value. All comma splitting relies on the current
                    ' culture using a comma as decimal separator.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & STR07, ANSI2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & STR07, ANSI2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' A single-line row uses up exactly one line slot.
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ' The number of chunks is Int(length/35) + 1. A length of 80 gives Int(2.28) +
                    ' 1 = 3, and a length of exactly 35 gives 2.
                    ULT_RIGA = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    Dim PUNTAMENTO1 As Integer = 0
                    ' Each chunk takes 35 characters, starting at J*35. With a length of 80, J = 0
                    ' prints 0-34, J = 1 prints 35-69, and J = 2 prints the last 10 characters.
                    For J = 0 To ULT_RIGA - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (J + 1) * 35 Then
                            PUNTAMENTO1 = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * (J), PUNTAMENTO1), ANSI2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            I = I + 1
                        Else
                            ' For the final chunk, the length is whatever remains. With a length
                            ' of exactly 35, J = 0 prints all 35 characters here without moving I,
                            ' and J = 1 gets a length of 0, which draws an empty string.
                            PUNTAMENTO1 = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (J * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * (J), PUNTAMENTO1), ANSI2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next
                    ' RIGHEfatte grows by the chunk count, which keeps it in step with
                    ' NumeroRighe. NumeroRighe is rebuilt with the same per-row formula on the
                    ' last page.
                    RIGHEfatte = RIGHEfatte + ULT_RIGA

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & STR07, ANSI2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString(), ",")) = 1 Then
                        Linea = 20
                        STR07 = ""
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & STR07, ANSI2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString().Length) * 5 + Linea, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If

                ' Columns 0 and 1 are printed together, aligned on column 1's length.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, ANSI2, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString().Length) * 5, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
            End If
            ' RigaI moves on once per pass of the For loop, even when the RIGHEfatte test skips
            ' drawing. The next page therefore resumes at the grid row after the last one used.
            RigaI = RigaI + 1
        Next

        If NumPagParziale = NumPagine Then
            ' For the first rate, column 5 is summed into TOTALE_IMPONIBILE and column 7 into
            ' TIva01ok. For rates 2 to 4, column 5 goes into TIva02ok to TIva04ok and column 7
            ' into TOTALE_IMPONIBILE1, 3 and 5.
            Dim TIva01ok, TIva02ok, TIva03ok, TIva04ok, APPV, APPV1, APPV2, APPV3, APPV4, APPV5, TOTALE_IMPONIBILE1, TOTALE_IMPONIBILE3, TOTALE_IMPONIBILE5 As Double
            Dim TOTALE_IMPOSTA, Totale1, Totale2, STR04 As String
            Dim Totale3 As Object

            TOTALE_IMPONIBILE = 0 : TIva02ok = 0 : TIva03ok = 0 : TIva04ok = 0
            ALIQUOTA_IVA01 = 0 : APPV1 = 0 : APPV3 = 0 : APPV4 = 0
            TOTALE_RIGA = 0 : TIva01ok = 0 : TOTALE_IMPONIBILE1 = 0 : TOTALE_IMPONIBILE3 = 0 : TOTALE_IMPONIBILE5 = 0
            Totale1 = "" : Totale2 = ""
            ' Rows are grouped by the rate text in column 6, matched against the four IVA labels.
            ' Per rate, column 5 and column 7 are summed separately. A row with any other rate
            ' only adds to TOTALE_RIGA.
            For I = 0 To DataGridView1.RowCount - 1
                ' The match is on exact text. The first matching Case wins, so if two IVA labels
                ' hold the same text, all such rows go to the earlier rate.
                Select Case DataGridView1.Rows(I).Cells(6).Value.ToString
                    Case Is = Principale.IVA1.Text
                        TOTALE_IMPONIBILE += DataGridView1.Rows(I).Cells(5).Value
                        TIva01ok += DataGridView1.Rows(I).Cells(7).Value
                    Case Is = Principale.IVA2.Text
                        TIva02ok += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE1 += DataGridView1.Rows(I).Cells(7).Value
                    Case Is = Principale.IVA3.Text
                        TIva03ok += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE3 += DataGridView1.Rows(I).Cells(7).Value
                    Case Is = Principale.IVA4.Text
                        TIva04ok += DataGridView1.Rows(I).Cells(5).Value
                        TOTALE_IMPONIBILE5 += DataGridView1.Rows(I).Cells(7).Value
                End Select

                ' TOTALE_RIGA sums column 7 over every row, including rows whose rate matches no
                ' label. It is not drawn on the page.
                TOTALE_RIGA += DataGridView1.Rows(I).Cells(7).Value

                ' The breakdown is drawn once, at the last grid row, after all the sums are
                ' complete. With an empty grid, nothing in this block is drawn.
                If I = DataGridView1.RowCount - 1 Then

                    ' STR03 keeps the digits up to one place after the comma. Only its length sets
                    ' the x position: 123,45 gives "123,4", so x = 210 - 25 + Linea. Without a
                    ' comma, the whole text is kept.
                    STR03 = If(TOTALE_IMPONIBILE.ToString.IndexOf(",") < 0, TOTALE_IMPONIBILE.ToString, TOTALE_IMPONIBILE.ToString.Substring(0, TOTALE_IMPONIBILE.ToString.IndexOf(",") + 2))
                    ' With one comma, a value with one decimal gets "0" appended and 10 added to
                    ' x, and a value with two or more decimals is drawn unchanged, also 10 to the
                    ' right. A value with no comma gets ",00" and no shift. The three cases all
                    ' start at 200: "12,5" becomes "12,50" at 210 - 20 + 10 = 200, "12,34" at 210
                    ' - 20 + 10 = 200, and "12" becomes "12,00" at 210 - 10 = 200.
                    If UBound(Split(TOTALE_IMPONIBILE, ",")) = 1 Then
                        If TOTALE_IMPONIBILE.ToString.LastIndexOf(",") = TOTALE_IMPONIBILE.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR03.LastIndexOf(",") = STR03.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If

                    ' The first rate's label also carries ComboBox6's text, drawn at x = 54 rather
                    ' than the x of 90 or 97 used by the other rates.
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, ANSI2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TOTALE_IMPONIBILE & STR07, ANSI2, Brushes.Black, 210 - Int(STR03.ToString().Length) * 5 + Linea, 873)
                    Linea = 0
                    ' The Double receives "0,00" through VB string conversion, which gives 0 under
                    ' a comma-decimal culture. The line then prints "0" plus ",00", starting at
                    ' 300 - 1*5 = 295.
                    ALIQUOTA_IVA01 = "0,00"
                    e.Graphics.DrawString(ALIQUOTA_IVA01 & ",00", ANSI2, Brushes.Black, 300 - Int(ALIQUOTA_IVA01.ToString().Length) * 5 + Linea, 873)

                    STR01 = If(TIva02ok.ToString.IndexOf(",") < 0, TIva02ok.ToString, TIva02ok.ToString.Substring(0, TIva02ok.ToString.IndexOf(",") + 2))
                    If UBound(Split(TIva02ok, ",")) = 1 Then
                        If TIva02ok.ToString.LastIndexOf(",") = TIva02ok.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR01.LastIndexOf(",") = STR01.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    ' Rates 2 to 4 are drawn on rows 22 units apart: y = 895, 917 and 939 below
                    ' the first rate's 873.
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", ANSI2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TIva02ok & STR07, ANSI2, Brushes.Black, 210 - Int(STR01.ToString().Length) * 5 + Linea, 895)


                    ' Tax = (column 5 sum - column 7 sum) / 100 * rate. The rate text is converted
                    ' to a number. For example, 100 and 0 at rate 22 give 22.
                    APPV1 = (TIva02ok - TOTALE_IMPONIBILE1) / 100 * Principale.IVA2.Text
                    ' Rounding is to 2 decimals, with halves away from zero, so 0,125 becomes
                    ' 0,13.
                    APPV1 = System.Math.Round(APPV1, 2, MidpointRounding.AwayFromZero)
                    ' The tax figure uses the same padding rules as the taxable amounts, aligned
                    ' near x = 300. APPV1 keeps its rounded value for the tax total further down.
                    STR00 = If(APPV1.ToString.IndexOf(",") < 0, APPV1.ToString, APPV1.ToString.Substring(0, APPV1.ToString.IndexOf(",") + 2))
                    If UBound(Split(APPV1, ",")) = 1 Then
                        If APPV1.ToString.LastIndexOf(",") = APPV1.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR00.LastIndexOf(",") = STR00.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(APPV1 & STR07, ANSI2, Brushes.Black, 300 - Int(STR00.ToString().Length) * 5 + Linea, 895)


                    STR02 = If(TIva03ok.ToString.IndexOf(",") < 0, TIva03ok.ToString, TIva03ok.ToString.Substring(0, TIva03ok.ToString.IndexOf(",") + 2))
                    If UBound(Split(TIva03ok, ",")) = 1 Then
                        If TIva03ok.ToString.LastIndexOf(",") = TIva03ok.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR02.LastIndexOf(",") = STR02.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA3.Text & "%", ANSI2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TIva03ok & STR07, ANSI2, Brushes.Black, 210 - Int(STR02.ToString().Length) * 5 + Linea, 917)


                    ' Rate 3 follows the same formula as rate 2, using its own column 5 and column
                    ' 7 sums and its rate text. A non-numeric rate text raises an error that ends
                    ' the page at L0.
                    APPV3 = (TIva03ok - TOTALE_IMPONIBILE3) / 100 * Principale.IVA3.Text
                    APPV3 = System.Math.Round(APPV3, 2, MidpointRounding.AwayFromZero)
                    TOTALE_IMPOSTA = If(APPV3.ToString.IndexOf(",") < 0, APPV3.ToString, APPV3.ToString.Substring(0, APPV3.ToString.IndexOf(",") + 2))
                    If UBound(Split(APPV3, ",")) = 1 Then
                        If APPV3.ToString.LastIndexOf(",") = APPV3.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf TOTALE_IMPOSTA.LastIndexOf(",") = TOTALE_IMPOSTA.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(APPV3 & STR07, ANSI2, Brushes.Black, 300 - Int(TOTALE_IMPOSTA.ToString().Length) * 5 + Linea, 917)


                    ' Splitting the truncated STR06 gives the same comma count as splitting
                    ' TIva04ok itself, because the cut keeps the comma whenever there is one.
                    STR06 = If(TIva04ok.ToString.IndexOf(",") < 0, TIva04ok.ToString, TIva04ok.ToString.Substring(0, TIva04ok.ToString.IndexOf(",") + 2))
                    If UBound(Split(STR06, ",")) = 1 Then
                        If TIva04ok.ToString.LastIndexOf(",") = TIva04ok.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR06.LastIndexOf(",") = STR06.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", ANSI2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TIva04ok & STR07, ANSI2, Brushes.Black, 210 - Int(STR06.ToString().Length) * 5 + Linea, 939)


                    ' Rate 4's tax is computed and rounded in the same way. APPV4 then feeds the
                    ' tax total.
                    APPV4 = (TIva04ok - TOTALE_IMPONIBILE5) / 100 * Principale.IVA4.Text
                    APPV4 = System.Math.Round(APPV4, 2, MidpointRounding.AwayFromZero)
                    STR05 = If(APPV4.ToString.IndexOf(",") < 0, APPV4.ToString, APPV4.ToString.Substring(0, APPV4.ToString.IndexOf(",") + 2))
                    If UBound(Split(APPV4, ",")) = 1 Then
                        If APPV4.ToString.LastIndexOf(",") = APPV4.ToString.Length - 2 Then
                            Linea = 10
                            STR07 = "0"
                        ElseIf STR05.LastIndexOf(",") = STR05.Length - 1 Then
                            Linea = 20
                            STR07 = "00"
                        Else
                            Linea = 10
                            STR07 = ""
                        End If
                    Else
                        Linea = 0
                        STR07 = ",00"
                    End If
                    e.Graphics.DrawString(APPV4 & STR07, ANSI2, Brushes.Black, 300 - Int(STR05.ToString().Length) * 5 + Linea, 939)
                End If
            Next


            ' APPV sums column 7 across the four known rates only. Rows with any other rate text
            ' are left out, unlike TOTALE_RIGA. It is drawn near x = 250 on the y = 807 line.
            APPV = TIva01ok + TOTALE_IMPONIBILE1 + TOTALE_IMPONIBILE3 + TOTALE_IMPONIBILE5
            STR01 = If(APPV.ToString.IndexOf(",") < 0, APPV.ToString, APPV.ToString.Substring(0, APPV.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV, ",")) = 1 Then
                If APPV.ToString.LastIndexOf(",") = APPV.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf STR01.LastIndexOf(",") = STR01.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV & STR07, ANSI2, Brushes.Black, 250 - Int(STR01.ToString().Length) * 5 + Linea, 807)

            '***************TOTALE_IMPORTO***************
            APPV2 = TOTALE_IMPONIBILE + TIva02ok + TIva03ok + TIva04ok
            ' APPV2 is the column 5 total across the four known rates, drawn near x = 90 on the
            ' same line.
            Totale1 = If(APPV2.ToString.IndexOf(",") < 0, APPV2.ToString, APPV2.ToString.Substring(0, APPV2.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV2, ",")) = 1 Then
                If APPV2.ToString.LastIndexOf(",") = APPV2.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf Totale1.LastIndexOf(",") = Totale1.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV2 & STR07, ANSI2, Brushes.Black, 90 - Int(Totale1.ToString().Length) * 5 + Linea, 807)

            '***************TRASPORTO***************
            APPV5 = APPV2 - APPV + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' APPV5 is APPV2 minus APPV, plus the three charge boxes. An empty box counts as 0,
            ' and Text * 1 converts a typed value to a number, so non-numeric text raises an error
            ' that ends the page at L0. For example, 122 - 100 + 5 + 0 + 0 = 27.
            Totale2 = If(APPV5.ToString.IndexOf(",") < 0, APPV5.ToString, APPV5.ToString.Substring(0, APPV5.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV5, ",")) = 1 Then
                If APPV5.ToString.LastIndexOf(",") = APPV5.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf Totale2.LastIndexOf(",") = Totale2.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            ' This x position uses the length of APPV5's full text rather than the truncated
            ' Totale2, so a value with many decimals starts further left.
            e.Graphics.DrawString(APPV5 & STR07, ANSI2, Brushes.Black, 700 - Int(APPV5.ToString().Length) * 5 + Linea, 807)

            '***************TOTALE_IVA***************
            APPV3 = ALIQUOTA_IVA01 + APPV1 + APPV3 + APPV4
            ' APPV3 is reused here as the overall tax: the fixed zero of the first rate plus the
            ' rounded taxes of rates 2 to 4. For example, 0 + 22 + 4 + 0 = 26.
            STR04 = If(APPV3.ToString.IndexOf(",") < 0, APPV3.ToString, APPV3.ToString.Substring(0, APPV3.ToString.IndexOf(",") + 2))
            If UBound(Split(APPV3, ",")) = 1 Then
                If APPV3.ToString.LastIndexOf(",") = APPV3.ToString.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf STR04.LastIndexOf(",") = STR04.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    Linea = 10
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(APPV3 & STR07, ANSI2, Brushes.Black, 595 - Int(STR04.ToString().Length) * 5 + Linea, 840)

#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".
            Totale3 = APPV5 + APPV3
            ' The printed document total is read from DataGridView3, row 0, column 1, not from the
            ' sums above.
            Totale3 = DataGridView3(1, 0).Value
            ' Totale3 is an Object holding the grid cell's value. Split converts it to text, so a
            ' comma shifts it 20 to the right, and a value without one gets ",00" appended.
            If UBound(Split(Totale3, ",")) = 1 Then
                Linea = 20
                STR07 = ""
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(Totale3 & STR07, ANSI2, Brushes.Black, 700 - Int(Totale3.ToString().Length) * 5 + Linea, 840)

#Disable Warning BC42016 ' Conversione implicita da "String" a "Double".

            ' The charge boxes are printed as typed, with ",00" added when there is no comma.
            ' Their x positions are fixed, so Linea has no effect here.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & STR07, ANSI2, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & STR07, ANSI2, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Linea = 10
                    STR07 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Linea = 20
                    STR07 = "00"
                Else
                    STR07 = ""
                End If
            Else
                Linea = 0
                STR07 = ",00"
            End If



            e.Graphics.DrawString(TextBox17.Text & STR07, ANSI2, Brushes.Black, 430, 840)

            ' The last page ends the job.
            e.HasMorePages = False

            'sezione azzeramento variabili

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            ' NumeroRighe is rebuilt as printed lines: each row counts Int(length/35) + 1, the
            ' same count the wrapping loop uses. Rows with descriptions of 10 and 80 characters
            ' give 1 + 3 = 4.
            NumeroRighe = 0

            For I = 0 To DataGridView1.Rows.Count - 1
#Disable Warning BC42016 ' Conversione implicita da "Double" a "Integer".
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(I).Cells(3).Value.ToString.Length / 35) + 1)
            Next

#Disable Warning BC42016 ' Conversione implicita da "Double" a "Integer".
            ' Subtracting 0.01 stops an exact multiple from adding an empty page. 40 lines at 20
            ' per page give Int(2.99) = 2, and 45 lines give Int(3.24) = 3. This holds while
            ' RigheAssegnatePerPagina is under 100.
            NumPagine = Int(1 + NumeroRighe / RigheAssegnatePerPagina - 0.01)

            ' RIGHEfatte and RigaI start again at 0, so the next print begins at the first grid
            ' row and counts lines from zero.
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Setting HasMorePages to True makes the print system raise PrintPage again, and the
            ' next call starts from the ENDC saved by this one.
            e.HasMorePages = True
            ' The next call draws the following page with the same ENDC.
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed only on the normal path. Execution then falls through to L0
        ' with Err.Number 0, so nothing is shown or logged.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
L0:
        ' The log date is written day/month/year without zero padding.
        If Err.Number <> 0 Then
            ' On error, the reader is closed only if it was opened and is still open. The paging
            ' fields are reset so the next print starts at page 1, while NumeroRighe and NumPagine
            ' keep their current values.
            If Record4 IsNot Nothing AndAlso Not Record4.IsClosed Then Record4.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
            ' The message shows only the error number and the form name. The technical description
            ' goes to the log alone.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' AppendAllText creates Error.log in the application's start folder if it is missing,
            ' and adds one line per error, with the number, Erl value, form name and description.
            File.AppendAllText(String.Concat(System.Windows.Forms.Application.StartupPath, "\Error.log"), DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
        ' The fonts are freed on every call. They are recreated at the start of the next page, so
        ' none of them outlives a single PrintPage call.
        ANSI.Dispose() : ANSI2.Dispose() : ANSI3.Dispose() : ANSI4.Dispose() : ANSI5.Dispose() : ANSI6.Dispose()
    End Sub
#End Region
End Class
