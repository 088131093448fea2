' Prints each page of an invoice from a PrintPage handler. It draws a background image, header
' fields read from MySQL, a supplier block taken from the form's text boxes and the item rows of
' DataGridView1 in blocks of 20. The last page also gets the breakdown by tax rate and the totals.
' The form-level fields STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry
' the paging from one call to the next: each call advances them and sets HasMorePages, and the
' print system calls the handler again while it is True. The last page and the error path at L0
' both reset those fields, so the next print or preview starts from the first row.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument2_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the switch to On Error GoTo L0, errors are skipped, so a failed connection open or
        ' a missing background image does not stop the page.
        On Error Resume Next
        Dim cmDB As New MySql.Data.MySqlClient.MySqlCommand
        ' The connection is opened only when it is closed. It is closed again at the end of the
        ' handler and in the error path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmDB.Connection = objConnection


        ' spaziatura and decimali are reused by every amount below. spaziatura is an extra x
        ' shift, and decimali is the text appended so that the amount shows two decimals.
        Dim spaziatura As Integer = 0
        Dim decimali As String
        ' Every font created here is disposed at the end of both the normal path and the error
        ' path.
        Dim fontRiga As New Font("Arial", 8)
        Dim fontFornitore As New Font("Arial", 10)
        Dim fontcliente As New Font("Arial", 11, FontStyle.Bold)
        Dim fontPaese As New Font("Arial", 10)
        Dim fontTitolo As New Font("Arial", 16, FontStyle.Bold)
        Dim fontSmall As New Font("Arial", 7, FontStyle.Bold)
        '   x == orizontale 
        '   y == Verticale
        '  

        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error jumps to L0. L0 reports it, releases resources and resets the
        ' paging state. HasMorePages stays at its default of False, so the print job ends.
        On Error GoTo L0


        Dim INTESTAZIONE As String
        Dim IDtestaz As Integer

        Dim tmpComm As MySql.Data.MySqlClient.MySqlCommand
        Dim Reader As MySql.Data.MySqlClient.MySqlDataReader
        ' Finds the invoice id by the number and year chosen in the combo boxes, matching only
        ' rows whose Numerazione is empty.
        INTESTAZIONE = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        Dim tmpComm2 As New MySql.Data.MySqlClient.MySqlCommand(INTESTAZIONE, objConnection)
        tmpComm2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        tmpComm2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim Reader2 As MySql.Data.MySqlClient.MySqlDataReader
        'copro Fornitore
        Reader2 = tmpComm2.ExecuteReader()
        ' The result of Read is not checked. If no invoice matches, reading column 0 raises an
        ' error that goes to L0. If several match, only the first is used.
        Reader2.Read()
        IDtestaz = Reader2(0)
        Reader2.Close()
        '/////////////////////////////////////////
        INTESTAZIONE = "Select * FROM IntestazioneFatturaR Where Fattura=" & IDtestaz

        tmpComm = New MySql.Data.MySqlClient.MySqlCommand(INTESTAZIONE, objConnection)
        Reader = tmpComm.ExecuteReader()
        Reader.Read()
        Dim TMP As String

        ' Columns are read by position, so they follow the column order of IntestazioneFatturaR
        ' under SELECT *. Columns 1 to 6 form the block at x 450, and columns 7 and 8 go on the
        ' invoice line at y 175.
        TMP = Reader(1).ToString
        e.Graphics.DrawString(TMP, fontcliente, Brushes.Black, 450, 40)

        TMP = "Via " & Reader(2).ToString & " N° " & Reader(3).ToString
        e.Graphics.DrawString(TMP, fontcliente, Brushes.Black, 450, 60)

        TMP = "CAP " & Reader(4).ToString & " - " & Reader(5).ToString & " - " & Reader(6).ToString
        e.Graphics.DrawString(TMP, fontcliente, Brushes.Black, 450, 80)

        TMP = Reader(7).ToString
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 505, 175)

        TMP = Reader(8).ToString
        e.Graphics.DrawString(TMP, fontRiga, Brushes.Black, 640, 175)

        ' The line at y 100 is drawn only when column 9 has text.
        If Reader(9).ToString <> "" Then
            TMP = "Reg. Sanità N° " & Reader(9).ToString
            e.Graphics.DrawString(TMP, fontcliente, Brushes.Black, 450, 100)

        End If
        Reader.Close()

        'riempio le testate
        '  dati  Fornitore
        '  x == orizontale 
        '   y == Verticale
        '  
        TMP = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The supplier block, at x 40 and y 20 to 95, comes from the form's text boxes and not
        ' from the database.
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 40, 20)

        TMP = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 40, 45)

        TMP = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 40, 70)

        TMP = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 40, 95)


        '     dati FATTURA

        'riempio le testate successive
        Dim DataFattura1 As Date = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        TMP = "Fattura"
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 40, 175)

        ' A single space in ComboBox11 means no suffix. Any other value, an empty one included, is
        ' appended after a slash, so 15 and A give 15/A.
        If ComboBox11.Text <> " " Then
            TMP = TextBox24.Text & "/" & ComboBox11.Text
        Else
            TMP = TextBox24.Text
        End If
        ' Only the length of the number moves x, by 5 per character, to right-align it near 210.
        ' For example, 15 is drawn at 200.
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 210 - (TextBox24.Text.Length * 5), 175)
        ' Visual Basic's Date-to-String conversion turns the date into text in the current
        ' culture's format.
        TMP = DataFattura1
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 280, 175)

        ' Page counter such as 2/3, taken from the shared paging fields.
        TMP = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 375, 175)

        TMP = ComboBox4.Text
        e.Graphics.DrawString(TMP, fontFornitore, Brushes.Black, 40, 240)

        '     dati FATTURA

        If TextBox23.Text <> "" Then

        End If
        If ComboBox6.Visible = True Then

        End If
        'definizione delle righe da scrivere
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe

        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        'righe dal 280 al 760
        For A = STARTC To ENDC - 1
            ' RIGHEfatte counts the rows already printed, so a row is drawn only while that count
            ' is below NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' y is 280 plus 25 per row, minus 500 for each earlier page, so every page
                ' restarts at 280: on page 2, row 20 lands at 280 and row 39 at 755. Cells 0 and 1
                ' share one string whose x moves left by 5 per character of cell 1.
                e.Graphics.DrawString(DataGridView1.Rows(A).Cells(0).Value & " " & DataGridView1.Rows(A).Cells(1).Value, fontFornitore, Brushes.Black, 460 - (Int(DataGridView1.Rows(A).Cells(1).Value.ToString.Length) * 5), 280 + (A * 25) - ((NumPagParziale - 1) * 20 * 25))

                e.Graphics.DrawString(DataGridView1.Rows(A).Cells(2).Value, fontFornitore, Brushes.Black, 40, 280 + (A * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(A).Cells(3).Value, fontFornitore, Brushes.Black, 148, 280 + (A * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Exactly one comma means the amount already has decimals, so it is shifted right
                ' by 20; otherwise ,00 is appended. For example, 12,50 is drawn at 580 - 25 + 20 =
                ' 575, while 12 becomes 12,00 at 570.
                If UBound(Split(DataGridView1.Rows(A).Cells(4).Value.ToString, ",")) = 1 Then
                    spaziatura = 20
                    decimali = ""
                Else
                    spaziatura = 0
                    decimali = ",00"

                End If
                e.Graphics.DrawString(DataGridView1.Rows(A).Cells(4).Value & decimali, fontFornitore, Brushes.Black, 580 - (Int(DataGridView1.Rows(A).Cells(4).Value.ToString.Length) * 5) + spaziatura, 280 + (A * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Cell 5 follows the same rule as cell 4 and is right-aligned near 700.
                If UBound(Split(DataGridView1.Rows(A).Cells(5).Value.ToString, ",")) = 1 Then
                    spaziatura = 20
                    decimali = ""
                Else
                    spaziatura = 0
                    decimali = ",00"

                End If

                e.Graphics.DrawString(DataGridView1.Rows(A).Cells(5).Value & decimali, fontFornitore, Brushes.Black, 700 - (Int(DataGridView1.Rows(A).Cells(5).Value.ToString.Length) * 5) + spaziatura, 280 + (A * 25) - ((NumPagParziale - 1) * 20 * 25))

                'incremento riga

                RIGHEfatte = A + 1
            End If
        Next A


        ' Only the last page prints the breakdown by rate and the totals.
        If NumPagParziale = NumPagine Then

            Dim IVA1 As Double
            Dim IVA2 As Double
            Dim IVA3 As Double
            Dim IVA4 As Double

            Dim IVA1A As Double
            Dim IVA2A As Double
            Dim IVA3A As Double
            Dim IVA4A As Double

            Dim IVA1CALC As Double
            Dim IVA2CALC As Double
            Dim IVA3CALC As Double
            Dim IVA4CALC As Double

            Dim totDaPagare As Double

            Dim TOTFATT As Double
            ' TOTIVA and TOTtotFATT are declared without a type, so they are Object and hold
            ' whatever is assigned to them.
            Dim TOTIVA
            Dim TOTFINALE As Double
            Dim STRINGIMIFINALE As String
            Dim TOTtotFATT

            'definizione delle righe da scrivere
            Dim STRINGATOT As String = ""
            Dim STRINGATOT2 As String = ""
            Dim Atot As String = ""

            ' The loop runs over every grid row, not only the rows of this page, so the sums cover
            ' the whole invoice. Cell 6 picks one of the four rates FIVA1 to FIVA4. Cell 5 adds
            ' into IVA1 to IVA4 and cell 7 into IVA1A to IVA4A. A row matching no rate adds to
            ' none of these sums.
            For i As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        IVA1 = IVA1 + DataGridView1.Rows(i).Cells(5).Value
                        IVA1A = IVA1A + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        IVA2 = IVA2 + DataGridView1.Rows(i).Cells(5).Value
                        IVA2A = IVA2A + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        IVA3 = IVA3 + DataGridView1.Rows(i).Cells(5).Value
                        IVA3A = IVA3A + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        IVA4 = IVA4 + DataGridView1.Rows(i).Cells(5).Value
                        IVA4A = IVA4A + DataGridView1.Rows(i).Cells(7).Value
                End Select
                TOTFATT = TOTFATT + DataGridView1.Rows(i).Cells(7).Value

                ' The breakdown is drawn once, when i reaches ENDC - 1. On the last page ENDC is
                ' NumeroRighe, so when NumeroRighe equals the grid's row count this is the last
                ' row and every sum is complete.
                If i = ENDC - 1 Then
                    ' Keeps the integer part, the comma and one decimal, and is used only to
                    ' measure width for alignment. For example, 1234,56 gives "1234,5". With no
                    ' comma, the whole text is kept.
                    STRINGATOT = If(IVA1.ToString.IndexOf(",") < 0, IVA1.ToString, IVA1.ToString.Substring(0, IVA1.ToString.IndexOf(",") + 2))
                    ' One comma means a fractional part. The truncated text ends one digit after
                    ' its comma, so the first branch is taken, giving a shift of 10, and 0 is
                    ' added only when the full text also has a single decimal. For example, 12,5
                    ' prints 12,50 at 210 - 20 + 10 = 200, 1234,56 prints unchanged at 190, and
                    ' 100 gets ,00 at 195.
                    If UBound(Split(IVA1, ",")) = 1 Then
                        If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA1.ToString.Length = STRINGATOT.Length, "0", "")
                        Else
                            If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"

                    End If
                    ' The first rate line also carries the text of ComboBox6 after the percentage
                    ' sign.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, fontFornitore, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(IVA1 & decimali, fontFornitore, Brushes.Black, (210 - Int(STRINGATOT.ToString.Length) * 5) + spaziatura, 873)

                    spaziatura = 0
                    'imposto iva calcolata a 0 poichè facciamo corrispettivi e le fatture emesse sono sempre escluse da iva
                    IVA1CALC = "0,00"
                    ' IVA1CALC is 0, so its text is 0 and the appended ,00 shows 0,00 at x 295.
                    e.Graphics.DrawString(IVA1CALC & ",00", fontFornitore, Brushes.Black, 300 - (Int(IVA1CALC.ToString.Length) * 5) + spaziatura, 873)

                    STRINGATOT = If(IVA2.ToString.IndexOf(",") < 0, IVA2.ToString, IVA2.ToString.Substring(0, IVA2.ToString.IndexOf(",") + 2))

                    If UBound(Split(IVA2, ",")) = 1 Then
                        If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA2.ToString.Length = STRINGATOT.Length, "0", "")
                        Else
                            If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", fontFornitore, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(IVA2 & decimali, fontFornitore, Brushes.Black, (210 - Int(STRINGATOT.ToString.Length) * 5) + spaziatura, 895)

                    ' The tax for a rate is the difference of its two sums times the percentage,
                    ' rounded to 2 decimals with halves away from zero. For example, 122 and 100
                    ' at rate 22 give 22 / 100 * 22 = 4,84.
                    IVA2CALC = (IVA2 - IVA2A) / 100 * FIVA2
                    IVA2CALC = Math.Round(IVA2CALC, 2, MidpointRounding.AwayFromZero)
                    STRINGATOT2 = If(IVA2CALC.ToString.IndexOf(",") < 0, IVA2CALC.ToString, IVA2CALC.ToString.Substring(0, IVA2CALC.ToString.IndexOf(",") + 2))

                    If UBound(Split(IVA2CALC, ",")) = 1 Then
                        If STRINGATOT2.LastIndexOf(",") = (STRINGATOT2.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA2CALC.ToString.Length = STRINGATOT2.Length, "0", "")
                        Else
                            If STRINGATOT2.LastIndexOf(",") = (STRINGATOT2.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"

                    End If
                    e.Graphics.DrawString(IVA2CALC & decimali, fontFornitore, Brushes.Black, (300 - Int(STRINGATOT2.ToString.Length) * 5) + spaziatura, 895)

                    ' The third rate repeats the amount formatting and tax steps of the second, on
                    ' the line at y 917.
                    STRINGATOT = If(IVA3.ToString.IndexOf(",") < 0, IVA3.ToString, IVA3.ToString.Substring(0, IVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(IVA3, ",")) = 1 Then
                        If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA3.ToString.Length = STRINGATOT.Length, "0", "")
                        Else
                            If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", fontFornitore, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(IVA3 & decimali, fontFornitore, Brushes.Black, (210 - Int(STRINGATOT.ToString.Length) * 5) + spaziatura, 917)

                    IVA3CALC = (IVA3 - IVA3A) / 100 * FIVA3
                    IVA3CALC = Math.Round(IVA3CALC, 2, MidpointRounding.AwayFromZero)
                    STRINGATOT2 = If(IVA3CALC.ToString.IndexOf(",") < 0, IVA3CALC.ToString, IVA3CALC.ToString.Substring(0, IVA3CALC.ToString.IndexOf(",") + 2))

                    If UBound(Split(IVA3CALC, ",")) = 1 Then
                        If STRINGATOT2.LastIndexOf(",") = (STRINGATOT2.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA3CALC.ToString.Length = STRINGATOT2.Length, "0", "")
                        Else
                            If STRINGATOT2.LastIndexOf(",") = (STRINGATOT2.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"

                    End If
                    e.Graphics.DrawString(IVA3CALC & decimali, fontFornitore, Brushes.Black, (300 - Int(STRINGATOT2.ToString.Length) * 5) + spaziatura, 917)

                    ' The fourth rate goes on the line at y 939. Its comma test runs on the
                    ' truncated text, which has a comma exactly when the text of IVA4 does.
                    STRINGATOT = If(IVA4.ToString.IndexOf(",") < 0, IVA4.ToString, IVA4.ToString.Substring(0, IVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(STRINGATOT, ",")) = 1 Then
                        If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA4.ToString.Length = STRINGATOT.Length, "0", "")
                        Else
                            If STRINGATOT.LastIndexOf(",") = (STRINGATOT.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", fontFornitore, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(IVA4 & decimali, fontFornitore, Brushes.Black, (210 - Int(STRINGATOT.ToString.Length) * 5) + spaziatura, 939)

                    IVA4CALC = (IVA4 - IVA4A) / 100 * FIVA4
                    IVA4CALC = Math.Round(IVA4CALC, 2, MidpointRounding.AwayFromZero)
                    STRINGATOT2 = If(IVA4CALC.ToString.IndexOf(",") < 0, IVA4CALC.ToString, IVA4CALC.ToString.Substring(0, IVA4CALC.ToString.IndexOf(",") + 2))

                    If UBound(Split(IVA4CALC, ",")) = 1 Then
                        If STRINGATOT2.LastIndexOf(",") = (STRINGATOT2.Length - 2) Then
                            spaziatura = 10
                            decimali = If(IVA4CALC.ToString.Length = STRINGATOT2.Length, "0", "")
                        Else
                            If STRINGATOT2.LastIndexOf(",") = (STRINGATOT2.Length - 1) Then
                                spaziatura = 20
                                decimali = "00"
                            Else
                                decimali = ""

                            End If
                        End If
                    Else
                        spaziatura = 0
                        decimali = ",00"

                    End If
                    e.Graphics.DrawString(IVA4CALC & decimali, fontFornitore, Brushes.Black, (300 - Int(STRINGATOT2.ToString.Length) * 5) + spaziatura, 939)

                End If

            Next i
            ' TOTFATT is set to the sum of the four cell 7 sums and printed right-aligned near 250
            ' at y 807.
            TOTFATT = IVA1A + IVA2A + IVA3A + IVA4A
            STRINGIMIFINALE = If(TOTFATT.ToString.IndexOf(",") < 0, TOTFATT.ToString, TOTFATT.ToString.Substring(0, TOTFATT.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTFATT, ",")) = 1 Then
                If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 2) Then
                    spaziatura = 10
                    decimali = If(TOTFATT.ToString.Length = STRINGIMIFINALE.Length, "0", "")
                Else
                    If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""
                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"
            End If
            e.Graphics.DrawString(TOTFATT & decimali, fontFornitore, Brushes.Black, 250 - (Int(STRINGIMIFINALE.ToString.Length) * 5) + spaziatura, 807)

            ' TOTIVA sums the four cell 5 sums and is right-aligned near 90 on the same line.
            TOTIVA = IVA1 + IVA2 + IVA3 + IVA4
            STRINGIMIFINALE = If(TOTIVA.ToString.IndexOf(",") < 0, TOTIVA.ToString, TOTIVA.ToString.Substring(0, TOTIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTIVA, ",")) = 1 Then
                If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 2) Then
                    spaziatura = 10
                    decimali = If(TOTIVA.ToString.Length = STRINGIMIFINALE.Length, "0", "")
                Else
                    If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""
                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"
            End If
            e.Graphics.DrawString(TOTIVA & decimali, fontFornitore, Brushes.Black, 90 - (Int(STRINGIMIFINALE.ToString.Length) * 5) + spaziatura, 807)

            ' Each box becomes a number through "* 1" under the current culture. A
            ' non-numeric box raises an error that jumps to L0, and the remaining totals are not
            ' printed.
            totDaPagare = TOTIVA - TOTFATT + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            STRINGIMIFINALE = If(totDaPagare.ToString.IndexOf(",") < 0, totDaPagare.ToString, totDaPagare.ToString.Substring(0, totDaPagare.ToString.IndexOf(",") + 2))
            If UBound(Split(totDaPagare, ",")) = 1 Then
                If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 2) Then
                    spaziatura = 10
                    decimali = If(totDaPagare.ToString.Length = STRINGIMIFINALE.Length, "0", "")
                Else
                    If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""

                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"
            End If
            ' Unlike the other totals, this x uses the length of the full text and not of the
            ' truncated one. For example, 1234,56 lands at 700 - 35 + 10 = 675.
            e.Graphics.DrawString(totDaPagare & decimali, fontFornitore, Brushes.Black, 700 - (Int(totDaPagare.ToString.Length) * 5) + spaziatura, 807)


            ' TOTFINALE sums the four computed taxes, of which the first is 0.
            TOTFINALE = IVA1CALC + IVA2CALC + IVA3CALC + IVA4CALC
            STRINGIMIFINALE = If(TOTFINALE.ToString.IndexOf(",") < 0, TOTFINALE.ToString, TOTFINALE.ToString.Substring(0, TOTFINALE.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTFINALE, ",")) = 1 Then
                If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 2) Then
                    spaziatura = 10
                    decimali = If(TOTFINALE.ToString.Length = STRINGIMIFINALE.Length, "0", "")
                Else
                    If STRINGIMIFINALE.LastIndexOf(",") = (STRINGIMIFINALE.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""

                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"
            End If
            e.Graphics.DrawString(TOTFINALE & decimali, fontFornitore, Brushes.Black, 595 - (Int(STRINGIMIFINALE.ToString.Length) * 5) + spaziatura, 840)

            TOTtotFATT = totDaPagare + TOTFINALE
            ' The amount printed at 700, 840 is the cell at column 1, row 0 of DataGridView3,
            ' formatted with the simple one-comma rule used for the item rows.
            TOTtotFATT = DataGridView3.Item(1, 0).Value
            If UBound(Split(TOTtotFATT, ",")) = 1 Then
                spaziatura = 20
                decimali = ""
            Else
                spaziatura = 0
                decimali = ",00"

            End If
            e.Graphics.DrawString(TOTtotFATT & decimali, fontFornitore, Brushes.Black, (700 - (Int(TOTtotFATT.ToString.Length) * 5)) + spaziatura, 840)


            ' The three text boxes are printed at fixed x 100, 250 and 430, with the entered text
            ' padded to two decimals: 5,5 gives 5,50, 5, gives 5,00 and 5 gives 5,00.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 2) Then
                    spaziatura = 10
                    decimali = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""

                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"

            End If
            e.Graphics.DrawString(TextBox15.Text & decimali, fontFornitore, Brushes.Black, 100, 840)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 2) Then
                    spaziatura = 10
                    decimali = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""

                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"

            End If
            e.Graphics.DrawString(TextBox16.Text & decimali, fontFornitore, Brushes.Black, 250, 840)


            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 2) Then
                    spaziatura = 10
                    decimali = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 1) Then
                        spaziatura = 20
                        decimali = "00"
                    Else
                        decimali = ""

                    End If
                End If
            Else
                spaziatura = 0
                decimali = ",00"

            End If
            e.Graphics.DrawString(TextBox17.Text & decimali, fontFornitore, Brushes.Black, 430, 840)


            'effetivamente stampo qui
            'eseguo il ciclo di stampa
            e.HasMorePages = False
            'azzero le variabili
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = Me.DataGridView1.Rows.Count
            ' The page count is rows divided by 20, raised by 1 and lowered by 0.01, then
            ' truncated by Int. For example, 20 rows give Int(1.99) = 1, 21 give Int(2.04) = 2 and
            ' 40 give Int(2.99) = 2.
            NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))

            RIGHEfatte = 0

        Else
            ' Rows remain, so another call is requested and the page counter moves on for the next
            ' block of 20.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' The connection is closed here even if it was already open when the handler started.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        fontRiga.Dispose()
        fontFornitore.Dispose()
        fontcliente.Dispose()
        fontPaese.Dispose()
        fontTitolo.Dispose()
        fontSmall.Dispose()
        Exit Sub
L0:
        ' Err.Number is nonzero when an error led here. The message box and the line appended to
        ' Error.log record its number, the Erl value and the description.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
        ' Reader2 and Reader may still be Nothing if the error came before they were assigned, so
        ' each is checked before closing.
        If Reader2 IsNot Nothing Then Reader2.Close()
        If Reader IsNot Nothing Then Reader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        fontRiga.Dispose()
        fontFornitore.Dispose()
        fontcliente.Dispose()
        fontPaese.Dispose()
        fontTitolo.Dispose()
        fontSmall.Dispose()
        ' This is the same reset as on the last page, so a failed page does not leave the next
        ' print job starting partway through the invoice.
        STARTC = 0
        ENDC = 0
        NumPagParziale = 1
        NumeroRighe = Me.DataGridView1.Rows.Count
        NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))
        RIGHEfatte = 0
    End Sub

    ''' <summary>
    ''' The preview dialog's Load event runs no code of its own.
    ''' </summary>
    Private Sub PrintPreviewDialog1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPreviewDialog1.Load
    End Sub

End Class
