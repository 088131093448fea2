' Draws one page of a transport document each time PrintDocument1 raises PrintPage. Each page gets
' a background image, a company header from the first DatiDDT row, customer and shipping fields
' from the form's controls, and up to 20 item rows from DataGridView1. The final page also gets
' the VAT breakdown and the totals. Paging lives in form-level fields (STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte): each call advances them, and the last page
' or an error resets them for the next run. Amount layout assumes numbers print with a comma as
' the decimal separator.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Printing


Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per printed page. It sets e.HasMorePages to True until NumPagParziale reaches
    ''' NumPagine, so the print framework keeps calling it and each call resumes after the rows
    ''' already printed.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler switch below, any error is passed over. That covers opening the
        ' connection and drawing the background.
        On Error Resume Next

        Dim cmdo As New OleDbCommand

        ' The connection is opened here for each page and closed again before the page ends.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdo.Connection = objConnection

        Dim COORD As Integer
        Dim PDATA As DateTime
        COORD = 0
        Dim STRING1 As String
        Dim sTesto As String

        Dim f1 As New Font("Arial", 8) 'Dati Stampati
        Dim f2 As New Font("Arial", 10) 'Titolo Fattura
        Dim f5 As New Font("Arial", 11, FontStyle.Bold) 'Titolo Fattura
        Dim f3 As New Font("Arial", 10) 'Dati Stampati
        Dim f4 As New Font("Arial", 16, FontStyle.Bold) 'TITOLI
        Dim f6F7 As New Font("Arial", 7, FontStyle.Bold) 'TITOLI

        ' The background is stretched to 800 by 1200 and drawn first, so all later text is painted
        ' on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'DATI PER INTESTAZIONE-------------------------------------------------------------------------------------------
        On Error GoTo ERR_PrintPage

        Dim STRSQL5 As String = "Select * FROM DatiDDT"

        Dim command5 As OleDbCommand
        command5 = New OleDbCommand(STRSQL5, objConnection)
        Dim reader5 As OleDbDataReader
        Dim Logo5 As String
        reader5 = command5.ExecuteReader()

        ' Only the first DatiDDT row is used. If the table is empty, Read returns False, the next
        ' column access fails, and control jumps to ERR_PrintPage.
        reader5.Read()
        Logo5 = reader5(10)
        Dim NomeDitta5 As String
        Dim TipoDitta5 As String
        Dim Indirizzo5 As String
        Dim Piva5 As String
        Dim RegSa5 As String

        ' With a readable logo file, the logo fills the top left and the company lines shrink to 7
        ' point at y 111 to 151. Without one, the same five lines are drawn in 11 point bold from
        ' y 20 down in steps of 25.
        If File.Exists(Logo5) Then
            Dim logoImg As Drawing.Image = Drawing.Image.FromFile(Logo5)
            e.Graphics.DrawImage(logoImg, 40, 10, 200, 100)
            logoImg.Dispose()
            NomeDitta5 = reader5(1).ToString
            e.Graphics.DrawString(NomeDitta5, f6F7, Brushes.Black, 40, 111)
            TipoDitta5 = reader5(2).ToString & "   N° " & reader5(3).ToString()
            e.Graphics.DrawString(TipoDitta5, f6F7, Brushes.Black, 40, 121)
            Indirizzo5 = "CAP " & reader5(4).ToString() & " - " & reader5(5).ToString() & " - " & reader5(6).ToString()
            e.Graphics.DrawString(Indirizzo5, f6F7, Brushes.Black, 40, 131)
            Piva5 = "Piva " & reader5(7).ToString() & " - CF " & reader5(8).ToString()
            e.Graphics.DrawString(Piva5, f6F7, Brushes.Black, 40, 141)
            RegSa5 = "Reg. Sanità N° " & reader5(9).ToString()
            e.Graphics.DrawString(RegSa5, f6F7, Brushes.Black, 40, 151)
        Else
            NomeDitta5 = reader5(1).ToString
            e.Graphics.DrawString(NomeDitta5, f5, Brushes.Black, 40, 20)
            TipoDitta5 = reader5(2).ToString & "   N° " & reader5(3).ToString()
            e.Graphics.DrawString(TipoDitta5, f5, Brushes.Black, 40, 45)
            Indirizzo5 = "CAP " & reader5(4).ToString() & " - " & reader5(5).ToString() & " - " & reader5(6).ToString()
            e.Graphics.DrawString(Indirizzo5, f5, Brushes.Black, 40, 70)
            Piva5 = "Piva " & reader5(7).ToString() & " - CF " & reader5(8).ToString()
            e.Graphics.DrawString(Piva5, f5, Brushes.Black, 40, 95)
            RegSa5 = "Reg. Sanità N° " & reader5(9).ToString()
            e.Graphics.DrawString(RegSa5, f5, Brushes.Black, 40, 120)
        End If
        reader5.Close()

        ' The customer block sits at x 450, y 40 to 80, opposite the company header.
        sTesto = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 450, 40)

        sTesto = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 450, 60)

        sTesto = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 450, 80)

        sTesto = TextBox8.Text
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 505, 175)   'iva

        sTesto = TextBox9.Text
        e.Graphics.DrawString(sTesto, f1, Brushes.Black, 640, 175)   'codice 

        ' CDate parses the day/month/year text in the current culture. A text it cannot read
        ' raises an error and sends the page to ERR_PrintPage.
        PDATA = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)

        'SECONDA RIGA  ------------------------------------------------------------------------------

        sTesto = "DDT"
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 40, 175)

        sTesto = ComboBox7.Text
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 210, 175)

        sTesto = PDATA
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 280, 175)

        ' Shows the current page over the total, for example 2/3.
        sTesto = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 375, 175)  'numero pagina

        sTesto = "Motivo del DDT : " & TextBox23.Text
        e.Graphics.DrawString(sTesto, f3, Brushes.Black, 280, 235) 'spazio 0

        sTesto = "Vettore : " & TextBox26.Text
        e.Graphics.DrawString(sTesto, f1, Brushes.Black, 40, 205)

        sTesto = "Porto : " & TextBox25.Text
        e.Graphics.DrawString(sTesto, f1, Brushes.Black, 280, 205)

        sTesto = "Destinazione : " & TextBox24.Text
        e.Graphics.DrawString(sTesto, f1, Brushes.Black, 505, 205)

        ' Day, month and year are joined without zero padding, so day 5 of month 3 prints as 5/3/
        ' followed by the year.
        sTesto = "Inizio Trasporto : " & DateTimePicker1.Value.Date.Day.ToString & "/" & DateTimePicker1.Value.Date.Month.ToString & "/" & DateTimePicker1.Value.Date.Year.ToString
        e.Graphics.DrawString(sTesto, f1, Brushes.Black, 40, 240) 'data del trasporto

        sTesto = "Timbro e Firma"
        e.Graphics.DrawString(sTesto, f1, Brushes.Black, 390, 860)
        'FINE PRIMA PAGINA ------------------------------------------------------------------------------------------------------------------------

        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        Dim i As Integer
        ' The Y position subtracts 500 (20 rows of 25) per earlier page, so every page starts its
        ' rows at y 280. On page 2, row 20 gives 280 + 500 − 500 = 280.
        For i = STARTC To ENDC - 1
            ' Equivalent to RIGHEfatte < NumeroRighe, which skips rows whose index has already
            ' been reached on an earlier page.
            If RIGHEfatte - 1 < (NumeroRighe - 1) Then

                ' The article text is shifted left by 5 per character of the description cell as a
                ' rough right alignment. A 10-character description starts at x 410.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, f3, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length * 5), 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'Articolo

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, f3, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'Quantità

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, f3, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'Unità di Misura

                ' A value with exactly one comma already has decimals and moves 20 to the right.
                ' Otherwise ",00" is appended with no shift. "12,5" prints as is at +20, while
                ' "12" prints as "12,00".
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    COORD = 20
                    STRING1 = ""
                Else
                    COORD = 0
                    STRING1 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & STRING1, f3, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length * 5) + COORD, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'prezzo

                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    COORD = 20
                    STRING1 = ""
                Else
                    COORD = 0
                    STRING1 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & STRING1, f3, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length * 5) + COORD, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'Totale Riga

                ' Records how far printing got, so a row is not drawn twice across pages.
                RIGHEfatte = i + 1
            End If
        Next

        ' Only the last page computes and prints the totals. It scans the whole grid, not just
        ' this page's rows.
        If NumPagParziale = NumPagine Then

            Dim RTOTIMPO As Double 'ESENTE TOTALE
            Dim RTOTIMPO2 As Double '20% TOTALE
            Dim RTOTIMPO3 As Double '10% TOTALE
            Dim RTOTIMPO4 As Double '4% TOTALE
            Dim RTOTIMPO5 As Double 'ESENTE ALIQ
            Dim RTOTIMPO7 As Double '20% ALIQ
            Dim RTOTIMPO8 As Double '10% ALIQ
            Dim RTOTIMPO9 As Double '4% ALIQ
            Dim RTOTIVA As Double
            Dim RTOTPREZZO As Double
            Dim RTOTRIVA As Double
            Dim RTOTRIVA1 As Double
            Dim RTOTPREZZO1 As String
            Dim RTOTDOC As Double
            Dim RTOTDOC1 As String
            Dim RTOT1 As Object
            Dim PREZZOIMPOSTA As String


            RTOTIMPO = 0
            RTOTIMPO4 = 0
            RTOTIMPO3 = 0
            RTOTIMPO2 = 0
            RTOTIMPO5 = 0
            RTOTIMPO9 = 0
            RTOTIMPO8 = 0
            RTOTIMPO7 = 0
            RTOTDOC = 0
            RTOTPREZZO = 0 'PER TOTALE
            RTOTRIVA = 0
            RTOTIVA = 0 'PER TOTALE
            RTOTRIVA1 = 0
            RTOTDOC1 = ""
            PREZZOIMPOSTA = ""

            ' Cell 6 picks the VAT bucket. Cell 5 goes to that rate's taxable sum, and cell 7 goes
            ' to a separate per-rate sum ("0" and "Esente" share one bucket). A row with any other
            ' cell 6 value reaches only RTOTDOC here, and RTOTDOC is replaced after the loop.
            For i = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case "0"
                        RTOTIMPO = RTOTIMPO + DataGridView1.Rows(i).Cells(5).Value
                        RTOTPREZZO = RTOTPREZZO + DataGridView1.Rows(i).Cells(7).Value
                    Case "Esente"
                        RTOTIMPO = RTOTIMPO + DataGridView1.Rows(i).Cells(5).Value
                        RTOTPREZZO = RTOTPREZZO + DataGridView1.Rows(i).Cells(7).Value
                    Case "4"
                        RTOTIMPO4 = RTOTIMPO4 + DataGridView1.Rows(i).Cells(5).Value
                        RTOTRIVA = RTOTRIVA + DataGridView1.Rows(i).Cells(7).Value
                    Case "10"
                        RTOTIMPO3 = RTOTIMPO3 + DataGridView1.Rows(i).Cells(5).Value
                        RTOTIVA = RTOTIVA + DataGridView1.Rows(i).Cells(7).Value
                    Case "20"
                        RTOTIMPO2 = RTOTIMPO2 + DataGridView1.Rows(i).Cells(5).Value
                        RTOTRIVA1 = RTOTRIVA1 + DataGridView1.Rows(i).Cells(7).Value
                End Select
                RTOTDOC = RTOTDOC + DataGridView1.Rows(i).Cells(7).Value

                ' The VAT block is drawn once, when the loop reaches row ENDC − 1. On the last
                ' page ENDC is NumeroRighe, which equals the grid's row count after a reset, so at
                ' that point every row has been summed.
                If i = ENDC - 1 Then
                    ' This substring is used only to measure the width and keeps one digit after
                    ' the comma. With no comma, the whole text is kept.
                    Dim PREZZO1 As String = If(RTOTIMPO.ToString.IndexOf(",") < 0, RTOTIMPO.ToString, RTOTIMPO.ToString.Substring(0, RTOTIMPO.ToString.IndexOf(",") + 2))
                    If UBound(Split(RTOTIMPO, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If

                    e.Graphics.DrawString("Esente " & ComboBox6.Text, f3, Brushes.Black, 54, 873) 'esente
                    e.Graphics.DrawString(RTOTIMPO & STRING1, f3, Brushes.Black, 210 - Int(PREZZO1.ToString.Length * 5) + COORD, 873) 'prezzoesente
                    COORD = 0

                    ' The string is converted to a Double, which is 0 under a comma-decimal
                    ' culture. Appending ",00" then prints it as "0,00".
                    RTOTIMPO5 = "0,00"
                    e.Graphics.DrawString(RTOTIMPO5 & ",00", f3, Brushes.Black, 300 - Int(RTOTIMPO5.ToString.Length * 5) + COORD, 873) 'esente

                    Dim PREZZO9 As String = If(RTOTIMPO4.ToString.IndexOf(",") < 0, RTOTIMPO4.ToString, RTOTIMPO4.ToString.Substring(0, RTOTIMPO4.ToString.IndexOf(",") + 2))
                    If UBound(Split(RTOTIMPO4, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If
                    e.Graphics.DrawString("4%", f3, Brushes.Black, 97, 895) 'prezzoimponibilieal4
                    e.Graphics.DrawString(RTOTIMPO4 & STRING1, f3, Brushes.Black, 210 - Int(PREZZO9.ToString.Length * 5) + COORD, 895) 'prezzoimponibilieal4
                    ' Tax is the bucket's cell 5 sum minus its cell 7 sum, taken at 4% and rounded
                    ' to cents with halves away from zero. For example, 104 and 4 give 100 / 100 ×
                    ' 4 = 4.
                    RTOTIMPO9 = (RTOTIMPO4 - RTOTRIVA) / 100 * 4
                    RTOTIMPO9 = Math.Round(RTOTIMPO9, 2, MidpointRounding.AwayFromZero)
                    Dim IVA9 As String = If(RTOTIMPO9.ToString.IndexOf(",") < 0, RTOTIMPO9.ToString, RTOTIMPO9.ToString.Substring(0, RTOTIMPO9.ToString.IndexOf(",") + 2))
                    If UBound(Split(RTOTIMPO9, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If
                    e.Graphics.DrawString(RTOTIMPO9 & STRING1, f3, Brushes.Black, 300 - Int(IVA9.ToString.Length * 5) + COORD, 895) 'rivaimponibilieal4

                    Dim PREZZO3 As String = If(RTOTIMPO3.ToString.IndexOf(",") < 0, RTOTIMPO3.ToString, RTOTIMPO3.ToString.Substring(0, RTOTIMPO3.ToString.IndexOf(",") + 2))
                    If UBound(Split(RTOTIMPO3, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If
                    e.Graphics.DrawString("10%", f3, Brushes.Black, 90, 917) 'prezzoimponibilieal10
                    e.Graphics.DrawString(RTOTIMPO3 & STRING1, f3, Brushes.Black, 210 - Int(PREZZO3.ToString.Length * 5) + COORD, 917) 'prezzoimponibilieal10
                    ' Same formula at 10%. For example, 55 − 5 = 50 gives 5.
                    RTOTIMPO8 = (RTOTIMPO3 - RTOTIVA) / 100 * 10
                    RTOTIMPO8 = Math.Round(RTOTIMPO8, 2, MidpointRounding.AwayFromZero)
                    Dim IVA8 As String = If(RTOTIMPO8.ToString.IndexOf(",") < 0, RTOTIMPO8.ToString, RTOTIMPO8.ToString.Substring(0, RTOTIMPO8.ToString.IndexOf(",") + 2))
                    If UBound(Split(RTOTIMPO8, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If
                    e.Graphics.DrawString(RTOTIMPO8 & STRING1, f3, Brushes.Black, 300 - Int(IVA8.ToString.Length * 5) + COORD, 917) 'rivaimponibilieal10 

                    Dim PREZZO4 As String = If(RTOTIMPO2.ToString.IndexOf(",") < 0, RTOTIMPO2.ToString, RTOTIMPO2.ToString.Substring(0, RTOTIMPO2.ToString.IndexOf(",") + 2))
                    ' The comma test here splits the shortened measuring text rather than the full
                    ' amount. Because the shortening keeps the comma, the outcome matches the
                    ' other amounts.
                    If UBound(Split(PREZZO4, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If
                    e.Graphics.DrawString("20%", f3, Brushes.Black, 90, 939) 'prezzoimponibilieal20
                    e.Graphics.DrawString(RTOTIMPO2 & STRING1, f3, Brushes.Black, 210 - Int(PREZZO4.ToString.Length * 5) + COORD, 939) 'prezzoimponibilieal20
                    ' Same formula at 20%. Each rate's tax is rounded separately before the three
                    ' are added together.
                    RTOTIMPO7 = (RTOTIMPO2 - RTOTRIVA1) / 100 * 20
                    RTOTIMPO7 = Math.Round(RTOTIMPO7, 2, MidpointRounding.AwayFromZero)
                    Dim IVA4 As String = If(RTOTIMPO7.ToString.IndexOf(",") < 0, RTOTIMPO7.ToString, RTOTIMPO7.ToString.Substring(0, RTOTIMPO7.ToString.IndexOf(",") + 2))
                    If UBound(Split(RTOTIMPO7, ",")) = 1 Then
                        COORD = 20
                        STRING1 = ""
                    Else
                        COORD = 0
                        STRING1 = ",00"
                    End If
                    e.Graphics.DrawString(RTOTIMPO7 & STRING1, f3, Brushes.Black, 300 - Int(IVA4.ToString.Length * 5) + COORD, 939) 'rivaimponibilieal20
                End If
            Next


            ' The document total is rebuilt from the four cell 7 buckets. This drops whatever was
            ' accumulated row by row above, including rows outside the known categories.
            RTOTDOC = RTOTPREZZO + RTOTRIVA + RTOTIVA + RTOTRIVA1
            RTOTPREZZO1 = If(RTOTDOC.ToString.IndexOf(",") < 0, RTOTDOC.ToString, RTOTDOC.ToString.Substring(0, RTOTDOC.ToString.IndexOf(",") + 2))
            'totale documento 
            If UBound(Split(RTOTDOC, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(RTOTDOC & STRING1, f3, Brushes.Black, 250 - Int(RTOTPREZZO1.ToString.Length * 5) + COORD, 807) 'prezzo intero rigo totale documento 

            ' The sum of all cell 5 buckets, printed at the far left of the totals line.
            RTOT1 = RTOTIMPO + RTOTIMPO4 + RTOTIMPO3 + RTOTIMPO2
            RTOTDOC1 = If(RTOT1.ToString.IndexOf(",") < 0, RTOT1.ToString, RTOT1.ToString.Substring(0, RTOT1.ToString.IndexOf(",") + 2))
            If UBound(Split(RTOT1, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(RTOT1 & STRING1, f3, Brushes.Black, 90 - Int(RTOTDOC1.ToString.Length * 5) + COORD, 807) 'prezzoimponibile

            '*********************************************************
            Dim RTOTIMPOSTA As Double = RTOT1 - RTOTDOC + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            PREZZOIMPOSTA = If(RTOTIMPOSTA.ToString.IndexOf(",") < 0, RTOTIMPOSTA.ToString, RTOTIMPOSTA.ToString.Substring(0, RTOTIMPOSTA.ToString.IndexOf(",") + 2))
            If UBound(Split(RTOTIMPOSTA, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            ' Unlike the other amounts, the width estimate here uses the full text rather than the
            ' text shortened to one decimal.
            e.Graphics.DrawString(RTOTIMPOSTA & STRING1, f3, Brushes.Black, 700 - Int(RTOTIMPOSTA.ToString.Length * 5) + COORD, 807)

            '*********************************************************
            Dim RTOTIMPONIBILE As Double = RTOTIMPO5 + RTOTIMPO9 + RTOTIMPO8 + RTOTIMPO7

            Dim PREZZOIMPONIBILE As String = If(RTOTIMPONIBILE.ToString.IndexOf(",") < 0, RTOTIMPONIBILE.ToString, RTOTIMPONIBILE.ToString.Substring(0, RTOTIMPONIBILE.ToString.IndexOf(",") + 2))
            If UBound(Split(RTOTIMPONIBILE, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(RTOTIMPONIBILE & STRING1, f3, Brushes.Black, 595 - Int(PREZZOIMPONIBILE.ToString.Length * 5) + COORD, 840)

            '*************************************************************************
            Dim TOTALE As Object = RTOTIMPOSTA + RTOTIMPONIBILE
            ' The printed total is the first row's second cell of DataGridView3. The sum assigned
            ' just above is replaced before use.
            TOTALE = DataGridView3.Rows(0).Cells(1).Value

            If UBound(Split(TOTALE, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(TOTALE & STRING1, f3, Brushes.Black, 700 - Int(TOTALE.ToString.Length * 5) + COORD, 840)

            '*********************************************************
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & STRING1, f3, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & STRING1, f3, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                COORD = 20
                STRING1 = ""
            Else
                COORD = 0
                STRING1 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & STRING1, f3, Brushes.Black, 430, 840)
            ' Resetting the paging fields leaves them ready for the next print run.
            e.HasMorePages = False 'ultima pagina, esce
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Integer page count. Subtracting 0.01 keeps exact multiples of 20 from adding a page:
            ' 20 rows give Int(1.99) = 1, 21 rows give Int(2.04) = 2, and 0 rows give 0.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' More pages remain. The next PrintPage call continues from the current ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        'CHIUSURA CONNESSIONE A SERVER
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Normal completion also falls through to this label, so only a nonzero Err.Number triggers
' cleanup and logging.
ERR_PrintPage:

        If Err.Number Then
            ' This releases the reader and the connection that the failed page may have left open,
            ' so the next print can run a new query.
            If reader5 IsNot Nothing AndAlso Not reader5.IsClosed Then reader5.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Printing stops, and the paging fields get the same reset as after a finished print,
            ' so a retry starts from page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            'obbligo scrittura su file delle segnalazioni di errore
            Dim strLOG As String
            ' Each error appends one line, with a non-padded date and time, to Error.log next to
            ' the executable. The file is created if it does not exist.
            strLOG = Application.StartupPath + "\" + "Error.log"
            File.AppendAllText(strLOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " + _
                  "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If


    End Sub

    ''' <summary>
    ''' Setting Handled discards every typed character, so the text of ComboBox1, ComboBox2 and
    ''' ComboBox3 changes through list selection rather than typing. ComboBox1 supplies the year of
    ''' the printed document date.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
End Class
