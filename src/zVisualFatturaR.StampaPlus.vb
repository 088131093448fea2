' Draws one page of a received invoice each time PrintDocument1 raises PrintPage, and keeps paging
' state in form fields between calls. Each call opens the MySQL connection and finds the invoice
' ID from the number and year combos. It then draws the header read from IntestazioneFatturaR and
' the supplier fields from the text boxes, and prints the slice of DataGridView1 rows that fits
' the page. On the last page it also sums the grid by the four rates FIVA1–FIVA4, prints the
' totals, resets the paging fields and recounts the pages. On other pages it sets HasMorePages,
' and the next call continues from ENDC, RigaI and RIGHEfatte.
Imports System.IO

Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per page. NumPagParziale gives the page to draw, and STARTC and ENDC give its
    ''' slice of print slots; this method moves them forward on every call. NumeroRighe, NumPagine
    ''' and RigheAssegnatePerPagina must be set before the first page, since the slice and the
    ''' last-page test depend on them.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Errors before the invoice query are skipped, so a failed Open lets the method run on
        ' until a query fails and reaches the handler set below.
        On Error Resume Next
        Dim objCommand As New MySql.Data.MySqlClient.MySqlCommand
        ' The connection is opened per page and closed again at the end of this method or in the
        ' handler, so each PrintPage call leaves it closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        objCommand.Connection = objConnection
        Dim Temp As Integer
        Dim Temp2 As String
        Dim sql As String
        Dim fnt As Font
        Dim fnt2 As Font
        Dim fontFatti As Font
        Dim fontPerson As Font
        Dim font2 As Font
        Dim fnt3 As Font
        Dim Fornitore As Integer
        Dim cmdF As MySql.Data.MySqlClient.MySqlCommand
        Dim dtrF As MySql.Data.MySqlClient.MySqlDataReader
        ' UltimaRiga is the slot count of a wrapped description, and cont09 is the length of the
        ' piece being drawn.
        Dim UltimaRiga As Integer
        Dim cont09 As Integer
        Temp = 0
        fnt = New Font("Arial", 8)
        fontPerson = New Font("Arial", 10)
        fnt2 = New Font("Arial", 11, FontStyle.Bold)
        fnt3 = New Font("Arial", 10)
        font2 = New Font("Arial", 16, FontStyle.Bold)
        fontFatti = New Font("Arial", 7, FontStyle.Bold)
        ' The image from ArcImg's PictureBox1 is drawn first, stretched to 800 by 1200, so all
        ' text below lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)


        'Composizione INTESTAZIONE FORNITORE

        Dim NomeIntestArco As String
        Dim Rs As MySql.Data.MySqlClient.MySqlDataReader
        Dim IntCmd As MySql.Data.MySqlClient.MySqlCommand

        ' From here on, any error jumps to Gest_Err_Intest, and that label is also where the
        ' normal path ends.
        On Error GoTo Gest_Err_Intest
        ' Rows with a non-empty Numerazione are not matched. Only the first matching row is read,
        ' and if there is no match, dtrF(0) fails and control goes to the handler.
        sql = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        cmdF = New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
        cmdF.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdF.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dtrF = cmdF.ExecuteReader
        dtrF.Read()
        Fornitore = dtrF(0)
        dtrF.Close()

        'Intestazione FATTURA

        sql = "Select * FROM IntestazioneFatturaR Where Fattura=" & Fornitore
        ' Fornitore is the FattureR ID found above. The fields below are read by position 1 to 9,
        ' so they depend on the column order of IntestazioneFatturaR, and only the first row is
        ' used.
        IntCmd = New MySql.Data.MySqlClient.MySqlCommand(sql, objConnection)
        Rs = IntCmd.ExecuteReader
        Rs.Read()
        NomeIntestArco = Rs(1).ToString
        e.Graphics.DrawString(NomeIntestArco, fnt2, Brushes.Black, 450, 40)

        ' The address lines join columns 2–3 and 4–6 with fixed labels, 20 units below each other
        ' at x 450.
        NomeIntestArco = "Via " & Rs(2).ToString & " N° " & Rs(3).ToString
        e.Graphics.DrawString(NomeIntestArco, fnt2, Brushes.Black, 450, 60)

        NomeIntestArco = "CAP " & Rs(4).ToString & " - " & Rs(5).ToString & " - " & Rs(6).ToString
        e.Graphics.DrawString(NomeIntestArco, fnt2, Brushes.Black, 450, 80)

        NomeIntestArco = Rs(7).ToString
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 505, 175)
        NomeIntestArco = Rs(8).ToString
        e.Graphics.DrawString(NomeIntestArco, fnt, Brushes.Black, 640, 175)
        ' The line for Rs(9) is drawn only when that column has text, at y 100 under the three
        ' address lines.
        If Rs(9).ToString <> "" Then
            NomeIntestArco = "Reg. Sanità N° " & Rs(9).ToString
            e.Graphics.DrawString(NomeIntestArco, fnt2, Brushes.Black, 450, 100)
        End If
        ' Rs is closed before any other reader is opened on the same connection, since the MySQL
        ' connector allows one open reader per connection.
        Rs.Close()
        'Intestazione FORNITORE
        NomeIntestArco = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The supplier lines come from the form's text boxes, not the database, at x 40 and y 20,
        ' 45, 70 and 95.
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 40, 20)
        NomeIntestArco = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 40, 45)

        NomeIntestArco = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 40, 70)
        NomeIntestArco = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text

        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 40, 95)
        Dim TempData As Date
        ' The day, month and year texts are joined and converted to Date using the current
        ' culture. Text that is not a valid date raises an error and jumps to the handler. When
        ' drawn below, the Date is turned back into text by the same culture.
        TempData = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        NomeIntestArco = "Fattura"
        ' The invoice label, number, date and page counter share y 175 with header columns 7 and
        ' 8.
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 40, 175)
        ' The test is against a single space, so an empty ComboBox11 still gets the slash added.
        If ComboBox11.Text <> " " Then
            NomeIntestArco = TextBox24.Text & "/" & ComboBox11.Text
        Else
            NomeIntestArco = TextBox24.Text
        End If

        ' The number moves left 5 units per character of TextBox24 only, as a rough right
        ' alignment: 4 characters start at 210 - 20 = 190, whatever follows the slash.
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 210 - (TextBox24.Text.Length * 5), 175)
        NomeIntestArco = TempData
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 280, 175)
        ' Shows the current page and the page count, e.g. "2/3".
        NomeIntestArco = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 375, 175)

        'Intestazione DESTINATARIO

        NomeIntestArco = ComboBox4.Text
        ' ComboBox4's text is the recipient line at y 240, above the item rows that start at y
        ' 280.
        e.Graphics.DrawString(NomeIntestArco, fontPerson, Brushes.Black, 40, 240)
        If TextBox23.Text <> "" Then
        End If

        If ComboBox6.Visible = True Then
        End If


        'ciclo for 
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' p counts print slots, not grid rows. A wrapped description advances p inside the loop,
        ' and VB carries that change into the For counter, so the next row starts below it.
        For p = STARTC To ENDC - 1

            ' Rows are drawn only while fewer slots have been printed than NumeroRighe; RigaI
            ' still advances below when this is skipped.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Every y on the page is 280 plus 25 per slot, minus the slots of earlier pages.
                ' Example with 20 per page, page 2, p = 25: 280 + 625 - 500 = 405, the sixth line
                ' of this page.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, fontPerson, Brushes.Black, 40, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' Descriptions shorter than 35 characters take one slot; longer ones go to the
                ' wrapping branch.
                If (DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length) < 35 Then 'NUOVA ISTRUZIONE
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, fontPerson, Brushes.Black, 148, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))  ' Nome Prodotto

                    ' One comma in the text counts as having decimals: the text is drawn as is, 20
                    ' units further right; otherwise ",00" is added. x moves left 5 per character.
                    ' Example: "125" prints "125,00" at 580 - 15 = 565, and "12,50" prints at 580
                    ' - 25 + 20 = 575.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        Temp = 20
                        Temp2 = ""
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Temp2, fontPerson, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + Temp, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' Same decimal rule for column 5, based at x 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        Temp = 20
                        Temp2 = ""
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Temp2, fontPerson, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + Temp, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    ' This is the number of 35-character pieces to print. Example: an 80-character
                    ' description gives Int(80/35)+1 = 3 lines of 35, 35 and 10 characters, and p
                    ' moves down twice.
                    UltimaRiga = CInt(Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1)
                    cont09 = 0
                    For xu = 0 To UltimaRiga - 1
                        ' Full 35-character pieces move p down. The last piece, shorter than 35,
                        ' stays on the current slot, so the amounts drawn below share its line.
                        ' Example: a description of exactly 35 characters gives one full piece,
                        ' then an empty piece on the second slot, where the amounts go.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= ((xu + 1) * 35) Then
                            cont09 = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * xu, cont09), fontPerson, Brushes.Black, 148, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            p = p + 1
                        Else
                            cont09 = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (xu * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * xu, cont09), fontPerson, Brushes.Black, 148, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next xu
                    ' RIGHEfatte grows by the count that the recount at the end of the job uses
                    ' per row, Int(length / 35) + 1, so the two stay in step.
                    RIGHEfatte = RIGHEfatte + UltimaRiga
                    ' The amounts are drawn on the last slot of the wrapped description, using the
                    ' p the loop above reached.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        Temp = 20
                        Temp2 = ""
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Temp2, fontPerson, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + Temp, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        Temp = 20
                        Temp2 = ""
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Temp2, fontPerson, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + Temp, 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If

                ' In both branches, columns 0 and 1 go on the row's last slot, shifted left 5
                ' units per character of column 1 only.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, fontPerson, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (p * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

            End If

            ' RigaI moves one grid row per pass, while p may have moved several slots. The field
            ' carries RigaI over to the next page.
            RigaI = RigaI + 1 'Passa a Leggere la riga successiva


        Next
        '# Stampa Aliquote e Sommatorie alla fine dell'ultima Pagina
        If NumPagParziale = NumPagine Then

            ' Totals are computed only on the last page and cover every grid row, not just this
            ' page's slice.
            Dim Imponibile1 As Double = 0
            Dim Imponibile2 As Double = 0
            Dim Imponibile3 As Double = 0
            Dim Imponibile4 As Double = 0
            Dim SconTo1 As Double = 0
            Dim SconTo2 As Double = 0
            Dim SConTo3 As Double = 0
            Dim SConTo4 As Double = 0
            Dim IVATOT As Double = 0
            Dim IVA1 As Double = 0
            Dim IVA2 As Double = 0
            Dim IVA3 As Double = 0
            Dim IVA4 As Double = 0
            Dim strImponibile As String = ""
            Dim stringa2 As String = ""
            Dim stringa1 As String
            Dim strA As String
            Dim StringaA As String
            Dim INPUT As Object
            Dim SommasIVA As Object
            Dim ValoreRigaIVA As Double
            Dim SommaSconti As Double

            ' With no grid rows the loop does not run, nothing is drawn for the rates, and the
            ' sums below start from zero.
            For r = 0 To DataGridView1.RowCount - 1

                ' The cell 6 text is compared as text with the four rates. Select Case takes the
                ' first equal one, so if two rates are equal, all their rows go to the first. A
                ' row matching no rate adds only to IVATOT.
                Select Case CStr(DataGridView1.Rows(r).Cells(6).Value.ToString)
                    Case CStr(FIVA1)
                        Imponibile1 = Imponibile1 + DataGridView1.Rows(r).Cells(5).Value
                        IVA1 = IVA1 + DataGridView1.Rows(r).Cells(7).Value
                    Case CStr(FIVA2)
                        Imponibile2 = Imponibile2 + DataGridView1.Rows(r).Cells(5).Value
                        IVA2 = IVA2 + DataGridView1.Rows(r).Cells(7).Value
                    Case CStr(FIVA3)
                        Imponibile3 = Imponibile3 + DataGridView1.Rows(r).Cells(5).Value
                        IVA3 = IVA3 + DataGridView1.Rows(r).Cells(7).Value
                    Case CStr(FIVA4)
                        Imponibile4 = Imponibile4 + DataGridView1.Rows(r).Cells(5).Value
                        IVA4 = IVA4 + DataGridView1.Rows(r).Cells(7).Value
                End Select
                IVATOT = IVATOT + DataGridView1.Rows(r).Cells(7).Value
                ' The per-rate lines are drawn once, in the pass for the last row, after every
                ' rate sum is complete.
                If r = DataGridView1.RowCount - 1 Then

                    'Stampa Totale Iva aliquote PRIMA di incasso proforma-fatture

                    'Tot Imonibile 1
                    strA = If(Imponibile1.ToString.IndexOf(",") < 0, Imponibile1.ToString, Imponibile1.ToString.Substring(0, Imponibile1.ToString.IndexOf(",") + 2))
                    ' strA keeps the integer part and one decimal digit: 123,45 gives "123,4", and
                    ' 123,4 stays "123,4". With one comma, "0" is added only when the value itself
                    ' has a single decimal, so 123,4 prints "123,40" and 123,45 prints unchanged.
                    ' No comma adds ",00". x is 210 minus 5 per character of strA plus Temp, e.g.
                    ' 210 - 25 + 10 = 195.
                    If UBound(Split(Imponibile1, ",")) = 1 Then
                        If strA.LastIndexOf(",") = (strA.Length - 2) Then
                            Temp = 10
                            Temp2 = If(Imponibile1.ToString.Length = strA.Length, "0", "")
                        ElseIf strA.LastIndexOf(",") = (strA.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    ' The first rate line also carries ComboBox6's text after the percent sign.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, fontPerson, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Imponibile1 & Temp2, fontPerson, Brushes.Black, 210 - (Int(strA.ToString.Length) * 5) + Temp, 873)
                    'Tot Sconto 4
                    Temp = 0

                    ' SconTo1 is a Double set from the text "0,00", which converts by the current
                    ' culture; it is printed with ",00" added.
                    SconTo1 = "0,00"
                    e.Graphics.DrawString(SconTo1 & ",00", fontPerson, Brushes.Black, 300 - (Int(SconTo1.ToString.Length) * 5) + Temp, 873)
                    'Tot Imonibile 2
                    StringaA = If(Imponibile2.ToString.IndexOf(",") < 0, Imponibile2.ToString, Imponibile2.ToString.Substring(0, Imponibile2.ToString.IndexOf(",") + 2))
                    If UBound(Split(Imponibile2, ",")) = 1 Then     'Controlla se ha i Decimali
                        If StringaA.LastIndexOf(",") = (StringaA.Length - 2) Then
                            Temp = 10
                            Temp2 = If(Imponibile2.ToString.Length = StringaA.Length, "0", "")
                        ElseIf StringaA.LastIndexOf(",") = (StringaA.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    ' The rows for the second to fourth rates are at y 895, 917 and 939, 22 units
                    ' apart; the first rate's row is at 873.
                    e.Graphics.DrawString(FIVA2 & "%", fontPerson, Brushes.Black, 97, 895) 'Aliquota 1
                    e.Graphics.DrawString(Imponibile2 & Temp2, fontPerson, Brushes.Black, 210 - (Int(StringaA.ToString.Length) * 5) + Temp, 895)

                    'Sconto 3
                    SconTo2 = ((Imponibile2 - IVA2) / 100) * FIVA2
                    ' Before rounding the value is (Imponibile2 - IVA2) / 100 * FIVA2, rounded to
                    ' two decimals with halves away from zero. Example: Imponibile2 122, IVA2 22
                    ' and FIVA2 10 give 100 / 100 * 10 = 10, printed as "10,00".
                    SconTo2 = Math.Round(SconTo2, 2, MidpointRounding.AwayFromZero)

                    stringa1 = If(SconTo2.ToString.IndexOf(",") < 0, SconTo2.ToString, SconTo2.ToString.Substring(0, SconTo2.ToString.IndexOf(",") + 2))
                    If UBound(Split(SconTo2, ",")) = 1 Then     'Controlla se ha i Decimali
                        If stringa1.LastIndexOf(",") = (stringa1.Length - 2) Then
                            Temp = 10
                            Temp2 = If(SconTo2.ToString.Length = stringa1.Length, "0", "")
                        ElseIf stringa1.LastIndexOf(",") = (stringa1.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(SconTo2 & Temp2, fontPerson, Brushes.Black, 300 - (Int(stringa1.ToString.Length) * 5) + Temp, 895)
                    'Tot Imonibile 3
                    StringaA = If(Imponibile3.ToString.IndexOf(",") < 0, Imponibile3.ToString, Imponibile3.ToString.Substring(0, Imponibile3.ToString.IndexOf(",") + 2))
                    If UBound(Split(Imponibile3, ",")) = 1 Then     'Controlla se ha i Decimali
                        If StringaA.LastIndexOf(",") = (StringaA.Length - 2) Then
                            Temp = 10
                            Temp2 = If(Imponibile3.ToString.Length = StringaA.Length, "0", "")
                        ElseIf StringaA.LastIndexOf(",") = (StringaA.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", fontPerson, Brushes.Black, 90, 917)  'Aliquote
                    e.Graphics.DrawString(Imponibile3 & Temp2, fontPerson, Brushes.Black, 210 - (Int(StringaA.ToString.Length) * 5) + Temp, 917)
                    'Sconto 2
                    SConTo3 = ((Imponibile3 - IVA3) / 100) * FIVA3
                    ' Same formula and rounding as for the second rate, using Imponibile3, IVA3
                    ' and FIVA3.
                    SConTo3 = Math.Round(SConTo3, 2, MidpointRounding.AwayFromZero)
                    strA = If(SConTo3.ToString.IndexOf(",") < 0, SConTo3.ToString, SConTo3.ToString.Substring(0, SConTo3.ToString.IndexOf(",") + 2))
                    If UBound(Split(SConTo3, ",")) = 1 Then     'Controlla se ha i Decimali
                        If strA.LastIndexOf(",") = (strA.Length - 2) Then
                            Temp = 10
                            Temp2 = If(SConTo3.ToString.Length = strA.Length, "0", "")
                        ElseIf strA.LastIndexOf(",") = (strA.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(SConTo3 & Temp2, fontPerson, Brushes.Black, 300 - (Int(strA.ToString.Length) * 5) + Temp, 917)
                    'Tot Imonibile 4
                    StringaA = If(Imponibile4.ToString.IndexOf(",") < 0, Imponibile4.ToString, Imponibile4.ToString.Substring(0, Imponibile4.ToString.IndexOf(",") + 2))

                    ' The comma test here uses the shortened text, which has as many commas as
                    ' Imponibile4's own text.
                    If UBound(Split(StringaA, ",")) = 1 Then     'Controlla se ha i Decimali
                        If StringaA.LastIndexOf(",") = (StringaA.Length - 2) Then
                            Temp = 10
                            Temp2 = If(Imponibile4.ToString.Length = StringaA.Length, "0", "")
                        ElseIf StringaA.LastIndexOf(",") = (StringaA.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", fontPerson, Brushes.Black, 90, 939)  'Aliquote
                    e.Graphics.DrawString(Imponibile4 & Temp2, fontPerson, Brushes.Black, 210 - (Int(StringaA.ToString.Length) * 5) + Temp, 939)
                    'Sconto 1
                    SConTo4 = ((Imponibile4 - IVA4) / 100) * FIVA4
                    SConTo4 = Math.Round(SConTo4, 2, MidpointRounding.AwayFromZero)
                    strA = If(SConTo4.ToString.IndexOf(",") < 0, SConTo4.ToString, SConTo4.ToString.Substring(0, SConTo4.ToString.IndexOf(",") + 2))

                    If UBound(Split(SConTo4, ",")) = 1 Then     'Controlla se ha i Decimali
                        If strA.LastIndexOf(",") = (strA.Length - 2) Then
                            Temp = 10
                            Temp2 = If(SConTo4.ToString.Length = strA.Length, "0", "")
                        ElseIf strA.LastIndexOf(",") = (strA.Length - 1) Then
                            Temp = 20
                            Temp2 = "00"
                        Else
                            Temp2 = ""
                        End If
                    Else
                        Temp = 0
                        Temp2 = ",00"
                    End If
                    e.Graphics.DrawString(SConTo4 & Temp2, fontPerson, Brushes.Black, 300 - (Int(strA.ToString.Length) * 5) + Temp, 939)
                End If
            Next
            Dim StrSommaSconti As String
            ' IVATOT is rebuilt from the four rate sums, so the VAT of a row that matched no rate
            ' is left out of the printed total.
            IVATOT = IVA1 + IVA2 + IVA3 + IVA4

            ' Same one-decimal shortening as above. StrSommaSconti holds the VAT total here and is
            ' reused later for the sum of the four computed values.
            StrSommaSconti = If(IVATOT.ToString.IndexOf(",") < 0, IVATOT.ToString, IVATOT.ToString.Substring(0, IVATOT.ToString.IndexOf(",") + 2))
            If UBound(Split(IVATOT, ",")) = 1 Then     'Controlla se ha i Decimali
                If StrSommaSconti.LastIndexOf(",") = (StrSommaSconti.Length - 2) Then
                    Temp = 10
                    Temp2 = If(IVATOT.ToString.Length = StrSommaSconti.Length, "0", "")
                ElseIf StrSommaSconti.LastIndexOf(",") = (StrSommaSconti.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If
            ' The VAT total is placed at y 807, based at x 250.
            e.Graphics.DrawString(IVATOT & Temp2, fontPerson, Brushes.Black, 250 - (Int(StrSommaSconti.ToString.Length) * 5) + Temp, 807)

            'Impongibile
            SommasIVA = Imponibile1 + Imponibile2 + Imponibile3 + Imponibile4
            ' SommasIVA, declared Object, holds the Double sum of the four taxable amounts and is
            ' shortened and padded like the others.
            strImponibile = If(SommasIVA.ToString.IndexOf(",") < 0, SommasIVA.ToString, SommasIVA.ToString.Substring(0, SommasIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(SommasIVA, ",")) = 1 Then     'Controlla se ha i Decimali
                If strImponibile.LastIndexOf(",") = (strImponibile.Length - 2) Then
                    Temp = 10
                    Temp2 = If(SommasIVA.ToString.Length = strImponibile.Length, "0", "")
                ElseIf strImponibile.LastIndexOf(",") = (strImponibile.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If
            e.Graphics.DrawString(SommasIVA & Temp2, fontPerson, Brushes.Black, 90 - (Int(strImponibile.ToString.Length) * 5) + Temp, 807)
            ' The net amount is the taxable total minus VAT, plus the three charges. Example: 1000
            ' - 220 + 10 + 5 + 0 = 795. CDbl reads the boxes in the current culture, and
            ' non-numeric text goes to the handler.
            ValoreRigaIVA = (SommasIVA - IVATOT) + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))

            ' The decimal test here uses the shortened stringa2, while the x offset uses the full
            ' text length of ValoreRigaIVA.
            stringa2 = If(ValoreRigaIVA.ToString.IndexOf(",") < 0, ValoreRigaIVA.ToString, ValoreRigaIVA.ToString.Substring(0, ValoreRigaIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(ValoreRigaIVA, ",")) = 1 Then     'Controlla se ha i Decimali
                If stringa2.LastIndexOf(",") = (stringa2.Length - 2) Then
                    Temp = 10
                    Temp2 = If(ValoreRigaIVA.ToString.Length = stringa2.Length, "0", "")
                ElseIf stringa2.LastIndexOf(",") = (stringa2.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If
            e.Graphics.DrawString(ValoreRigaIVA & Temp2, fontPerson, Brushes.Black, 700 - (Int(ValoreRigaIVA.ToString.Length) * 5) + Temp, 807)

            'Sommatoria dei decremti

            SommaSconti = SconTo1 + SconTo2 + SConTo3 + SConTo4

            ' SommaSconti adds the four computed per-rate values, with SconTo1 as set above, and
            ' is printed at y 840, based at x 595.
            StrSommaSconti = If(SommaSconti.ToString.IndexOf(",") < 0, SommaSconti.ToString, SommaSconti.ToString.Substring(0, SommaSconti.ToString.IndexOf(",") + 2))

            If UBound(Split(SommaSconti, ",")) = 1 Then     'Controlla se ha i Decimali
                If StrSommaSconti.LastIndexOf(",") = (StrSommaSconti.Length - 2) Then
                    Temp = 10
                    Temp2 = If(SommaSconti.ToString.Length = StrSommaSconti.Length, "0", "")
                ElseIf StrSommaSconti.LastIndexOf(",") = (StrSommaSconti.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If

            e.Graphics.DrawString(SommaSconti & Temp2, fontPerson, Brushes.Black, 595 - (Int(StrSommaSconti.ToString.Length) * 5) + Temp, 840)

            'Totale Fattura
            INPUT = ValoreRigaIVA + SommaSconti
            ' The printed invoice total is the value in column 1 of DataGridView3's first row. One
            ' comma means decimals; otherwise ",00" is added.
            INPUT = DataGridView3.Item(1, 0).Value


            If UBound(Split(INPUT, ",")) = 1 Then
                Temp = 20
                Temp2 = ""
            Else
                Temp = 0
                Temp2 = ",00"
            End If

            e.Graphics.DrawString(INPUT & Temp2, fontPerson, Brushes.Black, 700 - (Int(INPUT.ToString.Length) * 5) + Temp, 840)
            ' The three charge boxes are printed as typed, padded the same way: "5,5" becomes
            ' "5,50", "5" becomes "5,00", and "5,25" stays. Their x is fixed at 100, 250 and 430.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then     'Controlla se ha i Decimali
                If TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 2) Then
                    Temp = 10
                    Temp2 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = (TextBox15.Text.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Temp2, fontPerson, Brushes.Black, 100, 840)   '# Stampa Totale imballo x 1
            If UBound(Split(TextBox16.Text, ",")) = 1 Then     'Controlla se ha i Decimali
                If TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 2) Then
                    Temp = 10
                    Temp2 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = (TextBox16.Text.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Temp2, fontPerson, Brushes.Black, 250, 840) '# Stampa Totale porto x 2
            If UBound(Split(TextBox17.Text, ",")) = 1 Then     'Controlla se ha i Decimali
                If TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 2) Then
                    Temp = 10
                    Temp2 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = (TextBox17.Text.Length - 1) Then
                    Temp = 20
                    Temp2 = "00"
                Else
                    Temp2 = ""
                End If
            Else
                Temp = 0
                Temp2 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Temp2, fontPerson, Brushes.Black, 430, 840) '# Stampa Totale porto x 3

            ' The job ends here. The paging fields go back to the first page so that another print
            ' starts with counts that match the grid as it is now.
            e.HasMorePages = False
            STARTC = 0 '#Azzero Start di conteggio se avessi piu Fatture Stampate  
            ENDC = 0   '#Azzero End di conteggio se avessi piu Fatture Stampate  
            NumPagParziale = 1 ' Azzerato
            NumeroRighe = 0 ' il numero delle righe da leggere del datagrid
            For q = 0 To DataGridView1.Rows.Count - 1  ' conto i record del datagrid1
                ' NumeroRighe is recounted as slots: one per row plus one per full 35 characters
                ' of description, the count the wrapping uses.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(q).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Pages are slots divided by slots per page, rounded up by adding 1 and taking off
            ' 0.01 before Int. Example with 20 per page: 40 slots give Int(2.99) = 2, and 41 give
            ' Int(3.04) = 3.
            NumPagine = CInt(Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01)))
            RIGHEfatte = 0
            RigaI = 0
        Else '# Non sono all'ultima Pagina
            ' Asking for another page makes PrintDocument1 raise PrintPage again. STARTC, ENDC,
            ' RigaI and RIGHEfatte are left as they are, so the next call continues from them.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' This is reached only on the normal path. After an error the handler below closes the
        ' readers and the connection and sets the paging back to the first page.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Gest_Err_Intest:
        ' On the normal path execution falls into this label with Err.Number at 0, so only the
        ' font disposal after the If runs.
        If Err.Number <> 0 Then
            If dtrF IsNot Nothing AndAlso Not dtrF.IsClosed Then dtrF.Close()
            If Rs IsNot Nothing AndAlso Not Rs.IsClosed Then Rs.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
            ' After the message, one line is added to Error.log in the application's startup
            ' folder, with day/month/year, hour:minute, the error number, Err.Erl and
            ' Err.Description.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sFile = Application.StartupPath & "\Error.log"
            File.AppendAllText(sFile, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        ' The six fonts are disposed on both paths, since both end here.
        fnt.Dispose() : fnt2.Dispose() : fnt3.Dispose()
        fontFatti.Dispose() : fontPerson.Dispose() : font2.Dispose()

    End Sub


End Class
