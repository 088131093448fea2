' Prints an invoice one sheet per call of the PrintPage handler, using the form's controls, two
' database tables and the rows of DataGridView1. Each call draws a background image, then a
' customer block read by invoice number and year, then header and invoice data from text boxes and
' combo boxes, then a window of item lines; the last sheet adds per-rate taxable and tax amounts
' and the grand totals. Paging uses counters that persist between calls (STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte, RigaI): they must be set before the first
' sheet, move forward as each sheet is drawn, and are reset after the last sheet or after an
' error. Amounts are right-aligned by estimating 5 units per character, and missing decimal zeros
' are added by looking for a comma in their text.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per sheet for as long as HasMorePages is left True. The grid lines for this sheet
    ''' are chosen from the STARTC and ENDC values left by the previous call, so within one job the
    ''' calls must come in page order.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo below, errors are skipped silently, so a failed connection open
        ' or a missing background image does not stop the sheet.
        On Error Resume Next
        Dim Cmd5 As New MySqlCommand

        ' The connection is closed again at the end of each sheet, so every page reopens it here.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Cmd5.Connection = objConnection
        Dim decade As Integer = 0
        Dim lineawect As String
        Dim fnt8 As New Font("Arial", 8)
        Dim fnt10 As New Font("Arial", 10)
        Dim fnt11gr As New Font("Arial", 11, FontStyle.Bold)
        Dim fnt10gr As New Font("Arial", 10)
        Dim fnt16gr As New Font("Arial", 16, FontStyle.Bold)
        Dim fnt7gr As New Font("Arial", 7, FontStyle.Bold)
        Dim CMDTest As MySqlCommand
        Dim DRTest As MySqlDataReader
        Dim Strsql, Frase As String
        Dim IDFatturaR As Integer
        Dim riga, x As Integer
        ' The background form is drawn first so that all text lands on top of it; it fills 800 by
        ' 1200 page units from the top-left corner.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        On Error GoTo ErrorHandler
        Dim TOTPC1, TOTPC2, TOTPC3, TOTPC4 As Double
        Dim PAPC2, PAPC3, PAPC4 As String
        Dim TOTIMP1, TOTIMP2, TOTIMP3, TOTIMP4 As Double
        Dim PIMP1, PIMP2, PIMP3, PIMP4 As String
        Dim IMP1, IMP2, IMP3, IMP4 As Double
        Dim TOTTOT, TOTNETTO, TOTIMPOSTE As Double
        Dim PTOTIVA, PTOTIMPONIBILE, PTOTNETTO, PTOTIMPOSTE As String
        Dim TOTFATTURA, TOTIMPONIBILE

        ' Only rows whose Numerazione is empty match; the number comes from ComboBox7 and the year
        ' from ComboBox1.
        Strsql = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        CMDTest = New MySqlCommand(Strsql, objConnection)
        CMDTest.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        CMDTest.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        DRTest = CMDTest.ExecuteReader()
        ' Only the first matching row is used. If there is none, reading column 0 raises an error
        ' and jumps to the handler, so nothing after this point is drawn.
        DRTest.Read()
        IDFatturaR = DRTest(0)
        ' The reader is closed before the next query because a MySQL connection serves only one
        ' open reader at a time.
        DRTest.Close()

        ' The ID is an Integer, so concatenating it puts a plain number into the SQL text.
        Strsql = "Select * FROM IntestazioneFatturaR Where Fattura=" & IDFatturaR
        CMDTest = New MySqlCommand(Strsql, objConnection)
        DRTest = CMDTest.ExecuteReader()
        DRTest.Read()

        ' Columns are read by position, so the drawn block follows the column order of
        ' IntestazioneFatturaR; columns 1 to 6 fill three bold lines at x 450, y 40 to 80.
        Frase = DRTest(1).ToString
        e.Graphics.DrawString(Frase, fnt11gr, Brushes.Black, 450, 40)
        Frase = "Via " + DRTest(2).ToString + " N° " + DRTest(3).ToString
        e.Graphics.DrawString(Frase, fnt11gr, Brushes.Black, 450, 60)
        Frase = "CAP " + DRTest(4).ToString + " - " + DRTest(5).ToString + " - " + DRTest(6).ToString 'Cap - Città - Prov
        e.Graphics.DrawString(Frase, fnt11gr, Brushes.Black, 450, 80)
        Frase = DRTest(7).ToString 'stampa IVA_Cliente
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 505, 175)
        Frase = DRTest(8).ToString 'stampa Cod_fiscale
        e.Graphics.DrawString(Frase, fnt8, Brushes.Black, 640, 175)
        ' The registration line is drawn only when column 9 has text; otherwise y 100 stays blank.
        If DRTest(9).ToString <> "" Then
            Frase = "Reg. Sanità N° " + DRTest(9).ToString 'stampa Reg_sanita
            e.Graphics.DrawString(Frase, fnt11gr, Brushes.Black, 450, 100)
        End If
        DRTest.Close()

        'INTESTAZIONE
        Frase = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        ' Four lines at x 40, spaced 25 units apart, built from text boxes; an empty box leaves
        ' only its separators.
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 40, 20)
        Frase = TextBox4.Text + "   " + "N° " + TextBox5.Text
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 40, 45)
        Frase = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 40, 70)
        Frase = "Piva " + TextBox8.Text + " - " + "CF " + TextBox9.Text
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 40, 95)

        'DATI FATRURA
        Dim DataFattura As Date
        ' The day/month/year string is converted to Date using the current culture, so the field
        ' order it accepts follows that culture; text that cannot be converted raises an error and
        ' goes to the handler.
        DataFattura = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Frase = "Fattura"
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 40, 175)
        ' Only a combo text of exactly one space drops the suffix; an empty text still gives
        ' "number/".
        If ComboBox10.Text <> " " Then
            Frase = TextBox24.Text + "/" + ComboBox10.Text
        Else
            Frase = TextBox24.Text
        End If
        ' Right-alignment by estimated width at 5 units per character. Example: number "123"
        ' starts at 210 - 15 = 195, so its end stays near 210.
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 210 - (TextBox24.Text.Length * 5), 175)
        Frase = DataFattura
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 280, 175)
        ' Current sheet over total, both counters kept between calls.
        Frase = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 375, 175)

        'PAGAMENTO
        Frase = ComboBox4.Text
        e.Graphics.DrawString(Frase, fnt10, Brushes.Black, 40, 240)

        'NOTE DI CODA
        If TextBox23.Text <> "" Then
        End If

        If ComboBox6.Visible = True Then
        End If

        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' riga counts print lines, while RigaI is the grid row and moves on by one per pass. The
        ' wrap loop below also advances riga, so the For skips the slots a long description uses.
        For riga = STARTC To ENDC - 1
            ' Stops drawing once RIGHEfatte, the print lines already drawn, reaches NumeroRighe;
            ' RigaI still advances.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' Each line sits 25 units below 280, minus the lines of earlier sheets. Example
                ' with 20 lines per sheet: riga 20 on sheet 2 gives 280 + 500 - 500 = 280, the top
                ' of the body.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, fnt10, Brushes.Black, 40, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                ' Descriptions under 35 characters take one line; longer ones go to the wrap
                ' branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then

                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, fnt10, Brushes.Black, 148, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' Exactly one comma means the value already has decimals, so it is drawn as is
                    ' and shifted 20 units right; otherwise ",00" is appended. Example: "12,5" is
                    ' drawn at 580 - 20 + 20 = 580, and "12" becomes "12,00" at 580 - 10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        decade = 20
                        lineawect = ""
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If

                    ' The width estimate uses the length before the suffix is appended.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & lineawect, fnt10, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + decade, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        decade = 20
                        lineawect = ""
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If

                    ' Same rule as the previous column, with the right edge near 700.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & lineawect, fnt10, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + decade, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    Dim Righerestanti, Vettoreultimorigo As Integer
                    ' Example: an 80-character description gives Int(80/35) + 1 = 3 lines, drawn
                    ' as 35, 35 and 10 characters.
                    Righerestanti = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    Vettoreultimorigo = 0
                    For x = 0 To Righerestanti - 1
                        ' Every chunk except the last is 35 characters and moves riga down one
                        ' slot. The last chunk stays on the current slot, so the amounts and codes
                        ' below print on the line of the final chunk.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > ((x + 1) * 35) Then
                            Vettoreultimorigo = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * x, Vettoreultimorigo), fnt10, Brushes.Black, 148, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            riga = riga + 1
                        Else
                            Vettoreultimorigo = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (x * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * x, Vettoreultimorigo), fnt10, Brushes.Black, 148, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next
                    ' RIGHEfatte grows by the same Int(length/35)+1 count that builds NumeroRighe,
                    ' which keeps the two in step.
                    RIGHEfatte = RIGHEfatte + Righerestanti

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        decade = 20
                        lineawect = ""
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & lineawect, fnt10, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + decade, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        decade = 20
                        lineawect = ""
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & lineawect, fnt10, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + decade, 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If
                ' Cells 0 and 1 are joined with a space and right-aligned against x 460 using only
                ' the length of cell 1.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, fnt10, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (riga * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
            End If
            RigaI = RigaI + 1
        Next

        'CALCOLO SE SONO NELL'ULTIMO FOGLio
        If NumPagParziale = NumPagine Then

            TOTIMP1 = 0
            TOTIMP2 = 0
            TOTIMP3 = 0
            TOTIMP4 = 0
            TOTPC1 = 0
            TOTPC2 = 0
            TOTPC3 = 0
            TOTPC4 = 0
            TOTTOT = 0
            IMP1 = 0
            IMP2 = 0
            IMP3 = 0
            IMP4 = 0
            PTOTIMPONIBILE = ""
            PTOTNETTO = ""

            For riga = 0 To DataGridView1.RowCount - 1
                ' The rate text in cell 6 picks the bucket: cell 5 goes to that rate's taxable
                ' total and cell 7 to its tax sum. If two FIVA values are equal, the first Case
                ' wins; a rate that matches none adds only to TOTTOT, which is rebuilt below.
                Select Case DataGridView1.Rows(riga).Cells(6).Value.ToString
                    Case FIVA1
                        TOTIMP1 = TOTIMP1 + DataGridView1.Rows(riga).Cells(5).Value
                        IMP1 = IMP1 + DataGridView1.Rows(riga).Cells(7).Value
                    Case FIVA2
                        TOTIMP2 = TOTIMP2 + DataGridView1.Rows(riga).Cells(5).Value
                        IMP2 = IMP2 + DataGridView1.Rows(riga).Cells(7).Value
                    Case FIVA3
                        TOTIMP3 = TOTIMP3 + DataGridView1.Rows(riga).Cells(5).Value
                        IMP3 = IMP3 + DataGridView1.Rows(riga).Cells(7).Value
                    Case FIVA4
                        TOTIMP4 = TOTIMP4 + DataGridView1.Rows(riga).Cells(5).Value
                        IMP4 = IMP4 + DataGridView1.Rows(riga).Cells(7).Value
                End Select
                TOTTOT = TOTTOT + DataGridView1.Rows(riga).Cells(7).Value
                ' The per-rate lines are drawn once, during the pass over the last row. With no
                ' rows the loop body never runs, and only the grand totals below are drawn.
                If riga = DataGridView1.RowCount - 1 Then
                    ' PIMP1 is the text cut one digit after the comma and is used only to estimate
                    ' width. Example: 123,456 gives "123,4".
                    PIMP1 = If(TOTIMP1.ToString.IndexOf(",") < 0, TOTIMP1.ToString, TOTIMP1.ToString.Substring(0, TOTIMP1.ToString.IndexOf(",") + 2))
                    ' One decimal digit gets "0" and a 10-unit shift, two or more decimal digits
                    ' keep their text with the same shift, and no comma gets ",00". Example: 100,5
                    ' is drawn as "100,50" at 210 - 25 + 10 = 195. The comma tests match only when
                    ' the current culture writes decimals with a comma; otherwise every value
                    ' takes the ",00" branch.
                    If UBound(Split(TOTIMP1, ",")) = 1 Then
                        If TOTIMP1.ToString.LastIndexOf(",") = TOTIMP1.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PIMP1.LastIndexOf(",") = PIMP1.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If

                    ' The rate 1 label also carries ComboBox6's text.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, fnt10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TOTIMP1 & lineawect, fnt10, Brushes.Black, 210 - (Int(PIMP1.ToString.Length) * 5) + decade, 873)
                    decade = 0

                    ' Rate 1 gets no computed tax: the zero is printed with ",00" appended and
                    ' still feeds TOTIMPOSTE.
                    TOTPC1 = "0,00"
                    e.Graphics.DrawString(TOTPC1 & ",00", fnt10, Brushes.Black, 300 - (Int(TOTPC1.ToString.Length) * 5) + decade, 873)

                    PIMP2 = If(TOTIMP2.ToString.IndexOf(",") < 0, TOTIMP2.ToString, TOTIMP2.ToString.Substring(0, TOTIMP2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTIMP2, ",")) = 1 Then
                        If TOTIMP2.ToString.LastIndexOf(",") = TOTIMP2.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PIMP2.LastIndexOf(",") = PIMP2.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If

                    ' Rates 2 to 4 use the same layout, each 22 units lower (y 895, 917, 939).
                    e.Graphics.DrawString(FIVA2 & "%", fnt10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TOTIMP2 & lineawect, fnt10, Brushes.Black, 210 - (Int(PIMP2.ToString.Length) * 5) + decade, 895)

                    ' Tax is charged on the cell-5 total minus the cell-7 sum. Example: TOTIMP2
                    ' 122, IMP2 22 and FIVA2 22 give 100 / 100 * 22 = 22.
                    TOTPC2 = (TOTIMP2 - IMP2) / 100 * FIVA2
                    ' AwayFromZero rounds half-cent midpoints away from zero instead of using the
                    ' to-even default of Math.Round.
                    TOTPC2 = Math.Round(TOTPC2, 2, MidpointRounding.AwayFromZero)
                    PAPC2 = If(TOTPC2.ToString.IndexOf(",") < 0, TOTPC2.ToString, TOTPC2.ToString.Substring(0, TOTPC2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTPC2, ",")) = 1 Then
                        If TOTPC2.ToString.LastIndexOf(",") = TOTPC2.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PAPC2.LastIndexOf(",") = PAPC2.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If
                    e.Graphics.DrawString(TOTPC2 & lineawect, fnt10, Brushes.Black, 300 - (Int(PAPC2.ToString.Length) * 5) + decade, 895)

                    PIMP3 = If(TOTIMP3.ToString.IndexOf(",") < 0, TOTIMP3.ToString, TOTIMP3.ToString.Substring(0, TOTIMP3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTIMP3, ",")) = 1 Then
                        If TOTIMP3.ToString.LastIndexOf(",") = TOTIMP3.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PIMP3.LastIndexOf(",") = PIMP3.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", fnt10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TOTIMP3 & lineawect, fnt10, Brushes.Black, 210 - (Int(PIMP3.ToString.Length) * 5) + decade, 917)

                    TOTPC3 = (TOTIMP3 - IMP3) / 100 * FIVA3
                    TOTPC3 = Math.Round(TOTPC3, 2, MidpointRounding.AwayFromZero)
                    PAPC3 = If(TOTPC3.ToString.IndexOf(",") < 0, TOTPC3.ToString, TOTPC3.ToString.Substring(0, TOTPC3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTPC3, ",")) = 1 Then
                        If TOTPC3.ToString.LastIndexOf(",") = TOTPC3.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PAPC3.LastIndexOf(",") = PAPC3.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If
                    e.Graphics.DrawString(TOTPC3 & lineawect, fnt10, Brushes.Black, 300 - (Int(PAPC3.ToString.Length) * 5) + decade, 917)

                    PIMP4 = If(TOTIMP4.ToString.IndexOf(",") < 0, TOTIMP4.ToString, TOTIMP4.ToString.Substring(0, TOTIMP4.ToString.IndexOf(",") + 2))
                    If UBound(Split(PIMP4, ",")) = 1 Then
                        If TOTIMP4.ToString.LastIndexOf(",") = TOTIMP4.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PIMP4.LastIndexOf(",") = PIMP4.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", fnt10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TOTIMP4 & lineawect, fnt10, Brushes.Black, 210 - (Int(PIMP4.ToString.Length) * 5) + decade, 939)

                    TOTPC4 = (TOTIMP4 - IMP4) / 100 * FIVA4
                    TOTPC4 = Math.Round(TOTPC4, 2, MidpointRounding.AwayFromZero)
                    PAPC4 = If(TOTPC4.ToString.IndexOf(",") < 0, TOTPC4.ToString, TOTPC4.ToString.Substring(0, TOTPC4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTPC4, ",")) = 1 Then
                        If TOTPC4.ToString.LastIndexOf(",") = TOTPC4.ToString.Length - 2 Then
                            decade = 10
                            lineawect = "0"
                        ElseIf PAPC4.LastIndexOf(",") = PAPC4.Length - 1 Then
                            decade = 20
                            lineawect = "00"
                        Else
                            decade = 10
                            lineawect = ""
                        End If
                    Else
                        decade = 0
                        lineawect = ",00"
                    End If
                    e.Graphics.DrawString(TOTPC4 & lineawect, fnt10, Brushes.Black, 300 - (Int(PAPC4.ToString.Length) * 5) + decade, 939)
                End If
            Next
            ' TOTTOT is rebuilt here from the four rate buckets, so rows whose rate matched no
            ' FIVA value drop out of it.
            TOTTOT = IMP1 + IMP2 + IMP3 + IMP4
            PTOTIVA = If(TOTTOT.ToString.IndexOf(",") < 0, TOTTOT.ToString, TOTTOT.ToString.Substring(0, TOTTOT.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTTOT, ",")) = 1 Then
                If TOTTOT.ToString.LastIndexOf(",") = TOTTOT.ToString.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf PTOTIVA.LastIndexOf(",") = PTOTIVA.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    decade = 10
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If
            e.Graphics.DrawString(TOTTOT & lineawect, fnt10, Brushes.Black, 250 - (Int(PTOTIVA.ToString.Length) * 5) + decade, 807)

            ' TOTIMPONIBILE has no declared type and holds the boxed Double sum.
            TOTIMPONIBILE = TOTIMP1 + TOTIMP2 + TOTIMP3 + TOTIMP4
            PTOTIMPONIBILE = If(TOTIMPONIBILE.ToString.IndexOf(",") < 0, TOTIMPONIBILE.ToString, TOTIMPONIBILE.ToString.Substring(0, TOTIMPONIBILE.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTIMPONIBILE, ",")) = 1 Then
                If TOTIMPONIBILE.ToString.LastIndexOf(",") = TOTIMPONIBILE.ToString.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf PTOTIMPONIBILE.LastIndexOf(",") = PTOTIMPONIBILE.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    decade = 10
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If

            e.Graphics.DrawString(TOTIMPONIBILE & lineawect, fnt10, Brushes.Black, 90 - (Int(PTOTIMPONIBILE.ToString.Length) * 5) + decade, 807)

            ' Multiplying by 1 turns the text-box contents into numbers using the current culture.
            ' A non-numeric box raises a conversion error and goes to the handler.
            TOTNETTO = TOTIMPONIBILE - TOTTOT + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            PTOTNETTO = If(TOTNETTO.ToString.IndexOf(",") < 0, TOTNETTO.ToString, TOTNETTO.ToString.Substring(0, TOTNETTO.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTNETTO, ",")) = 1 Then
                If TOTNETTO.ToString.LastIndexOf(",") = TOTNETTO.ToString.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf PTOTNETTO.LastIndexOf(",") = PTOTNETTO.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    decade = 10
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If
            ' Here the width uses the full text length, not the truncated PTOTNETTO.
            e.Graphics.DrawString(TOTNETTO & lineawect, fnt10, Brushes.Black, 700 - (Int(TOTNETTO.ToString.Length) * 5) + decade, 807)

            ' Sum of the four rounded per-rate tax amounts, drawn at y 840.
            TOTIMPOSTE = TOTPC1 + TOTPC2 + TOTPC3 + TOTPC4
            PTOTIMPOSTE = If(TOTIMPOSTE.ToString.IndexOf(",") < 0, TOTIMPOSTE.ToString, TOTIMPOSTE.ToString.Substring(0, TOTIMPOSTE.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTIMPOSTE, ",")) = 1 Then
                If TOTIMPOSTE.ToString.LastIndexOf(",") = TOTIMPOSTE.ToString.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf PTOTIMPOSTE.LastIndexOf(",") = PTOTIMPOSTE.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    decade = 10
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If

            e.Graphics.DrawString(TOTIMPOSTE & lineawect, fnt10, Brushes.Black, 595 - (Int(PTOTIMPOSTE.ToString.Length) * 5) + decade, 840)

            TOTFATTURA = TOTNETTO + TOTIMPOSTE
            ' The printed total is the value in column 1 of DataGridView3's first row; it replaces
            ' the sum computed just before.
            TOTFATTURA = DataGridView3.Item(1, 0).Value
            ' The value may be of any type; Split turns it into text, so the one-comma test
            ' applies to its string form.
            If UBound(Split(TOTFATTURA, ",")) = 1 Then
                decade = 20
                lineawect = ""
            Else
                decade = 0
                lineawect = ",00"
            End If
            e.Graphics.DrawString(TOTFATTURA & lineawect, fnt10, Brushes.Black, 700 - (Int(TOTFATTURA.ToString.Length) * 5) + decade, 840)

            'SPESE VARIE
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & lineawect, fnt10, Brushes.Black, 100, 840)

            'SCONTO=====>
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & lineawect, fnt10, Brushes.Black, 250, 840)
            'SCONTO=====>
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    decade = 10
                    lineawect = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    decade = 20
                    lineawect = "00"
                Else
                    lineawect = ""
                End If
            Else
                decade = 0
                lineawect = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & lineawect, fnt10, Brushes.Black, 430, 840)

            '*************STAMPA
            e.HasMorePages = False

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For riga = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(riga).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Example with 20 lines per sheet: 40 lines give Int(2.99) = 2 sheets and 41 give
            ' Int(3.04) = 3. The 0.01 keeps an exact multiple from adding an empty sheet, and 0
            ' lines give 0.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Asks for another call; the next call starts at the ENDC left by this one.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The normal path also falls through to this label. Err.Number 0 means nothing is shown or logged.
' After an error, HasMorePages keeps its value and is not set to True by this method, and the
' paging state is reset for the next print job.
ErrorHandler:
        ' Appends to Error.log in the application folder, so earlier entries stay.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
        End If
        ' Fonts are created on every call and released here on both paths through the label.
        fnt8.Dispose()
        fnt10.Dispose()
        fnt11gr.Dispose()
        fnt10gr.Dispose()
        fnt16gr.Dispose()
        fnt7gr.Dispose()
    End Sub

End Class
