' Draws one page of an invoice each time the print document raises PrintPage. It combines the
' invoice header read from MySQL with company details, line items and totals taken from the form's
' controls and grids. The handler runs once per page, and fields declared outside this method
' (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte) carry the paging state
' between calls. Those fields must already hold first-page values (ENDC 0, page 1, row and page
' counts) when printing starts. Twenty grid rows go on each page, and only the last page draws the
' per-rate and document totals and then resets the paging state. Any error after the background is
' drawn is logged and also resets that state.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Microsoft.Office.Interop
Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. The row window and the page counter persist in the outer fields,
    ''' so each call continues where the previous one stopped.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the handler is switched below, errors are ignored and execution carries on. If
        ' opening the connection or drawing the background fails, the page continues without it.
        On Error Resume Next
        Dim DaExecSubTot As New MySql.Data.MySqlClient.MySqlCommand
        ' The shared connection is opened here only if it is closed, and it is closed again at the
        ' end of every call, on both the success and the error path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        DaExecSubTot.Connection = objConnection
        Dim fatt As Integer
        Dim datafatt As Date
        ' Pixel shift added to a right-aligned amount, set to 0, 10 or 20 by the decimal checks
        ' below.
        Dim decimalqta As Integer = 0
        ' Suffix appended to an amount so it shows two decimals, chosen together with decimalqta.
        Dim Decim As String
        ' Amount text cut to at most one digit after the comma. Its length drives the x offset of
        ' the printed totals.
        Dim Rettangolo As String
        Dim Fontbasso As New Font("Arial", 8) 'Font Campi sotto l'intestazione ed Articoli
        Dim FontBackRigaFatt As New Font("Arial", 10) 'Font Sfondo Riga Articoli
        Dim FontIntestazione As New Font("Arial", 11, FontStyle.Bold) 'Font Intestazione
        Dim FontNoBold As New Font("Arial", 10) 'Font Intestazione Azienda (non grassetto)
        Dim FontTitolo As New Font("Arial", 16, FontStyle.Bold) 'Font Titolo Fattura
        Dim FontPiccoloB As New Font("Arial", 7, FontStyle.Bold) 'Font Simbolo Euro

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''Stampa Intestazione'''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Stampa sfondo
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any runtime error jumps to CheckIntestazione and skips the rest of the
        ' drawing and the page bookkeeping; CheckIntestazione closes what is still open and
        ' resets the page state. HasMorePages then keeps whatever value it already had.
        On Error GoTo CheckIntestazione
        Dim sSQL As String
        Dim PrimaRiga As String

        'Identificazione Fattura
        sSQL = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')" 'Estrae il codice della fattura
        ' Finds the invoice's ID from the number and year chosen in the combos, restricted to rows
        ' whose Numerazione is empty. The values are passed as parameters.
        Dim CommandIDFatt As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        CommandIDFatt.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        CommandIDFatt.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim ReaderIDFatt As MySql.Data.MySqlClient.MySqlDataReader = CommandIDFatt.ExecuteReader
        ' Read's result is not checked. If no invoice matches, reading column 0 raises an error,
        ' which jumps to CheckIntestazione and ends the page.
        ReaderIDFatt.Read()
        fatt = ReaderIDFatt(0)
        ReaderIDFatt.Close()


        'Query Estrazione intestazione (dati cliente e dati fatt)
        sSQL = "Select * FROM IntestazioneFatturaR Where Fattura=" & fatt
        ' The header is fetched by the integer ID found above. Only its first row is used, and
        ' columns 1 to 9 are read by position, so the column order of IntestazioneFatturaR
        ' matters.
        Dim CommandIntes As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(sSQL, objConnection)
        Dim ReaderIntes As MySql.Data.MySqlClient.MySqlDataReader = CommandIntes.ExecuteReader
        Dim Destinatario As String
        ReaderIntes.Read()
        ' Columns 1 to 6 form the recipient block at x 450, one line every 20 pixels from y 40.
        Destinatario = ReaderIntes(1).ToString
        e.Graphics.DrawString(Destinatario, FontIntestazione, Brushes.Black, 450, 40)
        PrimaRiga = "Via " & ReaderIntes(2).ToString & " N° " & ReaderIntes(3).ToString
        e.Graphics.DrawString(PrimaRiga, FontIntestazione, Brushes.Black, 450, 60)
        PrimaRiga = "CAP " & ReaderIntes(4).ToString & " - " & ReaderIntes(5).ToString & " - " & ReaderIntes(6).ToString
        e.Graphics.DrawString(PrimaRiga, FontIntestazione, Brushes.Black, 450, 80)
        PrimaRiga = ReaderIntes(7).ToString
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 505, 175)
        PrimaRiga = ReaderIntes(8).ToString
        e.Graphics.DrawString(PrimaRiga, Fontbasso, Brushes.Black, 640, 175)
        ' The registration line at y 100 is printed only when column 9 is not empty, so the space
        ' below the address stays blank otherwise.
        If ReaderIntes(9).ToString <> "" Then
            PrimaRiga = "Reg. Sanità N° " & ReaderIntes(9).ToString
            e.Graphics.DrawString(PrimaRiga, FontIntestazione, Brushes.Black, 450, 100)
        End If
        ' The reader must be closed before the connection can run another command. The error path
        ' also closes it if an error happens while it is still open.
        ReaderIntes.Close()

        'Logo e intestazione
        PrimaRiga = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The issuer's name, address and tax codes come from the form's text boxes, not from the
        ' database, and are drawn at x 40 on 25-pixel steps.
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 20)
        PrimaRiga = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 45)
        PrimaRiga = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 70)
        PrimaRiga = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 95)

        'Intestazione campi sotto la descrizione Cliente
        '''''''''''''''''''''''''''''''''''''''''''''''''
        datafatt = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        ' The string is built from GIORNO and the two combos and converted by CDate under the
        ' current culture, so a combination that is not a valid date raises an error and jumps to
        ' the handler.
        PrimaRiga = "Fattura"
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 175)
        ' The series is appended only when ComboBox10 differs from a single space. An empty combo
        ' therefore still adds "/".
        If ComboBox10.Text <> " " Then 'Stampa Numerazione e Serie
            PrimaRiga = TextBox24.Text & "/" & ComboBox10.Text
        Else 'Stampa solo Numerazione
            PrimaRiga = TextBox24.Text
        End If

        ' The start moves 5 pixels left per character of TextBox24 only, so numbers of different
        ' lengths end near x 210: "7" starts at 205, "123" at 195.
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)
        ' The implicit Date to String conversion follows the current culture's short date format.
        PrimaRiga = datafatt
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 280, 175)
        ' Current page over total pages, for example "2/3".
        PrimaRiga = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 375, 175)
        PrimaRiga = ComboBox4.Text
        e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 240)
        If TextBox23.Text <> "" Then
            PrimaRiga = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 205)
        End If
        ' The exemption line is printed only while ComboBox6 is visible on the form.
        If ComboBox6.Visible = True Then
            PrimaRiga = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(PrimaRiga, FontNoBold, Brushes.Black, 40, 963)
        End If
        'Inserimento RIGHE fattura
        '''''''''''''''''''''''''''

        Dim t As Integer
        ' Selects the slice of grid rows for this page, continuing from where the previous page
        ' stopped. With 45 rows and 3 pages, the windows are 0–19, 20–39, then 40–44 on the last
        ' page, which ends at NumeroRighe.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        For t = STARTC To ENDC - 1
            ' Same as RIGHEfatte < NumeroRighe. It keeps rows from being drawn past the recorded
            ' row count.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Each row sits 25 pixels below the previous one. Subtracting 500 pixels per
                ' earlier page brings every page's first row back to y 280: row 20 on page 2 gives
                ' 280 + 500 − 500.
                e.Graphics.DrawString(DataGridView1.Rows(t).Cells(0).Value & " " & DataGridView1.Rows(t).Cells(1).Value, FontNoBold, Brushes.Black, 460 - Int(DataGridView1.Rows(t).Cells(1).Value.ToString.Length) * 5, 280 + t * 25 - (NumPagParziale - 1) * 20 * 25)

                e.Graphics.DrawString(DataGridView1.Rows(t).Cells(2).Value, FontNoBold, Brushes.Black, 40, 280 + t * 25 - (NumPagParziale - 1) * 20 * 25) 'Codice Componente
                e.Graphics.DrawString(DataGridView1.Rows(t).Cells(3).Value, FontNoBold, Brushes.Black, 148, 280 + t * 25 - (NumPagParziale - 1) * 20 * 25) 'Numero Componente
                ' Checks whether the price text contains exactly one comma. If so it is printed as
                ' is and shifted 20 pixels right. Otherwise ",00" is appended: "12" prints as
                ' "12,00" and "12,5" stays "12,5".
                If UBound(Split(DataGridView1.Rows(t).Cells(4).Value.ToString, ",", , CompareMethod.Binary), 1) = 1 Then
                    decimalqta = 20
                    Decim = ""
                Else
                    decimalqta = 0
                    Decim = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(t).Cells(4).Value & Decim, FontNoBold, Brushes.Black, 580 - Int(DataGridView1.Rows(t).Cells(4).Value.ToString.Length) * 5 + decimalqta, 280 + t * 25 - (NumPagParziale - 1) * 20 * 25) 'Prezzo
                If UBound(Split(DataGridView1.Rows(t).Cells(5).Value.ToString, ",", , CompareMethod.Binary), 1) = 1 Then
                    decimalqta = 20
                    Decim = ""
                Else
                    decimalqta = 0
                    Decim = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(t).Cells(5).Value & Decim, FontNoBold, Brushes.Black, 700 - Int(DataGridView1.Rows(t).Cells(5).Value.ToString.Length) * 5 + decimalqta, 280 + t * 25 - (NumPagParziale - 1) * 20 * 25) 'Prezzo IVA
                ' Records how many rows have been drawn so far. The guard above compares against
                ' this count on later pages.
                RIGHEfatte = t + 1
            End If
        Next


        'TOTALI PER ALIQUOTA
        '''''''''''''''''''''
        Dim TotImp1, TotImp2, TotImp3, TotImp4, TotIva1, TotIva2, TotIva3, TotIva4 As Double
        ' Declared as Object, so the arithmetic and ToString calls on these two values are
        ' resolved at run time.
        Dim TotImpo, TotIvato As Object
        Dim DecimResto, DecimResto3 As String
        Dim OMAGTOT, IVAM, TOMAG, Importo, TOT As Double
        Dim TotaleDocumento, TotaleIva As Double

        ' Totals are computed and drawn only on the last page. Earlier pages just request another
        ' page.
        If NumPagParziale = NumPagine Then
            ' The accumulators are reset at the start of every last-page pass.
            TotImp1 = 0
            TotImp2 = 0
            TotImp3 = 0
            TotImp4 = 0
            TotIva1 = 0
            TotIva2 = 0
            TotIva3 = 0
            TotIva4 = 0

            OMAGTOT = 0
            TOMAG = 0
            IVAM = 0
            TOT = 0
            Importo = 0
            DecimResto = ""
            DecimResto3 = ""

            'Calcolo imponibile totale e somma delle omaggiate
            '''''''''''''''''''''''''''''''''''''''''''''''''''
            For i As Integer = 0 To DataGridView1.RowCount - 1
                ' Each row is matched as text against the four rate values FIVA1 to FIVA4. The
                ' first match wins, and a row matching none of them adds to no per-rate total.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        ' Cell 5 adds to the taxable total of the rate, and cell 7 adds to that
                        ' rate's own accumulator (TOMAG, IVAM, TOT or Importo). The accumulator is
                        ' later subtracted before tax is computed.
                        TotImp1 = TotImp1 + DataGridView1.Rows(i).Cells(5).Value
                        TOMAG = TOMAG + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        TotImp2 = TotImp2 + DataGridView1.Rows(i).Cells(5).Value
                        IVAM = IVAM + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        TotImp3 = TotImp3 + DataGridView1.Rows(i).Cells(5).Value
                        TOT = TOT + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        TotImp4 = TotImp4 + DataGridView1.Rows(i).Cells(5).Value
                        Importo = Importo + DataGridView1.Rows(i).Cells(7).Value
                End Select
                ' This running sum is replaced after the loop by the sum of the four per-rate
                ' accumulators.
                OMAGTOT = OMAGTOT + DataGridView1.Rows(i).Cells(7).Value

                ' The per-rate block is drawn once, when the loop reaches row ENDC − 1. It shows
                ' the sums up to that row. With no rows, ENDC is 0 and the block is never drawn.
                If i = ENDC - 1 Then
                    'Aliquota 1
                    '''''''''''
                    Rettangolo = If(TotImp1.ToString.IndexOf(",") < 0, TotImp1.ToString, TotImp1.ToString.Substring(0, TotImp1.ToString.IndexOf(",") + 2))
                    ' The amount is split on the culture's decimal comma. With one comma and one
                    ' decimal digit, "0" is appended and the text shifted 10 pixels. With two
                    ' digits nothing is appended, shifted 10. With no comma, ",00" is appended,
                    ' unshifted. For 12,34, 12,5 and 12 the start is always 210 − 4·5 + 10, 210 −
                    ' 4·5 + 10 and 210 − 2·5 = 200.
                    If UBound(Split(TotImp1, ","), 1) = 1 Then
                        If TotImp1.ToString.LastIndexOf(",") = TotImp1.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    ' The first rate's label also carries the ComboBox6 text, and its tax is never
                    ' computed. TotIva1 is set to zero and drawn as "0,00".
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontNoBold, Brushes.Black, 54, 873)   'Codice Aliquota Iva
                    e.Graphics.DrawString(TotImp1 & Decim, FontNoBold, Brushes.Black, 210 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 873)   'Imponibile per Aliquota
                    decimalqta = 0
                    TotIva1 = "0,00"
                    e.Graphics.DrawString(TotIva1 & ",00", FontNoBold, Brushes.Black, 300 - Int(TotIva1.ToString.Length) * 5 + decimalqta, 873)    'Imposta

                    'Aliquota 2
                    '''''''''''
                    Rettangolo = If(TotImp2.ToString.IndexOf(",") < 0, TotImp2.ToString, TotImp2.ToString.Substring(0, TotImp2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImp2, ","), 1) = 1 Then
                        If TotImp2.ToString.LastIndexOf(",") = TotImp2.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FontNoBold, Brushes.Black, 97, 895)   'Codice Aliquota Iva
                    e.Graphics.DrawString(TotImp2 & Decim, FontNoBold, Brushes.Black, 210 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 895)   'Imponibile per Aliquota
                    ' Tax is taken on the taxable amount minus that rate's own cell 7 total, then
                    ' rounded half away from zero. Taxable 100, IVAM 10 and rate 22 give 90/100·22
                    ' = 19.8, printed "19,80".
                    TotIva2 = (TotImp2 - IVAM) / 100 * (FIVA2)
                    TotIva2 = Math.Round(TotIva2, 2, MidpointRounding.AwayFromZero)
                    Rettangolo = If(TotIva2.ToString.IndexOf(",") < 0, TotIva2.ToString, TotIva2.ToString.Substring(0, TotIva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIva2, ","), 1) = 1 Then
                        If TotIva2.ToString.LastIndexOf(",") = TotIva2.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    e.Graphics.DrawString(TotIva2 & Decim, FontNoBold, Brushes.Black, 300 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 895)    'Imposta

                    'Aliquota 3
                    '''''''''''
                    Rettangolo = If(TotImp3.ToString.IndexOf(",") < 0, TotImp3.ToString, TotImp3.ToString.Substring(0, TotImp3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImp3, ","), 1) = 1 Then
                        If TotImp3.ToString.LastIndexOf(",") = TotImp3.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", FontNoBold, Brushes.Black, 90, 917)   'Codice Aliquota Iva
                    e.Graphics.DrawString(TotImp3 & Decim, FontNoBold, Brushes.Black, 210 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 917)   'Imponibile per Aliquota
                    ' Same rule for the third rate, with TOT as the amount deducted before the
                    ' rate is applied.
                    TotIva3 = (TotImp3 - TOT) / 100 * (FIVA3)
                    TotIva3 = Math.Round(TotIva3, 2, MidpointRounding.AwayFromZero)
                    Rettangolo = If(TotIva3.ToString.IndexOf(",") < 0, TotIva3.ToString, TotIva3.ToString.Substring(0, TotIva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIva3, ","), 1) = 1 Then
                        If TotIva3.ToString.LastIndexOf(",") = TotIva3.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    e.Graphics.DrawString(TotIva3 & Decim, FontNoBold, Brushes.Black, 300 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 917)    'Imposta

                    'Aliquota 4
                    '''''''''''
                    Rettangolo = If(TotImp4.ToString.IndexOf(",") < 0, TotImp4.ToString, TotImp4.ToString.Substring(0, TotImp4.ToString.IndexOf(",") + 2))
                    ' Here the comma count comes from the truncated text, which keeps the comma,
                    ' so the branch taken is the same as with TotImp4 itself.
                    If UBound(Split(Rettangolo, ","), 1) = 1 Then
                        If TotImp4.ToString.LastIndexOf(",") = TotImp4.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", FontNoBold, Brushes.Black, 90, 939)   'Codice Aliquota Iva
                    e.Graphics.DrawString(TotImp4 & Decim, FontNoBold, Brushes.Black, 210 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 939)   'Imponibile per Aliquota
                    ' Same rule for the fourth rate, with Importo as the amount deducted.
                    TotIva4 = (TotImp4 - Importo) / 100 * (FIVA4)
                    TotIva4 = Math.Round(TotIva4, 2, MidpointRounding.AwayFromZero)
                    Rettangolo = If(TotIva4.ToString.IndexOf(",") < 0, TotIva4.ToString, TotIva4.ToString.Substring(0, TotIva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIva4, ","), 1) = 1 Then
                        If TotIva4.ToString.LastIndexOf(",") = TotIva4.ToString.Length - 2 Then
                            decimalqta = 10
                            Decim = "0"
                        ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                            decimalqta = 20
                            Decim = "00"
                        Else
                            decimalqta = 10
                            Decim = ""
                        End If
                    Else
                        decimalqta = 0
                        Decim = ",00"
                    End If
                    e.Graphics.DrawString(TotIva4 & Decim, FontNoBold, Brushes.Black, 300 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 939)    'Imposta
                End If
            Next

            'Totale omaggiate
            '''''''''''''''''
            OMAGTOT = TOMAG + IVAM + TOT + Importo
            'Utile per visualizzare lo 0 finale nei totalizzatori
            Rettangolo = If(OMAGTOT.ToString.IndexOf(",") < 0, OMAGTOT.ToString, OMAGTOT.ToString.Substring(0, OMAGTOT.ToString.IndexOf(",") + 2))
            ' OMAGTOT now holds only the four per-rate cell 7 totals. It is printed at y 807 with
            ' the same two-decimal padding and offset rules as the per-rate amounts.
            If UBound(Split(OMAGTOT, ","), 1) = 1 Then
                If OMAGTOT.ToString.LastIndexOf(",") = OMAGTOT.ToString.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    decimalqta = 10
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If
            e.Graphics.DrawString(OMAGTOT & Decim, FontNoBold, Brushes.Black, 250 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 807)

            'Imponibile totale
            TotImpo = TotImp1 + TotImp2 + TotImp3 + TotImp4

            'Utile per visualizzare lo 0 finale nei totalizzatori
            DecimResto = If(TotImpo.ToString.IndexOf(",") < 0, TotImpo.ToString, TotImpo.ToString.Substring(0, TotImpo.ToString.IndexOf(",") + 2))
            ' TotImpo is the sum of the four taxable totals, padded the same way and printed at x
            ' 90 on the totals line.
            If UBound(Split(TotImpo, ","), 1) = 1 Then
                If TotImpo.ToString.LastIndexOf(",") = TotImpo.ToString.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf DecimResto.LastIndexOf(",") = DecimResto.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    decimalqta = 10
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If

            e.Graphics.DrawString(TotImpo & Decim, FontNoBold, Brushes.Black, 90 - Int(DecimResto.ToString.Length) * 5 + decimalqta, 807)

            'Totale documento
            TotaleDocumento = TotImpo - OMAGTOT + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' The document total is the taxable sum minus OMAGTOT plus the three text boxes, with
            ' blank boxes counting as 0. For example, 200 − 20 + 5 gives 185, printed "185,00".
            ' The boxes are converted from text under the current culture.
            DecimResto3 = If(TotaleDocumento.ToString.IndexOf(",") < 0, TotaleDocumento.ToString, TotaleDocumento.ToString.Substring(0, TotaleDocumento.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleDocumento, ","), 1) = 1 Then
                If TotaleDocumento.ToString.LastIndexOf(",") = TotaleDocumento.ToString.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf DecimResto3.LastIndexOf(",") = DecimResto3.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    decimalqta = 10
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If
            ' Unlike the other totals, the offset uses the full string length rather than the
            ' truncated one.
            e.Graphics.DrawString(TotaleDocumento & Decim, FontNoBold, Brushes.Black, 700 - Int(TotaleDocumento.ToString.Length) * 5 + decimalqta, 807)

            'Totale imposta
            TotaleIva = TotIva1 + TotIva2 + TotIva3 + TotIva4
            'Utile per visualizzare lo 0 finale nei totalizzatori
            Rettangolo = If(TotaleIva.ToString.IndexOf(",") < 0, TotaleIva.ToString, TotaleIva.ToString.Substring(0, TotaleIva.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleIva, ","), 1) = 1 Then
                If TotaleIva.ToString.LastIndexOf(",") = TotaleIva.ToString.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf Rettangolo.LastIndexOf(",") = Rettangolo.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    decimalqta = 10
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If
            e.Graphics.DrawString(TotaleIva & Decim, FontNoBold, Brushes.Black, 595 - Int(Rettangolo.ToString.Length) * 5 + decimalqta, 840)
            TotIvato = TotaleDocumento + TotaleIva
            ' The printed grand total is read from the second cell of DataGridView3's first row.
            ' The sum assigned on the previous line is replaced.
            TotIvato = DataGridView3.Item(1, 0).Value
            ' The grand total gets the same one-comma check as the line prices: printed as is and
            ' shifted 20 when it has one comma, otherwise ",00" is appended.
            If UBound(Split(TotIvato, ","), 1) = 1 Then
                decimalqta = 20
                Decim = ""
            Else
                decimalqta = 0
                Decim = ",00"
            End If
            e.Graphics.DrawString(TotIvato & Decim, FontNoBold, Brushes.Black, 700 - Int(TotIvato.ToString.Length) * 5 + decimalqta, 840) 'TOT. IVA

            'TOT. MERCE
            If UBound(Split(TextBox15.Text, ","), 1) = 1 Then
                ' The three box values are padded to two decimals ("5,5" becomes "5,50", "5," and
                ' "5" become "5,00", "5,25" stays). They are drawn at fixed x positions 100, 250
                ' and 430.
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & Decim, FontNoBold, Brushes.Black, 100, 840)

            'SPESE
            If UBound(Split(TextBox16.Text, ","), 1) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & Decim, FontNoBold, Brushes.Black, 250, 840)

            'IMPOSTA
            If UBound(Split(TextBox17.Text, ","), 1) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    decimalqta = 10
                    Decim = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    decimalqta = 20
                    Decim = "00"
                Else
                    Decim = ""
                End If
            Else
                decimalqta = 0
                Decim = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & Decim, FontNoBold, Brushes.Black, 430, 840)

            ' The last page ends the job and restores the starting state for the next print. Page
            ' count example: 20 rows give Int(1 + 0.99) = 1 page, and 21 rows give Int(1 + 1.04) =
            ' 2.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Asking for another page makes the framework call this handler again, which then
            ' prints the next 20-row window with the incremented page number.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' This is reached only when no error occurred. After a jump to CheckIntestazione the
        ' connection is closed there.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Reached both by falling through after a successful page and by an error jump. Err.Number tells
' the two apart.
CheckIntestazione:
        If Err.Number <> 0 Then
            ' The row window and page counter are reset so that a new print starts from the first
            ' row. NumeroRighe and NumPagine are left as they are.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String
            percorso = Application.StartupPath & "\Error.log"
            ' Appends one line per error to Error.log in the application's startup folder, with
            ' day/month/year, hour:minute, error number, Erl and description.
            File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        ' Either reader may still be open if the error struck between its ExecuteReader and Close,
        ' and an open reader would block later commands on the shared connection.
        If ReaderIDFatt IsNot Nothing AndAlso Not ReaderIDFatt.IsClosed Then ReaderIDFatt.Close()
        If ReaderIntes IsNot Nothing AndAlso Not ReaderIntes.IsClosed Then ReaderIntes.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The fonts are created on every call, so they are disposed before the handler returns on
        ' both paths.
        Fontbasso.Dispose()
        FontBackRigaFatt.Dispose()
        FontIntestazione.Dispose()
        FontNoBold.Dispose()
        FontTitolo.Dispose()
        FontPiccoloB.Dispose()
    End Sub
End Class
