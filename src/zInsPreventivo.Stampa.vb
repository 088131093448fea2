' Draws one page of a document titled "Preventivo" each time PrintDocument1 asks for a page, using
' the form's text boxes, combo boxes and the rows of DataGridView1. Each call paints a background
' image, a company header read from the first row of DatiPreventivi, the customer and document
' fields, then up to 20 item rows spaced 25 pixels apart. The form-level counters STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry the row window from one call to the
' next, so pages must be drawn in order within a job. Only the last page adds the per-rate IVA
' table and the totals, then resets the counters for the next job. Any error after the header
' query goes to a handler that resets the same counters, shows a message and appends a line to
' Error.log.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.Environment
Imports System.Drawing
Imports System.Drawing.Printing
Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. It sets e.HasMorePages to True until NumPagParziale reaches
    ''' NumPagine, and that makes the print system call it again for the next 20 rows. Amount
    ''' formatting looks for a comma in ToString output, so it relies on a culture that writes
    ''' decimals with a comma.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the GoTo handler is set further down, errors while opening the connection or
        ' painting the background are skipped and drawing goes on.
        On Error Resume Next
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand
        ' Every page call closes the connection near its end, so each new page has to reopen it
        ' here.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim aspazio As Integer = 0
        Dim spazio As String
        Dim k As Integer
        ' font4 (10 pt) is used for most fields. font6 is used for the header with a logo and
        ' font3 for the header without one. font1 is used for TextBox9. All six fonts are disposed
        ' at the end of the method, on both the normal path and the error path.
        Dim font1 As New Font("Arial", 8)
        Dim font2 As New Font("Arial", 10)
        Dim font3 As New Font("Arial", 11, FontStyle.Bold)
        Dim font4 As New Font("Arial", 10)
        Dim DatiAzienda As String
        Dim font5 As New Font("Arial", 16, FontStyle.Bold)
        Dim font6 As New System.Drawing.Font("Arial", 7, FontStyle.Bold)
        '---------------------------------------------------------------------------------------------------------------DIMENSIONE CARATTERI
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'cartaintestata
        On Error GoTo gesterr
        ' From here on an error jumps to gesterr. Only the first row of the result is used. If the
        ' table has no rows, Read returns False, the Item call below fails and the handler runs.
        Dim str As String = "Select * FROM DatiPreventivi"
        Dim cmd1 As MySqlCommand = New MySqlCommand(str, objConnection)
        Dim READER As MySqlDataReader = cmd1.ExecuteReader()
        READER.Read()
        ' Column 10 holds a path to a logo file. Columns 1 to 9 supply the five company lines,
        ' which are drawn whether or not the logo exists.
        Dim stalogo As String = READER.Item(10)
        ' With a logo, the lines go in 7 pt bold under the 200x100 image, 10 pixels apart from y
        ' 111. Without one, they fill the logo's place in 11 pt bold, 25 pixels apart from y 20.
        If System.IO.File.Exists(stalogo) = True Then
            Dim logo As Image = Image.FromFile(stalogo)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so disposing right
            ' after drawing releases the logo file.
            logo.Dispose()
            DatiAzienda = READER.Item(1).ToString
            e.Graphics.DrawString(DatiAzienda, font6, Brushes.Black, 40, 111)
            DatiAzienda = READER.Item(2).ToString + "   N° " + READER.Item(3).ToString
            e.Graphics.DrawString(DatiAzienda, font6, Brushes.Black, 40, 121)
            DatiAzienda = "CAP " + READER.Item(4).ToString + " - " + READER.Item(5).ToString + " - " + READER.Item(6).ToString
            e.Graphics.DrawString(DatiAzienda, font6, Brushes.Black, 40, 131)
            DatiAzienda = "Piva " + READER.Item(7).ToString + " - CF " + READER.Item(8).ToString
            e.Graphics.DrawString(DatiAzienda, font6, Brushes.Black, 40, 141)
            DatiAzienda = READER.Item(9).ToString
            e.Graphics.DrawString(DatiAzienda, font6, Brushes.Black, 40, 151)
        Else
            DatiAzienda = READER.Item(1).ToString
            e.Graphics.DrawString(DatiAzienda, font3, Brushes.Black, 40, 20)
            DatiAzienda = READER.Item(2).ToString + "   N° " + READER.Item(3).ToString
            e.Graphics.DrawString(DatiAzienda, font3, Brushes.Black, 40, 45)
            DatiAzienda = "CAP " + READER.Item(4).ToString + " - " + READER.Item(5).ToString + " - " + READER.Item(6).ToString
            e.Graphics.DrawString(DatiAzienda, font3, Brushes.Black, 40, 70)
            DatiAzienda = "Piva " + READER.Item(7).ToString + " - CF " + READER.Item(8).ToString
            e.Graphics.DrawString(DatiAzienda, font3, Brushes.Black, 40, 95)
            DatiAzienda = READER.Item(9).ToString
            e.Graphics.DrawString(DatiAzienda, font3, Brushes.Black, 40, 120)
        End If
        ' The reader must be closed before the connection is closed at the end of the page.
        READER.Close()

        '------------------------------------------------------------------------------------------------------- CLIENTE
        DatiAzienda = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 450, 40)
        DatiAzienda = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 450, 60)
        DatiAzienda = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 450, 80)

        '------------------------------------------------------------------------------------------------------- NUMFATTURA

        DatiAzienda = TextBox8.Text
        ' The document fields share the y 175 row: the title at x 40, TextBox1 at 210, TextBox2 at
        ' 280, the page marker at 375, TextBox8 at 505 and TextBox9 in 8 pt at 640.
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 505, 175)
        DatiAzienda = TextBox9.Text
        e.Graphics.DrawString(DatiAzienda, font1, Brushes.Black, 640, 175)
        DatiAzienda = "Preventivo"
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 40, 175)
        DatiAzienda = TextBox1.Text
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 210, 175)
        DatiAzienda = TextBox2.Text
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 280, 175)



        ' Prints the page marker, such as "2/3", from the current page number and the total page
        ' count.
        DatiAzienda = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 375, 175)
        ' _________________________________________________________________________________________TIPO PAGAMENTO
        ' ________________________________________________________________________________________

        DatiAzienda = ComboBox4.Text
        e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 40, 240)

        '--------------------------------------------------------------------------------------------------------SCADENZA
        If TextBox23.Text <> "" Then
            ' The validity line is drawn only when a number of days has been entered.
            DatiAzienda = "Validità " & TextBox23.Text & " giorni"
            e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 40, 205)
        End If
        If ComboBox6.Visible = True Then
            ' The exemption line at y 963 appears only while ComboBox6 is visible, and it is
            ' printed on every page.
            DatiAzienda = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(DatiAzienda, font4, Brushes.Black, 40, 963)
        End If

        ' Moves the row window forward. With 45 rows and ENDC starting at 0, page 1 covers rows 0
        ' to 19 and page 2 covers rows 20 to 39. Page 3 is the last page, so it runs from 40 up to
        ' NumeroRighe, which takes rows 40 to 44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        ' A row's y is 280 + k*25, shifted up by 500 for each earlier page. On page 2, k = 23
        ' gives 280 + 575 - 500 = 355, the same slot that k = 3 uses on page 1.
        For k = STARTC To ENDC - 1
            ' This is the same as RIGHEfatte < NumeroRighe. Once the last grid row has been drawn,
            ' any further k in the window is skipped.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'CONTROLLO SULLA LUNGHEEZZA DEL CAMPO DESCRIZIONE

                e.Graphics.DrawString(DataGridView1.Rows(k).Cells(0).Value & " " & DataGridView1.Rows(k).Cells(1).Value, font4, Brushes.Black, (460 - (Int(DataGridView1.Rows(k).Cells(1).Value.ToString.Length) * 5)), (280 + k * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(k).Cells(2).Value, font4, Brushes.Black, 40, (280 + k * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(k).Cells(3).Value, font4, Brushes.Black, 148, (280 + k * 25) - ((NumPagParziale - 1) * 20 * 25))
                'PREZZO UNITARIO
                If UBound(Split(DataGridView1.Rows(k).Cells(4).Value.ToString, ",")) = 1 Then
                    aspazio = 20
                    spazio = ""
                Else
                    aspazio = 0
                    spazio = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(k).Cells(4).Value & spazio, font4, Brushes.Black, (580 - (Int(DataGridView1.Rows(k).Cells(4).Value.ToString.Length) * 5) + aspazio), (280 + k * 25) - ((NumPagParziale - 1) * 20 * 25))
                'PREZZO TOTALE
                If UBound(Split(DataGridView1.Rows(k).Cells(5).Value.ToString, ",")) = 1 Then
                    aspazio = 20
                    spazio = ""
                Else
                    aspazio = 0
                    spazio = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(k).Cells(5).Value & spazio, font4, Brushes.Black, (700 - (Int(DataGridView1.Rows(k).Cells(5).Value.ToString.Length) * 5) + aspazio), (280 + k * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Records how many rows have been drawn so far, which the guard above checks on
                ' later pages.
                RIGHEfatte = k + 1
            End If
        Next k

        'IMPONIBLIE E IVA

        If NumPagParziale = NumPagine Then
            ' These are four buckets, one per IVA rate box on Principale. ImponibileIVA sums
            ' column 5 (the line totals), and TotaleIVANEW sums column 7, which is later
            ' subtracted from the taxable amount.
            Dim ImponibileIVA1 As Double = 0
            Dim ImponibileIVA2 As Double = 0
            Dim ImponibileIVA3 As Double = 0
            Dim ImponibileIVA4 As Double = 0
            Dim TotaleIVA1 As Double = 0
            Dim TotaleIVA2 As Double = 0
            Dim TotaleIVA3 As Double = 0
            Dim TotaleIVA4 As Double = 0
            Dim TotaleScontoPercentuale As Double = 0
            Dim TotaleIVANEW1 As Double = 0
            Dim TotaleIVANEW2 As Double = 0
            Dim TotaleIVANEW3 As Double = 0
            Dim TotaleIVANEW4 As Double = 0
            Dim Imponibile As String = ""
            Dim TotDocvisual As String = ""
            Dim TotDoc As Double
            For i As Integer = 0 To DataGridView1.RowCount - 1
                ' The row's rate text is compared with the four rate boxes, and the first match
                ' wins. If two boxes hold the same text, only the first one collects rows. A row
                ' whose rate matches none of them is added to no bucket.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString()
                    Case Principale.IVA1.Text
                        ImponibileIVA1 = ImponibileIVA1 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIVANEW1 = TotaleIVANEW1 + DataGridView1.Rows(i).Cells(7).Value
                    Case Principale.IVA2.Text
                        ImponibileIVA2 = ImponibileIVA2 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIVANEW2 = TotaleIVANEW2 + DataGridView1.Rows(i).Cells(7).Value
                    Case Principale.IVA3.Text
                        ImponibileIVA3 = ImponibileIVA3 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIVANEW3 = TotaleIVANEW3 + DataGridView1.Rows(i).Cells(7).Value
                    Case Principale.IVA4.Text
                        ImponibileIVA4 = ImponibileIVA4 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIVANEW4 = TotaleIVANEW4 + DataGridView1.Rows(i).Cells(7).Value
                End Select
                TotaleScontoPercentuale = TotaleScontoPercentuale + DataGridView1.Rows(i).Cells(7).Value
                ' The IVA table is drawn once, when the loop reaches row ENDC - 1. On the last
                ' page that is the final row, so every bucket is complete. With zero rows the loop
                ' never runs and the table is not drawn.
                If i = ENDC - 1 Then
                    ' This keeps one decimal digit for the width estimate, so 1234,56 becomes
                    ' "1234,5". With no comma, the whole text is kept.
                    Dim ImpIva1visual As String = If(ImponibileIVA1.ToString.IndexOf(",") < 0, ImponibileIVA1.ToString, ImponibileIVA1.ToString.Substring(0, ImponibileIVA1.ToString.IndexOf(",") + 2))
                    ' Pads the amount to two decimals and shifts it so the numbers line up. 10,5
                    ' gets "0" added and prints "10,50" at 210 - 20 + 10 = 200. 10 gets ",00"
                    ' added and prints "10,00" at 210 - 10 = 200. 10,25 is printed unchanged at
                    ' 210 - 20 + 10 = 200.
                    If UBound(Split(ImponibileIVA1, ",")) = 1 Then
                        If ImponibileIVA1.ToString.LastIndexOf(",") = ImponibileIVA1.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf ImpIva1visual.LastIndexOf(",") = ImpIva1visual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    ' The first rate row is labelled with the ComboBox6 text, and its tax is fixed
                    ' at zero.
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, font4, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(ImponibileIVA1 & spazio, font4, Brushes.Black, (210 - (Int(ImpIva1visual.ToString.Length) * 5) + aspazio), 873)
                    aspazio = 0
                    TotaleIVA1 = "0,00"
                    ' Prints "0,00" at 300 - 5 + 0 = 295.
                    e.Graphics.DrawString(TotaleIVA1 & ",00", font4, Brushes.Black, (300 - (Int(TotaleIVA1.ToString.Length) * 5) + aspazio), 873)
                    ' Rates 2, 3 and 4 repeat the same pattern on rows 22 pixels apart, at y 895,
                    ' 917 and 939. The taxable amounts are aligned near x 210 and the tax near x
                    ' 300.
                    Dim ImpIva2visual As String = If(ImponibileIVA2.ToString.IndexOf(",") < 0, ImponibileIVA2.ToString, ImponibileIVA2.ToString.Substring(0, ImponibileIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImponibileIVA2, ",")) = 1 Then
                        If ImponibileIVA2.ToString.LastIndexOf(",") = ImponibileIVA2.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf ImpIva2visual.LastIndexOf(",") = ImpIva2visual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", font4, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ImponibileIVA2 & spazio, font4, Brushes.Black, (210 - (Int(ImpIva2visual.ToString.Length) * 5) + aspazio), 895)
                    ' The tax is taken on the taxable amount after subtracting column 7. For
                    ' example, (200 - 20) / 100 * 22 = 39,6, which the padding below prints as
                    ' "39,60".
                    TotaleIVA2 = ((ImponibileIVA2 - TotaleIVANEW2) / 100) * Principale.IVA2.Text
                    ' Rounding away from zero turns 0,125 into 0,13. Banker's rounding would give
                    ' 0,12.
                    TotaleIVA2 = Math.Round(TotaleIVA2, 2, MidpointRounding.AwayFromZero)
                    Dim TotScontoPercvisual As String = If(TotaleIVA2.ToString.IndexOf(",") < 0, TotaleIVA2.ToString, TotaleIVA2.ToString.Substring(0, TotaleIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIVA2, ",")) = 1 Then
                        If TotaleIVA2.ToString.LastIndexOf(",") = TotaleIVA2.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf TotScontoPercvisual.LastIndexOf(",") = TotScontoPercvisual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(TotaleIVA2 & spazio, font4, Brushes.Black, (300 - (Int(TotScontoPercvisual.ToString.Length) * 5) + aspazio), 895)
                    Dim ImpIva3visual As String = If(ImponibileIVA3.ToString.IndexOf(",") < 0, ImponibileIVA3.ToString, ImponibileIVA3.ToString.Substring(0, ImponibileIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImponibileIVA3, ",")) = 1 Then
                        If ImponibileIVA3.ToString.LastIndexOf(",") = ImponibileIVA3.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf ImpIva3visual.LastIndexOf(",") = ImpIva3visual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", font4, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(ImponibileIVA3 & spazio, font4, Brushes.Black, (210 - (Int(ImpIva3visual.ToString.Length) * 5) + aspazio), 917)
                    ' The rate text is converted to a number by the multiplication. If the rate
                    ' box holds non-numeric text, control goes to the handler.
                    TotaleIVA3 = ((ImponibileIVA3 - TotaleIVANEW3) / 100) * Principale.IVA3.Text
                    TotaleIVA3 = Math.Round(TotaleIVA3, 2, MidpointRounding.AwayFromZero)
                    Dim TotScontoPerc3visual As String = If(TotaleIVA3.ToString.IndexOf(",") < 0, TotaleIVA3.ToString, TotaleIVA3.ToString.Substring(0, TotaleIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIVA3, ",")) = 1 Then
                        If TotaleIVA3.ToString.LastIndexOf(",") = TotaleIVA3.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf TotScontoPerc3visual.LastIndexOf(",") = TotScontoPerc3visual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(TotaleIVA3 & spazio, font4, Brushes.Black, (300 - (Int(TotScontoPerc3visual.ToString.Length) * 5) + aspazio), 917)
                    Dim ImpIva4visual As String = If(ImponibileIVA4.ToString.IndexOf(",") < 0, ImponibileIVA4.ToString, ImponibileIVA4.ToString.Substring(0, ImponibileIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImpIva4visual, ",")) = 1 Then
                        If ImponibileIVA4.ToString.LastIndexOf(",") = ImponibileIVA4.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf ImpIva4visual.LastIndexOf(",") = ImpIva4visual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    ' Rate 4 uses the y 939 row, so it is the last line of the table.
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", font4, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(ImponibileIVA4 & spazio, font4, Brushes.Black, (210 - (Int(ImpIva4visual.ToString.Length) * 5) + aspazio), 939)
                    TotaleIVA4 = ((ImponibileIVA4 - TotaleIVANEW4) / 100) * Principale.IVA4.Text
                    TotaleIVA4 = Math.Round(TotaleIVA4, 2, MidpointRounding.AwayFromZero)
                    Dim TotScontoPerc4visual As String = If(TotaleIVA4.ToString.IndexOf(",") < 0, TotaleIVA4.ToString, TotaleIVA4.ToString.Substring(0, TotaleIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIVA4, ",")) = 1 Then
                        If TotaleIVA4.ToString.LastIndexOf(",") = TotaleIVA4.ToString.Length - 2 Then
                            aspazio = 10
                            spazio = "0"
                        ElseIf TotScontoPerc4visual.LastIndexOf(",") = TotScontoPerc4visual.Length - 1 Then
                            aspazio = 20
                            spazio = "00"
                        Else
                            aspazio = 10
                            spazio = ""
                        End If
                    Else
                        aspazio = 0
                        spazio = ",00"
                    End If
                    e.Graphics.DrawString(TotaleIVA4 & spazio, font4, Brushes.Black, (300 - (Int(TotScontoPerc4visual.ToString.Length) * 5) + aspazio), 939)
                End If
            Next i
            ' The printed discount is the sum of column 7 over the four buckets, so rows whose
            ' rate matched no bucket are left out. It is shown at y 807 and aligned near x 250.
            TotaleScontoPercentuale = TotaleIVANEW1 + TotaleIVANEW2 + TotaleIVANEW3 + TotaleIVANEW4
            Dim TotaleScontoPercvisual As String = If(TotaleScontoPercentuale.ToString.IndexOf(",") < 0, TotaleScontoPercentuale.ToString, TotaleScontoPercentuale.ToString.Substring(0, TotaleScontoPercentuale.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleScontoPercentuale, ",")) = 1 Then
                If TotaleScontoPercentuale.ToString.LastIndexOf(",") = TotaleScontoPercentuale.ToString.Length - 2 Then
                    aspazio = 10
                    spazio = "0"
                ElseIf TotaleScontoPercvisual.LastIndexOf(",") = TotaleScontoPercvisual.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    aspazio = 10
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TotaleScontoPercentuale & spazio, font4, Brushes.Black, (250 - (Int(TotaleScontoPercvisual.ToString.Length) * 5) + aspazio), 807)
            ' This is the total taxable amount over the four rates. It is printed at y 807 and
            ' aligned near x 90.
            Dim TotIva As Object = ImponibileIVA1 + ImponibileIVA2 + ImponibileIVA3 + ImponibileIVA4
            Imponibile = If(TotIva.ToString.IndexOf(",") < 0, TotIva.ToString, TotIva.ToString.Substring(0, TotIva.ToString.IndexOf(",") + 2))
            If UBound(Split(TotIva, ",")) = 1 Then
                If TotIva.ToString.LastIndexOf(",") = TotIva.ToString.Length - 2 Then '10,5
                    aspazio = 10
                    spazio = "0"
                ElseIf Imponibile.LastIndexOf(",") = Imponibile.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    aspazio = 10
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TotIva & spazio, font4, Brushes.Black, (90 - (Int(Imponibile.ToString.Length) * 5) + aspazio), 807)
            ' Multiplying by 1 forces the charge text boxes to numbers. A non-numeric
            ' box raises an error and jumps to gesterr. Example: 300 - 20 + 10 + 5 + 0 = 295.
            TotDoc = TotIva - TotaleScontoPercentuale + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' Unlike the other totals, the x here uses the full text length. 295 prints as
            ' "295,00" at 700 - 15 = 685.
            TotDocvisual = If(TotDoc.ToString.IndexOf(",") < 0, TotDoc.ToString, TotDoc.ToString.Substring(0, TotDoc.ToString.IndexOf(",") + 2))
            If UBound(Split(TotDoc, ",")) = 1 Then
                If TotDoc.ToString.LastIndexOf(",") = TotDoc.ToString.Length - 2 Then
                    aspazio = 10
                    spazio = "0"
                ElseIf TotDocvisual.LastIndexOf(",") = TotDocvisual.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    aspazio = 10
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TotDoc & spazio, font4, Brushes.Black, (700 - (Int(TotDoc.ToString.Length) * 5) + aspazio), 807)
            ' This is the total tax over the four rates, including the zero for rate 1. It is
            ' printed at 595, 840.
            Dim TotIva1visual As Double = TotaleIVA1 + TotaleIVA2 + TotaleIVA3 + TotaleIVA4
            Dim TotIvavisual As String = If(TotIva1visual.ToString.IndexOf(",") < 0, TotIva1visual.ToString, TotIva1visual.ToString.Substring(0, TotIva1visual.ToString.IndexOf(",") + 2))
            If UBound(Split(TotIva1visual, ",")) = 1 Then
                If TotIva1visual.ToString.LastIndexOf(",") = TotIva1visual.ToString.Length - 2 Then
                    aspazio = 10
                    spazio = "0"
                ElseIf TotIvavisual.LastIndexOf(",") = TotIvavisual.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    aspazio = 10
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TotIva1visual & spazio, font4, Brushes.Black, (595 - (Int(TotIvavisual.ToString.Length) * 5) + aspazio), 840)
            Dim TotDoc1 As Object = TotDoc + TotIva1visual
            ' The document total printed at the right of y 840 is read from column 1, row 0 of
            ' DataGridView3.
            TotDoc1 = DataGridView3.Item(1, 0).Value
            If UBound(Split(TotDoc1, ",")) = 1 Then
                aspazio = 20
                spazio = ""
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TotDoc1 & spazio, font4, Brushes.Black, 700 - (Int(TotDoc1.ToString.Length) * 5) + aspazio, 840)
            ' The three extra charges are printed as typed, at fixed x positions 100, 250 and 430,
            ' with the decimals padded. "5" prints as "5,00", "5,5" as "5,50" and "5," as "5,00".
            ' "5,25" is printed unchanged.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    aspazio = 10
                    spazio = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & spazio, font4, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    aspazio = 10
                    spazio = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & spazio, font4, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    aspazio = 10
                    spazio = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    aspazio = 20
                    spazio = "00"
                Else
                    spazio = ""
                End If
            Else
                aspazio = 0
                spazio = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & spazio, font4, Brushes.Black, 430, 840)

            ' This is the last page, so the job ends here. The counters are set back to their
            ' starting values so the next print begins at page 1, row 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            ' The row and page counts are recomputed from the grid as it is now, ready for the
            ' next print job.
            NumeroRighe = DataGridView1.Rows.Count
            ' Page count is rows/20 rounded up, so 20 rows give Int(1,99) = 1 page and 21 rows
            ' give Int(2,04) = 2 pages. The 0,01 stops an exact multiple of 20 from adding an
            ' empty page. With zero rows the result is raised to 1 page.
            NumPagine = Math.Max(1, CInt(Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))))
            RIGHEfatte = 0
        Else
            ' More pages follow. STARTC, ENDC and RIGHEfatte are kept, so the next call continues
            ' from the following row.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The normal path also falls through to this label. Err.Number is then 0, so only the fonts are
' disposed.
gesterr:
        If Err.Number <> 0 Then
            ' Releases the reader and the connection if the error left them open. Otherwise the
            ' next page or the next job would find them still in use.
            If READER IsNot Nothing AndAlso Not READER.IsClosed Then READER.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' Resets the paging counters so a failed job cannot make the next print start in the
            ' middle of the rows. NumeroRighe and NumPagine are not reset here.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim LogFile As String = Application.StartupPath & "\Error.log"
            Dim strError As String
            ' Builds the log line with an unpadded day/month/year and time. For example, 9:05 on 3
            ' March is written as "3/3/... Ora:9:5".
            strError = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf
            System.IO.File.AppendAllText(LogFile, strError)
        Else

        End If
        ' The fonts are released on both the normal path and the error path, because both reach
        ' these lines.
        font1.Dispose()
        font2.Dispose()
        font3.Dispose()
        font4.Dispose()
        font5.Dispose()
        font6.Dispose()
    End Sub

End Class
