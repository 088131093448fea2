' Prints an invoice page by page as the PrintPage handler of PrintDocument1, drawing text over a
' full-page background image. Each call looks up the invoice ID from the number and year combo
' boxes, draws the issuer header from IntestazioneFatturaR and the customer, number, date and page
' counter from the form's controls, then draws the current page's slice of DataGridView1 rows.
' Form-level counters (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte, RigaI)
' carry the position from one call to the next, and setting HasMorePages to True asks for another
' call. On the last page the VAT summary and totals are drawn, then the counters are reset and the
' line and page counts are recomputed for the next print run. Any error from the lookup onward
' jumps to L0, which closes the connection, resets the counters, shows a message and appends a
' line to Error.log.
Imports System.Data.OleDb
Imports System.Object
Imports System.Drawing.Font
Imports System.Drawing.Printing
Imports System.Drawing

Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo L0 below, failures while opening the connection, creating fonts
        ' or drawing the background are skipped silently rather than logged.
        On Error Resume Next
        Dim objCommand14 As New OleDbCommand
        ' The connection is opened only when closed, and it is closed again either after the page
        ' is drawn or in the L0 handler.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand14.Connection = objConnection

        Dim contatore, IdFattR As Integer
        Dim x, sql As String

        ' contatore is the extra x offset (0, 10 or 20) added when an amount is drawn, chosen by
        ' how many decimals its text already shows.
        contatore = 0
        ' All six fonts are created anew on every page and disposed at the end of the handler, on
        ' both the normal and the error path.
        Dim myFont As New Font("Arial", 8)
        Dim myFont2 As New Font("Arial", 10)
        Dim myFont3 As New Font("Arial", 11, FontStyle.Bold)
        Dim myFont4 As New Font("Arial", 10)
        Dim myFont5 As New Font("Arial", 16, FontStyle.Bold)
        Dim myFont6 As New Font("Arial", 7, FontStyle.Bold)

        ' The background is drawn first at 800 by 1200 from the origin, so every DrawString that
        ' follows lands on top of it in the same page units.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        On Error GoTo L0

        ' OleDb binds the ? markers by position, so the two parameters must stay in the order
        ' Numero then Anno; their names are not used for matching. Only rows with an empty
        ' Numerazione are matched.
        sql = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        Dim objCommand15 As OleDbCommand = New OleDbCommand(sql, objConnection)
        objCommand15.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand15.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader15 As OleDbDataReader
        objReader15 = objCommand15.ExecuteReader
        ' If no invoice matches, Read returns False and reading column 0 raises an error, which
        ' jumps to L0 and ends the job.
        objReader15.Read()
        IdFattR = objReader15(0)
        objReader15.Close()

        ' IdFattR is an Integer, so the concatenated filter text is always a plain number.
        sql = "Select * FROM IntestazioneFatturaR Where Fattura=" & IdFattR
        Dim objCommand16 As OleDbCommand = New OleDbCommand(sql, objConnection)
        Dim objReader14 As OleDbDataReader
        objReader14 = objCommand16.ExecuteReader
        ' Header columns are read by ordinal: 1 to 6 form three bold lines at x 450, 7 and 8 go on
        ' the number/date row at y 175, and 9 adds a fourth line only when it is not empty.
        objReader14.Read()
        x = objReader14(1).ToString
        e.Graphics.DrawString(x, myFont3, Brushes.Black, 450, 40) 'Intestazione
        x = "Via " & objReader14(2).ToString & " N° " & objReader14(3).ToString
        e.Graphics.DrawString(x, myFont3, Brushes.Black, 450, 60)
        x = "CAP " & objReader14(4).ToString & " - " & objReader14(5).ToString & " - " & objReader14(6).ToString
        e.Graphics.DrawString(x, myFont3, Brushes.Black, 450, 80)
        x = objReader14(7).ToString
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 505, 175)
        x = objReader14(8).ToString
        e.Graphics.DrawString(x, myFont, Brushes.Black, 640, 175)
        If objReader14(9).ToString <> "" Then
            x = "Reg. Sanità N° " & objReader14(9).ToString
            e.Graphics.DrawString(x, myFont3, Brushes.Black, 450, 100)
        End If
        objReader14.Close()

        ' Customer block: four lines at x 40, spaced 25 units apart starting at y 20.
        x = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 40, 20)
        x = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 40, 45)
        x = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 40, 70)
        x = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 40, 95)

        ' The text is built as day/month/year and converted to Date by VB's implicit conversion
        ' under the current culture; an invalid combination raises and jumps to L0.
        Dim dataf As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        x = "Fattura"
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 40, 175)
        ' The test is against a single space, so any other ComboBox10 text, including an empty
        ' one, is appended after a slash.
        If ComboBox10.Text <> " " Then
            x = TextBox24.Text & "/" & ComboBox10.Text
        Else
            x = TextBox24.Text
        End If
        ' Rough right alignment: 5 units per character of TextBox24 are subtracted from 210, so a
        ' 3-character number starts at x 195.
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 210 - (TextBox24.Text.Length * 5), 175)

        x = dataf
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 280, 175)

        ' Page counter shown as current/total, for example "2/3".
        x = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 375, 175)

        x = ComboBox4.Text
        e.Graphics.DrawString(x, myFont2, Brushes.Black, 40, 240)

        ' STARTC and ENDC pick the range of print-line indexes for this page: each page starts
        ' where the previous ended, ordinary pages advance by RigheAssegnatePerPagina and the last
        ' page stops at NumeroRighe. With 20 lines per page and 45 lines, starting from ENDC = 0,
        ' the pages get 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        For I As Integer = STARTC To ENDC - 1

            ' RIGHEfatte counts print lines already drawn across all pages; once it reaches
            ' NumeroRighe nothing more is drawn, though RigaI still advances.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, myFont2, Brushes.Black, 40, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' A description shorter than 35 characters takes one line. One of exactly 35 goes
                ' to the wrapping branch, where Int(35 / 35) + 1 = 2 chunks are counted and the
                ' second chunk is empty.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString().Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, myFont2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' UBound = 1 means the text has exactly one comma, so it already shows
                    ' decimals: nothing is appended and the x moves 20 right. Otherwise ",00" is
                    ' appended with no shift. "12,5" (4 characters) lands at 580 - 20 + 20 = 580,
                    ' and "12" lands at 580 - 10 = 570 and prints as "12,00".
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        contatore = 20
                        x = ""
                    Else
                        contatore = 0
                        x = ",00"
                    End If

                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & x, myFont2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + contatore, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        contatore = 20
                        x = ""
                    Else
                        contatore = 0
                        x = ",00"
                    End If

                    ' Same rule as for column 4, but aligned against x 700.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & x, myFont2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + contatore, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ' Number of 35-character chunks to print, e.g. a 50-character description
                    ' gives Int(50 / 35) + 1 = 2 lines: characters 0-34 and 35-49.
                    Dim NumeroLeggiBili As Integer = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString().Length / 35) + 1
                    Dim XX As Integer
                    Dim StringaLen As Integer = 0
                    For XX = 0 To NumeroLeggiBili - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString().Length > ((XX + 1) * 35) Then
                            'METTI STRINGA PARZIALE

                            StringaLen = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString().Substring(35 * (XX), StringaLen), myFont2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            I = I + 1

                        Else
                            StringaLen = DataGridView1.Rows(RigaI).Cells(3).Value.ToString().Length - (XX * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString().Substring(35 * (XX), StringaLen), myFont2, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                        End If
                    Next
                    ' Adds the same chunk count per row as the page-count formula used after the
                    ' last page, so RIGHEfatte and NumeroRighe stay comparable.
                    RIGHEfatte = RIGHEfatte + NumeroLeggiBili

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        contatore = 20
                        x = ""
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & x, myFont2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + contatore, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        contatore = 20
                        x = ""
                    Else
                        contatore = 0
                        x = ",00"
                    End If

                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & x, myFont2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + contatore, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If
                ' Columns 0 and 1 are joined with a space and placed at 460 minus 5 units per
                ' character of column 1, on the row's last line.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, myFont2, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
            End If

            RigaI = RigaI + 1
        Next
        ' Totals and the VAT summary are drawn only on the last page; the other pages only request
        ' a further call.
        If NumPagParziale = NumPagine Then

            Dim IVA_IMPONIBILE As Double = 0
            Dim NON_IMPONIBILE As Double = 0
            Dim RISCALDATO As Double = 0
            Dim FIVA4Imponibile As Double = 0

            Dim FIVA1Imposta As Double = 0
            Dim FIVA2Imposta As Double = 0
            Dim FIVA3Imposta As Double = 0
            Dim FIVA4Imposta As Double = 0

            Dim TotaleIva As Double = 0

            Dim IVA_IMPONIBILE_1 As Double = 0
            Dim NON_IMPONIBILE_1 As Double = 0
            Dim RISCALDATO_1 As Double = 0
            Dim FIVA4Imponibile_1 As Double = 0

            Dim TotaleFatturaStr As String = ""
            Dim FISCALEstr As String = ""

            ' Each grid row is put in one of four buckets by matching column 6 against FIVA1 to
            ' FIVA4, with the first match winning. Column 5 is summed as the bucket's taxable
            ' amount and column 7 into the matching _1 total. Rows that match no rate still add to
            ' TotaleIva, which is recomputed from the buckets after the loop.
            For R As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(R).Cells(6).Value.ToString()
                    Case FIVA1
                        IVA_IMPONIBILE = IVA_IMPONIBILE + DataGridView1.Rows(R).Cells(5).Value
                        IVA_IMPONIBILE_1 = IVA_IMPONIBILE_1 + DataGridView1.Rows(R).Cells(7).Value
                    Case FIVA2
                        NON_IMPONIBILE = NON_IMPONIBILE + DataGridView1.Rows(R).Cells(5).Value
                        NON_IMPONIBILE_1 = NON_IMPONIBILE_1 + DataGridView1.Rows(R).Cells(7).Value
                    Case FIVA3
                        RISCALDATO = RISCALDATO + DataGridView1.Rows(R).Cells(5).Value
                        RISCALDATO_1 = RISCALDATO_1 + DataGridView1.Rows(R).Cells(7).Value
                    Case FIVA4
                        FIVA4Imponibile = FIVA4Imponibile + DataGridView1.Rows(R).Cells(5).Value
                        FIVA4Imponibile_1 = FIVA4Imponibile_1 + DataGridView1.Rows(R).Cells(7).Value
                End Select

                TotaleIva = TotaleIva + DataGridView1.Rows(R).Cells(7).Value
                ' The summary rows at y 873, 895, 917 and 939 are drawn only once, on the last
                ' grid row, after every bucket has its full sum.
                If R = DataGridView1.RowCount - 1 Then
                    ' Keeps the text up to one digit after the comma, e.g. "123,45" becomes
                    ' "123,4"; with no comma the whole text is kept.
                    ' The result is used only to place the amount.
                    Dim ImponibileIvaStr As String = If(IVA_IMPONIBILE.ToString.IndexOf(",") < 0, IVA_IMPONIBILE.ToString, IVA_IMPONIBILE.ToString.Substring(0, IVA_IMPONIBILE.ToString.IndexOf(",") + 2))
                    ' The comma tests find decimals only when the current culture writes a comma
                    ' as the decimal separator; otherwise every amount takes the ",00" branch.
                    ' With one decimal, "12,5" gets "0" appended and a shift of 10. With two or
                    ' more decimals nothing is appended and the shift is 10. With none, ",00" is
                    ' appended.
                    If UBound(Split(IVA_IMPONIBILE, ",")) = 1 Then
                        If IVA_IMPONIBILE.ToString.LastIndexOf(",") = IVA_IMPONIBILE.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr.LastIndexOf(",") = ImponibileIvaStr.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, myFont2, Brushes.Black, 54, 873)
                    ' The offset uses the truncated text, so "12,34" (truncated to "12,3") is
                    ' placed at 210 - 20 + 10 = 200.
                    e.Graphics.DrawString((IVA_IMPONIBILE & x), myFont2, Brushes.Black, 210 - Int(ImponibileIvaStr.ToString.Length) * 5 + contatore, 873)


                    contatore = 0
                    ' The first rate's tax is set to zero here rather than computed from its
                    ' bucket, so it prints as "0,00" and adds nothing to TotaleImponibileNetto.
                    FIVA1Imposta = "0,00"

                    e.Graphics.DrawString(FIVA1Imposta & ",00", myFont2, Brushes.Black, 300 - Int(FIVA1Imposta.ToString.Length) * 5 + contatore, 873)

                    Dim ImponibileIvaStr1 As String = If(NON_IMPONIBILE.ToString.IndexOf(",") < 0, NON_IMPONIBILE.ToString, NON_IMPONIBILE.ToString.Substring(0, NON_IMPONIBILE.ToString.IndexOf(",") + 2))
                    If UBound(Split(NON_IMPONIBILE, ",")) = 1 Then
                        If NON_IMPONIBILE.ToString.LastIndexOf(",") = NON_IMPONIBILE.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr1.LastIndexOf(",") = ImponibileIvaStr1.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", myFont2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString((NON_IMPONIBILE & x), myFont2, Brushes.Black, 210 - Int(ImponibileIvaStr1.ToString.Length) * 5 + contatore, 895)
                    ' Tax is (bucket total minus its column 7 total) / 100 × rate. For example,
                    ' 122 and 22 at rate 10 give 100 / 100 × 10 = 10.
                    FIVA2Imposta = (((NON_IMPONIBILE) - (NON_IMPONIBILE_1)) / 100 * FIVA2)
                    ' Rounded to two decimals with midpoints away from zero, so 0.125 becomes 0.13
                    ' rather than the banker's 0.12.
                    FIVA2Imposta = Math.Round(FIVA2Imposta, 2, MidpointRounding.AwayFromZero)
                    Dim ImponibileIvaStr5 As String = If(FIVA2Imposta.ToString.IndexOf(",") < 0, FIVA2Imposta.ToString, FIVA2Imposta.ToString.Substring(0, FIVA2Imposta.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA2Imposta, ",")) = 1 Then
                        If FIVA2Imposta.ToString.LastIndexOf(",") = FIVA2Imposta.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr5.LastIndexOf(",") = ImponibileIvaStr5.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString((FIVA2Imposta & x), myFont2, Brushes.Black, 300 - Int(ImponibileIvaStr5.ToString.Length) * 5 + contatore, 895)

                    '=========
                    Dim ImponibileIvaStr2 As String = If(RISCALDATO.ToString.IndexOf(",") < 0, RISCALDATO.ToString, RISCALDATO.ToString.Substring(0, RISCALDATO.ToString.IndexOf(",") + 2))
                    If UBound(Split(RISCALDATO, ",")) = 1 Then
                        If RISCALDATO.ToString.LastIndexOf(",") = RISCALDATO.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr2.LastIndexOf(",") = ImponibileIvaStr2.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    '******************************************************
                    e.Graphics.DrawString(FIVA3 & "%", myFont2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString((RISCALDATO & x), myFont2, Brushes.Black, 210 - Int(ImponibileIvaStr2.ToString.Length) * 5 + contatore, 917)
                    FIVA3Imposta = (((RISCALDATO) - (RISCALDATO_1)) / 100 * FIVA3)
                    FIVA3Imposta = Math.Round(FIVA3Imposta, 2, MidpointRounding.AwayFromZero)
                    Dim ImponibileIvaStr3 As String = If(FIVA3Imposta.ToString.IndexOf(",") < 0, FIVA3Imposta.ToString, FIVA3Imposta.ToString.Substring(0, FIVA3Imposta.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA3Imposta, ",")) = 1 Then
                        If FIVA3Imposta.ToString.LastIndexOf(",") = FIVA3Imposta.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr3.LastIndexOf(",") = ImponibileIvaStr3.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3Imposta & x, myFont2, Brushes.Black, 300 - Int(ImponibileIvaStr3.ToString.Length) * 5 + contatore, 917)

                    Dim ImponibileIvaStr4 As String = If(FIVA4Imponibile.ToString.IndexOf(",") < 0, FIVA4Imponibile.ToString, FIVA4Imponibile.ToString.Substring(0, FIVA4Imponibile.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImponibileIvaStr4, ",")) = 1 Then
                        If FIVA4Imponibile.ToString.LastIndexOf(",") = FIVA4Imponibile.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr4.LastIndexOf(",") = ImponibileIvaStr4.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", myFont2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString((FIVA4Imponibile & x), myFont2, Brushes.Black, 210 - Int(ImponibileIvaStr4.ToString.Length) * 5 + contatore, 939)
                    FIVA4Imposta = (((FIVA4Imponibile) - (FIVA4Imponibile_1)) / 100 * FIVA4)
                    FIVA4Imposta = Math.Round(FIVA4Imposta, 2, MidpointRounding.AwayFromZero)
                    Dim ImponibileIvaStr6 As String = If(FIVA4Imposta.ToString.IndexOf(",") < 0, FIVA4Imposta.ToString, FIVA4Imposta.ToString.Substring(0, FIVA4Imposta.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA4Imposta, ",")) = 1 Then
                        If FIVA4Imposta.ToString.LastIndexOf(",") = FIVA4Imposta.ToString.Length - 2 Then
                            contatore = 10
                            x = "0"
                        ElseIf ImponibileIvaStr6.LastIndexOf(",") = ImponibileIvaStr6.Length - 1 Then
                            contatore = 20
                            x = "00"
                        Else
                            contatore = 10
                            x = ""
                        End If
                    Else
                        contatore = 0
                        x = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4Imposta & x, myFont2, Brushes.Black, 300 - Int(ImponibileIvaStr6.ToString.Length) * 5 + contatore, 939)

                End If

            Next

            ' The running total from the loop is replaced by the sum of the four column 7 bucket
            ' totals, then drawn at y 807 around x 250.
            TotaleIva = IVA_IMPONIBILE_1 + NON_IMPONIBILE_1 + RISCALDATO_1 + FIVA4Imponibile_1
            Dim TotaleIvaStr As String = If(TotaleIva.ToString.IndexOf(",") < 0, TotaleIva.ToString, TotaleIva.ToString.Substring(0, TotaleIva.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleIva, ",")) = 1 Then
                If TotaleIva.ToString.LastIndexOf(",") = TotaleIva.ToString.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf TotaleIvaStr.LastIndexOf(",") = TotaleIvaStr.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    contatore = 10
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString(TotaleIva & x, myFont2, Brushes.Black, 250 - Int(TotaleIvaStr.ToString.Length) * 5 + contatore, 807)

            ' The sum of the four taxable buckets is held as Object and drawn at y 807 near x 90
            ' with the same padding rules.
            Dim TotaleFattura As Object = IVA_IMPONIBILE + NON_IMPONIBILE + RISCALDATO + FIVA4Imponibile
            TotaleFatturaStr = If(TotaleFattura.ToString.IndexOf(",") < 0, TotaleFattura.ToString, TotaleFattura.ToString.Substring(0, TotaleFattura.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleFattura, ",")) = 1 Then
                If TotaleFattura.ToString.LastIndexOf(",") = TotaleFattura.ToString.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf TotaleFatturaStr.LastIndexOf(",") = TotaleFatturaStr.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    contatore = 10
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString((TotaleFattura) & x, myFont2, Brushes.Black, 90 - Int(TotaleFatturaStr.ToString.Length) * 5 + contatore, 807)

            ' Multiplying by 1 turns the text of the three boxes into numbers;
            ' non-numeric text raises an error and jumps to L0.
            Dim FISCALE As Double = TotaleFattura - TotaleIva + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' For example, a total of 122 with TotaleIva 22 and the three boxes empty gives 100,
            ' drawn right-aligned against x 700.
            FISCALEstr = If(FISCALE.ToString.IndexOf(",") < 0, FISCALE.ToString, FISCALE.ToString.Substring(0, FISCALE.ToString.IndexOf(",") + 2))
            If UBound(Split(FISCALE, ",")) = 1 Then
                If FISCALE.ToString.LastIndexOf(",") = FISCALE.ToString.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf FISCALEstr.LastIndexOf(",") = FISCALEstr.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    contatore = 10
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString(FISCALE & x, myFont2, Brushes.Black, 700 - Int(FISCALE.ToString.Length) * 5 + contatore, 807)

            ' Sum of the four per-rate taxes; the first rate's tax is always 0 here.
            Dim TotaleImponibileNetto As Double = FIVA1Imposta + FIVA2Imposta + FIVA3Imposta + FIVA4Imposta
            Dim TotaleImponibileNettoStr As String = If(TotaleImponibileNetto.ToString.IndexOf(",") < 0, TotaleImponibileNetto.ToString, TotaleImponibileNetto.ToString.Substring(0, TotaleImponibileNetto.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleImponibileNetto, ",")) = 1 Then
                If TotaleImponibileNetto.ToString.LastIndexOf(",") = TotaleImponibileNetto.ToString.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf TotaleImponibileNettoStr.LastIndexOf(",") = TotaleImponibileNettoStr.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    contatore = 10
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString((TotaleImponibileNetto & x), myFont2, Brushes.Black, 595 - Int(TotaleImponibileNettoStr.ToString.Length) * 5 + contatore, 840)

            Dim TotaleFatturaDaPagare As Object = FISCALE + TotaleImponibileNetto
            ' The payable amount printed at y 840 is read from column 1 of the first row of
            ' DataGridView3; if that grid has no rows, the access raises and jumps to L0.
            TotaleFatturaDaPagare = DataGridView3.Item(1, 0).Value
            If UBound(Split(TotaleFatturaDaPagare, ",")) = 1 Then
                contatore = 20
                x = ""
            Else
                contatore = 0
                x = ",00"
            End If

            e.Graphics.DrawString(TotaleFatturaDaPagare & x, myFont2, Brushes.Black, 700 - Int(TotaleFatturaDaPagare.ToString.Length) * 5 + contatore, 840)

            'RIEPILOGO IVA IMPONIBILE
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString((TextBox15.Text) & x, myFont2, Brushes.Black, 100, 840)

            'RIEPILOGO IVA IMPOSTA
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString((TextBox16.Text) & x, myFont2, Brushes.Black, 250, 840)

            'RIEPILOGO IVA TOTALE
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    contatore = 10
                    x = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    contatore = 20
                    x = "00"
                Else
                    x = ""
                End If
            Else
                contatore = 0
                x = ",00"
            End If
            e.Graphics.DrawString((TextBox17.Text) & x, myFont2, Brushes.Black, 430, 840)
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For I As Integer = 0 To DataGridView1.Rows.Count - 1
                ' Each grid row counts Int(length / 35) + 1 lines, matching the wrapping in the
                ' drawing loop.
                NumeroRighe = NumeroRighe + (Int((DataGridView1.Rows(I).Cells(3).Value.ToString().Length / 35)) + 1)
            Next
            ' Rounds up except when the fraction is under 0.01: 40 lines at 20 per page give
            ' Int(2.99) = 2 pages, and 41 give Int(3.04) = 3. An empty grid gives 0.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' The next call continues from the STARTC, ENDC, RigaI and RIGHEfatte values left by
            ' this one, drawing page NumPagParziale + 1.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On the normal path, execution then falls into L0 with Err.Number at 0, so only the font
        ' disposal runs.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        ' If an error skipped past both HasMorePages assignments, HasMorePages keeps its default
        ' of False, so the job ends after this page. The paging counters are reset so that a new
        ' print starts from page 1, but NumeroRighe and NumPagine keep their current values.
        If Err.Number <> 0 Then
            If objReader15 IsNot Nothing AndAlso Not objReader15.IsClosed Then
                objReader15.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
            MsgBox("Unexpected error" & Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' One line per error is appended to Error.log in the application's startup folder,
            ' with the day/month/year, hour:minute, error number and description.
            Dim mystring As String = System.Windows.Forms.Application.StartupPath() + "\Error.log"
            System.IO.File.AppendAllText(mystring, Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        ' Reached on both paths, so the fonts created for this page are released whether or not an
        ' error occurred.
        myFont.Dispose()
        myFont2.Dispose()
        myFont3.Dispose()
        myFont4.Dispose()
        myFont5.Dispose()
        myFont6.Dispose()
    End Sub

End Class
