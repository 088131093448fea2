' Prints one page of an invoice each time the print job asks for a page. It draws a background
' image and reads the invoice ID and header fields from the database. It draws the sender and
' invoice data from the form controls, then draws the slice of DataGridView1 rows that belongs to
' the current page. On the last page it also totals the amounts per VAT rate and draws the summary
' block. The paging state (STARTC, ENDC, NumPagParziale, NumPagine, RigaI, RIGHEfatte,
' NumeroRighe) lives in class fields shared across calls, so each call depends on what the
' previous one left. After the last page, or on an error, that state is reset for the next print.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. Before the first page ENDC must be 0 and NumPagParziale must be
    ''' 1, because the page slice starts at STARTC = ENDC. The final page and the error path both
    ''' restore these values.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Resume Next only covers the setup and the background image. From the invoice lookup on,
        ' errors jump to GestErr instead.
        On Error Resume Next
        Dim xx, yy As Integer                       'indici per ciclo di inizio e fine di ogni pagina
        Dim t As String
        Dim DataFattura As Date
        Dim conti As Integer                        'conta quante volte viene eseguito il ciclo FOR
        Dim Imp As String
        Dim DaSottrarre As Integer
        Dim CmdTest As New OleDb.OleDbCommand

        'Verifico se la connessione al DB è aperta
        If objConnection.State = ConnectionState.Closed Then
            ' The connection is closed at the end of each page, so every call after the first has
            ' to reopen it here.
            objConnection.Open()
        End If
        CmdTest.Connection = objConnection

        'Stampo solo con testi adattati
        DaSottrarre = 0
        Dim Fonte8 As New Font("Arial", 8)
        Dim Fonte10 As New Font("Arial", 10)
        Dim Fonte11 As New Font("Arial", 11, FontStyle.Bold)
        Dim Fonte_10 As New Font("Arial", 10)
        Dim Fonte_16 As New Font("Arial", 16, FontStyle.Bold)
        Dim Fonte7 As New Font("Arial", 7, FontStyle.Bold)
        Dim CmdOLEDB10, CmdOLEDB13 As OleDb.OleDbCommand
        Dim LetturaIntestazione, LetturaFattura As OleDb.OleDbDataReader
        Dim lngFattura As Integer
        '----------
        'Inserito per stampare intestazione LEGALE
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'Trovo il numero della fattura
        On Error GoTo GestErr
        Dim SQL, NumeroN As String
        ' The ? markers are positional in OleDb, so the two AddWithValue calls must stay in this
        ' order (number from ComboBox7, then year from ComboBox1). Only invoices with an empty
        ' Numerazione match. If no row is found, Read returns False, Item(0) raises an error, and
        ' control goes to GestErr.
        SQL = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        CmdOLEDB13 = New OleDb.OleDbCommand(SQL, objConnection)
        CmdOLEDB13.Parameters.AddWithValue("Numero", ComboBox7.Text)
        CmdOLEDB13.Parameters.AddWithValue("Anno", ComboBox1.Text)
        LetturaFattura = CmdOLEDB13.ExecuteReader()
        LetturaFattura.Read()
        lngFattura = LetturaFattura.Item(0)
        LetturaFattura.Close()

        ' The header row is read by column position (indexes 1 to 9), so the column order of
        ' IntestazioneFatturaR decides what lands in each slot. Index 0 is never printed.
        SQL = "Select * FROM IntestazioneFatturaR Where Fattura=" & lngFattura
        CmdOLEDB10 = New OleDb.OleDbCommand(SQL, objConnection)
        LetturaIntestazione = CmdOLEDB10.ExecuteReader()
        LetturaIntestazione.Read()
        NumeroN = LetturaIntestazione.Item(1).ToString
        t = NumeroN
        ' The header block sits at x=450, with lines every 20 units down from y=40. The
        ' registration line at y=100 is drawn only when column 9 is not empty.
        e.Graphics.DrawString(t, Fonte11, Brushes.Black, CInt(450) * 1, CInt(40) * 1)

        t = "Via " & LetturaIntestazione.Item(2).ToString & " N° " & LetturaIntestazione.Item(3).ToString
        e.Graphics.DrawString(t, Fonte11, Brushes.Black, CInt(450) * 1, CInt(60) * 1)
        t = "CAP " & LetturaIntestazione.Item(4).ToString & " - " & LetturaIntestazione.Item(5).ToString & " - " & LetturaIntestazione.Item(6).ToString
        e.Graphics.DrawString(t, Fonte11, Brushes.Black, CInt(450) * 1, CInt(80) * 1)

        t = LetturaIntestazione.Item(7).ToString
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(505) * 1, CInt(175) * 1)
        t = LetturaIntestazione.Item(8).ToString
        e.Graphics.DrawString(t, Fonte8, Brushes.Black, CInt(640) * 1, CInt(175) * 1)

        'Registro Sanità
        If LetturaIntestazione.Item(9).ToString <> "" Then
            t = "Reg. Sanità N° " & LetturaIntestazione.Item(9).ToString
            e.Graphics.DrawString(t, Fonte11, Brushes.Black, CInt(450) * 1, CInt(100) * 1)
        End If
        LetturaIntestazione.Close()

        'Stampo il mittente
        t = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The sender block is drawn at x=40 from the form text boxes, with lines every 25 units
        ' from y=20.
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(40) * 1, CInt(20) * 1)
        t = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(40) * 1, CInt(45) * 1)
        t = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(40) * 1, CInt(70) * 1)
        t = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(40) * 1, CInt(95) * 1)

        ' The date text is built as day/month/year from GIORNO, ComboBox9 and ComboBox1, so CDate
        ' parses it according to the current culture.
        DataFattura = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)

        t = "Fattura"
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(40) * 1, CInt(175) * 1)

        ' The suffix after the slash is dropped only when ComboBox11 holds a single space.
        If ComboBox11.Text <> " " Then
            t = TextBox24.Text & "/" & ComboBox11.Text
        Else
            t = TextBox24.Text
        End If
        ' The number is shifted left 5 units per character so that its right edge stays near
        ' x=210. For example, a 4-character number starts at 210-20 = 190.
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(210 - (TextBox24.Text.Length * 5)) * 1, CInt(175) * 1)

        t = DataFattura
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(280) * 1, CInt(175) * 1)
        ' Page counter drawn as current page / total pages, for example "2/3".
        t = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(375) * 1, CInt(175) * 1)

        t = ComboBox4.Text
        e.Graphics.DrawString(t, Fonte10, Brushes.Black, CInt(40) * 1, CInt(240) * 1)

        If TextBox23.Text <> "" Then
        End If

        Dim Visibile As Boolean = ComboBox6.Visible
        ' Picks the range of printed lines for this page. Each page continues from the previous
        ' ENDC. A page that is not the last adds RigheAssegnatePerPagina lines, and the last page
        ' ends at NumeroRighe. With 20 lines per page and 45 lines in total, the ranges are 0-20,
        ' 20-40 and 40-45.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' xx counts printed lines, not grid rows, while RigaI is the grid row. The y position is
        ' 280 + 25*(xx - (NumPagParziale-1)*RigheAssegnatePerPagina), so every page starts at
        ' y=280. For example, page 2 with 20 lines per page and xx=20 gives y=280.
        For xx = STARTC To ENDC - 1

            ' Once RIGHEfatte reaches NumeroRighe nothing more is drawn, but RigaI still advances
            ' for each remaining slot of the loop.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, Fonte10, Brushes.Black, CInt(40) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)
                ' A description shorter than 35 characters fits on one printed line, so the row
                ' uses exactly one slot.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, Fonte10, Brushes.Black, CInt(148) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)

                    ' Split on the comma gives UBound 1 when the amount has a decimal part. That
                    ' text is printed as it is and shifted right by 20. Otherwise ",00" is
                    ' appended with no shift. For example, "12,5" lands at 580-20+20 = 580, and
                    ' "12" becomes "12,00" at 580-10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        DaSottrarre = 20
                        Imp = ""
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Imp, Fonte10, Brushes.Black, CInt(580 - ((Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        DaSottrarre = 20
                        Imp = ""
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Imp, Fonte10, Brushes.Black, CInt(700 - ((Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)

                    RIGHEfatte = RIGHEfatte + 1
                Else 'se la riga riempie
                    ' Each full 35-character chunk advances the loop variable xx, so later rows
                    ' move down and the outer For skips the slots this row used. The last, partial
                    ' chunk does not advance xx. When the length is an exact multiple of 35, the
                    ' last chunk is empty.
                    Dim RigheStringa, xc, Posc As Integer
                    ' A description of 35 characters or more is cut into 35-character chunks. For
                    ' example, 50 characters gives Int(50/35)+1 = 2 chunks: characters 0-34, then
                    ' the remaining 15 (Posc = 50-35).
                    RigheStringa = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    Posc = 0
                    For xc = 0 To RigheStringa - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= (xc + 1) * 35 Then
                            Posc = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * xc, Posc), Fonte10, Brushes.Black, CInt(148) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)
                            xx = xx + 1
                        Else
                            Posc = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (xc * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * xc, Posc), Fonte10, Brushes.Black, CInt(148) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)
                        End If

                    Next
                    ' Adds the same chunk count that is used when NumeroRighe is computed after
                    ' the last page, so RIGHEfatte and NumeroRighe stay in step.
                    RIGHEfatte = RIGHEfatte + RigheStringa

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        DaSottrarre = 20
                        Imp = ""
                    Else

                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    ' xx has already been advanced past the full chunks, so the amounts of a
                    ' wrapped row are printed on its last line.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Imp, Fonte10, Brushes.Black, CInt(580 - ((Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        DaSottrarre = 20
                        Imp = ""
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Imp, Fonte10, Brushes.Black, CInt(700 - ((Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)

                End If

                ' Columns 0 and 1 are printed together and right-aligned near x=460 by the length
                ' of column 1. For a wrapped row they also land on its last line.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, Fonte10, Brushes.Black, CInt(460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5)) * 1, CInt(280 + xx * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25) * 1)

            End If
            ' RigaI moves to the next grid row once per loop pass. A wrapped row still uses one
            ' pass, because its extra slots were skipped by advancing xx.
            RigaI = RigaI + 1

        Next xx

        'STAMPO IVA MA SOLO ULTIMA PAGINA
        If NumPagParziale = NumPagine Then
            ' Four buckets, one per VAT rate FIVA1 to FIVA4. SuImp holds the column 5 totals and
            ' SuAli holds the column 7 totals.
            Dim SuAli1, SuAli2, SuAli3, SuAli4 As Double
            Dim SuImp1, SuImp2, SuImp3, SuImp4 As Double
            Dim SuIva1, SuIva2, SuIva3, SuIva4 As Double
            Dim SuImponib As Double, Imponib As Object
            Dim Iva3, Ivat, RF1 As String
            Dim Raf1 As Double
            Dim TempString As Double, Arrotondamento As Object
            Dim SuImponibile, TotRiep As String

            SuImp1 = 0 : SuImp2 = 0 : SuImp3 = 0 : SuImp4 = 0
            SuIva1 = 0 : SuIva2 = 0 : SuIva3 = 0 : SuIva4 = 0
            SuImponib = 0 : SuAli1 = 0 : SuAli2 = 0 : SuAli3 = 0 : SuAli4 = 0
            SuImponibile = "" : RF1 = ""

            Dim Tal, Tal2 As String
            ' Walks every grid row, not just this page's rows. Column 6 is compared as text
            ' against the four rates. Select Case takes the first match, so if two rates are equal
            ' their rows all go to the earlier bucket. Rows with any other rate are left out of
            ' the buckets.
            For yy = 0 To DataGridView1.RowCount - 1
                'RIFERIMENTO PER ALICUOTE IMPONIBILI
                Select Case DataGridView1.Rows(yy).Cells(6).Value.ToString
                    Case FIVA1
                        SuImp1 = SuImp1 + DataGridView1.Rows(yy).Cells(5).Value

                        SuAli1 = SuAli1 + DataGridView1.Rows(yy).Cells(7).Value
                    Case FIVA2

                        SuImp2 = SuImp2 + DataGridView1.Rows(yy).Cells(5).Value

                        SuAli2 = SuAli2 + DataGridView1.Rows(yy).Cells(7).Value
                    Case FIVA3

                        SuImp3 = SuImp3 + DataGridView1.Rows(yy).Cells(5).Value

                        SuAli3 = SuAli3 + DataGridView1.Rows(yy).Cells(7).Value
                    Case FIVA4

                        SuImp4 = SuImp4 + DataGridView1.Rows(yy).Cells(5).Value

                        SuAli4 = SuAli4 + DataGridView1.Rows(yy).Cells(7).Value
                End Select
                SuImponib = SuImponib + DataGridView1.Rows(yy).Cells(7).Value

                ' The rate summary is drawn only on the final pass, when all sums are complete.
                ' With an empty grid the loop does not run and no rate lines are printed.
                If yy = DataGridView1.RowCount - 1 Then

                    ' Tal is the amount text up to one digit after the comma. For example, 12.5
                    ' gives "12,5", the comma is second to last, and "0" is appended to print
                    ' "12,50". With no comma, Tal is the whole text and
                    ' ",00" is appended. All of this relies on the current culture writing a
                    ' decimal comma.
                    Tal = If(SuImp1.ToString.IndexOf(",") < 0, SuImp1.ToString, SuImp1.ToString.Substring(0, SuImp1.ToString.IndexOf(",") + 2))
                    ' Pads the text to two decimals and aligns it on Tal. For example, 100.25
                    ' gives "100,25", Tal "100,2", x = 210-25+10 = 195. The value 100.5 gives
                    ' "100,5" plus "0", also at x=195. The value 100 gives "100" plus ",00", at x
                    ' = 210-15 = 195. All three line up.
                    If UBound(Split(SuImp1, ",")) = 1 Then
                        If SuImp1.ToString.LastIndexOf(",") = SuImp1.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Tal.LastIndexOf(",") = Tal.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If

                    ' The first rate is labelled with the ComboBox6 text. Its tax is not computed:
                    ' SuIva1 is set to zero, and zero followed by ",00" is printed.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Fonte10, Brushes.Black, 54 * 1, CInt(873) * 1)

                    'STAMPO IVA
                    e.Graphics.DrawString(SuImp1 & Imp, Fonte10, Brushes.Black, CInt(210 - ((Int(Tal.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(873) * 1)
                    DaSottrarre = 0
                    SuIva1 = "0,00"
                    e.Graphics.DrawString(SuIva1 & ",00", Fonte10, Brushes.Black, CInt(300 - ((Int(SuIva1.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(873) * 1)

                    Tal = If(SuImp2.ToString.IndexOf(",") < 0, SuImp2.ToString, SuImp2.ToString.Substring(0, SuImp2.ToString.IndexOf(",") + 2))
                    If UBound(Split(SuImp2, ",")) = 1 Then
                        If SuImp2.ToString.LastIndexOf(",") = SuImp2.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Tal.LastIndexOf(",") = Tal.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", Fonte10, Brushes.Black, CInt(97) * 1, CInt(895) * 1)

                    e.Graphics.DrawString(SuImp2 & Imp, Fonte10, Brushes.Black, CInt(210 - ((Int(Tal.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(895) * 1)
                    ' Tax = (taxable - column 7 total) / 100 * rate, rounded to cents with halves
                    ' away from zero. For example, 120 taxable, 20 in column 7 and a rate of 22
                    ' give 22, which is printed as "22,00" at x = 300-10 = 290.
                    SuIva2 = (SuImp2 - SuAli2) / 100 * FIVA2
                    SuIva2 = System.Math.Round(SuIva2, 2, System.MidpointRounding.AwayFromZero)
                    Ivat = If(SuIva2.ToString.IndexOf(",") < 0, SuIva2.ToString, SuIva2.ToString.Substring(0, SuIva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(SuIva2, ",")) = 1 Then
                        If SuIva2.ToString.LastIndexOf(",") = SuIva2.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Ivat.LastIndexOf(",") = Ivat.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(SuIva2 & Imp, Fonte10, Brushes.Black, CInt(300 - ((Int(Ivat.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(895) * 1)

                    Tal = If(SuImp3.ToString.IndexOf(",") < 0, SuImp3.ToString, SuImp3.ToString.Substring(0, SuImp3.ToString.IndexOf(",") + 2))
                    If UBound(Split(SuImp3, ",")) = 1 Then
                        If SuImp3.ToString.LastIndexOf(",") = SuImp3.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Tal.LastIndexOf(",") = Tal.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", Fonte10, Brushes.Black, CInt(90) * 1, CInt(917) * 1)

                    e.Graphics.DrawString(SuImp3 & Imp, Fonte10, Brushes.Black, CInt(210 - ((Int(Tal.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(917) * 1)
                    ' The same tax formula and rounding as the second rate, printed on the y=917
                    ' line.
                    SuIva3 = (SuImp3 - SuAli3) / 100 * FIVA3
                    SuIva3 = System.Math.Round(SuIva3, 2, System.MidpointRounding.AwayFromZero)
                    Iva3 = If(SuIva3.ToString.IndexOf(",") < 0, SuIva3.ToString, SuIva3.ToString.Substring(0, SuIva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(SuIva3, ",")) = 1 Then
                        If SuIva3.ToString.LastIndexOf(",") = SuIva3.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Iva3.LastIndexOf(",") = Iva3.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(SuIva3 & Imp, Fonte10, Brushes.Black, CInt(300 - ((Int(Iva3.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(917) * 1)

                    Tal = If(SuImp4.ToString.IndexOf(",") < 0, SuImp4.ToString, SuImp4.ToString.Substring(0, SuImp4.ToString.IndexOf(",") + 2))
                    ' Here the comma test runs on Tal. Tal keeps the comma whenever SuImp4 has
                    ' one, so the branch taken matches the other rates.
                    If UBound(Split(Tal, ",")) = 1 Then
                        If SuImp4.ToString.LastIndexOf(",") = SuImp4.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Tal.LastIndexOf(",") = Tal.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", Fonte10, Brushes.Black, CInt(90) * 1, CInt(939) * 1)

                    e.Graphics.DrawString(SuImp4 & Imp, Fonte10, Brushes.Black, CInt(210 - ((Int(Tal.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(939) * 1)
                    ' Same tax formula for the fourth rate. Tal2 provides the alignment length for
                    ' the y=939 line.
                    SuIva4 = (SuImp4 - SuAli4) / 100 * FIVA4
                    SuIva4 = System.Math.Round(SuIva4, 2, System.MidpointRounding.AwayFromZero)
                    Tal2 = If(SuIva4.ToString.IndexOf(",") < 0, SuIva4.ToString, SuIva4.ToString.Substring(0, SuIva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(SuIva4, ",")) = 1 Then
                        If SuIva4.ToString.LastIndexOf(",") = SuIva4.ToString.Length - 2 Then
                            DaSottrarre = 10
                            Imp = "0"
                        ElseIf Tal2.LastIndexOf(",") = Tal2.Length - 1 Then
                            DaSottrarre = 20
                            Imp = "00"
                        Else
                            DaSottrarre = 10
                            Imp = ""
                        End If
                    Else
                        DaSottrarre = 0
                        Imp = ",00"
                    End If
                    e.Graphics.DrawString(SuIva4 & Imp, Fonte10, Brushes.Black, CInt(300 - ((Int(Tal2.ToString.Length)) * 5) + DaSottrarre) * 1, CInt(939) * 1)

                End If


            Next
            ' Replaces the per-row running total with the sum of the four column 7 buckets, then
            ' draws it right-aligned near x=250 on the y=807 line.
            SuImponib = SuAli1 + SuAli2 + SuAli3 + SuAli4
            Dim TempImp As String
            TempImp = If(SuImponib.ToString.IndexOf(",") < 0, SuImponib.ToString, SuImponib.ToString.Substring(0, SuImponib.ToString.IndexOf(",") + 2))
            If UBound(Split(SuImponib, ",")) = 1 Then
                If SuImponib.ToString.LastIndexOf(",") = SuImponib.ToString.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf TempImp.LastIndexOf(",") = TempImp.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    DaSottrarre = 10
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(SuImponib & (Imp), Fonte10, Brushes.Black, CInt(250 - (Int(TempImp.ToString.Length) * 5) + DaSottrarre) * 1, CInt(807) * 1)

            ' Total taxable over the four rates, held in an Object, drawn near x=90 on the y=807
            ' line.
            Imponib = SuImp1 + SuImp2 + SuImp3 + SuImp4
            SuImponibile = If(Imponib.ToString.IndexOf(",") < 0, Imponib.ToString, Imponib.ToString.Substring(0, Imponib.ToString.IndexOf(",") + 2))
            If UBound(Split(Imponib, ",")) = 1 Then
                If Imponib.ToString.LastIndexOf(",") = Imponib.ToString.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf SuImponibile.LastIndexOf(",") = SuImponibile.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    DaSottrarre = 10
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(Imponib & (Imp), Fonte10, Brushes.Black, CInt(90) - (Int(SuImponibile.ToString.Length) * 5) + DaSottrarre, CInt(807) * 1)

            ' Blank text boxes count as 0, and "* 1" converts the typed text to a number using the
            ' current culture. For example, a taxable total of 500, a column 7 total of 100, and
            ' boxes holding 10, blank and 5 give 415.
            Raf1 = CDbl(Imponib - SuImponib + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1))
            RF1 = If(Raf1.ToString.IndexOf(",") < 0, Raf1.ToString, Raf1.ToString.Substring(0, Raf1.ToString.IndexOf(",") + 2))
            If UBound(Split(Raf1, ",")) = 1 Then
                If Raf1.ToString.LastIndexOf(",") = Raf1.ToString.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf RF1.LastIndexOf(",") = RF1.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    DaSottrarre = 10
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(Raf1 & (Imp), Fonte10, Brushes.Black, CInt(700 - (Int(Raf1.ToString.Length) * 5) + DaSottrarre) * 1, CInt(807) * 1)

            ' Sum of the four rounded tax amounts, right-aligned near x=595 on the y=840 line.
            TempString = SuIva1 + SuIva2 + SuIva3 + SuIva4
            TotRiep = If(TempString.ToString.IndexOf(",") < 0, TempString.ToString, TempString.ToString.Substring(0, TempString.ToString.IndexOf(",") + 2))
            If UBound(Split(TempString, ",")) = 1 Then
                If TempString.ToString.LastIndexOf(",") = TempString.ToString.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf TotRiep.LastIndexOf(",") = TotRiep.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    DaSottrarre = 10
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(TempString & Imp, Fonte10, Brushes.Black, CInt(595 - (Int(TotRiep.ToString.Length) * 5) + DaSottrarre) * 1, CInt(840) * 1)

            Arrotondamento = Raf1 + TempString
            ' The value printed in this slot is read from DataGridView3, first row, second column.
            Arrotondamento = DataGridView3.Item(1, 0).Value
            If UBound(Split(Arrotondamento, ",")) = 1 Then
                DaSottrarre = 20
                Imp = ""
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(Arrotondamento & Imp, Fonte10, Brushes.Black, CInt(700 - (Int(Arrotondamento.ToString.Length) * 5) + DaSottrarre) * 1, CInt(840) * 1)

            ' The three text boxes are printed as typed at fixed x positions (100, 250, 430), with
            ' only zeros appended to complete two decimals. DaSottrarre does not affect their
            ' position.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Imp, Fonte10, Brushes.Black, CInt(100) * 1, CInt(840) * 1)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Imp, Fonte10, Brushes.Black, CInt(250) * 1, CInt(840) * 1)


            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    DaSottrarre = 10
                    Imp = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    DaSottrarre = 20
                    Imp = "00"
                Else
                    Imp = ""
                End If
            Else
                DaSottrarre = 0
                Imp = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Imp, Fonte10, Brushes.Black, CInt(430) * 1, CInt(840) * 1)
            ' Last page: ends the job and resets the paging state so that the next print starts
            ' from the first grid row.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For conti = 0 To DataGridView1.Rows.Count - 1

                ' Each grid row counts Int(length/35)+1 printed lines, the same chunk count the
                ' wrapping loop uses.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(conti).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Pages are rounded up, and the -0.01 keeps exact multiples from adding a page. With
            ' 20 lines per page, 40 lines give Int(2.99) = 2 pages and 41 lines give Int(3.04) =
            ' 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
            RigaI = 0


        Else
            ' Not the last page: ENDC is kept, so the next call starts its slice where this one
            ' ended, and the page number moves on.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed after every page and reopened at the start of the next one. An
        ' error jumps past this close, and the readers and the connection are then closed after
        ' GestErr.
        If objConnection.State = ConnectionState.Open Then
            'Chiudo la connessione al DB
            objConnection.Close()
        End If

GestErr:
        If Err.Number <> 0 Then
            ' On an error the paging state goes back to its start values, so a new print begins at
            ' the first page and the first row. A message is shown, and one line with the error
            ' number and description is appended to Error.log in the application's startup folder.
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        ' Each reader is checked for Nothing because an error can happen before it is assigned. A
        ' reader is closed here only if an error skipped its normal Close.
        If Not LetturaFattura Is Nothing AndAlso Not LetturaFattura.IsClosed Then LetturaFattura.Close()
        If Not LetturaIntestazione Is Nothing AndAlso Not LetturaIntestazione.IsClosed Then LetturaIntestazione.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The fonts are created anew on every call, so they are disposed at the end of every page,
        ' on both the normal and the error path.
        Fonte8.Dispose()
        Fonte10.Dispose()
        Fonte11.Dispose()
        Fonte_10.Dispose()
        Fonte_16.Dispose()
        Fonte7.Dispose()

    End Sub

End Class
