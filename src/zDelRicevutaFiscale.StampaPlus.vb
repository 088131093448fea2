' Draws one page of a receipt each time the PrintDocument raises PrintPage: a background image,
' the seller header read from the first row of the DatiFatture table, the customer block and
' receipt data from the form's controls, then this page's share of the DataGridView1 item rows.
' Paging lives in counters declared outside this method (STARTC, ENDC, RigaI, RIGHEfatte,
' NumPagParziale, NumPagine, NumeroRighe), which carry over between calls, so each call resumes
' where the previous page stopped and sets HasMorePages to ask for the next one. The per-rate
' totals, taxes and grand totals are computed and printed only on the last page. After that the
' counters are reset and the line count is re-estimated for the next run. Amounts are roughly
' right-aligned at about 5 units per character and padded to two decimals, depending on where a
' comma falls in their text.
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient
Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call renders one page. Grid cells 0 to 5 form the item line, and cells 5 to 7 feed the
    ''' totals. Amount text is expected to use a comma as decimal separator.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo below, errors are ignored, so a failure to open the connection
        ' or to draw the background does not stop the page.
        On Error Resume Next
        Dim StrSql As New MySqlCommand
        ' The connection is opened only if it is closed. It is closed again at the end of the page
        ' or in the error handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        StrSql.Connection = objConnection
        Dim StrSql1 As String
        Dim BOLLO As Integer = 0

        Dim Carattere7 As New Font("Arial", 8)
        Dim Carattere10 As New Font("Arial", 10)
        Dim Carattere11 As New Font("Arial", 11, FontStyle.Bold)
        Dim Carattere2 As New Font("Arial", 10)
        Dim Carattere3 As New Font("Arial", 16, FontStyle.Bold)
        Dim Carattere4 As New Font("Arial", 7, FontStyle.Bold)
        Dim Scontrino As String

        ' The background fills an 800 by 1200 area from the top-left corner, and everything else
        ' is drawn over it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        Dim selelogo As String
        ' LOGO 
        On Error GoTo lblError
        ' From here any error jumps to lblError and skips the paging updates, so HasMorePages
        ' keeps its default of False and printing stops. Only the first row of DatiFatture is
        ' read; an empty table makes the read of column 10 fail and go to the handler.
        Dim SelectStr As String = "Select * FROM DatiFatture"
        Dim sqlCmd As New MySqlCommand(SelectStr, objConnection)
        Dim item_Row As MySqlDataReader
        item_Row = sqlCmd.ExecuteReader()
        item_Row.Read()
        ' Column 10 holds a file path, and whether that file exists chooses between the two header
        ' layouts.
        selelogo = item_Row(10)
        If IO.File.Exists(selelogo) Then
            ' Image.FromFile keeps the file open until the image is disposed, so the logo is
            ' released right after drawing.
            Dim logo As Image = Image.FromFile(selelogo)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            logo.Dispose()
            ' With a logo, columns 1 to 9 are drawn in small bold text in 10-unit steps below the
            ' image, from y 111 to 151.
            Scontrino = item_Row(1).ToString
            e.Graphics.DrawString(Scontrino, Carattere4, Brushes.Black, 40, 111)
            Scontrino = item_Row(2).ToString + "   N° " + item_Row(3).ToString
            e.Graphics.DrawString(Scontrino, Carattere4, Brushes.Black, 40, 121)
            Scontrino = "CAP " + item_Row(4).ToString + " - " + item_Row(5).ToString + " - " + item_Row(6).ToString
            e.Graphics.DrawString(Scontrino, Carattere4, Brushes.Black, 40, 131)
            Scontrino = "Piva " + item_Row(7).ToString + " - CF " + item_Row(8).ToString
            e.Graphics.DrawString(Scontrino, Carattere4, Brushes.Black, 40, 141)
            Scontrino = item_Row(9).ToString
            e.Graphics.DrawString(Scontrino, Carattere4, Brushes.Black, 40, 151)
        Else
            ' Without a logo, the same columns use the larger bold font in 25-unit steps from y
            ' 20, filling the space the logo would take.
            Scontrino = item_Row(1).ToString
            e.Graphics.DrawString(Scontrino, Carattere11, Brushes.Black, 40, 20)
            Scontrino = item_Row(2).ToString + "   N° " + item_Row(3).ToString
            e.Graphics.DrawString(Scontrino, Carattere11, Brushes.Black, 40, 45)
            Scontrino = "CAP " + item_Row(4).ToString + " - " + item_Row(5).ToString + " - " + item_Row(6).ToString
            e.Graphics.DrawString(Scontrino, Carattere11, Brushes.Black, 40, 70)
            Scontrino = "Piva " + item_Row(7).ToString + " - CF " + item_Row(8).ToString
            e.Graphics.DrawString(Scontrino, Carattere11, Brushes.Black, 40, 95)
            Scontrino = item_Row(9).ToString
            e.Graphics.DrawString(Scontrino, Carattere11, Brushes.Black, 40, 120)
        End If
        ' The reader is closed before the connection is used again.
        item_Row.Close()

        ' The customer block goes in the right column at x 450, and two more fields go on the
        ' receipt data line at y 175.
        Scontrino = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 450, 40)
        Scontrino = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 450, 60)
        Scontrino = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 450, 80)
        Scontrino = TextBox8.Text
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 505, 175)
        Scontrino = TextBox9.Text
        e.Graphics.DrawString(Scontrino, Carattere7, Brushes.Black, 640, 175)

        ' The date is built as day/month/year text and converted with the current culture, so an
        ' invalid combination raises an error and goes to the handler. Assigning it to Scontrino
        ' prints it in the culture's short date form.
        Dim Ricevuta As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Scontrino = "Ricevuta Fiscale"
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 40, 175)
        Scontrino = ComboBox7.Text
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 210, 175)
        Scontrino = Ricevuta
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 280, 175)
        ' The current page number is printed over the total page count, both read from the shared
        ' paging state.
        Scontrino = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 375, 175)

        Scontrino = ComboBox4.Text
        e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 40, 240)
        ' The receipt number line appears only when TextBox23 is not empty.
        If TextBox23.Text <> "" Then
            Scontrino = "N° sc: " + TextBox23.Text
            e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 40, 205)
        End If
        ' The exemption note appears near the foot of the page only when ComboBox6 is visible.
        If ComboBox6.Visible = True Then
            Scontrino = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Scontrino, Carattere10, Brushes.Black, 40, 963)
        End If

        Dim contTemp, contTemp2, contTemp3 As Integer

        ' STARTC and ENDC count line slots, not grid rows. Each page starts where the previous one
        ' ended. The last page runs to NumeroRighe; other pages take RigheAssegnatePerPagina more
        ' slots. Example: with 20 per page and 45 slots, the pages cover 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If
        ' The y position subtracts the slots of earlier pages, so each page starts at y 280 and
        ' moves down in 25-unit steps. Example: with 20 per page, slot 23 on page 2 lands at 280 +
        ' 575 - 500 = 355.
        For contTemp = STARTC To ENDC - 1

            ' A row is drawn only while fewer slots have been used than NumeroRighe. RigaI
            ' advances once per loop pass, while long descriptions move contTemp ahead by extra
            ' slots.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, Carattere10, Brushes.Black, 40, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                ' A description shorter than 35 characters fits in one slot; a longer one is
                ' wrapped onto the slots below.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, Carattere10, Brushes.Black, 148, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    ' An amount whose text has exactly one comma is printed as is and shifted 20
                    ' units right; any other text gets ",00" appended. Example: "12" prints
                    ' "12,00" at 580 - 10 = 570, and "12,5" prints "12,5" at 580 - 20 + 20 = 580.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        BOLLO = 20
                        StrSql1 = ""
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & StrSql1, Carattere10, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + BOLLO, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                    ' The line total in cell 5 follows the same rule, aligned against x 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        BOLLO = 20
                        StrSql1 = ""
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & StrSql1, Carattere10, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + BOLLO, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    ' A one-line row uses one slot.
                    RIGHEfatte += 1
                Else
                    Dim ContTemp5 As Integer
                    ' The description is cut into 35-character chunks. Example: 80 characters give
                    ' Int(79/35)+1 = 3 chunks, covering 0-35, 35-70 and 70-80.
                    contTemp3 = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / 35) + 1
                    contTemp2 = 0
                    For ContTemp5 = 0 To contTemp3 - 1
                        ' Every chunk but the last fills 35 characters and moves contTemp, the For
                        ' counter, one slot down, so the next grid row starts below the wrapped
                        ' text. Example: an 80-character description prints on three consecutive
                        ' slots.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (ContTemp5 + 1) * 35 Then
                            contTemp2 = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * ContTemp5, contTemp2), Carattere10, Brushes.Black, 148, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            contTemp += 1
                        Else
                            ' The last chunk takes whatever is left, from 1 to 35 characters.
                            contTemp2 = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - ContTemp5 * 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * ContTemp5, contTemp2), Carattere10, Brushes.Black, 148, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                        End If
                    Next
                    ' The slots used by the wrapped text count toward NumeroRighe.
                    RIGHEfatte += contTemp3


                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        BOLLO = 20
                        StrSql1 = ""
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    ' The amounts of a wrapped row go on the slot of its last chunk, because
                    ' contTemp has already moved there.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & StrSql1, Carattere10, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + BOLLO, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)


                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        BOLLO = 20
                        StrSql1 = ""
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & StrSql1, Carattere10, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + BOLLO, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                End If
                ' Cells 0 and 1 are joined into one text, right-aligned by cell 1's length against
                ' x 460, on the row's last slot.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, Carattere10, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + contTemp * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
            End If
            ' RigaI is shared state, so the next page continues from the next grid row.
            RigaI = RigaI + 1
        Next

        ' Totals are printed only on the last page; every other page just requests another call.
        If NumPagParziale = NumPagine Then
            Dim TOT1, TOT2, TOT3, TOT4, TOT5, TOT7, TOT8, TOT9, TOT10, TOT11, TOT12, TOT13, TOT14 As Double
            Dim ETotale As String
            '----------------Calcolo Totale iva----------------
            TOT1 = 0
            TOT2 = 0
            TOT3 = 0
            TOT4 = 0
            TOT5 = 0
            TOT7 = 0
            TOT8 = 0
            TOT9 = 0
            TOT10 = 0
            TOT11 = 0
            TOT12 = 0
            TOT13 = 0
            TOT14 = 0
            Dim Totali As Object
            Dim Totali2, Totali3, Totali5 As String
            Totali3 = ""
            Totali5 = ""
            ' Every grid row is scanned here, not only this page's rows. Cell 6 holds the rate
            ' text. Rows matching FIVA1 to FIVA4 add cell 5 to TOT1-TOT4 and cell 7 to TOT10,
            ' TOT14, TOT13 and TOT12. Rows with any other rate are left out of those totals.
            For contTemp = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(contTemp).Cells(6).Value.ToString
                    Case FIVA1
                        TOT1 += DataGridView1.Rows(contTemp).Cells(5).Value
                        TOT10 += DataGridView1.Rows(contTemp).Cells(7).Value
                    Case FIVA2
                        TOT2 += DataGridView1.Rows(contTemp).Cells(5).Value
                        TOT14 += DataGridView1.Rows(contTemp).Cells(7).Value
                    Case FIVA3
                        TOT3 += DataGridView1.Rows(contTemp).Cells(5).Value
                        TOT13 += DataGridView1.Rows(contTemp).Cells(7).Value
                    Case FIVA4
                        TOT4 += DataGridView1.Rows(contTemp).Cells(5).Value
                        TOT12 += DataGridView1.Rows(contTemp).Cells(7).Value
                End Select
                ' This running TOT5 is replaced after the loop by the sum of the four per-rate
                ' cell 7 totals.
                TOT5 += DataGridView1.Rows(contTemp).Cells(7).Value
                ' The rate block is drawn once, on the last pass, when all the sums are complete.
                If contTemp = DataGridView1.RowCount - 1 Then
                    ' The string is cut to one digit after the comma and used only to measure
                    ' width. With no comma, the whole text is kept.
                    ETotale = If(TOT1.ToString.IndexOf(",") < 0, TOT1.ToString, TOT1.ToString.Substring(0, (TOT1.ToString.IndexOf(",") + 2)))
                    If UBound(Split(TOT1, ",")) = 1 Then
                        ' One digit after the comma gets one zero and moves the text 10 units.
                        ' Example: 12,5 prints "12,50" at 210 - 20 + 10 = 200.
                        If TOT1.ToString.LastIndexOf(",") = TOT1.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale.LastIndexOf(",") = ETotale.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    ' The first rate line also shows ComboBox6's text next to the rate.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Carattere10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TOT1 & StrSql1, Carattere10, Brushes.Black, 210 - Int(ETotale.ToString.Length) * 5 + BOLLO, 873)
                    BOLLO = 0
                    ' TOT7 is a Double, so this text becomes zero. The first rate therefore shows
                    ' a tax of "0,00" and adds nothing to TOT15.
                    TOT7 = "0,00"
                    e.Graphics.DrawString(TOT7 & ",00", Carattere10, Brushes.Black, 300 - Int(TOT7.ToString.Length) * 5 + BOLLO, 873)

                    Dim ETotale1 As String
                    ' The second rate is formatted the same way. With two or more decimals nothing
                    ' is appended and the text moves 10 units. Example: 12,34 is cut to "12,3" for
                    ' its width and prints at 210 - 20 + 10 = 200.
                    ETotale1 = If(TOT2.ToString.IndexOf(",") < 0, TOT2.ToString, TOT2.ToString.Substring(0, (TOT2.ToString.IndexOf(",") + 2)))
                    If UBound(Split(TOT2, ",")) = 1 Then
                        If TOT2.ToString.LastIndexOf(",") = TOT2.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale1.LastIndexOf(",") = ETotale1.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", Carattere10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TOT2 & StrSql1, Carattere10, Brushes.Black, 210 - Int(ETotale1.ToString.Length) * 5 + BOLLO, 895)
                    ' The tax is the rate applied to cell 5 minus cell 7 for that rate, rounded to
                    ' cents with halves away from zero. Example: TOT2 = 110, TOT14 = 10 and FIVA2
                    ' = 10 give 100 / 100 * 10 = 10, printed "10,00".
                    TOT8 = (TOT2 - TOT14) / 100 * FIVA2
                    TOT8 = Math.Round(TOT8, 2, MidpointRounding.AwayFromZero)
                    Dim ETotale0 As String
                    ETotale0 = If(TOT8.ToString.IndexOf(",") < 0, TOT8.ToString, TOT8.ToString.Substring(0, (TOT8.ToString.IndexOf(",") + 2)))
                    If UBound(Split(TOT8, ",")) = 1 Then
                        If TOT8.ToString.LastIndexOf(",") = TOT8.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale0.LastIndexOf(",") = ETotale0.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(TOT8 & StrSql1, Carattere10, Brushes.Black, 300 - Int(ETotale0.ToString.Length) * 5 + BOLLO, 895)


                    Dim ETotale2 As String
                    ' The third rate is laid out like the second, one row lower at y 917.
                    ETotale2 = If(TOT3.ToString.IndexOf(",") < 0, TOT3.ToString, TOT3.ToString.Substring(0, (TOT3.ToString.IndexOf(",") + 2)))
                    If UBound(Split(TOT3, ",")) = 1 Then
                        If TOT3.ToString.LastIndexOf(",") = TOT3.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale2.LastIndexOf(",") = ETotale2.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", Carattere10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TOT3 & StrSql1, Carattere10, Brushes.Black, 210 - Int(ETotale2.ToString.Length) * 5 + BOLLO, 917)
                    ' The same tax rule applies here, using TOT13 and FIVA3.
                    TOT9 = (TOT3 - TOT13) / 100 * FIVA3
                    TOT9 = Math.Round(TOT9, 2, MidpointRounding.AwayFromZero)
                    Dim ETotale3 As String
                    ETotale3 = If(TOT9.ToString.IndexOf(",") < 0, TOT9.ToString, TOT9.ToString.Substring(0, (TOT9.ToString.IndexOf(",") + 2)))
                    If UBound(Split(TOT9, ",")) = 1 Then
                        If TOT9.ToString.LastIndexOf(",") = TOT9.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale3.LastIndexOf(",") = ETotale3.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(TOT9 & StrSql1, Carattere10, Brushes.Black, 300 - Int(ETotale3.ToString.Length) * 5 + BOLLO, 917)

                    Dim ETotale4 As String
                    ETotale4 = If(TOT4.ToString.IndexOf(",") < 0, TOT4.ToString, TOT4.ToString.Substring(0, (TOT4.ToString.IndexOf(",") + 2)))
                    ' Testing the cut text gives the same answer as testing TOT4, because the cut
                    ' keeps the comma.
                    If UBound(Split(ETotale4, ",")) = 1 Then
                        If TOT4.ToString.LastIndexOf(",") = TOT4.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale4.LastIndexOf(",") = ETotale4.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", Carattere10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TOT4 & StrSql1, Carattere10, Brushes.Black, 210 - Int(ETotale4.ToString.Length) * 5 + BOLLO, 939)
                    ' The fourth rate's tax comes from TOT4 minus TOT12.
                    TOT11 = (TOT4 - TOT12) / 100 * FIVA4
                    TOT11 = Math.Round(TOT11, 2, MidpointRounding.AwayFromZero)
                    Dim ETotale5 As String
                    ETotale5 = If(TOT11.ToString.IndexOf(",") < 0, TOT11.ToString, TOT11.ToString.Substring(0, (TOT11.ToString.IndexOf(",") + 2)))
                    If UBound(Split(TOT11, ",")) = 1 Then
                        If TOT11.ToString.LastIndexOf(",") = TOT11.ToString.Length - 2 Then
                            BOLLO = 10
                            StrSql1 = "0"
                        ElseIf ETotale5.LastIndexOf(",") = ETotale5.Length - 1 Then
                            BOLLO = 20
                            StrSql1 = "00"
                        Else
                            BOLLO = 10
                            StrSql1 = ""
                        End If
                    Else
                        BOLLO = 0
                        StrSql1 = ",00"
                    End If
                    e.Graphics.DrawString(TOT11 & StrSql1, Carattere10, Brushes.Black, 300 - Int(ETotale5.ToString.Length) * 5 + BOLLO, 939)
                End If
            Next

            ' Only rows with one of the four rates count toward this total of cell 7.
            TOT5 = TOT10 + TOT14 + TOT13 + TOT12
            ' This uses the same formatting as the rate lines. Example: TOT5 = 50 prints "50,00"
            ' at 250 - 10 = 240.
            Totali2 = If(TOT5.ToString.IndexOf(",") < 0, TOT5.ToString, TOT5.ToString.Substring(0, (TOT5.ToString.IndexOf(",") + 2)))
            If UBound(Split(TOT5, ",")) = 1 Then
                If TOT5.ToString.LastIndexOf(",") = TOT5.ToString.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf Totali2.LastIndexOf(",") = Totali2.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    BOLLO = 10
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(TOT5 & StrSql1, Carattere10, Brushes.Black, 250 - Int(Totali2.ToString.Length) * 5 + BOLLO, 807)

            ' Totali is an Object holding a Double, so ToString and Split see the same text the
            ' rate lines produce. Example: 150 prints "150,00" at 90 - 15 = 75.
            Totali = TOT1 + TOT2 + TOT3 + TOT4
            Totali3 = If(Totali.ToString.IndexOf(",") < 0, Totali.ToString, Totali.ToString.Substring(0, (Totali.ToString.IndexOf(",") + 2)))
            If UBound(Split(Totali, ",")) = 1 Then
                If Totali.ToString.LastIndexOf(",") = Totali.ToString.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf Totali3.LastIndexOf(",") = Totali3.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    BOLLO = 10
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(Totali & StrSql1, Carattere10, Brushes.Black, 90 - Int(Totali3.ToString.Length) * 5 + BOLLO, 807)

            Dim TOT6 As Double
            ' Multiplying by 1 converts each charge box through the current culture. A
            ' non-numeric box raises an error and jumps to the handler. Example: 150 - 50 + 5 + 0
            ' + 2 = 107.
            TOT6 = Totali - TOT5 + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            Totali5 = If(TOT6.ToString.IndexOf(",") < 0, TOT6.ToString, TOT6.ToString.Substring(0, (TOT6.ToString.IndexOf(",") + 2)))

            If UBound(Split(TOT6, ",")) = 1 Then
                If TOT6.ToString.LastIndexOf(",") = TOT6.ToString.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf Totali5.LastIndexOf(",") = Totali5.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    BOLLO = 10
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            ' The width offset here uses the full text of TOT6, not the cut Totali5.
            e.Graphics.DrawString(TOT6 & StrSql1, Carattere10, Brushes.Black, 700 - Int(TOT6.ToString.Length) * 5 + BOLLO, 807)

            Dim TOT15 As Double
            Dim TOT16 As String
            ' TOT15 sums the four rate taxes. Example: 0 + 10 + 4,4 + 0 = 14,4, printed "14,40".
            TOT15 = TOT7 + TOT8 + TOT9 + TOT11
            TOT16 = If(TOT15.ToString.IndexOf(",") < 0, TOT15.ToString, TOT15.ToString.Substring(0, (TOT15.ToString.IndexOf(",") + 2)))
            If UBound(Split(TOT15, ",")) = 1 Then
                If TOT15.ToString.LastIndexOf(",") = TOT15.ToString.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf TOT16.LastIndexOf(",") = TOT16.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    BOLLO = 10
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(TOT15 & StrSql1, Carattere10, Brushes.Black, 595 - Int(TOT16.ToString.Length) * 5 + BOLLO, 840)

            Dim TotaleFDoc As Object
            ' The sum is replaced at once by the value in column 1, row 0 of DataGridView3, and
            ' that value is what gets printed.
            TotaleFDoc = TOT6 + TOT15
            TotaleFDoc = DataGridView3(1, 0).Value
            If UBound(Split(TotaleFDoc, ",")) = 1 Then
                BOLLO = 20
                StrSql1 = ""
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(TotaleFDoc & StrSql1, Carattere10, Brushes.Black, 700 - Int(TotaleFDoc.ToString.Length) * 5 + BOLLO, 840)
            ' The charge boxes print at fixed x positions, so only the suffix matters here. One
            ' digit after the comma adds "0", a trailing comma adds "00", and no comma adds ",00".
            ' Example: "5," prints "5,00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & StrSql1, Carattere10, Brushes.Black, 100, 840)

            ' The second charge box follows the same rule, printed at x 250.
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & StrSql1, Carattere10, Brushes.Black, 250, 840)

            ' The third charge box follows the same rule, printed at x 430.
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    BOLLO = 10
                    StrSql1 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    BOLLO = 20
                    StrSql1 = "00"
                Else
                    StrSql1 = ""
                End If
            Else
                BOLLO = 0
                StrSql1 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & StrSql1, Carattere10, Brushes.Black, 430, 840)

            ' The job ends here, and the paging state is reset so the next print starts at page 1,
            ' slot 0.
            e.HasMorePages = False 'indica che non ci sono altre pagine da stampare
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For contTemp = 0 To DataGridView1.Rows.Count - 1
                ' Each row is estimated at Int(length / 35) + 1 slots. Example: 80 characters give
                ' 2 + 1 = 3, and 20 characters give 1.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(contTemp).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Subtracting 0.01 stops an exact multiple from adding a page. Example: 40 slots at 20
            ' per page give Int(2.99) = 2 pages, and 41 slots give Int(3.04) = 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
        Else
            ' The next PrintPage call prints the following page, starting where this one stopped.
            e.HasMorePages = True 'indica che ci sono altre pagine da stampare
            NumPagParziale = NumPagParziale + 1
        End If
        ' On the normal path the connection closes here. Control then falls into lblError with no
        ' error set, so only the font disposal runs.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
lblError:
        ' On error, the reader and connection are closed and the user is shown a message. A line
        ' with date, time, error number, Err.Erl and description is appended to Error.log in the
        ' startup folder.
        If Err.Number <> 0 Then
            If item_Row IsNot Nothing AndAlso Not item_Row.IsClosed Then item_Row.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        ' The fonts are disposed on both paths, because this code follows the handler block.
        Carattere7.Dispose()
        Carattere10.Dispose()
        Carattere11.Dispose()
        Carattere2.Dispose()
        Carattere3.Dispose()
        Carattere4.Dispose()
    End Sub
End Class
