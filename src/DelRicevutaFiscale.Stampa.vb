' Prints each page of the receipt on PrintDocument2. It draws a background image, the issuer's
' details from the first DatiFatture row, the recipient and header fields from the form's
' controls, and up to 20 item rows from DataGridView1; only the last page adds the per-rate and
' grand totals. Paging lives in form-level state (STARTC, ENDC, NumPagParziale, NumPagine,
' NumeroRighe, RIGHEfatte) that persists between PrintPage calls. The handler advances that state,
' sets HasMorePages, and resets it after the last page or after an error. TagliaDecimali supplies
' the truncated number strings that the handler uses to position amounts.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The print engine calls this once per page. Each call redraws the fixed parts, then the next
    ''' slice of grid rows, and draws the totals only when NumPagParziale equals NumPagine;
    ''' HasMorePages decides whether another call follows.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the switch to GoTo L0 below, a failure in opening the connection or drawing the
        ' background is skipped and drawing carries on.
        On Error Resume Next

        Dim SC As New OleDbCommand
        ' The shared connection is opened only if it is closed, and it is closed again at the end
        ' of every page, so each page opens it afresh.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SC.Connection = objConnection

        Dim Riga As Integer
        ' Scarto and Zeri are reused by every amount below: Zeri is the text appended to pad the
        ' decimals and Scarto the extra right shift that goes with it.
        Dim Scarto As Integer = 0
        Dim Zeri As String

        ' These six fonts are created on every page and disposed at L0 on every path, including
        ' the error path.
        Dim print As New Font("Arial", 8)
        Dim PrintRic As New Font("Arial", 10)
        Dim PrintCliente As New Font("Arial", 11, FontStyle.Bold)
        Dim PrintDestinatario As New Font("Arial", 10)
        Dim PrintTotali As New Font("Arial", 16, FontStyle.Bold)
        Dim PrintDitta As New Font("Arial", 7, FontStyle.Bold)

        ' The background image is stretched to 800 by 1200 page units, so all coordinates below
        ' are positions on that template.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)


        ' From here on, any run-time error jumps to L0. L0 closes the reader and connection and
        ' frees the fonts; because Err.Number is then non-zero, it also resets paging and logs the
        ' error.
        On Error GoTo L0
        Dim SQL As String = "Select * FROM DatiFatture"
        Dim cmd As New OleDbCommand(SQL, objConnection)
        Dim RDR As OleDbDataReader = Nothing
        RDR = cmd.ExecuteReader()
        ' Only the first DatiFatture row is read. By the positions the code uses, columns 1 to 9
        ' feed the issuer lines and column 10 the logo path.
        RDR.Read()

        Dim PercorsoLogo As String = RDR(10)
        ' With a logo, the five issuer lines go in the 7-point bold font under the 200 by 100
        ' logo, from y 111 in 10-unit steps. Without one, the same lines use the 11-point bold
        ' font from y 20 in 25-unit steps.
        If File.Exists(PercorsoLogo) = True Then
            Dim Logo As Image = Image.FromFile(PercorsoLogo)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so it is released
            ' right after drawing.
            Logo.Dispose()

            Dim Testo As String = RDR(1).ToString   'ditta
            e.Graphics.DrawString(Testo, PrintDitta, Brushes.Black, 40, 111)
            Testo = RDR(2).ToString & "   N° " & RDR(3).ToString      'via N° 
            e.Graphics.DrawString(Testo, PrintDitta, Brushes.Black, 40, 121)
            Testo = "CAP " & RDR(4).ToString & " - " & RDR(5).ToString & " - " & RDR(6).ToString    'CAP - comune - Prov
            e.Graphics.DrawString(Testo, PrintDitta, Brushes.Black, 40, 131)
            Testo = "Piva " & RDR(7).ToString & " - CF " & RDR(8).ToString      'piva - CF
            e.Graphics.DrawString(Testo, PrintDitta, Brushes.Black, 40, 141)
            Testo = RDR(9).ToString      'Tel
            e.Graphics.DrawString(Testo, PrintDitta, Brushes.Black, 40, 151)
        Else

            Dim Testo As String = RDR(1).ToString   'ditta
            e.Graphics.DrawString(Testo, PrintCliente, Brushes.Black, 40, 20)
            Testo = RDR(2).ToString & "   N° " & RDR(3).ToString      'via N° 
            e.Graphics.DrawString(Testo, PrintCliente, Brushes.Black, 40, 45)
            Testo = "CAP " & RDR(4).ToString & " - " & RDR(5).ToString & " - " & RDR(6).ToString    'CAP - comune - Prov
            e.Graphics.DrawString(Testo, PrintCliente, Brushes.Black, 40, 70)
            Testo = "Piva " & RDR(7).ToString & " - CF " & RDR(8).ToString      'piva - CF
            e.Graphics.DrawString(Testo, PrintCliente, Brushes.Black, 40, 95)
            Testo = RDR(9).ToString      'Tel
            e.Graphics.DrawString(Testo, PrintCliente, Brushes.Black, 40, 120)
        End If
        ' The reader is closed as soon as the issuer block is done, so it is held only for the
        ' header.
        RDR.Close()

        'destinatario
        Dim text1 As String = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' The recipient block sits at x 450: name fields, then street and number, then town with
        ' the province in parentheses.
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 450, 40)

        text1 = "Via " & TextBox4.Text & " N° " & TextBox5.Text    'indirizzo
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 450, 60)
        text1 = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"    'comune - prov
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 450, 80)

        text1 = TextBox8.Text
        ' TextBox8 and TextBox9 share the y 175 header row with the document fields, the second in
        ' the 8-point font.
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 505, 175)
        text1 = TextBox9.Text
        e.Graphics.DrawString(text1, print, Brushes.Black, 640, 175)


        ' The date is assembled from GIORNO and two combo boxes and converted using the current
        ' culture's date order. Text that does not form a valid date raises an error and jumps to
        ' L0 before any rows are drawn.
        Dim DataRicevuta As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        text1 = "Ricevuta Fiscale"
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 40, 175)
        text1 = ComboBox7.Text
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 210, 175)
        text1 = DataRicevuta
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 280, 175)


        ' The page counter, such as "2/3", comes straight from the shared page state.
        text1 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 375, 175)

        'pagamento
        text1 = ComboBox4.Text
        e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 40, 240)
        'scontrino
        If TextBox23.Text <> "" Then
            ' The receipt-number line is printed only when TextBox23 is not empty.
            text1 = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 40, 205)
        End If

        ' The exemption line at y 963 depends on whether ComboBox6 is visible, not on what it
        ' contains.
        If ComboBox6.Visible = True Then
            text1 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(text1, PrintDestinatario, Brushes.Black, 40, 963)
        End If

        ' This advances the row window. Normally ENDC grows by 20; on the last page it jumps to
        ' NumeroRighe so the remaining rows print. Example with 45 rows over 3 pages: rows 0–19,
        ' then 20–39, then 40–44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        For Riga = STARTC To ENDC - 1
            ' The guard skips any index once RIGHEfatte reaches NumeroRighe. Each row's y is 280 +
            ' Riga*25 minus 500 for every earlier page, so each page restarts at 280: row 20 on
            ' page 2 gives 280 + 500 - 500 = 280. The description is shifted left 5 units per
            ' character of cell 1.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'descrizione riga 1
                e.Graphics.DrawString(DataGridView1.Rows(Riga).Cells(0).Value & " " & DataGridView1.Rows(Riga).Cells(1).Value, PrintDestinatario, Brushes.Black, 460 - (Int(DataGridView1.Rows(Riga).Cells(1).Value.ToString.Length * 5)), 280 + (Riga * 25) - ((NumPagParziale - 1) * (20 * 25)))
                'qt
                e.Graphics.DrawString(DataGridView1.Rows(Riga).Cells(2).Value, PrintDestinatario, Brushes.Black, 40, 280 + (Riga * 25) - ((NumPagParziale - 1) * (20 * 25)))
                'um
                e.Graphics.DrawString(DataGridView1.Rows(Riga).Cells(3).Value, PrintDestinatario, Brushes.Black, 148, 280 + (Riga * 25) - ((NumPagParziale - 1) * (20 * 25)))

                'prezzo
                If UBound(Split(DataGridView1.Rows(Riga).Cells(4).Value.ToString, ",")) = 1 Then
                    ' A value with exactly one comma already has decimals, so nothing is appended
                    ' and it shifts right by 20. Otherwise ",00" is appended with no shift.
                    Scarto = 20
                    Zeri = ""
                Else
                    Scarto = 0
                    Zeri = ",00"
                End If
                ' The x offset subtracts 5 units per character of the raw value, which
                ' right-aligns amounts around 580. Example: "12,5" gives 580 - 20 + 20 = 580 and
                ' prints "12,5"; "12" gives 580 - 10 = 570 and prints "12,00".
                e.Graphics.DrawString(DataGridView1.Rows(Riga).Cells(4).Value & Zeri, PrintDestinatario, Brushes.Black, (580 - (Int(DataGridView1.Rows(Riga).Cells(4).Value.ToString.Length * 5))) + Scarto, 280 + (Riga * 25) - ((NumPagParziale - 1) * (20 * 25)))
                'totale
                If UBound(Split(DataGridView1.Rows(Riga).Cells(5).Value.ToString, ",")) = 1 Then
                    Scarto = 20
                    Zeri = ""
                Else
                    Scarto = 0
                    Zeri = ",00"
                End If
                ' The line total is aligned the same way, anchored at 700.
                e.Graphics.DrawString(DataGridView1.Rows(Riga).Cells(5).Value & Zeri, PrintDestinatario, Brushes.Black, (700 - (Int(DataGridView1.Rows(Riga).Cells(5).Value.ToString.Length * 5))) + Scarto, 280 + (Riga * 25) - ((NumPagParziale - 1) * (20 * 25)))

                RIGHEfatte = Riga + 1

            End If
        Next

        ' Totals are computed and drawn only on the final page.
        If NumPagParziale = NumPagine Then
            Dim TotImponibili1 As Double = 0
            Dim TotIva1 As Double = 0
            Dim TotImponibili2 As Double = 0
            Dim TotIva2 As Double = 0
            Dim TotImponibili3 As Double = 0
            Dim TotIva3 As Double = 0
            Dim TotImponibili4 As Double = 0
            Dim TotIva4 As Double = 0

            Dim TotIva As Double = 0
            Dim Importo1 As String
            Dim Importo2 As String
            Dim Ivapag As String
            Dim Ivapag2 As String
            Dim Ivapag3 As String
            Dim Ivapag4 As String
            Dim Imponibilipag As String
            Dim Imponibilipag2 As String
            Dim Imponibilipag3 As String
            Dim Imponibilipag4 As String
            Dim ImponibiliMerci As Double
            Dim ImponibiliMerci2 As String
            Dim TotImponibili As Object
            Dim TotMerci As Double
            Dim x As Integer

            Dim Merci1 As Double = 0
            Dim Merci2 As Double = 0
            Dim Merci3 As Double = 0
            Dim Merci4 As Double = 0

            TotIva = 0
            Importo1 = ""
            Importo2 = ""
            For x = 0 To DataGridView1.RowCount - 1

                ' Every grid row is summed, not only this page's rows. Rows are grouped by
                ' comparing the cell 6 text with FIVA1 to FIVA4; cell 5 is added to that rate's
                ' taxable sum and cell 7 to its tax sum. Select Case takes the first matching
                ' case, so a rate equal to an earlier one receives nothing. A row that matches no
                ' rate adds only to TotIva.
                Select Case DataGridView1.Rows(x).Cells(6).Value.ToString
                    Case FIVA1
                        TotImponibili1 = TotImponibili1 + DataGridView1.Rows(x).Cells(5).Value
                        TotIva1 = TotIva1 + DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA2
                        TotImponibili2 = TotImponibili2 + DataGridView1.Rows(x).Cells(5).Value
                        TotIva2 = TotIva2 + DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA3
                        TotImponibili3 = TotImponibili3 + DataGridView1.Rows(x).Cells(5).Value
                        TotIva3 = TotIva3 + DataGridView1.Rows(x).Cells(7).Value
                    Case FIVA4
                        TotImponibili4 = TotImponibili4 + DataGridView1.Rows(x).Cells(5).Value
                        TotIva4 = TotIva4 + DataGridView1.Rows(x).Cells(7).Value
                End Select
                'totale tutte le ALIQUOTE IVA
                TotIva = TotIva + DataGridView1.Rows(x).Cells(7).Value

                ' The per-rate block is drawn once, when the loop reaches index ENDC - 1, so the
                ' sums include rows up to that index. On the last page ENDC equals NumeroRighe.
                ' Rates 1 to 4 go on y 873, 895, 917 and 939.
                If x = ENDC - 1 Then
                    'Iva Totale 1 
                    Ivapag = TagliaDecimali(TotImponibili1.ToString())
                    ' This padding rule repeats for every amount below and assumes the current
                    ' culture writes a comma as the decimal separator. With one comma: one decimal
                    ' adds "0" and shifts 10, a trailing comma adds "00" and shifts 20, and two
                    ' decimals leave Scarto at its previous value. With no comma, ",00" is
                    ' appended. Example: 122,5 makes Ivapag "122,5" with the comma at Length - 2,
                    ' so "122,50" is drawn at 210 - 25 + 10 = 195.
                    If UBound(Split(TotImponibili1, ",")) = 1 Then
                        If Ivapag.LastIndexOf(",") = Ivapag.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Ivapag.LastIndexOf(",") = Ivapag.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "%" & " " & ComboBox6.Text, PrintDestinatario, Brushes.Black, 54, 873)
                    ' With no comma, Ivapag is only the first digit, so whole amounts all start at
                    ' 205: 150 prints "150,00" at 210 - 5.
                    e.Graphics.DrawString(TotImponibili1 & Zeri, PrintDestinatario, Brushes.Black, (210 - (Int(Ivapag.ToString.Length * 5)) + Scarto), 873)
                    Scarto = 0
                    ' Rate 1 gets no tax computation: Merci1 is set from "0,00", printed as
                    ' "0,00", and contributes 0 to TotMerci.
                    Merci1 = "0,00"
                    e.Graphics.DrawString(Merci1 & ",00", PrintDestinatario, Brushes.Black, (300 - (Int(Merci1.ToString.Length * 5)) + Scarto), 873)
                    'Iva totale 2
                    Ivapag2 = TagliaDecimali(TotImponibili2.ToString())
                    If UBound(Split(TotImponibili2, ",")) = 1 Then
                        If Ivapag2.LastIndexOf(",") = Ivapag2.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Ivapag2.LastIndexOf(",") = Ivapag2.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", PrintDestinatario, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotImponibili2 & Zeri, PrintDestinatario, Brushes.Black, (210 - (Int(Ivapag2.ToString.Length * 5)) + Scarto), 895)
                    ' Tax for rate 2 is (taxable sum minus cell-7 sum) / 100 * rate, rounded half
                    ' away from zero to two decimals. Example: 122 and 22 at rate 22 give 100 /
                    ' 100 * 22 = 22, printed "22,00".
                    Merci2 = (TotImponibili2 - TotIva2) / 100 * (FIVA2)
                    Merci2 = Math.Round(Merci2, 2, MidpointRounding.AwayFromZero)
                    Imponibilipag2 = TagliaDecimali(Merci2.ToString)
                    If UBound(Split(Merci2, ",")) = 1 Then
                        If Imponibilipag2.LastIndexOf(",") = Imponibilipag2.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Imponibilipag2.LastIndexOf(",") = Imponibilipag2.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(Merci2 & Zeri, PrintDestinatario, Brushes.Black, (300 - (Int(Imponibilipag2.ToString.Length * 5)) + Scarto), 895)

                    'IVA totale 3
                    Ivapag3 = TagliaDecimali(TotImponibili3.ToString())
                    If UBound(Split(TotImponibili3, ",")) = 1 Then
                        If Ivapag3.LastIndexOf(",") = Ivapag3.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Ivapag3.LastIndexOf(",") = Ivapag3.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", PrintDestinatario, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TotImponibili3 & Zeri, PrintDestinatario, Brushes.Black, (210 - (Int(Ivapag3.ToString.Length * 5)) + Scarto), 917)
                    ' Rate 3 is computed and rounded the same way as rate 2.
                    Merci3 = (TotImponibili3 - TotIva3) / 100 * FIVA3
                    Merci3 = Math.Round(Merci3, 2, MidpointRounding.AwayFromZero)
                    Imponibilipag3 = TagliaDecimali(Merci3.ToString)
                    If UBound(Split(Merci3, ",")) = 1 Then
                        If Imponibilipag3.LastIndexOf(",") = Imponibilipag3.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Imponibilipag3.LastIndexOf(",") = Imponibilipag3.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(Merci3 & Zeri, PrintDestinatario, Brushes.Black, (300 - (Int(Imponibilipag3.ToString.Length * 5)) + Scarto), 917)
                    'iva 4
                    Ivapag4 = TagliaDecimali(TotImponibili4.ToString())
                    ' Rate 4 tests the comma on the truncated Ivapag4 rather than on the number.
                    ' The result is the same, since truncation keeps any comma.
                    If UBound(Split(Ivapag4, ",")) = 1 Then
                        If Ivapag4.LastIndexOf(",") = Ivapag4.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Ivapag4.LastIndexOf(",") = Ivapag4.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", PrintDestinatario, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotImponibili4 & Zeri, PrintDestinatario, Brushes.Black, (210 - (Int(Ivapag4.ToString.Length * 5)) + Scarto), 939)
                    ' Rate 4 is computed and rounded the same way as rate 2.
                    Merci4 = (TotImponibili4 - TotIva4) / 100 * FIVA4
                    Merci4 = Math.Round(Merci4, 2, MidpointRounding.AwayFromZero)
                    Imponibilipag4 = TagliaDecimali(Merci4.ToString)
                    If UBound(Split(Merci4, ",")) = 1 Then
                        If Imponibilipag4.LastIndexOf(",") = Imponibilipag4.Length - 2 Then
                            Scarto = 10
                            Zeri = "0"
                        ElseIf Imponibilipag4.LastIndexOf(",") = Imponibilipag4.Length - 1 Then
                            Scarto = 20
                            Zeri = "00"
                        Else
                            Zeri = ""
                        End If
                    Else
                        Scarto = 0
                        Zeri = ",00"
                    End If
                    e.Graphics.DrawString(Merci4 & Zeri, PrintDestinatario, Brushes.Black, (300 - (Int(Imponibilipag4.ToString.Length * 5)) + Scarto), 939)
                End If
            Next

            ' TotIva is rebuilt from the four rate sums, replacing the all-rows total from the
            ' loop, so rows whose cell 6 matched no rate are left out. It is printed around x 250
            ' on the y 807 line.
            TotIva = TotIva1 + TotIva2 + TotIva3 + TotIva4
            Imponibilipag = TagliaDecimali(TotIva.ToString)
            If UBound(Split(TotIva, ",")) = 1 Then
                If Imponibilipag.LastIndexOf(",") = Imponibilipag.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf Imponibilipag.LastIndexOf(",") = Imponibilipag.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            e.Graphics.DrawString(TotIva & Zeri, PrintDestinatario, Brushes.Black, (250 - (Int(Imponibilipag.ToString.Length * 5)) + Scarto), 807)
            ' The taxable total of the four rates is printed right-aligned near x 90 on the same y
            ' 807 line.
            TotImponibili = TotImponibili1 + TotImponibili2 + TotImponibili3 + TotImponibili4 'TOTALE IMPONIBILI
            Importo1 = TagliaDecimali(TotImponibili.ToString)
            If UBound(Split(TotImponibili, ",")) = 1 Then
                If Importo1.LastIndexOf(",") = Importo1.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf Importo1.LastIndexOf(",") = Importo1.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            e.Graphics.DrawString(TotImponibili & Zeri, PrintDestinatario, Brushes.Black, (90 - (Int(Importo1.ToString.Length * 5)) + Scarto), 807)
            ' Multiplying by 1 converts the text boxes to numbers. Non-numeric text
            ' raises an error and jumps to L0. Example: 122 - 22 + 5 + 0 + 0 = 105.
            ImponibiliMerci = TotImponibili - TotIva + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' Importo2 drives only the padding choice here. The draw position below uses the
            ' length of the full number string.
            Importo2 = TagliaDecimali(ImponibiliMerci.ToString)
            If UBound(Split(ImponibiliMerci, ",")) = 1 Then
                If Importo2.LastIndexOf(",") = Importo2.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf Importo2.LastIndexOf(",") = Importo2.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            ' Example: 105 has no comma, so it prints "105,00" at 700 - 15 + 0 = 685.
            e.Graphics.DrawString(ImponibiliMerci & Zeri, PrintDestinatario, Brushes.Black, (700 - (Int(ImponibiliMerci.ToString.Length * 5)) + Scarto), 807)
            ' This is the sum of the four rate taxes, in which rate 1 always counts as 0.
            TotMerci = Merci1 + Merci2 + Merci3 + Merci4
            ImponibiliMerci2 = TagliaDecimali(TotMerci.ToString)
            If UBound(Split(TotMerci, ",")) = 1 Then
                If ImponibiliMerci2.LastIndexOf(",") = ImponibiliMerci2.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf ImponibiliMerci2.LastIndexOf(",") = ImponibiliMerci2.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            e.Graphics.DrawString(TotMerci & Zeri, PrintDestinatario, Brushes.Black, (595 - (Int(ImponibiliMerci2.ToString.Length * 5)) + Scarto), 840)

            'TOTALE DOCUMENTO
            Dim TotDoc As Object = ImponibiliMerci + TotMerci
            ' The printed document total is the value at column 1, row 0 of DataGridView3,
            ' replacing the sum just assigned. It uses the simpler row rule: one comma means no
            ' zeros and a shift of 20.
            TotDoc = DataGridView3.Item(1, 0).Value

            If UBound(Split(TotDoc, ",")) = 1 Then
                Scarto = 20
                Zeri = ""
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            e.Graphics.DrawString(TotDoc & Zeri, PrintDestinatario, Brushes.Black, (700 - (Int(TotDoc.ToString.Length * 5)) + Scarto), 840)

            'destinazione di uso
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            ' TextBox15 to TextBox17 are printed as typed, padded like the other amounts, at fixed
            ' x 100, 250 and 430 on the y 840 line, so their Scarto values do not move them.
            e.Graphics.DrawString(TextBox15.Text & Zeri, PrintDestinatario, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Zeri, PrintDestinatario, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Scarto = 10
                    Zeri = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Scarto = 20
                    Zeri = "00"
                Else
                    Zeri = ""
                End If
            Else
                Scarto = 0
                Zeri = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Zeri, PrintDestinatario, Brushes.Black, 430, 840)

            ' On the last page, printing stops and the shared paging state is reset so the next
            ' job starts at page 1. NumPagine = Int(1 + rows / 20 - 0.01): 20 rows give Int(1.99)
            ' = 1, 21 give Int(2.04) = 2, and 0 rows give 0.
            e.HasMorePages = False

            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
        Else
            ' More pages follow. The engine calls this handler again with NumPagParziale one
            ' higher, and the row window resumes from ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' Normal completion closes the connection here and then falls through into L0, whose state
        ' checks skip objects that are already closed.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

L0:
        ' L0 is reached both after normal completion and after any error from the GoTo onward. RDR
        ' is still Nothing if the error came before ExecuteReader.
        If RDR IsNot Nothing AndAlso Not RDR.IsClosed Then RDR.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        print.Dispose()
        PrintRic.Dispose()
        PrintCliente.Dispose()
        PrintDestinatario.Dispose()
        PrintTotali.Dispose()
        PrintDitta.Dispose()

        ' Err.Number is non-zero only when an error jumped here. The row window, page number and
        ' row count drawn are reset, but NumeroRighe and NumPagine are not.
        If Err.Number <> 0 Then
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error appends one line to Error.log in the application folder with
            ' day/month/year, hour:minute, error number, Err.Erl and description. AppendAllText
            ' creates the file if it is missing.
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Cuts a number string to at most two digits after the comma, without rounding: "12,345" gives
    ''' "12,34" and "12,5" stays as it is. With no comma only the first character is returned, so
    ''' "150" gives "1", and an empty string raises ArgumentOutOfRangeException. Here the result is
    ''' used only for its length and comma position when aligning amounts.
    ''' </summary>
    Private Function TagliaDecimali(ByVal Valore As String) As String
        Dim Virgola As Integer = Valore.IndexOf(",")
        If Virgola < 0 Then Return Valore.Substring(0, 1)
        Return Valore.Substring(0, Math.Min(Valore.Length, Virgola + 3))
    End Function
End Class
