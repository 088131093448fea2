' Prints a transport document (DDT) from the form's data and stops typing in ComboBox3. Each
' PrintPage call draws a background image and the company header from the first row of the DatiDDT
' table. It then draws the recipient and document fields from the form's controls and up to 20
' item rows from DataGridView1. On the last page it also draws per-rate taxable sums, tax amounts
' and footer totals. The page position is kept between calls in the form-level fields STARTC,
' ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte, which are reset after the last page
' or after an error. Amounts are formatted and right-aligned by counting characters and assume a
' comma decimal separator.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zVisualDDT
    Inherits System.Windows.Forms.Form


    Private Sub PrintDocument1_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Let's print to this Page for each defined PrintPage Event
        On Error Resume Next
        Dim cmdm As New MySqlCommand
        Dim DATA As Date
        Dim i As Integer
        Dim Spazio As Integer
        Dim nSpazio As String
        ' Errors up to here, such as a failed open or a missing background image, are passed over
        ' because of On Error Resume Next. Only from the On Error GoTo below do errors reach
        ' Err_Handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        cmdm.Connection = objConnection
      
        Spazio = 0

        Dim Font1 As New Font("Arial", 8)
        Dim Font2 As New Font("Arial", 10)
        Dim FontXB As New Font("Arial", 11, FontStyle.Bold)
        Dim Font4 As New Font("Arial", 10)
        Dim FontIntestazione As New Font("Arial", 16, FontStyle.Bold)
        Dim Font7 As New Font("Arial", 7, FontStyle.Bold)


        ' Draws the image held by ArcImg.PictureBox1 as a full-page background at 800 by 1200.
        ' Every other position on the page is laid out on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' Inizio stampa intestazione azienda


        On Error GoTo Err_Handler

        ' Only the first row of DatiDDT is read, and its columns are taken by position. Columns 1
        ' to 9 hold the header text and column 10 holds the logo path.
        Dim cnString As String = "Select * FROM DatiDDT"
        Dim cmd2 As New MySqlCommand(cnString, objConnection)
        Dim Seconda2 As MySqlDataReader

        Seconda2 = cmd2.ExecuteReader
        Seconda2.Read()

        ' A NULL in column 10 makes this cast fail, which jumps to Err_Handler before anything
        ' else is drawn.
        Dim Usces = CType(Seconda2.Item(10), String)

        ' With a logo, the header goes in small 7-point bold under the image. Without one, the
        ' header takes the logo's place in 11-point bold, with 25 units between lines.
        If File.Exists(Usces) Then ' Check file esistence before create graphic
            Dim Logo As Image = Image.FromFile(Usces)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100) 'Stampo solo il logo + intestazione
            ' Image.FromFile keeps the file open until the image is disposed, so it is released as
            ' soon as it has been drawn.
            Logo.Dispose()


            Dim Immagine2 As String
            Immagine2 = Seconda2.Item(1).ToString
            e.Graphics.DrawString(Immagine2, Font7, Brushes.Black, 40, 111)
            Immagine2 = Seconda2.Item(2).ToString & "   N° " & Seconda2.Item(3).ToString
            e.Graphics.DrawString(Immagine2, Font7, Brushes.Black, 40, 121)
            Immagine2 = "CAP " & Seconda2.Item(4).ToString & " - " & Seconda2.Item(5).ToString & " - " & Seconda2.Item(6).ToString
            e.Graphics.DrawString(Immagine2, Font7, Brushes.Black, 40, 131)
            Immagine2 = "Piva " & Seconda2.Item(7).ToString & " - CF " & Seconda2.Item(8).ToString
            e.Graphics.DrawString(Immagine2, Font7, Brushes.Black, 40, 141)
            Immagine2 = "Reg. Sanità N° " & Seconda2.Item(9).ToString
            e.Graphics.DrawString(Immagine2, Font7, Brushes.Black, 40, 151)
        Else
            Dim FornitoreCode3 As String
            FornitoreCode3 = Seconda2.Item(1).ToString
            e.Graphics.DrawString(FornitoreCode3, FontXB, Brushes.Black, 40, 20)
            FornitoreCode3 = Seconda2.Item(2).ToString & "   N° " & Seconda2.Item(3).ToString
            e.Graphics.DrawString(FornitoreCode3, FontXB, Brushes.Black, 40, 45)
            FornitoreCode3 = "CAP " & Seconda2.Item(4).ToString & " - " & Seconda2.Item(5).ToString & " - " & Seconda2.Item(6).ToString
            e.Graphics.DrawString(FornitoreCode3, FontXB, Brushes.Black, 40, 70)
            FornitoreCode3 = "Piva " & Seconda2.Item(7).ToString & " - CF " & Seconda2.Item(8).ToString
            e.Graphics.DrawString(FornitoreCode3, FontXB, Brushes.Black, 40, 95)
            FornitoreCode3 = "Reg. Sanità N° " & Seconda2.Item(9).ToString
            e.Graphics.DrawString(FornitoreCode3, FontXB, Brushes.Black, 40, 120)
        End If

        ' The reader must be closed before the connection is used again. On an error, the handler
        ' closes it instead.
        Seconda2.Close()

        ' Fine intestazione azienda


        Dim Pippo As String

        Pippo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 450, 40)

        Pippo = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 450, 60)
        Pippo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 450, 80)


        Pippo = TextBox8.Text
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 505, 175)
        Pippo = TextBox9.Text
        e.Graphics.DrawString(Pippo, Font1, Brushes.Black, 640, 175)


        ' The date text is built as day/month/year and converted implicitly to Date using the
        ' current culture. Text that does not parse raises an error and goes to Err_Handler.
        DATA = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        Pippo = "DDT"
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 40, 175)
        Pippo = ComboBox7.Text
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 210, 175)
        Pippo = DATA
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 280, 175)
        ' Shows the page as current/total, for example 2/3.
        Pippo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 375, 175)

        Pippo = "Motivo del DDT : " & TextBox23.Text
        e.Graphics.DrawString(Pippo, Font2, Brushes.Black, 280, 235)

        Pippo = "Vettore : " & TextBox26.Text
        e.Graphics.DrawString(Pippo, Font1, Brushes.Black, 40, 205)
        Pippo = "Porto : " & TextBox25.Text
        e.Graphics.DrawString(Pippo, Font1, Brushes.Black, 280, 205)
        Pippo = "Destinazione : " & TextBox24.Text
        e.Graphics.DrawString(Pippo, Font1, Brushes.Black, 505, 205)

        ' Day and month are not zero-padded, so the 5th of March prints as 5/3/ followed by the
        ' year.
        Pippo = "Inizio Trasporto : " & DateTimePicker1.Value.Date.Day.ToString & "/" & DateTimePicker1.Value.Date.Month.ToString & "/" & DateTimePicker1.Value.Date.Year.ToString
        e.Graphics.DrawString(Pippo, Font1, Brushes.Black, 40, 240)

        Pippo = "Timbro e Firma"
        e.Graphics.DrawString(Pippo, Font1, Brushes.Black, 390, 860)

        ' STARTC and ENDC persist between PrintPage calls, so each page starts where the previous
        ' one stopped. A middle page takes the next 20 rows. The last page takes everything up to
        ' NumeroRighe, so NumeroRighe and NumPagine must be set before the first page is printed.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Rows are indexed across the whole grid, not per page. Page 2 therefore uses i from 20 to
        ' 39.
        For i = STARTC To ENDC - 1 ' Stampo 20 righe su ciascuna pagina

            ' The test reduces to RIGHEfatte < NumeroRighe. It stops drawing once RIGHEfatte,
            ' which is updated below, has reached the row count.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Y is 280 + i*25 minus 500 for each earlier page, so row 20 on page 2 lands at
                ' 280 like row 0 on page 1. Columns 0 and 1 are joined and shifted left by 5 units
                ' per character of column 1: a two-character value starts at x = 450.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, Font2, Brushes.Black, 460 - (Int((DataGridView1.Rows(i).Cells(1).Value.ToString).Length) * 5), 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, Font2, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, Font2, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))


                ' Exactly one comma counts as having decimals. Such a value is printed as is and
                ' moved 20 units right. Otherwise ",00" is appended. For example, "12,5" at x =
                ' 580 - 20 + 20 = 580 prints as is, while "12" goes to x = 570 and prints "12,00".
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then ' abbiamo i centesimi
                    Spazio = 20
                    nSpazio = ""
                Else
                    Spazio = 0
                    nSpazio = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & nSpazio, Font2, Brushes.Black, 580 - (Int((DataGridView1.Rows(i).Cells(4).Value.ToString).Length) * 5) + Spazio, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Column 5 is aligned the same way as column 4, around x = 700.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then ' abbiamo i centesimi
                    Spazio = 20
                    nSpazio = ""
                Else
                    Spazio = 0
                    nSpazio = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & nSpazio, Font2, Brushes.Black, 700 - (Int((DataGridView1.Rows(i).Cells(5).Value.ToString).Length) * 5) + Spazio, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Records how many rows have been drawn. Together with the test above, this keeps
                ' rows from being drawn past NumeroRighe.
                RIGHEfatte = i + 1
            End If
        Next


        ' Totals are computed and drawn only on the last page.
        If NumPagParziale = NumPagine Then
            Dim Esente As Double = 0
            Dim Cater As Double = 0
            Dim Dieci As Double = 0
            Dim Venti As Double = 0
            Dim TotEsente As Double = 0
            Dim TotCater As Double = 0
            Dim TotDieci As Double = 0
            Dim TotVenti As Double = 0
            Dim SommaTotaleIVA As Double = 0
            Dim SommaTotaleImponibile As Double = 0
            Dim SommaCater As Double = 0
            Dim SommaDieci As Double = 0
            Dim SommaVenti As Double = 0
            Dim TotaleIVA As Double = 0

            Dim TotaleImponibileUnico As String = ""

            ' Column 6 holds the rate as text. "0" and "Esente" both go to the exempt group. Any
            ' other rate text falls into no group, so it is counted only in the running total on
            ' the next lines.
            For i = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString()
                    Case "0"
                        ' Column 5 is summed per rate as the taxable base, and column 7 is summed
                        ' per rate into the Somma* variables.
                        Esente = Esente + DataGridView1.Rows(i).Cells(5).Value
                        SommaTotaleImponibile = SommaTotaleImponibile + DataGridView1.Rows(i).Cells(7).Value
                    Case "Esente"
                        Esente = Esente + DataGridView1.Rows(i).Cells(5).Value
                        SommaTotaleImponibile = SommaTotaleImponibile + DataGridView1.Rows(i).Cells(7).Value

                    Case "4"
                        Cater = Cater + DataGridView1.Rows(i).Cells(5).Value
                        SommaCater = SommaCater + DataGridView1.Rows(i).Cells(7).Value

                    Case "10"
                        Dieci = Dieci + DataGridView1.Rows(i).Cells(5).Value
                        SommaDieci = SommaDieci + DataGridView1.Rows(i).Cells(7).Value
                    Case "20"
                        Venti = Venti + DataGridView1.Rows(i).Cells(5).Value
                        SommaVenti = SommaVenti + DataGridView1.Rows(i).Cells(7).Value
                End Select
                SommaTotaleIVA = SommaTotaleIVA + DataGridView1.Rows(i).Cells(7).Value 'Totale iva

                ' The per-rate block is drawn once, on the pass for index ENDC - 1. On the last
                ' page ENDC equals NumeroRighe, so the figures then cover rows 0 to NumeroRighe -
                ' 1.
                If i = ENDC - 1 Then
                    ' The cut keeps text up to the first decimal digit and is used only to measure
                    ' width for alignment, e.g. "123,45" becomes "123,4". With no comma, the whole text is kept.
                    Dim EsentePulito = If(Esente.ToString.IndexOf(",") < 0, Esente.ToString, Esente.ToString.Substring(0, Esente.ToString.IndexOf(",") + 2))
                    If UBound(Split(Esente, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString("Esente " & ComboBox6.Text, Font2, Brushes.Black, 54, 873)
                    ' Amounts are right-aligned at x = 210 using the width of the cut text.
                    e.Graphics.DrawString(Esente & nSpazio, Font2, Brushes.Black, 210 - (Int((EsentePulito.ToString).Length) * 5) + Spazio, 873)
                    Spazio = 0
                    ' The exempt group's tax is printed as zero followed by ",00" at x = 300.
                    TotEsente = CDbl("0,00")
                    e.Graphics.DrawString(TotEsente & ",00", Font2, Brushes.Black, 300 - (Int((TotEsente.ToString).Length) * 5) + Spazio, 873)

                    Dim CaterPulito = If(Cater.ToString.IndexOf(",") < 0, Cater.ToString, Cater.ToString.Substring(0, Cater.ToString.IndexOf(",") + 2))
                    If UBound(Split(Cater, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString("4%", Font2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(Cater & nSpazio, Font2, Brushes.Black, 210 - (Int((CaterPulito.ToString).Length) * 5) + Spazio, 895)

                    ' The tax is the rate applied to column 5 minus column 7 for that rate. For
                    ' example, Cater 150 and SommaCater 50 give 100 / 100 * 4 = 4.
                    TotCater = (Cater - SommaCater) / 100 * 4
                    ' Rounded to cents, with halves rounded away from zero: 4.125 becomes 4.13.
                    TotCater = Math.Round(TotCater, 2, MidpointRounding.AwayFromZero)
                    Dim TotCaterPulito = If(TotCater.ToString.IndexOf(",") < 0, TotCater.ToString, TotCater.ToString.Substring(0, TotCater.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotCater, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString(TotCater & nSpazio, Font2, Brushes.Black, 300 - (Int((TotCaterPulito.ToString).Length) * 5) + Spazio, 895)

                    Dim DiecePulito = If(Dieci.ToString.IndexOf(",") < 0, Dieci.ToString, Dieci.ToString.Substring(0, Dieci.ToString.IndexOf(",") + 2))
                    If UBound(Split(Dieci, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString("10%", Font2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(Dieci & nSpazio, Font2, Brushes.Black, 210 - (Int((DiecePulito.ToString).Length) * 5) + Spazio, 917)

                    ' The same rule at 10 percent: Dieci 80 and SommaDieci 0 give 8.
                    TotDieci = (Dieci - SommaDieci) / 100 * 10
                    TotDieci = Math.Round(TotDieci, 2, MidpointRounding.AwayFromZero)
                    Dim TotDieciPulito = If(TotDieci.ToString.IndexOf(",") < 0, TotDieci.ToString, TotDieci.ToString.Substring(0, TotDieci.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotDieci, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString(TotDieci & nSpazio, Font2, Brushes.Black, 300 - (Int((TotDieciPulito.ToString).Length) * 5) + Spazio, 917)

                    Dim VentiPulito = If(Venti.ToString.IndexOf(",") < 0, Venti.ToString, Venti.ToString.Substring(0, Venti.ToString.IndexOf(",") + 2))


                    If UBound(Split(VentiPulito, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString("20%", Font2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(Venti & nSpazio, Font2, Brushes.Black, 210 - (Int((VentiPulito.ToString).Length) * 5) + Spazio, 939)

                    ' The same rule at 20 percent: Venti 55,5 and SommaVenti 0 give 11,1, printed
                    ' as "11,1" shifted 20 units right.
                    TotVenti = (Venti - SommaVenti) / 100 * 20
                    TotVenti = Math.Round(TotVenti, 2, MidpointRounding.AwayFromZero)
                    Dim TotVentiPulito = If(TotVenti.ToString.IndexOf(",") < 0, TotVenti.ToString, TotVenti.ToString.Substring(0, TotVenti.ToString.IndexOf(",") + 2))


                    If UBound(Split(TotVenti, ",")) = 1 Then ' abbiamo i centesimi
                        Spazio = 20
                        nSpazio = ""
                    Else
                        Spazio = 0
                        nSpazio = ",00"
                    End If
                    e.Graphics.DrawString(TotVenti & nSpazio, Font2, Brushes.Black, 300 - (Int((TotVentiPulito.ToString).Length) * 5) + Spazio, 939)

                End If
            Next
            ' Replaces the running total with the column 7 sums of the recognised rate groups
            ' only, and prints it at x = 250.
            SommaTotaleIVA = SommaTotaleImponibile + SommaCater + SommaDieci + SommaVenti
            Dim SommaTotaleIVAPulito = If(SommaTotaleIVA.ToString.IndexOf(",") < 0, SommaTotaleIVA.ToString, SommaTotaleIVA.ToString.Substring(0, SommaTotaleIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(SommaTotaleIVA, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If
            e.Graphics.DrawString(SommaTotaleIVA & nSpazio, Font2, Brushes.Black, 250 - (Int((SommaTotaleIVAPulito.ToString).Length) * 5) + Spazio, 807)
            Dim SommaTotaleImponibilePulito
            ' The printed taxable total is the sum of column 5 across the four groups, drawn at x
            ' = 90.
            SommaTotaleImponibile = Esente + Cater + Dieci + Venti
            SommaTotaleImponibilePulito = If(SommaTotaleImponibile.ToString.IndexOf(",") < 0, SommaTotaleImponibile.ToString, SommaTotaleImponibile.ToString.Substring(0, SommaTotaleImponibile.ToString.IndexOf(",") + 2))
            If UBound(Split(SommaTotaleImponibile, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If
            e.Graphics.DrawString(SommaTotaleImponibile.ToString & nSpazio, Font2, Brushes.Black, 90 - (Int((SommaTotaleImponibilePulito.ToString).Length) * 5) + Spazio, 807)

            Dim TotaleDocSenzaIVA As Double
            ' Multiplying by 1 forces each text box to a number. Non-numeric text raises
            ' an error and jumps to Err_Handler, so nothing of the totals after this point is
            ' printed.
            TotaleDocSenzaIVA = CType((SommaTotaleImponibile - SommaTotaleIVA) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1), Double)

            Dim TotaleDocSenzaIVAPulito
            TotaleDocSenzaIVAPulito = TotaleDocSenzaIVA.ToString.Substring(0, TotaleImponibileUnico.ToString.IndexOf(",") + 2)
            If UBound(Split(TotaleDocSenzaIVA, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If
            e.Graphics.DrawString(TotaleDocSenzaIVA & nSpazio, Font2, Brushes.Black, 700 - (Int((TotaleDocSenzaIVA.ToString).Length) * 5) + Spazio, 807)


            ' Adds the per-rate tax amounts after each has been rounded, so the total is a sum of
            ' cents. For example, 4 + 8 + 11,1 = 23,1.
            TotaleIVA = TotEsente + TotCater + TotDieci + TotVenti
            Dim TotaleIVAPulito = If(TotaleIVA.ToString.IndexOf(",") < 0, TotaleIVA.ToString, TotaleIVA.ToString.Substring(0, TotaleIVA.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleIVA, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If

            e.Graphics.DrawString(TotaleIVA & nSpazio, Font2, Brushes.Black, 595 - (Int((TotaleIVAPulito.ToString).Length) * 5) + Spazio, 840)

            Dim TotDOC
            TotDOC = TotaleDocSenzaIVA + TotaleIVA
            TotDOC = DataGridView3.Item(1, 0).Value
            If UBound(Split(TotDOC, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If

            ' The document total that is printed comes from column 1 of the first row of
            ' DataGridView3, at x = 700, y = 840.
            e.Graphics.DrawString(TotDOC & nSpazio, Font2, Brushes.Black, 700 - (Int((TotDOC.ToString).Length) * 5) + Spazio, 840)

            'Stampo Eventuale Sconto a Piè PAgina
            If UBound(Split(TextBox15.Text, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If

            ' The three footer text boxes are printed as typed, with ",00" appended when there is
            ' no comma. They sit at x = 100, 250 and 430 on the same line.
            e.Graphics.DrawString(TextBox15.Text & nSpazio, Font2, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & nSpazio, Font2, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then ' abbiamo i centesimi
                Spazio = 20
                nSpazio = ""
            Else
                Spazio = 0
                nSpazio = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & nSpazio, Font2, Brushes.Black, 430, 840)


            ' Resets all shared page state so that the next print starts from row 0 on page 1.
            ' NumPagine becomes Int(1 + rows / 20 - 0.01): 40 rows give 2 pages and 41 rows give
            ' 3.
            e.HasMorePages = False ' Set the property "HasMorePages" to FALSE, to stop the PrintPage event
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01)) 'Applico la Funzione per troncamento
            RIGHEfatte = 0
        Else
            ' NumPagParziale is advanced here. STARTC and ENDC are left as they are so the next
            ' call continues from ENDC.
            e.HasMorePages = True ' Set the property "HasMorePages" to TRUE, to go to the next defined PrintPage Event 
            NumPagParziale = NumPagParziale + 1
        End If

        ' An error jumps past this close; the handler below closes the reader and the connection.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path also falls through to this label. There Err.Number is 0, so the block below is
' skipped.
Err_Handler:
        If Err.Number Then
            ' Closes whatever is still open and resets the page state, like the normal end, so a
            ' failed print does not leave the next print halfway through the document.
            If Seconda2 IsNot Nothing AndAlso Not Seconda2.IsClosed Then Seconda2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
            ' Add to Error Log
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sLogFile As String
            sLogFile = Application.StartupPath & "\Error.log"
            ' Appends one line to Error.log in the application's startup folder. The line holds
            ' the day, month, year, hour and minute, the error number, the form name and the error
            ' description.
            System.IO.File.AppendAllText(sLogFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub


    ''' <summary>
    ''' Marking every KeyPress as handled discards each character typed into ComboBox3.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

End Class
