' Draws one page of an order document on each PrintPage event of PrintDocument1. The issuer's
' details come from the first row of the DatiOrdinazione table, and everything else comes from the
' form's controls and grids. Rows of DataGridView1 are printed in windows of 20 per page. The
' fields STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry the paging
' across calls, and the values set at the end of one run are what the next run starts from. Only
' the last page sums the rows by rate group and prints the totals, VAT and discounts. Amounts are
' formatted as text with a comma decimal separator and roughly right-aligned at 5 pixels per
' character.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class zRevOrdinazione
    Inherits Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Until the handler is switched to GoTo below, failures are silently skipped: opening the
        ' connection, creating the fonts and drawing the background image.
        On Error Resume Next
        Dim Query As String
        Dim Comando As New MySqlCommand
        Dim rdr As MySqlDataReader

        ' The connection is opened here and closed again near the end, so it is open only while
        ' this page is drawn.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Comando.Connection = objConnection


        Dim valore As Integer = 0
        Dim VE As String
        Dim fnt As New Font("Arial", 8)
        Dim fnt1 As New Font("Arial", 10)
        Dim fntd As New Font("Arial", 11, FontStyle.Bold)
        Dim fntp As New Font("Arial", 10)
        Dim fntGrandi As New Font("Arial", 16, FontStyle.Bold)
        Dim fntMedi As New Font("Arial", 7, FontStyle.Bold)

        ' The background image covers the whole 800x1200 area, so everything drawn after it lands
        ' on top.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'inserisco i dati del Cliente
        On Error GoTo errore

        ' From here on, any error jumps to the errore label, which closes the reader and
        ' connection and logs the error.
        Query = "Select * FROM DatiOrdinazione"
        Comando = New MySqlCommand(Query, objConnection)
        rdr = Comando.ExecuteReader()
        ' Only the first row is used and the result of Read is not checked. An empty table makes
        ' the rdr(10) access fail, which goes to the error handler.
        rdr.Read()

        'inserisco l'immagine
        Dim img As String

        ' Column 10 holds a logo file path. A database null here cannot convert to String, so it
        ' raises an error that is routed to errore.
        img = rdr(10)
        ' With a logo, the issuer lines shrink to the 7-point bold font and stack 10 pixels apart
        ' under the image from y 111. Without one, they use the 11-point bold font, 25 pixels
        ' apart from y 20.
        If System.IO.File.Exists(img) = True Then
            Dim imgLogo As Image = Image.FromFile(img)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so it is released
            ' as soon as it has been drawn.
            imgLogo.Dispose()

            VE = rdr(1).ToString
            e.Graphics.DrawString(VE, fntMedi, Brushes.Black, 40, 111)

            VE = rdr(2).ToString & "   N° " & rdr(3).ToString
            e.Graphics.DrawString(VE, fntMedi, Brushes.Black, 40, 121)
            VE = "CAP " & rdr(4).ToString & " - " & rdr(5).ToString & " - " & rdr(6).ToString
            e.Graphics.DrawString(VE, fntMedi, Brushes.Black, 40, 131)

            VE = "Piva " & rdr(7).ToString & " - CF " & rdr(8).ToString
            e.Graphics.DrawString(VE, fntMedi, Brushes.Black, 40, 141)

            VE = rdr(9).ToString
            e.Graphics.DrawString(VE, fntMedi, Brushes.Black, 40, 151)
        Else
            VE = rdr(1).ToString
            e.Graphics.DrawString(VE, fntd, Brushes.Black, 40, 20)


            VE = rdr(2).ToString & "   N° " & rdr(3).ToString
            e.Graphics.DrawString(VE, fntd, Brushes.Black, 40, 45)
            VE = "CAP " & rdr(4).ToString & " - " & rdr(5).ToString & " - " & rdr(6).ToString
            e.Graphics.DrawString(VE, fntd, Brushes.Black, 40, 70)

            VE = "Piva " & rdr(7).ToString & " - CF " & rdr(8).ToString
            e.Graphics.DrawString(VE, fntd, Brushes.Black, 40, 95)

            VE = rdr(9).ToString
            e.Graphics.DrawString(VE, fntd, Brushes.Black, 40, 120)
        End If

        rdr.Close()

        ' The recipient block is taken from the form's text boxes and drawn in the right-hand
        ' column at x 450.
        VE = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 450, 40)

        VE = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 450, 60)
        VE = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 450, 80)

        'inserisco el dichiarazioni

        VE = TextBox8.Text
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 505, 175)
        VE = TextBox9.Text
        e.Graphics.DrawString(VE, fnt, Brushes.Black, 640, 175)

        'i dati del fornitore
        Dim D1 As DateTime
        ' The string is converted implicitly to a DateTime using the current culture's date order.
        ' An unparsable day, month or year raises an error that goes to the handler.
        D1 = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        VE = "Ordinazione"
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 40, 175)
        VE = ComboBox7.Text
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 210, 175)
        ' Converting back to text gives the culture's date form, drawn beside the order label.
        VE = D1
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 280, 175)
        ' This prints the page counter as "current/total", for example 2/3.
        VE = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 375, 175)

        'inserisco la dichiarazione prot.n.
        VE = ComboBox4.Text
        e.Graphics.DrawString(VE, fnt1, Brushes.Black, 40, 240)

        ' The validity line is drawn only when TextBox23 has text, so an empty box leaves that
        ' spot blank.
        If Not TextBox23.Text = "" Then
            VE = "Validità " & TextBox23.Text
            e.Graphics.DrawString(VE, fnt1, Brushes.Black, 40, 205)
        End If

        ' The exemption line depends on the combo's visibility rather than its content, so a
        ' visible but empty combo still prints the label.
        If ComboBox6.Visible = True Then
            VE = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(VE, fnt1, Brushes.Black, 40, 963)
        End If

        'inserisco 20 righe per ogni pagina
        If NumPagParziale = NumPagine Then 'se è l'ultima pagina
            ' ENDC keeps the end of the previous page, so each page starts where the last stopped.
            ' With 45 rows and 3 pages, page 1 covers rows 0-19, page 2 covers 20-39, and the last
            ' page covers 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = STARTC + 20
        End If
        'inserisco le righe 

        Dim a, a1 As Integer
        Dim strr As String

        ' ENDC is exclusive, hence the -1. When STARTC equals ENDC, nothing is drawn.
        For a = STARTC To ENDC - 1
            ' This is the same as RIGHEfatte < NumeroRighe. Once every row has been drawn, further
            ' passes draw no rows.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' The y position subtracts the 20 rows per earlier page, so each page restarts at
                ' y 280. For example, row 23 on page 2 gives 280 + 575 - 500 = 355. Code and
                ' description end roughly at x 460, shifted 5 pixels per character of the
                ' description.
                e.Graphics.DrawString(DataGridView1.Rows(a).Cells(0).Value & " " & DataGridView1.Rows(a).Cells(1).Value, fnt1, Brushes.Black, 460 - (Int((DataGridView1.Rows(a).Cells(1).Value.ToString).Length) * 5), 280 + (a) * 25 - (((NumPagParziale - 1) * 20) * 25))  'cod + descrizione

                e.Graphics.DrawString(DataGridView1.Rows(a).Cells(2).Value, fnt1, Brushes.Black, 40, 280 + (a) * 25 - (((NumPagParziale - 1) * 20) * 25)) 'cod forn
                e.Graphics.DrawString(DataGridView1.Rows(a).Cells(3).Value, fnt1, Brushes.Black, 148, 280 + (a) * 25 - (((NumPagParziale - 1) * 20) * 25)) 'lotto

                ' The upper bound of the split is 1 when the text holds exactly one comma. Such
                ' values are drawn as they are and nudged 20 pixels right. Anything else gets
                ' ",00" appended.
                a1 = Split(DataGridView1.Rows(a).Cells(4).Value.ToString, ",").GetUpperBound(0)
                If a1 = 1 Then 'escluso virgola
                    valore = 20
                    strr = ""
                Else
                    valore = 0
                    strr = ",00"
                End If
                ' For example, "12" becomes "12,00" at 580 - 10 = 570, while "12,50" is drawn at
                ' 580 - 25 + 20 = 575.
                e.Graphics.DrawString(DataGridView1.Rows(a).Cells(4).Value & strr, fnt1, Brushes.Black, 580 - (Int((DataGridView1.Rows(a).Cells(4).Value.ToString).Length) * 5) + valore, 280 + a * 25 - (((NumPagParziale - 1) * 20) * 25))  'prezzo acq

                a1 = Split(DataGridView1.Rows(a).Cells(5).Value.ToString, ",").GetUpperBound(0)
                If a1 = 1 Then 'escluso virgola
                    valore = 20
                    strr = ""
                Else
                    valore = 0
                    strr = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(a).Cells(5).Value & strr, fnt1, Brushes.Black, 700 - Int((DataGridView1.Rows(a).Cells(5).Value.ToString).Length) * 5 + valore, 280 + a * 25 - (((NumPagParziale - 1) * 20) * 25))  'prezzo venduto

                ' This records how far the rows have been printed. The guard above uses it, and it
                ' is reset to 0 at the end of the run.
                RIGHEfatte = a + 1 ' x non ristampare più volte le righe

            End If
        Next

        'dichiarazioni totali Iva

        If NumPagParziale = NumPagine Then 'se è l'ultima pagina

            ' For each of the four rate groups, totIvaN sums cell 5, TotImponibileN sums cell 7,
            ' and IvaScorporN receives the computed tax.
            Dim totIva1, totIva2, totIva3, totIva4, IvaScorpor1, IvaScorpor2, IvaScorpor3, IvaScorpor4 As Double
            Dim TotImponibile1, TotImponibile2, TotImponibile3, TotImponibile4, totAliquote, TotaleLordo, sconto As Double


            totIva1 = 0 : totIva2 = 0 : totIva3 = 0 : totIva4 = 0 : IvaScorpor1 = 0 : IvaScorpor2 = 0 : IvaScorpor3 = 0 : IvaScorpor4 = 0
            TotImponibile1 = 0 : TotImponibile2 = 0 : TotImponibile3 = 0 : TotImponibile4 = 0 : totAliquote = 0
            Dim tolo, tolo0, tolo1, tolo2 As String
            Dim toob As Object
            Dim totiv As Double
            Dim stra, stra0, stra1, stra2, stra3, str, str1 As String

            str1 = "" : stra = ""

            ' The totals cover every row of the grid, not just the rows on this page.
            For r = 0 To DataGridView1.RowCount - 1
                ' The match is on the text of cell 6. A row matching none of FIVA1 to FIVA4 joins
                ' no group. If two of those values are equal, only the first matching Case counts
                ' the row.
                Select Case DataGridView1.Rows(r).Cells(6).Value.ToString

                    Case Is = FIVA1
                        totIva1 = totIva1 + DataGridView1.Rows(r).Cells(5).Value 'tot con iva
                        TotImponibile1 = TotImponibile1 + DataGridView1.Rows(r).Cells(7).Value 'tot imponibile
                    Case Is = FIVA2
                        totIva2 = totIva2 + DataGridView1.Rows(r).Cells(5).Value
                        TotImponibile2 = TotImponibile2 + DataGridView1.Rows(r).Cells(7).Value
                    Case Is = FIVA3
                        totIva3 = totIva3 + DataGridView1.Rows(r).Cells(5).Value
                        TotImponibile3 = TotImponibile3 + DataGridView1.Rows(r).Cells(7).Value
                    Case Is = FIVA4
                        totIva4 = totIva4 + DataGridView1.Rows(r).Cells(5).Value
                        TotImponibile4 = TotImponibile4 + DataGridView1.Rows(r).Cells(7).Value
                End Select
                ' This running sum includes unmatched rows, but it is overwritten after the loop
                ' by the sum of the four groups.
                totAliquote = totAliquote + DataGridView1.Rows(r).Cells(7).Value 'tot imponibile
                ' The rate rows are drawn while the loop is on row ENDC - 1. The sums are complete
                ' there only when that is the last grid row.
                If r = ENDC - 1 Then ' nella stessa riga scrive il pezzo e il prezzo
                    ' This is the text up to one digit past the comma, used to measure width:
                    ' 123,45 gives "123,4". With no comma, the whole text is kept.
                    tolo = If(totIva1.ToString.IndexOf(",") < 0, totIva1.ToString, totIva1.ToString.Substring(0, totIva1.ToString.IndexOf(",") + 2))

                    ' With exactly one comma: one decimal digit adds "0", and two or more add
                    ' nothing, both shifted 10 pixels. With no comma, ",00" is added and there is
                    ' no shift.
                    If Split(totIva1, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If totIva1.ToString.LastIndexOf(",") = totIva1.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf tolo.LastIndexOf(",") = tolo.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If

                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, fnt1, Brushes.Black, 54, 873)
                    ' The x position is measured from tolo, so values end roughly aligned. 123,4
                    ' and 123 both start at x 195 (210 - 25 + 10 and 210 - 15 + 0), and are drawn
                    ' as "123,40" and "123,00".
                    e.Graphics.DrawString(totIva1 & str, fnt1, Brushes.Black, (210 - Int((tolo.ToString).Length) * 5) + valore, 873)
                    valore = 0

                    ' The first rate row's tax is fixed at zero. It is drawn as "0" followed by
                    ' ",00" at x 295.
                    IvaScorpor1 = "0,00"

                    e.Graphics.DrawString(IvaScorpor1 & ",00", fnt1, Brushes.Black, (300 - Int(IvaScorpor1.ToString.Length) * 5) + valore, 873)

                    tolo0 = If(totIva2.ToString.IndexOf(",") < 0, totIva2.ToString, totIva2.ToString.Substring(0, totIva2.ToString.IndexOf(",") + 2))
                    If Split(totIva2, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If totIva2.ToString.LastIndexOf(",") = totIva2.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf tolo0.LastIndexOf(",") = tolo0.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", fnt1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(totIva2 & str, fnt1, Brushes.Black, (210 - Int((tolo0.ToString).Length) * 5) + valore, 895)

                    ' totIva2 sums cell 5 (quantity x price) and TotImponibile2 cell 7 (the
                    ' discounts), so their difference is the taxable amount and the VAT is that
                    ' times the rate / 100: 100 at FIVA2 = 22 gives 22.
                    IvaScorpor2 = ((totIva2 - TotImponibile2) / 100) * FIVA2
                    ' The tax is rounded to cents, with exact halves going away from zero: 0,125
                    ' becomes 0,13.
                    IvaScorpor2 = Math.Round(IvaScorpor2, 2, MidpointRounding.AwayFromZero)

                    stra0 = If(IvaScorpor2.ToString.IndexOf(",") < 0, IvaScorpor2.ToString, IvaScorpor2.ToString.Substring(0, IvaScorpor2.ToString.IndexOf(",") + 2))
                    If Split(IvaScorpor2, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If IvaScorpor2.ToString.LastIndexOf(",") = IvaScorpor2.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf stra0.LastIndexOf(",") = stra0.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If
                    ' The tax column right-aligns on x 300, using the same shift rules as the
                    ' totals column at 210.
                    e.Graphics.DrawString(IvaScorpor2 & str, fnt1, Brushes.Black, (300 - Int((stra0.ToString).Length) * 5) + valore, 895)

                    tolo1 = If(totIva3.ToString.IndexOf(",") < 0, totIva3.ToString, totIva3.ToString.Substring(0, totIva3.ToString.IndexOf(",") + 2))
                    If Split(totIva3, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If totIva3.ToString.LastIndexOf(",") = totIva3.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf tolo1.LastIndexOf(",") = tolo1.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", fnt1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(totIva3 & str, fnt1, Brushes.Black, (210 - Int((tolo1.ToString).Length) * 5) + valore, 917)

                    IvaScorpor3 = ((totIva3 - TotImponibile3) / 100) * FIVA3
                    IvaScorpor3 = Math.Round(IvaScorpor3, 2, MidpointRounding.AwayFromZero)

                    stra1 = If(IvaScorpor3.ToString.IndexOf(",") < 0, IvaScorpor3.ToString, IvaScorpor3.ToString.Substring(0, IvaScorpor3.ToString.IndexOf(",") + 2))
                    If Split(IvaScorpor3, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If IvaScorpor3.ToString.LastIndexOf(",") = IvaScorpor3.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf stra1.LastIndexOf(",") = stra1.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If
                    e.Graphics.DrawString(IvaScorpor3 & str, fnt1, Brushes.Black, (300 - Int((stra1.ToString).Length) * 5) + valore, 917)

                    tolo2 = If(totIva4.ToString.IndexOf(",") < 0, totIva4.ToString, totIva4.ToString.Substring(0, totIva4.ToString.IndexOf(",") + 2))

                    ' Splitting tolo2 gives the same comma count as totIva4 would, because the
                    ' truncation keeps the comma.
                    If Split(tolo2, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If totIva4.ToString.LastIndexOf(",") = totIva4.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf tolo2.LastIndexOf(",") = tolo2.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", fnt1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(totIva4 & str, fnt1, Brushes.Black, (210 - Int((tolo2.ToString).Length) * 5) + valore, 939)

                    IvaScorpor4 = ((totIva4 - TotImponibile4) / 100) * FIVA4
                    IvaScorpor4 = Math.Round(IvaScorpor4, 2, MidpointRounding.AwayFromZero)

                    stra2 = If(IvaScorpor4.ToString.IndexOf(",") < 0, IvaScorpor4.ToString, IvaScorpor4.ToString.Substring(0, IvaScorpor4.ToString.IndexOf(",") + 2))

                    If Split(IvaScorpor4, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                        If IvaScorpor4.ToString.LastIndexOf(",") = IvaScorpor4.ToString.Length - 2 Then
                            valore = 10
                            str = "0"
                        ElseIf stra2.LastIndexOf(",") = stra2.Length - 1 Then
                            valore = 20
                            str = "00"
                        Else
                            valore = 10
                            str = ""
                        End If
                    Else
                        valore = 0
                        str = ",00"
                    End If
                    e.Graphics.DrawString(IvaScorpor4 & str, fnt1, Brushes.Black, (300 - Int((stra2.ToString).Length) * 5) + valore, 939)

                End If
            Next

            'inserisco totAliquote

            totAliquote = TotImponibile1 + TotImponibile2 + TotImponibile3 + TotImponibile4
            ' totAliquote is now only the sum of the four groups' cell-7 totals, so rows outside
            ' every rate group drop out.
            stra3 = If(totAliquote.ToString.IndexOf(",") < 0, totAliquote.ToString, totAliquote.ToString.Substring(0, totAliquote.ToString.IndexOf(",") + 2))
            If Split(totAliquote, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If totAliquote.ToString.LastIndexOf(",") = totAliquote.ToString.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf stra3.LastIndexOf(",") = stra3.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    valore = 10
                    str = ""
                End If
            Else
                valore = 0
                str = ",00"
            End If
            e.Graphics.DrawString(totAliquote & str, fnt1, Brushes.Black, (250 - Int((stra3.ToString).Length) * 5) + valore, 807)

            ' This is the grand total of the four groups' cell-5 sums, drawn at the left of the
            ' totals row.
            totiv = totIva1 + totIva2 + totIva3 + totIva4  'scrive i totali delle caselle iva
            str1 = If(totiv.ToString.IndexOf(",") < 0, totiv.ToString, totiv.ToString.Substring(0, totiv.ToString.IndexOf(",") + 2))
            If Split(totiv, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If totiv.ToString.LastIndexOf(",") = totiv.ToString.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    valore = 10
                    str = ""
                End If
            Else
                valore = 0
                str = ",00"
            End If
            e.Graphics.DrawString(totiv & str, fnt1, Brushes.Black, (90 - Int((str1.ToString).Length) * 5) + valore, 807)

            'sul tot iva calcola lo sconto
            sconto = totiv - totAliquote + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1) 'totale sconto

            stra = If(sconto.ToString.IndexOf(",") < 0, sconto.ToString, sconto.ToString.Substring(0, sconto.ToString.IndexOf(",") + 2))
            If Split(sconto, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If sconto.ToString.LastIndexOf(",") = sconto.ToString.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf stra.LastIndexOf(",") = stra.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    valore = 10
                    str = ""
                End If
            Else
                valore = 0
                str = ",00"
            End If
            ' This value is positioned from the full text length of sconto, not from its truncated
            ' copy stra.
            e.Graphics.DrawString(sconto & str, fnt1, Brushes.Black, (700 - Int((sconto.ToString).Length) * 5) + valore, 807)

            'calcolo il sommario

            TotaleLordo = IvaScorpor1 + IvaScorpor2 + IvaScorpor3 + IvaScorpor4

            stra = If(TotaleLordo.ToString.IndexOf(",") < 0, TotaleLordo.ToString, TotaleLordo.ToString.Substring(0, TotaleLordo.ToString.IndexOf(",") + 2))

            If Split(TotaleLordo, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If TotaleLordo.ToString.LastIndexOf(",") = TotaleLordo.ToString.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf stra.LastIndexOf(",") = stra.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    valore = 10
                    str = ""
                End If
            Else
                valore = 0
                str = ",00"
            End If
            e.Graphics.DrawString(TotaleLordo & str, fnt1, Brushes.Black, (595 - Int((stra.ToString).Length) * 5) + valore, 840)


            'scrive i totali di ogni pagina nell'ultima riga
            toob = DataGridView3(1, 0).Value 'aggiungo il tot subtot della pagina prec

            If Split(toob, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                valore = 20
                str = ""
            Else
                valore = 0
                str = ",00"
            End If

            e.Graphics.DrawString(toob & str, fnt1, Brushes.Black, (700 - Int((toob.ToString).Length) * 5) + valore, 840)

            'somma dello sconto
            If Split(TextBox15.Text, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    str = ""
                End If

            Else
                valore = 0
                str = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & str, fnt1, Brushes.Black, 100, 840)

            If Split(TextBox16.Text, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    str = ""
                End If
            Else
                valore = 0
                str = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & str, fnt1, Brushes.Black, 250, 840)

            If Split(TextBox17.Text, ",").GetUpperBound(0) = 1 Then 'escluso virgola
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    valore = 10
                    str = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    valore = 20
                    str = "00"
                Else
                    str = ""
                End If
            Else
                valore = 0
                str = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & str, fnt1, Brushes.Black, 430, 840)


            'stop nessuna pagina succ
            e.HasMorePages = False

            ' Resetting the paging fields lets the next print run start again from row 0 on page
            ' 1.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Subtracting 0,01 keeps exact multiples of 20 from adding a page: 20 rows give
            ' Int(1,99) = 1 and 21 rows give Int(2,04) = 2. An empty grid gives Int(0,99) = 0.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01)) 'calcola il numero di pagine
            RIGHEfatte = 0

        Else
            ' Asking for another page makes the print system raise this event again, with
            ' NumPagParziale pointing at the next page.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Normal execution also falls through to this label. Err.Number is zero then, so only the font
' disposal below runs.
errore:
        ' After an error, HasMorePages keeps its default of false, so printing stops. The paging
        ' fields are left mid-run because their reset is skipped.
        If Err.Number Then
            Dim FILEOUT As String = Application.StartupPath & "\Error.log"
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            ' The error is appended to Error.log in the application folder, with the day, time,
            ' error number and description.
            System.IO.File.AppendAllText(FILEOUT,
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" &
            DateTime.Now.Year.ToString & " " & "Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute &
            " - Error Number: " & Err.Number() & " Line:" & Err.Erl & " in Form " & Me.Name.ToString &
            " - Descrizione Tecnica: " & Err.Description + vbCrLf)

        Else
        End If
        ' The fonts are disposed on both the normal path and the error path.
        fnt.Dispose() : fnt1.Dispose() : fntd.Dispose()
        fntp.Dispose() : fntGrandi.Dispose() : fntMedi.Dispose()

    End Sub

End Class
