' Prints an invoice one page at a time from a PrintDocument page handler. Each call draws a
' background image, then the header read over OLE DB from the invoice tables, then the issuer
' details and document number from the form's controls, then up to 20 item rows from
' DataGridView1. The form fields STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and
' RIGHEfatte carry the row window and page count from one call to the next, and are reset after
' the last page or an error. Only the last page adds the per-rate summary, the tax totals, the
' extra charges and the document total. Decimal text is completed by string tests on the comma, so
' amounts are handled as comma-decimal text.
Imports System.Data.OleDb
Imports excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports MySql.Data.MySqlClient


Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page, and setting e.HasMorePages to True makes the print engine call
    ''' it again for the next page. The shared objConnection is opened here and closed before
    ''' returning, on both the normal path and the error path.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the jump target is set below, errors are skipped, so a failure opening the
        ' connection or drawing the background does not stop the page.
        On Error Resume Next
        Dim CmdPIVAD As New OleDbCommand, CmdPIVAD2 As OleDbCommand
        Dim DataFattura As DateTime
        Dim NUMERO As String
        Dim NRit As Integer
        Dim PIVAD As OleDbCommand
        Dim RigaVuota As String
        Dim NR As OleDbDataReader, NR2 As OleDbDataReader
        Dim ff8 As Font
        Dim ff9 As Font
        Dim ff10 As Font
        Dim ff10Gr As Font
        Dim ff16Gr As Font
        Dim ff7Gr As Font
        Dim Id As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CmdPIVAD.Connection = objConnection
        NRit = 0
        ff8 = New Font("Arial", 8)
        ff10 = New Font("Arial", 10)
        ff10Gr = New Font("Arial", 11, FontStyle.Bold)
        ff9 = New Font("Arial", 10)
        ff16Gr = New Font("Arial", 16, FontStyle.Bold)
        ff7Gr = New Font("Arial", 7, FontStyle.Bold)
        ' The background image is stretched to 800 by 1200 units from the top-left corner, and
        ' every later coordinate is placed over it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any runtime error jumps to L0, which closes the readers and the
        ' connection, resets the paging fields and logs the error. The rest of the page is not
        ' drawn.
        On Error GoTo L0
        Dim j As Integer
        Dim CMD As String
        Dim VARSTRINGA As String
        ' The invoice id is looked up by number and year from the two combo boxes, limited to rows
        ' with an empty Numerazione. OLE DB binds the question marks by position, so the
        ' parameters must be added in the order Numero, then Anno.
        CMD = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        CmdPIVAD2 = New OleDbCommand(CMD, objConnection)
        ' CInt raises an error on non-numeric combo text, which sends control to L0.
        CmdPIVAD2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        CmdPIVAD2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        NR2 = CmdPIVAD2.ExecuteReader
        ' If no invoice matches, Read returns False and reading column 0 raises an error, so the
        ' page shows only the background.
        NR2.Read()
        Id = NR2(0)
        NR2.Close()
        ' The header row is matched on Fattura, with the integer id joined into the SQL text. Its
        ' fields are then read by position 1 to 9, so the column order of IntestazioneFatturaR
        ' must stay fixed.
        CMD = "Select * FROM IntestazioneFatturaR Where Fattura=" & Id
        PIVAD = New OleDbCommand(CMD, objConnection)
        NR = PIVAD.ExecuteReader
        NR.Read()
        'ragione sociale
        VARSTRINGA = NR(1).ToString
        ' The header block sits at x 450 and steps down 20 units per line from y 40.
        e.Graphics.DrawString(VARSTRINGA, ff10Gr, Brushes.Black, 450, 40)
        'indirizzo
        VARSTRINGA = "Via " & NR(2).ToString & " N° " & NR(3).ToString
        e.Graphics.DrawString(VARSTRINGA, ff10Gr, Brushes.Black, 450, 60)
        'Comune
        VARSTRINGA = "CAP " & NR(4).ToString & " - " & NR(5).ToString & " - " & NR(6).ToString
        e.Graphics.DrawString(VARSTRINGA, ff10Gr, Brushes.Black, 450, 80)
        'destinatario
        VARSTRINGA = NR(7).ToString
        ' Columns 7 and 8 go on the document-data row at y 175, and the second one uses the
        ' smaller font.
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 505, 175)
        'Indirizzo
        VARSTRINGA = NR(8).ToString
        e.Graphics.DrawString(VARSTRINGA, ff8, Brushes.Black, 640, 175)
        ' The registration line at y 100 is drawn only when column 9 holds text.
        If NR(9).ToString <> "" Then
            VARSTRINGA = "Reg. Sanità N° " & NR(9).ToString
            e.Graphics.DrawString(VARSTRINGA, ff10Gr, Brushes.Black, 450, 100)
        End If
        NR.Close()
        'Mittente
        VARSTRINGA = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 40, 20)
        'indirizzo
        VARSTRINGA = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 40, 45)
        'CAP Provincia
        VARSTRINGA = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 40, 70)
        'Piva e CF
        VARSTRINGA = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 40, 95)
        'CREO LA DATA(GIORNO) PER STAMPARLA
        DataFattura = CDate(CStr(GIORNO) & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        'stampo il tipo di documento
        VARSTRINGA = "Fattura"
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 40, 175)
        ' Only a ComboBox11 text of exactly one space prints the number alone. An empty text still
        ' appends a slash, giving for example "125/".
        If ComboBox11.Text <> " " Then
            'stampo il numero del documento
            VARSTRINGA = TextBox24.Text & "/" & ComboBox11.Text
        Else
            VARSTRINGA = TextBox24.Text
        End If
        ' Moving the text left 5 units per character of the number keeps its end near x 210. For
        ' "125" the text starts at 210 - 15 = 195.
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 210 - (TextBox24.Text.Length * 5), 175)
        'stampo la data di emissione del documento
        VARSTRINGA = CStr(DataFattura)
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 280, 175)
        'stampo il numero di pagina
        VARSTRINGA = CStr(NumPagParziale) & "/" & NumPagine
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 375, 175)
        'stampo il codice del prodotto/servizio
        VARSTRINGA = ComboBox4.Text
        e.Graphics.DrawString(VARSTRINGA, ff10, Brushes.Black, 40, 240)
        'stampo la descrzione del prodotto/servizio
        If Not TextBox23.Text = "" Then


        End If

        Dim SalvaALiCLA As String
        Dim ArrayAliquote As String()
        Dim PercentualeIva As Double
        SalvaALiCLA = ComboBox6.Visible
        ' Each page prints rows STARTC to ENDC - 1. Middle pages advance the window by 20 rows,
        ' and the last page runs to NumeroRighe. With 45 rows over 3 pages, and STARTC and ENDC
        ' starting at 0, the windows are 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        ' Each row sits 25 units below the previous one, and subtracting (page - 1) * 500 restarts
        ' every page at y 280. On page 2, row 20 lands at 280 + 500 - 500 = 280 and row 21 at 305.
        For j = STARTC To ENDC - 1
            ' A row is drawn only while RIGHEfatte is below NumeroRighe, so the loop never prints
            ' past the counted rows.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'stampo il codice del prodotto/servizio
                e.Graphics.DrawString(DataGridView1.Rows(j).Cells(0).Value & " " & DataGridView1.Rows(j).Cells(1).Value, ff10, Brushes.Black, 460 - Int(DataGridView1.Rows(j).Cells(1).Value.ToString.Length) * 5, 280 + ((j * 25) - ((NumPagParziale - 1) * 20 * 25)))
                'stampo la quantità
                e.Graphics.DrawString(DataGridView1.Rows(j).Cells(2).Value, ff10, Brushes.Black, 40, 280 + ((j * 25) - ((NumPagParziale - 1) * 20 * 25)))
                ''stampo il UNITà DI MISURA
                e.Graphics.DrawString(DataGridView1.Rows(j).Cells(3).Value, ff10, Brushes.Black, 148, 280 + ((j * 25) - ((NumPagParziale - 1) * 20 * 25)))

                ' Price text with exactly one comma already has decimals, so it prints as is,
                ' shifted 20 units right. Otherwise ",00" is appended with no shift. So "12"
                ' prints as "12,00" and "12,5" stays "12,5"; text with two commas also gets ",00".
                If UBound(Split(DataGridView1.Rows(j).Cells(4).Value.ToString, ",", -1, CompareMethod.Binary)) = 1 Then
                    NRit = 20
                    RigaVuota = ""
                Else
                    NRit = 0
                    RigaVuota = ",00"
                End If
                ' stampo il costo unitario
                e.Graphics.DrawString(DataGridView1.Rows(j).Cells(4).Value & RigaVuota, ff10, Brushes.Black, 580 - Int(DataGridView1.Rows(j).Cells(4).Value.ToString.Length) * 5 + NRit, 280 + ((j * 25) - ((NumPagParziale - 1) * 20 * 25)))

                ' The line total in cell 5 uses the same comma test and ends near x 700 through
                ' the 5-units-per-character shift.
                If UBound(Split(DataGridView1.Rows(j).Cells(5).Value.ToString, ",", -1, CompareMethod.Binary)) = 1 Then
                    NRit = 20
                    RigaVuota = ""
                Else
                    NRit = 0
                    RigaVuota = ",00"
                End If
                ' stampo il costo totale
                e.Graphics.DrawString(DataGridView1.Rows(j).Cells(5).Value & RigaVuota, ff10, Brushes.Black, 700 - Int(DataGridView1.Rows(j).Cells(5).Value.ToString.Length) * 5 + NRit, 280 + ((j * 25) - ((NumPagParziale - 1) * 20 * 25)))

                ' RIGHEfatte counts the rows drawn so far across all pages, which feeds the guard
                ' at the top of the loop.
                RIGHEfatte = j + 1

            End If

        Next j

        ' Only the last page carries the summary. Earlier pages end in the Else branch, which
        ' requests another page.
        If NumPagParziale = NumPagine Then
            Dim TotImponibile As Double
            Dim TotIva4 As Double
            Dim TotIva3 As Double
            Dim TotIva2 As Double
            Dim TotImposta2 As Double
            Dim TotImposta1 As Double
            Dim TotaleDocumento As Double
            Dim TotImpostaParziale, TotIvaParziale As Double
            Dim Imposta4, Imposta3, Imposta2, Imposta1 As Double
            Dim va, va2, va3, va4 As String
            TotImponibile = 0
            TotIva4 = 0
            TotIva3 = 0
            TotIva2 = 0
            Imposta4 = 0
            Imposta1 = 0
            Imposta3 = 0
            Imposta2 = 0
            TotaleDocumento = 0
            TotImpostaParziale = 0
            TotIvaParziale = 0
            TotImposta1 = 0
            TotImposta2 = 0
            va4 = ""
            va3 = ""
            va2 = ""
            Dim i As Integer
            Dim stringa As String

            ' Every grid row is summed, not just the rows on this page. Cell 6 holds the rate text
            ' compared with FIVA1 to FIVA4. Cell 5 is added to that rate's taxable sum and cell 7
            ' to that rate's second sum. A row whose rate matches none of the four adds only to
            ' the running total.
            For i = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        TotImponibile = TotImponibile + DataGridView1.Rows(i).Cells(5).Value
                        TotImpostaParziale = TotImpostaParziale + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        TotIva4 = TotIva4 + DataGridView1.Rows(i).Cells(5).Value
                        TotIvaParziale = TotIvaParziale + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        TotIva3 = TotIva3 + DataGridView1.Rows(i).Cells(5).Value
                        TotImposta1 = TotImposta1 + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        TotIva2 = TotIva2 + DataGridView1.Rows(i).Cells(5).Value
                        TotImposta2 = TotImposta2 + DataGridView1.Rows(i).Cells(7).Value
                End Select
                TotaleDocumento = TotaleDocumento + DataGridView1.Rows(i).Cells(7).Value

                ' The summary lines are drawn once, when i reaches ENDC - 1. On the last page ENDC
                ' equals NumeroRighe, so when that equals the grid's row count, all sums are
                ' complete at that point.
                If i = ENDC - 1 Then


                    ' va keeps the text up to one digit after the comma. "1234,567" gives
                    ' "1234,5", "1234,5" stays the same, and "1234" has no comma and stays whole.
                    ' Its length sets the left shift.
                    va = If(TotImponibile.ToString.IndexOf(",") < 0, TotImponibile.ToString, TotImponibile.ToString.Substring(0, TotImponibile.ToString.IndexOf(",") + 2))
                    ' Split turns the Double into text under the current culture, so a comma
                    ' appears only where the culture uses it as the decimal separator.
                    If UBound(Split(TotImponibile, ",", -1, CompareMethod.Binary)) = 1 Then
                        ' One decimal digit, as in "12,5" where the comma is at length - 2, gets a
                        ' trailing "0" and a 10-unit shift, printing "12,50". Two or more digits
                        ' fall to the last branch, which adds no suffix and uses the same shift.
                        If TotImponibile.ToString.LastIndexOf(",") = TotImponibile.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va.LastIndexOf(",") = va.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        ' With no comma the value is whole, so ",00" is added, and va is the whole
                        ' text.
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    'stampo  partiale per aliquota1
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, ff10, Brushes.Black, 54, 873)
                    ' Each rate line puts its taxable amount near x 210, shifted left by the
                    ' length of va, and its tax near x 300.
                    e.Graphics.DrawString(TotImponibile & RigaVuota, ff10, Brushes.Black, 210 - Int(va.ToString.Length) * 5 + NRit, 873)

                    'stampo totale drfefferenza
                    NRit = 0
                    ' The first rate's tax is always drawn as zero. The assigned text converts to
                    ' 0, and appending ",00" prints "0,00".
                    Imposta4 = "0,00"
                    e.Graphics.DrawString(Imposta4 & ",00", ff10, Brushes.Black, 300 - Int(Imposta4.ToString.Length) * 5 + NRit, 873)
                    va2 = If(TotIva4.ToString.IndexOf(",") < 0, TotIva4.ToString, TotIva4.ToString.Substring(0, TotIva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIva4, ",", -1, CompareMethod.Binary)) = 1 Then
                        If TotIva4.ToString.LastIndexOf(",") = TotIva4.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va2.LastIndexOf(",") = va2.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    'stampo TOT
                    e.Graphics.DrawString(FIVA2 & "%", ff10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotIva4 & RigaVuota, ff10, Brushes.Black, 210 - Int(va2.ToString.Length) * 5 + NRit, 895)
                    'stampo differenza
                    Imposta1 = (TotIva4 - TotIvaParziale) / 100 * FIVA2
                    Imposta1 = Math.Round(Imposta1, 2, MidpointRounding.AwayFromZero)
                    va2 = If(Imposta1.ToString.IndexOf(",") < 0, Imposta1.ToString, Imposta1.ToString.Substring(0, Imposta1.ToString.IndexOf(",") + 2))
                    If UBound(Split(Imposta1, ",", -1, CompareMethod.Binary)) = 1 Then
                        If Imposta1.ToString.LastIndexOf(",") = Imposta1.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va2.LastIndexOf(",") = va2.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    e.Graphics.DrawString(Imposta1 & RigaVuota, ff10, Brushes.Black, 300 - Int(va2.ToString.Length) * 5 + NRit, 895)
                    'stampo TOT
                    va2 = If(TotIva3.ToString.IndexOf(",") < 0, TotIva3.ToString, TotIva3.ToString.Substring(0, TotIva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIva3, ",", -1, CompareMethod.Binary)) = 1 Then
                        If TotIva3.ToString.LastIndexOf(",") = TotIva3.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va2.LastIndexOf(",") = va2.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    ' The third and fourth rates repeat the same layout on the lines at y 917 and
                    ' y 939.
                    e.Graphics.DrawString(FIVA3 & "%", ff10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TotIva3 & RigaVuota, ff10, Brushes.Black, 210 - Int(va2.ToString.Length) * 5 + NRit, 917)
                    'stampo differenza
                    Imposta3 = (TotIva3 - TotImposta1) / 100 * FIVA3
                    Imposta3 = Math.Round(Imposta3, 2, MidpointRounding.AwayFromZero)
                    va2 = If(Imposta3.ToString.IndexOf(",") < 0, Imposta3.ToString, Imposta3.ToString.Substring(0, Imposta3.ToString.IndexOf(",") + 2))
                    If UBound(Split(Imposta3, ",", -1, CompareMethod.Binary)) = 1 Then
                        If Imposta3.ToString.LastIndexOf(",") = Imposta3.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va2.LastIndexOf(",") = va2.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    e.Graphics.DrawString(Imposta3 & RigaVuota, ff10, Brushes.Black, 300 - Int(va2.ToString.Length) * 5 + NRit, 917)

                    'stampo tot
                    va = If(TotIva2.ToString.IndexOf(",") < 0, TotIva2.ToString, TotIva2.ToString.Substring(0, TotIva2.ToString.IndexOf(",") + 2))
                    ' Testing va instead of TotIva2 gives the same result, because va keeps the
                    ' comma whenever the full text has one.
                    If UBound(Split(va, ",", -1, CompareMethod.Binary)) = 1 Then
                        If TotIva2.ToString.LastIndexOf(",") = TotIva2.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va.LastIndexOf(",") = va.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", ff10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotIva2 & RigaVuota, ff10, Brushes.Black, 210 - Int(va.ToString.Length) * 5 + NRit, 939)
                    'stampo differenza
                    Imposta2 = (TotIva2 - TotImposta2) / 100 * FIVA4
                    Imposta2 = Math.Round(Imposta2, 2, MidpointRounding.AwayFromZero)
                    va2 = If(Imposta2.ToString.IndexOf(",") < 0, Imposta2.ToString, Imposta2.ToString.Substring(0, Imposta2.ToString.IndexOf(",") + 2))
                    If UBound(Split(Imposta2, ",", -1, CompareMethod.Binary)) = 1 Then
                        If Imposta2.ToString.LastIndexOf(",") = Imposta2.ToString.Length - 2 Then
                            NRit = 10
                            RigaVuota = "0"
                        ElseIf va2.LastIndexOf(",") = va2.Length - 1 Then
                            NRit = 20
                            RigaVuota = "00"
                        Else
                            NRit = 10
                            RigaVuota = ""
                        End If
                    Else
                        NRit = 0
                        RigaVuota = ",00"
                    End If
                    e.Graphics.DrawString(Imposta2 & RigaVuota, ff10, Brushes.Black, 300 - Int(va2.ToString.Length) * 5 + NRit, 939)


                End If
            Next i


            'totale imposta
            TotaleDocumento = TotImpostaParziale + TotIvaParziale + TotImposta1 + TotImposta2
            stringa = If(TotaleDocumento.ToString.IndexOf(",") < 0, TotaleDocumento.ToString, TotaleDocumento.ToString.Substring(0, TotaleDocumento.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleDocumento, ",", -1, CompareMethod.Binary)) = 1 Then
                If TotaleDocumento.ToString.LastIndexOf(",") = TotaleDocumento.ToString.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    NRit = 10
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If


            e.Graphics.DrawString(TotaleDocumento & RigaVuota, ff10, Brushes.Black, 250 - Int(stringa.ToString.Length) * 5 + NRit, 807)
            Dim FIVA5
            ' FIVA5 is the sum of the four per-rate taxable sums and prints at the left of the row
            ' at y 807. It is declared without a type, so it holds a boxed Double.
            FIVA5 = TotImponibile + TotIva4 + TotIva3 + TotIva2
            stringa = If(FIVA5.ToString.IndexOf(",") < 0, FIVA5.ToString, FIVA5.ToString.Substring(0, FIVA5.ToString.IndexOf(",") + 2))
            If UBound(Split(FIVA5, ",", -1, CompareMethod.Binary)) = 1 Then
                If FIVA5.ToString.LastIndexOf(",") = FIVA5.ToString.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    NRit = 10
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If

            e.Graphics.DrawString(FIVA5 & RigaVuota, ff10, Brushes.Black, 90 - Int(stringa.ToString.Length) * 5 + NRit, 807)

            'stampo l'imponibile 
            Dim Imponibile As Double
            ' Multiplying by 1 forces each extra-charge text box to a number. A
            ' non-numeric box raises an error and jumps to L0 before the rest of the summary is
            ' drawn.
            Imponibile = (FIVA5 - TotaleDocumento) + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text * 1)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text * 1)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text * 1))


            ' Imponibile is FIVA5 minus the cell-7 total plus the three charges. For example, 1000
            ' taxable, 100 in cell 7 and a charge of 2 give 902.
            va3 = If(Imponibile.ToString.IndexOf(",") < 0, Imponibile.ToString, Imponibile.ToString.Substring(0, Imponibile.ToString.IndexOf(",") + 2))

            If UBound(Split(Imponibile, ",", -1, CompareMethod.Binary)) = 1 Then
                If Imponibile.ToString.LastIndexOf(",") = Imponibile.ToString.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf va3.LastIndexOf(",") = va3.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    NRit = 10
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If

            ' Unlike the other amounts, this one is shifted by the length of its full text, not by
            ' va, so long decimal tails push it further left.
            e.Graphics.DrawString(Imponibile & RigaVuota, ff10, Brushes.Black, 700 - Int(Imponibile.ToString.Length) * 5 + NRit, 807)
            'stampo l'iva 
            Dim TotImposte As Double
            ' TotImposte adds the four rounded taxes. Since Imposta4 is zero, it equals the sum of
            ' the other three.
            TotImposte = Imposta4 + Imposta1 + Imposta3 + Imposta2
            stringa = If(TotImposte.ToString.IndexOf(",") < 0, TotImposte.ToString, TotImposte.ToString.Substring(0, TotImposte.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImposte, ",", -1, CompareMethod.Binary)) = 1 Then
                If TotImposte.ToString.LastIndexOf(",") = TotImposte.ToString.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    NRit = 10
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If
            e.Graphics.DrawString(TotImposte & RigaVuota, ff10, Brushes.Black, 595 - Int(stringa.ToString.Length) * 5 + NRit, 840)


            'stampo il totDocumento
            Dim totale
            totale = Imponibile + TotImposte
            ' The printed document total comes from the first row, second column of DataGridView3,
            ' not from the sums above. It uses the simple one-comma rule of the item rows.
            totale = DataGridView3(1, 0).Value
            If UBound(Split(totale, ",", -1, CompareMethod.Binary)) = 1 Then
                NRit = 20
                RigaVuota = ""
            Else
                NRit = 0
                RigaVuota = ",00"
            End If
            e.Graphics.DrawString(totale & RigaVuota, ff10, Brushes.Black, 700 - Int(totale.ToString.Length) * 5 + NRit, 840)
            'stampo il bollo spese trasoporto ecc...

            If UBound(Split(TextBox15.Text, ",", -1, CompareMethod.Binary)) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & RigaVuota, ff10, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",", -1, CompareMethod.Binary)) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & RigaVuota, ff10, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",", -1, CompareMethod.Binary)) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    NRit = 10
                    RigaVuota = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    NRit = 20
                    RigaVuota = "00"
                Else
                    RigaVuota = ""
                End If
            Else
                NRit = 0
                RigaVuota = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & RigaVuota, ff10, Brushes.Black, 430, 840)

            ' The last page ends the job and resets the shared paging fields for the next print
            ' run. NumPagine = Int(1 + rows / 20 - 0.01), so 20 rows make 1 page, 21 make 2, 40
            ' make 2 and 41 make 3; an empty grid yields 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Any earlier page asks for another call and advances the page counter. STARTC, ENDC
            ' and RIGHEfatte keep their values, so the next call continues from the next row.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Control reaches L0 on both paths, and only a nonzero Err.Number means an error jump. In that
' case e.HasMorePages keeps its default of False, so printing stops after this page.
L0:     If Err.Number <> 0 Then
            If NR2 IsNot Nothing AndAlso Not NR2.IsClosed Then NR2.Close()
            If NR IsNot Nothing AndAlso Not NR.IsClosed Then NR.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Resetting the window and counters lets the next print attempt start from the first
            ' row on page 1.
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error appends one line to Error.log in the startup folder, with day/month/year,
            ' hour:minute, the error number, Err.Erl, the form name and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)


        Else
            'continua pure

        End If
        ' The fonts are released on both the normal path and the error path.
        ff8.Dispose()
        ff9.Dispose()
        ff10.Dispose()
        ff10Gr.Dispose()
        ff16Gr.Dispose()
        ff7Gr.Dispose()


    End Sub

End Class
