' Prints one page of the form's document each time PrintDocument1 raises PrintPage. Each page gets
' a background image, a header from the first row of the DatiPreventivi table (with or without a
' logo), recipient and document fields from the form's controls, and up to 20 rows of
' DataGridView1; the last page also gets the per-rate totals. Paging relies on the form-level
' counters STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte, which must hold
' valid values before the first page; the handler advances them on each page and resets them after
' the last one. Amounts become text through the current culture and are padded by checking for a
' comma, so the layout assumes a comma decimal separator. Any error after the background is drawn
' jumps to one handler that shows a message and appends to Error.log, then runs the same cleanup
' of reader, connection and fonts.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports Microsoft.Office.Interop.Excel.XlFileFormat
Imports Microsoft.Office.Interop

Partial Public Class DelPreventivo
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
     ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the error handler is armed below, errors are skipped, so a failure opening the
        ' connection or drawing the background does not stop the page.
        On Error Resume Next
        Dim query As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim stringa As String
        Dim oConnection As New OleDb.OleDbCommand

        ' The shared connection is opened here if needed and closed again before the handler
        ' returns, on both the normal and the error path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        oConnection.Connection = objConnection

        Dim DataPreventivo As DateTime
        Dim n As Integer = 0
        ' Fonts are created for each page and disposed at the very end of the handler.
        Dim f1 As New Font("Arial", 8)
        Dim f2 As New Font("Arial", 10)
        Dim f2b As New Font("Arial", 11, FontStyle.Bold)
        Dim f3 As New Font("Arial", 10)
        Dim f4 As New Font("Arial", 16, FontStyle.Bold)
        Dim f5 As New Font("Arial", 7, FontStyle.Bold)

        'stampa lo sfondo
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on any runtime error jumps to Errore, skipping the rest of the page and
        ' leaving HasMorePages at its default.
        On Error GoTo Errore


        '-------------------------------------------DATI FIRMA------------------------------------------------
        query = ("Select * FROM DatiPreventivi")

        cmd = New OleDbCommand(query, objConnection)
        dr = cmd.ExecuteReader()
        ' Only the first row of DatiPreventivi is read. If the table is empty, reading a column
        ' raises an error and the page ends at Errore.
        dr.Read()


        ' Column 10 holds a logo file path. When the file exists, the logo is drawn at 200x100 and
        ' the header lines go beneath it in the small bold font, 10 units apart from y 111.
        ' Otherwise the same lines are drawn larger, 25 units apart from y 20.
        Dim Logo As String = dr(10)
        If System.IO.File.Exists(Logo) Then

            Dim imgLogo As Image = Image.FromFile(Logo)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' The image is disposed right after drawing, so the logo file is not held open between
            ' pages.
            imgLogo.Dispose()


            'in questo caso stampo i dati sotto il logo
            stringa = dr.Item(1).ToString
            e.Graphics.DrawString(stringa, f5, Brushes.Black, 40, 111)
            stringa = dr.Item(2).ToString + "   " + "N° " + dr.Item(3).ToString   'Intestazione 2  su linea singola (indirizzo-nCivico-citta'-Cap)
            e.Graphics.DrawString(stringa, f5, Brushes.Black, 40, 121)
            stringa = "CAP " + dr.Item(4).ToString + " - " + dr.Item(5).ToString + " - " + dr.Item(6).ToString   'Intestazione 3  su linea singola
            e.Graphics.DrawString(stringa, f5, Brushes.Black, 40, 131)
            stringa = "Piva " + dr.Item(7).ToString + " - CF " + dr.Item(8).ToString  'Intestazione 4  su linea singola
            e.Graphics.DrawString(stringa, f5, Brushes.Black, 40, 141)
            stringa = dr.Item(9).ToString   'Intestazione 5  su linea singola
            e.Graphics.DrawString(stringa, f5, Brushes.Black, 40, 151)
        Else
            stringa = dr.Item(1).ToString
            e.Graphics.DrawString(stringa, f2b, Brushes.Black, 40, 20)
            stringa = dr.Item(2).ToString + "   " + "N° " + dr.Item(3).ToString
            e.Graphics.DrawString(stringa, f2b, Brushes.Black, 40, 45)
            stringa = "CAP " + dr.Item(4).ToString + " - " + dr.Item(5).ToString + " - " + dr.Item(6).ToString
            e.Graphics.DrawString(stringa, f2b, Brushes.Black, 40, 70)
            stringa = "Piva " + dr.Item(7).ToString + " - CF " + dr.Item(8).ToString
            e.Graphics.DrawString(stringa, f2b, Brushes.Black, 40, 95)
            stringa = dr.Item(9).ToString
            e.Graphics.DrawString(stringa, f2b, Brushes.Black, 40, 120)
        End If
        dr.Close()

        '----------------------------------------------------------------------------------------------------


        '-------------------------------------------stampa DESTINATARIO------------------------------------------------
        stringa = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 450, 40)

        stringa = "Via " + Me.TextBox4.Text + " " + "N° " + TextBox5.Text
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 450, 60)

        stringa = TextBox7.Text + " - " + TextBox3.Text + " " + "(" + TextBox22.Text + ")"
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 450, 80)
        '----------------------------------------------------------------------------------------------------

        '-------------------------------------------stampa DATI ALTO DOCUMENTO------------------------------------------------
        stringa = TextBox8.Text 'numero documento
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 505, 175)

        stringa = TextBox9.Text 'revisione
        e.Graphics.DrawString(stringa, f1, Brushes.Black, 640, 175)


        ' The day, month and year texts are joined with slashes and converted to DateTime by the
        ' current culture, and an unparseable combination raises an error. When printed below, the
        ' value is turned back into text by the current culture, so the printed format can differ
        ' from what was typed.
        DataPreventivo = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        stringa = "Preventivo"
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 175)

        stringa = Me.ComboBox7.Text 'autista
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 210, 175)

        stringa = DataPreventivo
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 280, 175)

        ' This is the page indicator, for example 2/3 on the second of three pages.
        stringa = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 375, 175)



        stringa = Me.ComboBox4.Text
        e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 240)

        'Stampo la validità se compilata
        If TextBox23.Text <> "" Then
            stringa = "Validità " & TextBox23.Text
            e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 205)
        End If

        'Stampo la descrizione della Iva esente se presente
        If ComboBox6.Visible Then
            ' The exemption line at y 963 is printed only while ComboBox6 is visible, so that
            ' control's visibility decides whether the printout shows it.
            stringa = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(stringa, f2, Brushes.Black, 40, 963)
        End If

        '----------------------------------------------------------------------------------------------------
        '-------------------------------------------stampa DATAGRIDVIEW------------------------------------------------

        If NumPagParziale = NumPagine Then
            ' On the last page the window of rows runs from where the previous page stopped up to
            ' NumeroRighe, and on other pages it advances by 20. With 45 rows and NumPagine 3,
            ' page 1 covers rows 0-19, page 2 covers 20-39 and page 3 covers 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        ' Row i is placed at y = 280 + 25*i - 500*(page-1), so each page restarts at 280. Row 20
        ' on page 2 lands at 280 + 500 - 500 = 280.
        For i As Integer = STARTC To ENDC - 1
            ' A row is drawn only while RIGHEfatte is below NumeroRighe, which stops drawing once
            ' every row has been printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Cells 0 and 1 are printed together and moved left 5 units per character of cell
                ' 1 as a rough right alignment, so a two-character cell 1 starts at x 450.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, _
                                      f2, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, _
                                      280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Cells 2 and 3 are left-aligned at the fixed columns 40 and 148.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, f2, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, f2, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' A value with exactly one comma is taken to carry decimals, so it is printed as
                ' is and shifted 20 units right. Anything else gets ,00 appended. For 150, x = 580
                ' - 15 = 565 and the text is 150,00.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    n = 20
                    stringa = ""
                Else
                    n = 0
                    stringa = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & stringa, f2, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + n, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Cell 5 follows the same rule in the column ending near 700.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    n = 20
                    stringa = ""
                Else
                    n = 0
                    stringa = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & stringa, f2, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + n, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' RIGHEfatte records how many rows have been printed so far, counting across
                ' pages.
                RIGHEfatte = i + 1
            End If
        Next

        '----------------------------------------------------------------------------------------------------
        '-------------------------------------------STAMPO LE SOMME FINALI------------------------------------------------

        If NumPagParziale = NumPagine Then
            Dim TotIVA1 As Double = 0
            Dim TotIVA2 As Double = 0
            Dim TotIVA3 As Double = 0
            Dim TotIVA4 As Double = 0
            Dim ValIVA1 As Double = 0
            Dim ValIVA2 As Double = 0
            Dim ValIVA3 As Double = 0
            Dim ValIVA4 As Double = 0

            Dim TotCpIVA1 As Double = 0
            Dim TotCpIVA2 As Double = 0
            Dim TotCpIVA3 As Double = 0
            Dim TotCpIVA4 As Double = 0

            Dim TotDocumento As Double = 0

            Dim Totale As Object

            'devo ciclare sulla datagridview mettendo in ordine secondo l'IVA nelle sue quattro variabili
            Dim TotaleFin As Double
            Dim Netto As Double
            Dim Netto2 As String = ""

            Dim temp2 As Object

            ' Every grid row, not only those on this page, is grouped by the rate text in cell 6
            ' against FIVA1 to FIVA4. Cell 5 adds to that rate's ValIVA and cell 7 to its
            ' TotCpIVA. A row whose rate matches none of the four adds only to TotDocumento, and
            ' if two FIVA values are equal, Select Case takes the first match.
            For r As Integer = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(r).Cells(6).Value.ToString
                    Case FIVA1
                        ValIVA1 += DataGridView1.Rows(r).Cells(5).Value
                        TotCpIVA1 += DataGridView1.Rows(r).Cells(7).Value

                    Case FIVA2
                        ValIVA2 += DataGridView1.Rows(r).Cells(5).Value
                        TotCpIVA2 += DataGridView1.Rows(r).Cells(7).Value

                    Case FIVA3
                        ValIVA3 += DataGridView1.Rows(r).Cells(5).Value
                        TotCpIVA3 += DataGridView1.Rows(r).Cells(7).Value

                    Case FIVA4
                        ValIVA4 += DataGridView1.Rows(r).Cells(5).Value
                        TotCpIVA4 += DataGridView1.Rows(r).Cells(7).Value

                End Select
                TotDocumento += DataGridView1.Rows(r).Cells(7).Value

                ' The rate breakdown is drawn once, when r reaches ENDC - 1. On the last page that
                ' is NumeroRighe - 1, so the sums are complete when the grid still has NumeroRighe
                ' rows.
                If r = ENDC - 1 Then


                    ' aa keeps the text up to one digit past the comma, and its length sets the x
                    ' position. If the value has no comma, aa is the whole text: 150 gives "150", so
                    ' x = 195 and the text printed is "150,00".
                    Dim aa = If(ValIVA1.ToString.IndexOf(",") < 0, ValIVA1.ToString, ValIVA1.ToString.Substring(0, ValIVA1.ToString.IndexOf(",") + 2))
                    ' With one comma the value has decimals: one decimal digit gets 0 appended and
                    ' moves 10 right, while two or more digits get nothing and also move 10 right.
                    ' With no comma, ,00 is appended. For 12,5, aa is 12,5, the text is 12,50 and
                    ' x = 210 - 20 + 10 = 200.
                    If UBound(Split(ValIVA1, ",")) = 1 Then
                        If ValIVA1.ToString.LastIndexOf(",") = ValIVA1.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf aa.LastIndexOf(",") = aa.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If
                    ' The first rate's label also carries the ComboBox6 text and sits at y 873.
                    ' Rates 2 to 4 follow at y 895, 917 and 939.
                    e.Graphics.DrawString(FIVA1 & "% " & Me.ComboBox6.Text, f2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(ValIVA1 & stringa, f2, Brushes.Black, CInt(210 - Int(aa.ToString.Length) * 5) + n, 873)
                    n = 0
                    TotIVA1 = "0,00"
                    ' TotIVA1 is zero here, so the first rate's tax column prints 0,00 and that
                    ' rate adds nothing to TotaleFin.
                    e.Graphics.DrawString(TotIVA1 & ",00", f2, Brushes.Black, CInt(300 - Int(TotIVA1.ToString.Length) * 5) + n, 873)

                    Dim aa2 = If(ValIVA2.ToString.IndexOf(",") < 0, ValIVA2.ToString, ValIVA2.ToString.Substring(0, ValIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(ValIVA2, ",")) = 1 Then
                        If ValIVA2.ToString.LastIndexOf(",") = ValIVA2.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf aa2.LastIndexOf(",") = aa2.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If

                    e.Graphics.DrawString(FIVA2 & "%", f2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ValIVA2 & stringa, f2, Brushes.Black, CInt(210 - Int(aa2.ToString.Length) * 5) + n, 895)

                    'calcolo la differenza
                    TotIVA2 = (ValIVA2 - TotCpIVA2) / 100 * CDbl(FIVA2)

                    ' The tax is the rate applied to ValIVA minus TotCpIVA, rounded to cents with
                    ' halves away from zero. With 1000 and 100 at rate 22 it is 900 / 100 * 22 =
                    ' 198, printed in the column ending near 300.
                    TotIVA2 = Math.Round(TotIVA2, 2, MidpointRounding.AwayFromZero)
                    Dim bb = If(TotIVA2.ToString.IndexOf(",") < 0, TotIVA2.ToString, TotIVA2.ToString.Substring(0, TotIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA2, ",")) = 1 Then
                        If TotIVA2.ToString.LastIndexOf(",") = TotIVA2.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf bb.LastIndexOf(",") = bb.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA2 & stringa, f2, Brushes.Black, CInt(300 - Int(bb.ToString.Length) * 5) + n, 895)


                    ' Rate 3 repeats the rate 2 steps at y 917: it pads the amount and computes,
                    ' rounds and prints the tax.
                    Dim aa3 = If(ValIVA3.ToString.IndexOf(",") < 0, ValIVA3.ToString, ValIVA3.ToString.Substring(0, ValIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(ValIVA3, ",")) = 1 Then
                        If ValIVA3.ToString.LastIndexOf(",") = ValIVA3.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf aa3.LastIndexOf(",") = aa3.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If


                    e.Graphics.DrawString(FIVA3 & "%", f2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(ValIVA3 & stringa, f2, Brushes.Black, CInt(210 - Int(aa3.ToString.Length) * 5) + n, 917)

                    'calcolo la differenza
                    TotIVA3 = (ValIVA3 - TotCpIVA3) / 100 * CDbl(FIVA3)
                    TotIVA3 = Math.Round(TotIVA3, 2, MidpointRounding.AwayFromZero)
                    Dim cc = If(TotIVA3.ToString.IndexOf(",") < 0, TotIVA3.ToString, TotIVA3.ToString.Substring(0, TotIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA3, ",")) = 1 Then
                        If TotIVA3.ToString.LastIndexOf(",") = TotIVA3.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf cc.LastIndexOf(",") = cc.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA3 & stringa, f2, Brushes.Black, CInt(300 - Int(cc.ToString.Length) * 5) + n, 917)


                    ' Rate 4 does the same at y 939. Its comma test looks at aa4, which holds a
                    ' comma exactly when ValIVA4 does.
                    Dim aa4 = If(ValIVA4.ToString.IndexOf(",") < 0, ValIVA4.ToString, ValIVA4.ToString.Substring(0, ValIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(aa4, ",")) = 1 Then
                        If ValIVA4.ToString.LastIndexOf(",") = ValIVA4.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf aa4.LastIndexOf(",") = aa4.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If


                    e.Graphics.DrawString(FIVA4 & "%", f2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(ValIVA4 & stringa, f2, Brushes.Black, CInt(210 - Int(aa4.ToString.Length) * 5) + n, 939)

                    'calcolo la differenza
                    TotIVA4 = (ValIVA4 - TotCpIVA4) / 100 * CDbl(FIVA4)
                    TotIVA4 = Math.Round(TotIVA4, 2, MidpointRounding.AwayFromZero)
                    Dim dd = If(TotIVA4.ToString.IndexOf(",") < 0, TotIVA4.ToString, TotIVA4.ToString.Substring(0, TotIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA4, ",")) = 1 Then
                        If TotIVA4.ToString.LastIndexOf(",") = TotIVA4.ToString.Length - 2 Then
                            n = 10
                            stringa = "0"
                        ElseIf dd.LastIndexOf(",") = dd.Length - 1 Then
                            n = 20
                            stringa = "00"
                        Else
                            n = 10
                            stringa = ""
                        End If

                    Else
                        n = 0
                        stringa = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA4 & stringa, f2, Brushes.Black, CInt(300 - Int(dd.ToString.Length) * 5) + n, 939)
                End If
            Next


            ' TotDocumento is rebuilt from the four TotCpIVA sums, which replaces the running
            ' total from the loop, so rows with an unmatched rate no longer count. It is printed
            ' around x 250 on y 807.
            TotDocumento = TotCpIVA1 + TotCpIVA2 + TotCpIVA3 + TotCpIVA4
            Dim aa10 = If(TotDocumento.ToString.IndexOf(",") < 0, TotDocumento.ToString, TotDocumento.ToString.Substring(0, TotDocumento.ToString.IndexOf(",") + 2))
            If UBound(Split(TotDocumento, ",")) = 1 Then
                If TotDocumento.ToString.LastIndexOf(",") = TotDocumento.ToString.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf aa10.LastIndexOf(",") = aa10.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    n = 10
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(TotDocumento & stringa, f2, Brushes.Black, 250 - Int(aa10.ToString.Length) * 5 + n, 807)
            ' Totale, the sum of the four ValIVA sums, is an Object holding a Double. Its text
            ' goes through the same padding and lands near x 90.
            Totale = ValIVA1 + ValIVA2 + ValIVA3 + ValIVA4

            Dim aa8 = If(Totale.ToString.IndexOf(",") < 0, Totale.ToString, Totale.ToString.Substring(0, Totale.ToString.IndexOf(",") + 2))
            If UBound(Split(Totale, ",")) = 1 Then
                If Totale.ToString.LastIndexOf(",") = Totale.ToString.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf aa8.LastIndexOf(",") = aa8.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    n = 10
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(Totale & stringa, f2, Brushes.Black, 90 - Int(aa8.ToString.Length) * 5 + n, 807) 'Imponibile
            ' Multiplying by 1 turns the text of the three extra-charge boxes into numbers. A
            ' non-numeric box raises an error and jumps to Errore. For example, 1000 -
            ' 100 + 10 + 5 + 0 = 915.
            Netto = Totale - TotDocumento + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)


            ' Netto is padded by the same scheme, but its x position uses the length of its full
            ' text.
            Dim aa9 = If(Netto.ToString.IndexOf(",") < 0, Netto.ToString, Netto.ToString.Substring(0, Netto.ToString.IndexOf(",") + 2))
            If UBound(Split(Netto, ",")) = 1 Then
                If Netto.ToString.LastIndexOf(",") = Netto.ToString.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf aa9.LastIndexOf(",") = aa9.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    n = 10
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(Netto & stringa, f2, Brushes.Black, 700 - Int(Netto.ToString.Length) * 5 + n, 807)
            'Totale IVA
            TotaleFin = (TotIVA1 + TotIVA2 + TotIVA3 + TotIVA4)

            ' TotaleFin sums the four rounded taxes and prints near x 595 on y 840. For 0 + 198 +
            ' 10 + 0 the text is 208,00 at x 580.
            Dim aa5 = If(TotaleFin.ToString.IndexOf(",") < 0, TotaleFin.ToString, TotaleFin.ToString.Substring(0, TotaleFin.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleFin, ",")) = 1 Then
                If TotaleFin.ToString.LastIndexOf(",") = TotaleFin.ToString.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf aa5.LastIndexOf(",") = aa5.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    n = 10
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(TotaleFin & stringa, f2, Brushes.Black, CInt(595 - Int(aa5.ToString.Length) * 5) + n, 840)

            'Totale Documento
            temp2 = Netto + TotaleFin

            ' The printed document total is the value in column 1, row 0 of DataGridView3. Its
            ' text gets ,00 appended when it has no comma.
            temp2 = DataGridView3.Item(1, 0).Value

            If UBound(Split(temp2, ",")) = 1 Then
                n = 20
                stringa = ""
            Else
                n = 0
                stringa = ",00"
            End If

            e.Graphics.DrawString(temp2 & stringa, f2, Brushes.Black, 700 - Int(temp2.ToString.Length) * 5 + n, 840)

            ' The three extra-charge boxes are printed as typed at the fixed x positions 100, 250
            ' and 430. A text ending one digit after a comma gets 0 appended and one ending right
            ' at a comma gets 00, so 5,5 prints 5,50 and 5, prints 5,00; a text with no comma gets
            ' ,00.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & stringa, f2, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & stringa, f2, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    n = 10
                    stringa = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    n = 20
                    stringa = "00"
                Else
                    stringa = ""
                End If

            Else
                n = 0
                stringa = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & stringa, f2, Brushes.Black, 430, 840)

            ' After the last page the job ends and the paging counters are reset, so the next
            ' print starts at row 0 on page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = Me.DataGridView1.Rows.Count

            ' The page count is the number of rows over 20, rounded up by truncating 1 + rows/20 -
            ' 0.01. For 20 rows that gives 1.99, so 1 page, and for 21 rows it gives 2.04, so 2
            ' pages; an empty grid gives 0.
            NumPagine = Int(1 + (Me.DataGridView1.Rows.Count / 20 - 0.01))

            RIGHEfatte = 0
        Else

            ' Otherwise another PrintPage call follows for the next page, which continues from the
            ' current ENDC.
            e.HasMorePages = True
            NumPagParziale += 1
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore:
        ' Normal flow also reaches this label. Err.Number is 0 then, so only the cleanup below
        ' runs.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error appends one line to Error.log in the application's startup folder. The
            ' line holds day/month/year, hour:minute, the error number, the form name and the
            ' description, and AppendAllText creates the file if it is absent.
            Dim nomeFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(nomeFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" _
                                & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString _
                                & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If
        ' The reader may still be open if an error struck before it was closed above. Closing it
        ' here, and then the connection, leaves both closed before the next page.
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' All six fonts are disposed here, since both the normal and the error flow end at this
        ' point.
        f1.Dispose()
        f2.Dispose()
        f2b.Dispose()
        f3.Dispose()
        f4.Dispose()
        f5.Dispose()


    End Sub

End Class
