' Prints an order document page by page through the PrintPage event of PrintDocument1. Each call
' draws a full-page background, then the sender's details from the first row of DatiOrdinazione,
' then the customer and order header from the form's controls, then up to 20 rows of
' DataGridView1. On the last page it also sums the rows by the four rates FIVA1 to FIVA4 and draws
' the totals. The counters STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte
' carry state from one call to the next and are reset when the job ends or fails. Any runtime
' error jumps to saltoEsr, which cleans up, shows a message and appends a line to Error.log.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class zVisualOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. Setting e.HasMorePages to True makes the framework call it
    ''' again. The paging depends on ENDC being 0 and NumPagParziale being 1 when the job starts,
    ''' which is the state the end-of-job reset leaves behind.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Until the next On Error statement, a failure while opening the connection or drawing the
        ' background is skipped, and printing goes on.
        On Error Resume Next

        Dim myConnection As New MySqlCommand

        ' objConnection is shared by the form, so it is opened only when closed. It is closed
        ' again before this method returns.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        myConnection.Connection = objConnection


        Dim spazio As Integer = 0
        Dim spazioc As String
        Dim testo As String
        Dim Rs As MySqlDataReader

        ' All six fonts are disposed at saltoEsr, which runs on both the normal path and the error
        ' path.
        Dim tipoSTD As New Font("Arial", 8)
        Dim tipoMedio As New Font("Arial", 10)
        Dim tipoGrande As New Font("Arial", 11, FontStyle.Bold)
        Dim tipoCliente As New Font("Arial", 10)
        Dim tipoCQiva As New Font("Arial", 16, FontStyle.Bold)
        Dim tipoSTDB As New Font("Arial", 7, FontStyle.Bold)

        ' The background image fills the whole 800x1200 page and is drawn first, so every later
        ' string is drawn on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error ends the page drawing and goes to the cleanup and logging at
        ' saltoEsr.
        On Error GoTo saltoEsr

        Dim S1 As String
        ' Only the first row of the result is used. The code reads columns by position: column 1
        ' through 9 hold the sender's text fields and column 10 holds the logo path. If the query
        ' returns no row, reading Item raises an error and control goes to saltoEsr.
        S1 = "Select * FROM DatiOrdinazione"
        Dim cmd As New MySqlCommand(S1, objConnection)
        Rs = cmd.ExecuteReader
        Rs.Read()

        Dim loga As String
        loga = Rs.Item(10)

        'cont
        If IO.File.Exists(loga) Then
            ' When the logo file exists, the sender block moves down under the 200x100 logo and
            ' uses the small bold font at 10-point steps. Without a logo, the same five lines are
            ' drawn higher up in the large font at 25-point steps.
            Dim logo As System.Drawing.Image = System.Drawing.Image.FromFile(loga)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so disposing it here
            ' releases the logo file after each page.
            logo.Dispose()
            testo = Rs.Item(1).ToString ' rag soc
            e.Graphics.DrawString(testo, tipoSTDB, Brushes.Black, 40, 111)
            testo = Rs.Item(2).ToString & "   N° " & Rs.Item(3).ToString 'via num
            e.Graphics.DrawString(testo, tipoSTDB, Brushes.Black, 40, 121)
            testo = "CAP " & Rs.Item(4).ToString & " - " & Rs.Item(5).ToString & " - " & Rs.Item(6).ToString 'citta provincia cap nazione
            e.Graphics.DrawString(testo, tipoSTDB, Brushes.Black, 40, 131)
            testo = "Piva " & Rs.Item(7).ToString & " - CF " & Rs.Item(8).ToString 'piva cf
            e.Graphics.DrawString(testo, tipoSTDB, Brushes.Black, 40, 141)
            testo = Rs.Item(9).ToString 'telefono
            e.Graphics.DrawString(testo, tipoSTDB, Brushes.Black, 40, 151)

        Else
            testo = Rs.Item(1).ToString ' rag soc
            e.Graphics.DrawString(testo, tipoGrande, Brushes.Black, 40, 20)
            testo = Rs.Item(2).ToString & "   N° " & Rs.Item(3).ToString 'via num
            e.Graphics.DrawString(testo, tipoGrande, Brushes.Black, 40, 45)
            testo = "CAP " & Rs.Item(4).ToString & " - " & Rs.Item(5).ToString & " - " & Rs.Item(6).ToString 'citta provincia cap nazione
            e.Graphics.DrawString(testo, tipoGrande, Brushes.Black, 40, 70)
            testo = "Piva " & Rs.Item(7).ToString & " - CF " & Rs.Item(8).ToString 'piva cf
            e.Graphics.DrawString(testo, tipoGrande, Brushes.Black, 40, 95)
            testo = Rs.Item(9).ToString 'telefono
            e.Graphics.DrawString(testo, tipoGrande, Brushes.Black, 40, 120)
        End If
        ' The reader must be closed here, because later steps in this method do not use it and a
        ' MySQL connection allows only one open reader.
        Rs.Close()
        'end cont

        testo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text ' pre nome
        ' The recipient block is drawn at x 450. Its text comes straight from the form's text
        ' boxes as typed, with no checks.
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 450, 40)
        testo = "Via " & TextBox4.Text & " N° " & TextBox5.Text ' via numero
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 450, 60)
        testo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")" ' citta provincia 
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 450, 80)
        testo = TextBox8.Text ' cap
        ' The postal code and the tax code are drawn on the y 175 header row, not in the address
        ' block.
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 505, 175)
        testo = TextBox9.Text ' cf
        e.Graphics.DrawString(testo, tipoSTD, Brushes.Black, 640, 175)

        ' If GIORNO and the two combo boxes do not make a valid date, the failed assignment is
        ' skipped. fino then keeps the default Date value, and that value is what gets printed.
        On Error Resume Next

        Dim fino As Date
        fino = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        ' Switches back to jumping to saltoEsr for the rest of the method.
        On Error GoTo saltoEsr

        testo = "Ordinazione" ' ordinazione
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 40, 175)
        testo = ComboBox7.Text ' numero
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 210, 175)
        testo = fino ' data
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 280, 175)
        ' Shows the page as current/total, for example 2/3 on the second page of a 45-row order.
        testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 375, 175)


        'modalita di pagamento
        'valuta
        testo = ComboBox4.Text
        e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 40, 240)
        'validità
        If Not TextBox23.Text = "" Then
            ' The validity line is printed only when TextBox23 is not empty.
            testo = "Validità " & TextBox23.Text
            e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 40, 205)
        End If

        'IVA AREA MIDP
        If ComboBox6.Visible = True Then
            ' The exemption line is printed only while ComboBox6 is visible on the form, so the
            ' form's current state changes what gets printed.
            testo = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(testo, tipoMedio, Brushes.Black, 40, 963)
        End If


        ' Each page takes the rows from the previous ENDC up to either the next 20 or the end of
        ' the list. For example, with 45 rows and 3 pages: page 1 draws rows 0-19, page 2 draws
        ' 20-39, and page 3 draws 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        Dim ax As Integer
        ' The y position subtracts 500 points for each earlier page, so every page starts at 280.
        ' On page 2, row 23 lands at 280 + 575 - 500 = 355, which is the fourth slot.
        For ax = STARTC To ENDC - 1

            ' RIGHEfatte - 1 < NumeroRighe - 1 is the same test as RIGHEfatte < NumeroRighe. Rows
            ' are drawn only while fewer than NumeroRighe have been drawn in this job.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The x position moves left by 5 points per character of cell 1, which roughly
                ' right-aligns the text at 460. A 4-character value starts at 440.
                e.Graphics.DrawString(DataGridView1.Rows(ax).Cells(0).Value & " " & DataGridView1.Rows(ax).Cells(1).Value, tipoMedio, Brushes.Black, 460 - Int(DataGridView1.Rows(ax).Cells(1).Value.ToString.Length) * 5, 280 + ax * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(ax).Cells(2).Value, tipoMedio, Brushes.Black, 40, 280 + ax * 25 - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(ax).Cells(3).Value, tipoMedio, Brushes.Black, 148, 280 + ax * 25 - ((NumPagParziale - 1) * 20 * 25))
                ' Exactly one comma means the value already has decimals: it is printed as it is,
                ' shifted 20 points right. Any other value gets ",00" added with no shift. For
                ' example, "12" prints as "12,00" at 570, and "12,5" prints as "12,5" at 580.
                If UBound(Split(DataGridView1.Rows(ax).Cells(4).Value.ToString, ",")) = 1 Then
                    spazio = 20
                    spazioc = ""
                Else
                    spazio = 0
                    spazioc = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(ax).Cells(4).Value & spazioc, tipoMedio, Brushes.Black, 580 - Int(DataGridView1.Rows(ax).Cells(4).Value.ToString.Length) * 5 + spazio, 280 + ax * 25 - ((NumPagParziale - 1) * 20 * 25))

                If UBound(Split(DataGridView1.Rows(ax).Cells(5).Value.ToString, ",")) = 1 Then
                    spazio = 20
                    spazioc = ""
                Else
                    spazio = 0
                    spazioc = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(ax).Cells(5).Value & spazioc, tipoMedio, Brushes.Black, 700 - Int(DataGridView1.Rows(ax).Cells(5).Value.ToString.Length) * 5 + spazio, 280 + ax * 25 - ((NumPagParziale - 1) * 20 * 25))
                ' Records how many rows have been drawn so far in this print job.
                RIGHEfatte = ax + 1
            End If
        Next

        ' Totals are drawn only on the last page. All other pages just ask for another page.
        If NumPagParziale = NumPagine Then

            Dim FIVA1total As Double = 0
            Dim FIVA2total As Double = 0
            Dim FIVA3total As Double = 0
            Dim FIVA4total As Double = 0

            Dim FIVA1parz As Double = 0
            Dim FIVA2parz As Double = 0
            Dim FIVA3parz As Double = 0
            Dim FIVA4parz As Double = 0

            Dim FIVAtot As Double = 0

            Dim FIVA1imp As Double = 0
            Dim FIVA2imp As Double = 0
            Dim FIVA3imp As Double = 0
            Dim FIVA4imp As Double = 0

            Dim Fvalor As String = ""
            Dim Fvalora As String = ""

            ' The loop scans every grid row, not only the rows on this page. A row whose cell 6
            ' text matches none of FIVA1 to FIVA4 adds nothing to the per-rate sums.
            For i = 0 To DataGridView1.RowCount() - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        FIVA1total += DataGridView1.Rows(i).Cells(5).Value
                        FIVA1imp += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        FIVA2total += DataGridView1.Rows(i).Cells(5).Value
                        FIVA2imp += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        FIVA3total += DataGridView1.Rows(i).Cells(5).Value
                        FIVA3imp += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        FIVA4total += DataGridView1.Rows(i).Cells(5).Value
                        FIVA4imp += DataGridView1.Rows(i).Cells(7).Value
                End Select
                ' This running sum includes rows of any rate. It is replaced later by the sum of
                ' the four per-rate amounts.
                FIVAtot += DataGridView1.Rows(i).Cells(7).Value

                ' On the last page ENDC equals NumeroRighe, so the rate block is drawn once, on
                ' the last row, after all four sums are complete. With no rows in the grid, the
                ' loop never runs and the rate block is not drawn.
                If i = ENDC - 1 Then

                    Dim F1valor As String
                    ' Cuts the text after the first decimal digit, so it is used only for
                    ' measuring width. For example, "1234,56" becomes "1234,5". The checks below
                    ' look for a comma, so they find decimals only when numbers are formatted with
                    ' a comma as the decimal separator.
                    F1valor = If(FIVA1total.ToString.IndexOf(",") < 0, FIVA1total.ToString, FIVA1total.ToString.Substring(0, FIVA1total.ToString.IndexOf(",") + 2))
                    ' With one decimal digit, a "0" is added and the text moves 10 points right.
                    ' With two or more digits, nothing is added. With no comma, ",00" is added.
                    ' For example, 1234.5 becomes "1234,50" drawn at 210 - 30 + 10 = 190.
                    If (UBound(Split(FIVA1total, ","))) = 1 Then
                        If FIVA1total.ToString.LastIndexOf(",") = FIVA1total.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F1valor.LastIndexOf(",") = F1valor.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, tipoMedio, Brushes.Black, 54, 873)
                    ' The same decimal padding and width-based right-alignment at x 210 is
                    ' repeated below for the other rate totals and for the final totals.
                    e.Graphics.DrawString(FIVA1total & spazioc, tipoMedio, Brushes.Black, 210 - Int(F1valor.ToString.Length) * 5 + spazio, 873)
                    spazio = 0
                    'END valre1

                    FIVA1parz = "0,00"
                    ' The first rate's tax is fixed at zero: FIVA1parz prints as "0" and the added
                    ' ",00" makes "0,00".
                    e.Graphics.DrawString(FIVA1parz & ",00", tipoMedio, Brushes.Black, 300 - Int(FIVA1parz.ToString.Length) * 5 + spazio, 873)

                    'valre2

                    Dim F2valor As String
                    F2valor = If(FIVA2total.ToString.IndexOf(",") < 0, FIVA2total.ToString, FIVA2total.ToString.Substring(0, FIVA2total.ToString.IndexOf(",") + 2))
                    If (UBound(Split(FIVA2total, ","))) = 1 Then
                        If FIVA2total.ToString.LastIndexOf(",") = FIVA2total.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F2valor.LastIndexOf(",") = F2valor.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If

                    e.Graphics.DrawString(FIVA2 & "%", tipoMedio, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(FIVA2total & spazioc, tipoMedio, Brushes.Black, 210 - Int(F2valor.ToString.Length) * 5 + spazio, 895)
                    'END valre2

                    'cambio 20/03/2012
                    FIVA2parz = (FIVA2total - FIVA2imp) / 100 * FIVA2
                    ' The tax is the rate's percentage of the total minus the summed cell 7
                    ' amounts, rounded to 2 decimals with halves going up. For example, a total of
                    ' 122 with 0 subtracted at rate 22 gives 26.84.
                    FIVA2parz = Math.Round(FIVA2parz, 2, MidpointRounding.AwayFromZero)

                    Dim F2valorb As String
                    F2valorb = If(FIVA2parz.ToString.IndexOf(",") < 0, FIVA2parz.ToString, FIVA2parz.ToString.Substring(0, FIVA2parz.ToString.IndexOf(",") + 2))
                    If (UBound(Split(FIVA2parz, ","))) = 1 Then
                        If FIVA2parz.ToString.LastIndexOf(",") = FIVA2parz.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F2valorb.LastIndexOf(",") = F2valorb.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If
                    ' Tax amounts are right-aligned near x 300, in the column next to the totals
                    ' drawn near x 210.
                    e.Graphics.DrawString(FIVA2parz & spazioc, tipoMedio, Brushes.Black, 300 - Int(F2valorb.ToString.Length) * 5 + spazio, 895)

                    'valre3
                    Dim F3valor As String
                    F3valor = If(FIVA3total.ToString.IndexOf(",") < 0, FIVA3total.ToString, FIVA3total.ToString.Substring(0, FIVA3total.ToString.IndexOf(",") + 2))
                    If (UBound(Split(FIVA3total, ","))) = 1 Then
                        If FIVA3total.ToString.LastIndexOf(",") = FIVA3total.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F3valor.LastIndexOf(",") = F3valor.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", tipoMedio, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(FIVA3total & spazioc, tipoMedio, Brushes.Black, 210 - Int(F3valor.ToString.Length) * 5 + spazio, 917)
                    'END valre3

                    'ART. 21 cambio 20/03/2012
                    FIVA3parz = (FIVA3total - FIVA3imp) / 100 * FIVA3
                    FIVA3parz = Math.Round(FIVA3parz, 2, MidpointRounding.AwayFromZero)
                    Dim F3valorb As String
                    F3valorb = If(FIVA3parz.ToString.IndexOf(",") < 0, FIVA3parz.ToString, FIVA3parz.ToString.Substring(0, FIVA3parz.ToString.IndexOf(",") + 2))
                    If (UBound(Split(FIVA3parz, ","))) = 1 Then
                        If FIVA3parz.ToString.LastIndexOf(",") = FIVA3parz.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F3valorb.LastIndexOf(",") = F3valorb.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3parz & spazioc, tipoMedio, Brushes.Black, 300 - Int(F3valorb.ToString.Length) * 5 + spazio, 917)

                    'valre4
                    Dim F4valor As String
                    F4valor = If(FIVA4total.ToString.IndexOf(",") < 0, FIVA4total.ToString, FIVA4total.ToString.Substring(0, FIVA4total.ToString.IndexOf(",") + 2))
                    ' Tests the shortened text, not FIVA4total. Shortening keeps the comma, so the
                    ' result matches what the other rates get.
                    If (UBound(Split(F4valor, ","))) = 1 Then
                        If FIVA4total.ToString.LastIndexOf(",") = FIVA4total.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F4valor.LastIndexOf(",") = F4valor.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", tipoMedio, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(FIVA4total & spazioc, tipoMedio, Brushes.Black, 210 - Int(F4valor.ToString.Length) * 5 + spazio, 939)

                    'ART. 21 cambio 20/03/2012
                    FIVA4parz = (FIVA4total - FIVA4imp) / 100 * FIVA4
                    FIVA4parz = Math.Round(FIVA4parz, 2, MidpointRounding.AwayFromZero)
                    Dim F4valorb As String
                    F4valorb = If(FIVA4parz.ToString.IndexOf(",") < 0, FIVA4parz.ToString, FIVA4parz.ToString.Substring(0, FIVA4parz.ToString.IndexOf(",") + 2))
                    If (UBound(Split(FIVA4parz, ","))) = 1 Then
                        If FIVA4parz.ToString.LastIndexOf(",") = FIVA4parz.ToString.Length - 2 Then
                            spazio = 10
                            spazioc = "0"
                        ElseIf F4valorb.LastIndexOf(",") = F4valorb.Length - 1 Then
                            spazio = 20
                            spazioc = "00"
                        Else
                            spazio = 10
                            spazioc = ""
                        End If
                    Else
                        spazio = 0
                        spazioc = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4parz & spazioc, tipoMedio, Brushes.Black, 300 - Int(F4valorb.ToString.Length) * 5 + spazio, 939)
                    'END valre4
                End If
            Next

            ' Only rows that matched one of the four rates count in the sum drawn at x 250.
            FIVAtot = FIVA1imp + FIVA2imp + FIVA3imp + FIVA4imp
            Dim Ftot As String
            Ftot = If(FIVAtot.ToString.IndexOf(",") < 0, FIVAtot.ToString, FIVAtot.ToString.Substring(0, FIVAtot.ToString.IndexOf(",") + 2))
            If (UBound(Split(FIVAtot, ","))) = 1 Then
                If FIVAtot.ToString.LastIndexOf(",") = FIVAtot.ToString.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf Ftot.LastIndexOf(",") = Ftot.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazio = 10
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(FIVAtot & spazioc, tipoMedio, Brushes.Black, 250 - Int(Ftot.ToString.Length) * 5 + spazio, 807)

            Dim finale As Object
            ' The Object type lets finale be joined with text and split below, the same way the
            ' Double totals are.
            finale = FIVA1total + FIVA2total + FIVA3total + FIVA4total

            Fvalor = If(finale.ToString.IndexOf(",") < 0, finale.ToString, finale.ToString.Substring(0, finale.ToString.IndexOf(",") + 2))
            If (UBound(Split(finale, ","))) = 1 Then
                If finale.ToString.LastIndexOf(",") = finale.ToString.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf Fvalor.LastIndexOf(",") = Fvalor.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazio = 10
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(finale & spazioc, tipoMedio, Brushes.Black, 90 - Int(Fvalor.ToString.Length) * 5 + spazio, 807)

            Dim totaledocumento As Double
            ' Multiplying by 1 makes VB convert each text box to a number. A non-numeric
            ' box raises an error, which jumps to saltoEsr; the handler there closes the connection
            ' and resets the counters.
            totaledocumento = (finale - FIVAtot) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' The grand total is the rate totals minus the cell 7 sums, plus the three optional
            ' amounts in TextBox15 to TextBox17.
            Fvalora = If(totaledocumento.ToString.IndexOf(",") < 0, totaledocumento.ToString, totaledocumento.ToString.Substring(0, totaledocumento.ToString.IndexOf(",") + 2))
            If (UBound(Split(totaledocumento, ","))) = 1 Then
                If totaledocumento.ToString.LastIndexOf(",") = totaledocumento.ToString.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf Fvalora.LastIndexOf(",") = Fvalora.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazio = 10
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            ' Unlike the other totals, the offset is based on the full text length, not the
            ' shortened text.
            e.Graphics.DrawString(totaledocumento & spazioc, tipoMedio, Brushes.Black, 700 - Int(totaledocumento.ToString.Length) * 5 + spazio, 807)

            Dim FIVAtot2 As Double
            ' Adds up the four tax amounts. The first one is always 0.
            FIVAtot2 = FIVA1parz + FIVA2parz + FIVA3parz + FIVA4parz
            Dim Ftot2 As String
            Ftot2 = If(FIVAtot2.ToString.IndexOf(",") < 0, FIVAtot2.ToString, FIVAtot2.ToString.Substring(0, FIVAtot2.ToString.IndexOf(",") + 2))
            If (UBound(Split(FIVAtot2, ","))) = 1 Then
                If FIVAtot2.ToString.LastIndexOf(",") = FIVAtot2.ToString.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf Ftot2.LastIndexOf(",") = Ftot2.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazio = 10
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(FIVAtot2 & spazioc, tipoMedio, Brushes.Black, 595 - Int(Ftot2.ToString.Length) * 5 + spazio, 840)

            Dim totaledocumento2 As Object
            totaledocumento2 = totaledocumento + FIVAtot2
            ' The computed sum is replaced at once: the amount printed comes from the first row,
            ' second column of DataGridView3.
            totaledocumento2 = DataGridView3.Item(1, 0).Value
            If (UBound(Split(totaledocumento2, ","))) = 1 Then
                spazio = 20
                spazioc = ""
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(totaledocumento2 & spazioc, tipoMedio, Brushes.Black, 700 - Int(totaledocumento2.ToString.Length) * 5 + spazio, 840)

            ' The three extra amounts are drawn at fixed x positions. Only the added suffix
            ' depends on the checks here, and spazio has no effect on where they appear.
            If (UBound(Split(TextBox15.Text, ","))) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & spazioc, tipoMedio, Brushes.Black, 100, 840)

            If (UBound(Split(TextBox16.Text, ","))) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & spazioc, tipoMedio, Brushes.Black, 250, 840)

            If (UBound(Split(TextBox17.Text, ","))) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    spazio = 10
                    spazioc = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    spazio = 20
                    spazioc = "00"
                Else
                    spazioc = ""
                End If
            Else
                spazio = 0
                spazioc = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & spazioc, tipoMedio, Brushes.Black, 430, 840)

            ' Ends the job and resets the shared counters so the next print starts again at page
            ' 1, row 0. This repeats the reset done at saltoEsr.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' The 0.01 stops an exact multiple of 20 from adding an empty page. 40 rows give
            ' Int(2.99) = 2 pages, 41 give Int(3.04) = 3, and 0 rows still give 1.
            NumPagine = Math.Max(1, Int(1 + (DataGridView1.Rows.Count / 20 - 0.01)))
            RIGHEfatte = 0

        Else
            ' Asks for another page. The next call picks up from the ENDC saved in this call.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' A jump to saltoEsr skips this close; the handler there closes the reader and the
        ' connection.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
saltoEsr:
        ' The fonts are freed on both paths, because a normal finish also runs through the label.
        tipoSTD.Dispose()
        tipoMedio.Dispose()
        tipoGrande.Dispose()
        tipoCliente.Dispose()
        tipoCQiva.Dispose()
        tipoSTDB.Dispose()
        ' A nonzero Err.Number means control arrived here by a jump. The code then closes the
        ' reader and connection, cancels the remaining pages and resets the counters, so the next
        ' print starts again from the first page.
        If Err.Number <> 0 Then
            If Rs IsNot Nothing AndAlso Not Rs.IsClosed Then Rs.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Math.Max(1, Int(1 + (DataGridView1.Rows.Count / 20 - 0.01)))
            RIGHEfatte = 0
            ' The message shows the error number and the form name.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")


            Dim file As String
            ' Each error adds one line to Error.log in the application folder. The line holds the
            ' day, month, year, hour and minute, the error number, Err.Erl, the form name and the
            ' description.
            file = System.Windows.Forms.Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText(file, System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub
End Class
