' Prints one page of an invoice each time the PrintDocument1 PrintPage event fires, drawing on a
' background image and filling it from the database, the form's controls and DataGridView1. The
' sender's header is read from the IntestazioneFattura table, found through the Fatture row whose
' number, year and numbering match the combo boxes. Line items are spread across pages using
' class-level counters (STARTC, ENDC, RigaI, RIGHEfatte, NumPagParziale, NumPagine, NumeroRighe)
' that keep their values between calls. Each call draws one page, and HasMorePages asks for the
' next. On the last page the VAT-bracket totals are drawn and the counters are reset so the next
' print run starts again from the first page.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.SqlClient


Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. Which grid rows it draws depends on the counters left by the
    ''' previous call, so they must hold their reset values (zeros and page 1) before a new print
    ''' run begins.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler is switched below, any failure is skipped silently, so a closed
        ' connection that fails to open, or a missing background image, does not stop the page.
        On Error Resume Next
        Dim objCommand2 As New MySqlCommand


        ' The shared objConnection is opened here and closed again at the end of the page or in
        ' the error handler, so each page opens and closes it once.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand2.Connection = objConnection

        Dim Datafat As Date
        Dim da As Integer = 0
        Dim d_App As String

        Dim font As New Font("Arial", 8)
        Dim font1 As New Font("Arial", 10)
        Dim font2 As New Font("Arial", 11, FontStyle.Bold)
        Dim font3 As New Font("Arial", 10)
        Dim font4 As New Font("Arial", 16, FontStyle.Bold)
        Dim font5 As New Font("Arial", 7, FontStyle.Bold)

        Dim percorso As String
        Dim Idfatt As Integer
        Dim Comando3, Comando4 As MySqlCommand
        Dim Result3, Result4 As MySqlDataReader


        ' The background form is drawn first at the full 800 by 1200 area, so every later
        ' DrawString lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on any runtime error jumps to Errore, which logs it, closes the readers and
        ' connection, and resets the paging counters.
        On Error GoTo Errore

        Dim KKK, ind As String
        Dim p1 As New Point
        Dim p2 As New Point
        Dim p3 As New Point
        Dim p4 As New Point

        Dim i As Integer
        Dim aas As Integer
        Dim SpanColumn As Integer
        Dim t As Integer
        Dim Ita, Osa1 As Double
        Dim App2 As String
        Dim Osa2 As Double
        Dim appString2 As String
        Dim Ita2 As Double
        Dim appString As String
        Dim DID_ALIQ1 As Double
        Dim alfa As String
        Dim DID_ALIQ3 As Double
        Dim b_ALIQ3 As String
        Dim DID_ALIQ4 As Double
        Dim b_ALIQ4 As String
        Dim DID_ALIQ2 As Double
        Dim b_ALIQ2 As String
        Dim TotFattura, appInp1
        Dim TOT_ESE As Double
        Dim Arrot4, Arrot3 As String
        Dim TotIva As Double
        Dim Arrot5 As String
        Dim TOT_INPONIB, appInp2, appIva, TOTALIVA, appInp As Double
        Dim Arrot2 As String


        ' Looks up the invoice ID from the number, year and numbering shown in ComboBox7,
        ' ComboBox1 and ComboBox10. Only the first row returned is read.
        KKK = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione =@Numerazione)"
        Comando4 = New MySqlCommand(KKK, objConnection)
        Comando4.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        Comando4.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Comando4.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Result4 = Comando4.ExecuteReader

        Result4.Read()
        ' If no invoice matches, Read returns False and reading the item raises an error, which
        ' goes to Errore before anything else is printed.
        Idfatt = CInt(Result4.Item(0))
        Result4.Close()

        ' The ID is an Integer read from the database, so it is concatenated into the query text
        ' rather than passed as a parameter.
        KKK = "Select * FROM IntestazioneFattura Where Fattura=" & Idfatt
        Comando3 = New MySqlCommand(KKK, objConnection)
        Result3 = Comando3.ExecuteReader

        Result3.Read()

        ' Column 10 of the header row holds a file path. If a file exists there, it is drawn as a
        ' logo and the header text goes below it in the small font. Otherwise the header is
        ' printed larger from the top of the page.
        percorso = CType(Result3.Item(10), String)
        '**********INTESTAZIONE

        If File.Exists(percorso) Then
            ' The image is disposed straight after drawing so the file is not kept locked between
            ' pages.
            Dim logo As Image = Image.FromFile(percorso)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            logo.Dispose()

            ' Columns 1 to 8 of the header row make up four lines: name, street with number,
            ' postcode with town and province, then VAT and tax codes. They are spaced 10 units
            ' apart under the logo.
            ind = Result3.Item(1).ToString
            e.Graphics.DrawString(ind, font5, Brushes.Black, 40, 111)

            ind = Result3.Item(2).ToString & "   N° " & Result3.Item(3).ToString
            e.Graphics.DrawString(ind, font5, Brushes.Black, 40, 121)

            ind = "CAP " & Result3.Item(4).ToString & " - " & Result3.Item(5).ToString & " - " & Result3.Item(6).ToString
            e.Graphics.DrawString(ind, font5, Brushes.Black, 40, 131)

            ind = "Piva " & Result3.Item(7).ToString & " - CF " & Result3.Item(8).ToString
            e.Graphics.DrawString(ind, font5, Brushes.Black, 40, 141)

            'Medico Regione 
            If Result3.Item(9).ToString <> "" Then
                ' This extra line is printed only when column 9 is not empty.
                ind = "Reg. Sanità N° " & Result3.Item(9).ToString
                e.Graphics.DrawString(ind, font5, Brushes.Black, 40, 151)
            End If

        Else


            ' The same header fields without a logo, in the bold 11 point font and spaced 25 units
            ' apart from y 20.
            ind = Result3.Item(1).ToString
            e.Graphics.DrawString(ind, font2, Brushes.Black, 40, 20)

            ind = Result3.Item(2).ToString & "   N° " & Result3.Item(3).ToString
            e.Graphics.DrawString(ind, font2, Brushes.Black, 40, 45)

            ind = "CAP " & Result3.Item(4).ToString & " - " & Result3.Item(5).ToString & " - " & Result3.Item(6).ToString
            e.Graphics.DrawString(ind, font2, Brushes.Black, 40, 70)

            ind = "Piva " & Result3.Item(7).ToString & " - CF " & Result3.Item(8).ToString
            e.Graphics.DrawString(ind, font2, Brushes.Black, 40, 95)

            'Medico Regione 
            If Result3.Item(9).ToString <> "" Then
                ind = "Reg. Sanità N° " & Result3.Item(9).ToString
                e.Graphics.DrawString(ind, font2, Brushes.Black, 40, 120)
            End If

        End If
        Result3.Close()


        ' The customer block on the right is taken straight from the form's text boxes, not from
        ' the database.
        ind = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(ind, font1, Brushes.Black, 450, 40)


        ind = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(ind, font1, Brushes.Black, 450, 60)

        ind = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(ind, font1, Brushes.Black, 450, 80)


        ind = TextBox8.Text
        e.Graphics.DrawString(ind, font1, Brushes.Black, 505, 175)

        ind = TextBox9.Text
        e.Graphics.DrawString(ind, font, Brushes.Black, 640, 175)


        ' CDate parses the day, month and year using the current culture. Text that cannot be
        ' parsed raises an error and sends the page to Errore.
        Datafat = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)

        ind = "Fattura"
        e.Graphics.DrawString(ind, font1, Brushes.Black, 40, 175)

        ' For years before 2013 the printed number is number/suffix. From 2013 on it is
        ' number/year/suffix. A ComboBox10 that holds exactly one space prints no suffix.
        If Int(ComboBox1.Text) < 2013 Then
            'Anno fino al 2012
            If ComboBox10.Text <> " " Then
                ind = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                ind = ComboBox7.Text
            End If

            e.Graphics.DrawString(ind, font1, Brushes.Black, 210, 175)
        Else
            'Anno di Inizio Numerazione Annuale dal 2013
            If ComboBox10.Text <> " " Then
                ind = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                ind = ComboBox7.Text & "/" & ComboBox1.Text
            End If


            ' From 2013 the text is moved left by 5 units per character so longer numbers end near
            ' x 210. For example, "12/2013" has 7 characters and starts at 210 - 35 = 175.
            e.Graphics.DrawString(ind, font1, Brushes.Black, 210 - (ind.Length * 5), 175)
        End If


        ind = Datafat
        e.Graphics.DrawString(ind, font1, Brushes.Black, 280, 175)

        ' Page counter as current/total, for example 2/3. Both values come from the class-level
        ' paging state.
        ind = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(ind, font1, Brushes.Black, 375, 175)

        ind = ComboBox4.Text
        e.Graphics.DrawString(ind, font1, Brushes.Black, 40, 240)

        ' The two optional lines at y 205 print only when TextBox23 is not empty and when
        ' CheckBox4 is ticked.
        If TextBox23.Text <> "" Then

            ind = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(ind, font1, Brushes.Black, 40, 205)
        End If


        If CheckBox4.Checked = True Then

            ind = "Iva per Cassa"
            e.Graphics.DrawString(ind, font1, Brushes.Black, 265, 205)
        End If


        'Elemento aggiuntivo
        If ComboBox6.Visible Then
            ' The exemption note is tied to whether ComboBox6 is visible, not to its contents.
            ind = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(ind, font1, Brushes.Black, 40, 963)


        End If


        If CheckBox5.Checked = True Then

            ind = "Prodotto con marcatura"
            e.Graphics.DrawString(ind, font1, Brushes.Black, 40, 1010)
            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)

            ' Four lines frame the 50 by 30 image drawn at (200, 1000), tracing its exact bounds.
            p1 = New Point(200, 1000)
            p2 = New Point(250, 1000)
            p3 = New Point(250, 1030)
            p4 = New Point(200, 1030)
            'superiore
            e.Graphics.DrawLine(Pens.Black, p1, p2)
            'laterale dx
            e.Graphics.DrawLine(Pens.Black, p2, p3)

            'inferiore
            e.Graphics.DrawLine(Pens.Black, p3, p4)

            'laterale sx
            e.Graphics.DrawLine(Pens.Black, p4, p1)


        End If


        'Inizio Stampa Righe
        If NumPagParziale = NumPagine Then
            ' Each page draws slots from STARTC up to ENDC - 1. The last page runs to NumeroRighe.
            ' Other pages take RigheAssegnatePerPagina more slots. For example, with 20 slots per
            ' page and 45 in total, the pages cover 0-19, 20-39 and 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If


        ' The loop counts printed slots, not grid rows. RigaI is the grid row index and moves on
        ' by one each pass. A long description moves i forward inside the loop so its extra slots
        ' are used up.
        For i = STARTC To ENDC - 1
            'Accodo Codici Articolo
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' The y value maps a run-wide slot to a place on the page: 280 + i*25 minus 25
                ' units for every slot on earlier pages. With 20 slots per page, slot 25 on page 2
                ' gives 280 + 625 - 500 = 405, which is the sixth line down.
                e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(2).Value, font1, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))

                ' Descriptions shorter than 35 characters fit in one slot. Longer ones take the
                ' branch below and are split over several slots.
                If Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then

                    e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(3).Value, font1, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))
                    ' The amount in cell 4 counts as having decimals when splitting on a comma
                    ' gives exactly two parts. In that case it is printed as it is and moved 20
                    ' units right. Otherwise ",00" is added. For example, "15,5" is drawn at 580 -
                    ' 20 + 20 = 580, while "15" becomes "15,00" at 580 - 10 = 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        da = 20
                        d_App = ""
                    Else
                        da = 0
                        d_App = ",00"

                    End If

                    ' The x value backs the text off 5 units per character from 580, giving a
                    ' rough right alignment. Cell 5 is handled the same way against 700 below.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & d_App, font1, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + da, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        da = 20
                        d_App = ""
                    Else
                        da = 0
                        d_App = ",00"
                    End If


                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & d_App, font1, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + da, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))


                    ' RIGHEfatte counts slots used so far in the run. The guard above stops
                    ' drawing once it reaches NumeroRighe.
                    RIGHEfatte = RIGHEfatte + 1

                Else
                    ' A long description is cut into 35-character pieces, one slot each. With
                    ' length 50, SpanColumn = Int((50 - 1) / 35) + 1 = 2: characters 0 to 34 go on the
                    ' first slot, and the remaining 15 go on the next.
                    SpanColumn = Int((Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / 35) + 1

                    ' Each pass draws one piece of the description. A piece that has more text
                    ' after it takes 35 characters and moves i to the next slot. The last piece
                    ' takes whatever remains, and the outer Next then moves past it.
                    aas = 0

                    For t = 0 To SpanColumn - 1

                        If Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (t + 1) * 35 Then
                            aas = 35
                            e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * t, aas), font1, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))
                            i = i + 1

                        Else
                            ' The remaining length of the last piece. With a length of 50 and t =
                            ' 1, it is 50 - 35 = 15 characters starting at 35.
                            aas = Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (t * 35)
                            e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * t, aas), font1, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))
                        End If

                    Next
                    ' The slot counter moves on by the number of pieces, so the multi-line row
                    ' counts against the page as many times as it was split.
                    RIGHEfatte = RIGHEfatte + SpanColumn

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        da = 20
                        d_App = ""
                    Else
                        da = 0
                        d_App = ",00"
                    End If

                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & d_App, font1, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + da, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))


                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        da = 20
                        d_App = ""
                    Else
                        da = 0
                        d_App = ",00"
                    End If

                    ' For split descriptions, cell 5 is printed only when cell 1 is not the text
                    ' "0". The amount and the cell 0 and 1 text then line up with the last piece,
                    ' because i has already been moved.
                    If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then


                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & d_App, font1, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + da, 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))

                    End If

                End If


                ' Cells 0 and 1 are joined with a space and moved left by 5 units per character of
                ' cell 1, near x 460.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, font1, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (i * 25) - ((NumPagParziale - 1) * (RigheAssegnatePerPagina * 25)))


            End If

            ' RigaI moves forward on every pass, including passes where the RIGHEfatte guard
            ' skipped drawing.
            RigaI = RigaI + 1
        Next

        'Condizioni di uscita StampaPrimaPagina

        If NumPagParziale = NumPagine Then
            'AZZERO UII CAMPO
            DID_ALIQ1 = 0
            ' The bracket totals are built only on the last page. They are cleared first because
            ' these are local variables recomputed from the whole grid.
            DID_ALIQ2 = 0
            DID_ALIQ3 = 0
            DID_ALIQ4 = 0
            Ita = 0
            Ita2 = 0
            Osa1 = 0
            Osa2 = 0
            TOT_INPONIB = 0
            appInp2 = 0
            appInp = 0
            appIva = 0
            TOTALIVA = 0
            Arrot3 = ""
            Arrot4 = ""

            ' This loop covers every grid row, not just the ones on this page, so the totals
            ' describe the whole invoice.
            For i = 0 To DataGridView1.RowCount - 1

                ' The cell 6 text picks one of four brackets, matched against FIVA1 to FIVA4. Cell
                ' 5 adds to that bracket's amount total and cell 7 to its own sum. A row that
                ' matches none of the four adds to no bracket.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        DID_ALIQ1 = DID_ALIQ1 + DataGridView1.Rows(i).Cells(5).Value
                        appInp2 = appInp2 + DataGridView1.Rows(i).Cells(7).Value


                    Case FIVA2
                        DID_ALIQ2 = DID_ALIQ2 + DataGridView1.Rows(i).Cells(5).Value
                        appInp = appInp + DataGridView1.Rows(i).Cells(7).Value

                    Case FIVA3
                        DID_ALIQ3 = DID_ALIQ3 + DataGridView1.Rows(i).Cells(5).Value
                        appIva = appIva + DataGridView1.Rows(i).Cells(7).Value

                    Case FIVA4
                        DID_ALIQ4 = DID_ALIQ4 + DataGridView1.Rows(i).Cells(5).Value
                        TOTALIVA = TOTALIVA + DataGridView1.Rows(i).Cells(7).Value


                End Select

                ' This running sum is replaced after the loop by the sum of the four bracket
                ' totals from cell 7.
                TOT_INPONIB = TOT_INPONIB + DataGridView1.Rows(i).Cells(7).Value

                ' The bracket lines are drawn only on the final pass, once every row has been
                ' added in.
                If i = DataGridView1.RowCount - 1 Then
                    ' alfa keeps the text up to one digit after the comma. It is used for
                    ' alignment and for the trailing-zero checks below.
                    alfa = If(DID_ALIQ1.ToString.IndexOf(",") < 0, DID_ALIQ1.ToString, DID_ALIQ1.ToString.Substring(0, DID_ALIQ1.ToString.IndexOf(",") + 2))

                    ' Pads the amount to two decimals. For example, 12.5 shows as "12,5", so a "0"
                    ' is added and it is drawn at 210 - 4*5 + 10 = 200. 12.34 needs nothing added,
                    ' since alfa is "12,3", and it is also drawn at 200. 12 becomes "12,00" at 210
                    ' - 10 = 200. All three end up at the same x.
                    If UBound(Split(DID_ALIQ1, ",")) = 1 Then
                        If DID_ALIQ1.ToString.LastIndexOf(",") = DID_ALIQ1.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf alfa.LastIndexOf(",") = alfa.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If

                    e.Graphics.DrawString(FIVA1 & "%" & " " & ComboBox6.Text, font1, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(DID_ALIQ1 & d_App, font1, Brushes.Black, (210 - (Int(alfa.ToString.Length) * 5) + da), 873)
                    da = 0
                    ' Ita is set from the text "0,00", which gives 0 under a comma-decimal
                    ' culture. So the first bracket's tax column shows zero and adds nothing to
                    ' TotIva.
                    Ita = "0,00"
                    e.Graphics.DrawString(Ita & ",00", font1, Brushes.Black, (300 - (Int(Ita.ToString.Length) * 5)) + da, 873)


                    'Stampo Aliquota 2
                    b_ALIQ2 = If(DID_ALIQ2.ToString.IndexOf(",") < 0, DID_ALIQ2.ToString, DID_ALIQ2.ToString.Substring(0, DID_ALIQ2.ToString.IndexOf(",") + 2))

                    If UBound(Split(DID_ALIQ2, ",")) = 1 Then
                        If DID_ALIQ2.ToString.LastIndexOf(",") = DID_ALIQ2.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf b_ALIQ2.LastIndexOf(",") = b_ALIQ2.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If

                    e.Graphics.DrawString(FIVA2 & "%", font1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(DID_ALIQ2 & d_App, font1, Brushes.Black, (210 - (Int(b_ALIQ2.ToString.Length) * 5) + da), 895)


                    'Calcolo Aliquota 2

                    Ita2 = (DID_ALIQ2 - appInp) / 100 * FIVA2
                    ' Tax for bracket 2 is the amount total minus the cell 7 sum, times FIVA2
                    ' percent, rounded to cents with halves going away from zero. For example,
                    ' (110 - 10)/100 * 10 = 10, and a raw 0.125 rounds to 0.13.
                    Ita2 = Math.Round(Ita2, 2, MidpointRounding.AwayFromZero)
                    appString = If(Ita2.ToString.IndexOf(",") < 0, Ita2.ToString, Ita2.ToString.Substring(0, Ita2.ToString.IndexOf(",") + 2))
                    If UBound(Split(Ita2, ",")) = 1 Then
                        If Ita2.ToString.LastIndexOf(",") = Ita2.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf appString.LastIndexOf(",") = appString.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If
                    e.Graphics.DrawString(Ita2 & d_App, font1, Brushes.Black, (300 - (Int(appString.ToString.Length) * 5) + da), 895)


                    '************Stampo Aliquota 3 *********************

                    b_ALIQ3 = If(DID_ALIQ3.ToString.IndexOf(",") < 0, DID_ALIQ3.ToString, DID_ALIQ3.ToString.Substring(0, DID_ALIQ3.ToString.IndexOf(",") + 2))

                    If UBound(Split(DID_ALIQ3, ",")) = 1 Then
                        If DID_ALIQ3.ToString.LastIndexOf(",") = DID_ALIQ3.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf b_ALIQ3.LastIndexOf(",") = b_ALIQ3.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If


                    e.Graphics.DrawString(FIVA3 & "%", font1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(DID_ALIQ3 & d_App, font1, Brushes.Black, (210 - (Int(b_ALIQ3.ToString.Length) * 5) + da), 917)

                    ' Bracket 3 uses the same formula, with appIva as its cell 7 sum and FIVA3 as
                    ' the rate.
                    Osa1 = (DID_ALIQ3 - appIva) / 100 * FIVA3
                    Osa1 = Math.Round(Osa1, 2, MidpointRounding.AwayFromZero)
                    App2 = If(Osa1.ToString.IndexOf(",") < 0, Osa1.ToString, Osa1.ToString.Substring(0, Osa1.ToString.IndexOf(",") + 2))

                    If UBound(Split(Osa1, ",")) = 1 Then
                        If Osa1.ToString.LastIndexOf(",") = Osa1.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf App2.LastIndexOf(",") = App2.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If


                    e.Graphics.DrawString(Osa1 & d_App, font1, Brushes.Black, 300 - (Int(App2.ToString.Length) * 5) + da, 917)

                    '************Stampo Aliquota 4 *********************
                    b_ALIQ4 = If(DID_ALIQ4.ToString.IndexOf(",") < 0, DID_ALIQ4.ToString, DID_ALIQ4.ToString.Substring(0, DID_ALIQ4.ToString.IndexOf(",") + 2))
                    If UBound(Split(b_ALIQ4, ",")) = 1 Then
                        If DID_ALIQ4.ToString.LastIndexOf(",") = DID_ALIQ4.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf b_ALIQ4.LastIndexOf(",") = b_ALIQ4.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", font1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(DID_ALIQ4 & d_App, font1, Brushes.Black, (210 - (Int(b_ALIQ4.ToString.Length) * 5)) + da, 939)

                    ' Bracket 4 uses the same formula, with TOTALIVA as its cell 7 sum and FIVA4
                    ' as the rate.
                    Osa2 = (DID_ALIQ4 - TOTALIVA) / 100 * FIVA4
                    Osa2 = Math.Round(Osa2, 2, MidpointRounding.AwayFromZero)
                    appString2 = If(Osa2.ToString.IndexOf(",") < 0, Osa2.ToString, Osa2.ToString.Substring(0, Osa2.ToString.IndexOf(",") + 2))

                    If UBound(Split(Osa2, ",")) = 1 Then
                        If Osa2.ToString.LastIndexOf(",") = Osa2.ToString.Length - 2 Then
                            da = 10
                            d_App = "0"
                        ElseIf appString2.LastIndexOf(",") = appString2.Length - 1 Then
                            da = 20
                            d_App = "00"
                        Else
                            da = 10
                            d_App = ""
                        End If
                    Else
                        da = 0
                        d_App = ",00"
                    End If
                    e.Graphics.DrawString(Osa2 & d_App, font1, Brushes.Black, (300 - (Int(appString2.ToString.Length) * 5)) + da, 939)

                End If
            Next
            ' The taxable total printed at (250, 807) is the sum of the four bracket cell 7 sums.
            TOT_INPONIB = appInp2 + appInp + appIva + TOTALIVA
            Arrot2 = If(TOT_INPONIB.ToString.IndexOf(",") < 0, TOT_INPONIB.ToString, TOT_INPONIB.ToString.Substring(0, TOT_INPONIB.ToString.IndexOf(",") + 2))

            If UBound(Split(TOT_INPONIB, ",")) = 1 Then
                If TOT_INPONIB.ToString.LastIndexOf(",") = TOT_INPONIB.ToString.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf Arrot2.LastIndexOf(",") = Arrot2.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    da = 10
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If

            e.Graphics.DrawString(TOT_INPONIB & d_App, font1, Brushes.Black, (250 - (Int(Arrot2.ToString.Length) * 5)) + da, 807)

            ' appInp1 is the sum of the four cell 5 bracket totals, printed at the left of the
            ' totals row.
            appInp1 = DID_ALIQ1 + DID_ALIQ2 + DID_ALIQ3 + DID_ALIQ4

            Arrot3 = If(appInp1.ToString.IndexOf(",") < 0, appInp1.ToString, appInp1.ToString.Substring(0, appInp1.ToString.IndexOf(",") + 2))

            If UBound(Split(appInp1, ",")) = 1 Then
                If appInp1.ToString.LastIndexOf(",") = appInp1.ToString.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf Arrot3.LastIndexOf(",") = Arrot3.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    da = 10
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If

            e.Graphics.DrawString(appInp1 & d_App, font1, Brushes.Black, (90 - (Int(Arrot3.ToString.Length) * 5)) + da, 807)

            ' TextBox * 1 converts the box text to a number using the current culture. A
            ' non-numeric box raises an error and jumps to Errore, so nothing below it is drawn.
            TOT_ESE = (appInp1 - TOT_INPONIB) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            ' The difference between the cell 5 and cell 7 totals, plus the three optional boxes,
            ' is padded with the same two-decimal rule and drawn near x 700.
            Arrot4 = If(TOT_ESE.ToString.IndexOf(",") < 0, TOT_ESE.ToString, TOT_ESE.ToString.Substring(0, TOT_ESE.ToString.IndexOf(",") + 2))


            If UBound(Split(TOT_ESE, ",")) = 1 Then
                If TOT_ESE.ToString.LastIndexOf(",") = TOT_ESE.ToString.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf Arrot4.LastIndexOf(",") = Arrot4.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    da = 10
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If

            e.Graphics.DrawString(TOT_ESE & d_App, font1, Brushes.Black, (700 - (Int(TOT_ESE.ToString.Length) * 5)) + da, 807)

            ' TotIva adds up the four bracket taxes computed above.
            TotIva = Ita + Ita2 + Osa1 + Osa2
            Arrot5 = If(TotIva.ToString.IndexOf(",") < 0, TotIva.ToString, TotIva.ToString.Substring(0, TotIva.ToString.IndexOf(",") + 2))

            If UBound(Split(TotIva, ",")) = 1 Then
                If TotIva.ToString.LastIndexOf(",") = TotIva.ToString.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf Arrot5.LastIndexOf(",") = Arrot5.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    da = 10
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If

            e.Graphics.DrawString(TotIva & d_App, font1, Brushes.Black, (595 - (Int(Arrot5.ToString.Length) * 5)) + da, 840)

            TotFattura = TOT_ESE + TotIva
            ' The grand total printed comes from the second column of the first row of
            ' DataGridView3. It replaces the sum on the line above.
            TotFattura = DataGridView3(1, 0).Value

            ' This uses the simple rule: with one comma it is printed as it is, otherwise ",00" is
            ' added.
            If UBound(Split(TotFattura, ",")) = 1 Then
                da = 20
                d_App = ""
            Else
                da = 0
                d_App = ",00"
            End If

            e.Graphics.DrawString(TotFattura & d_App, font1, Brushes.Black, 700 - (Int(TotFattura.ToString.Length) * 5) + da, 840)

            ' The three extra-amount boxes are printed at fixed x values of 100, 250 and 430. Only
            ' the padding suffix is worked out. The computed da shift is not applied to their
            ' position.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & d_App, font1, Brushes.Black, 100, 840)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & d_App, font1, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    da = 10
                    d_App = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    da = 20
                    d_App = "00"
                Else
                    d_App = ""
                End If
            Else
                da = 0
                d_App = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & d_App, font1, Brushes.Black, 430, 840)


            ' The last page ends the job and resets the paging state for the next print run.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            ' Slot count per row for the next run: the integer part of the description length
            ' divided by 35, plus 1. A 50-character description gives Int(1.43) + 1 = 2 slots.
            For i = 0 To Me.DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + ((Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / (35))) + 1)
            Next

            ' Pages needed, taken as a ceiling. Subtracting 0.01 keeps an exact multiple from
            ' adding a page. With 20 slots per page, 40 slots gives Int(2.99) = 2 pages and 41
            ' gives Int(3.04) = 3.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Asking for another page makes the print system call this handler again. The next
            ' call picks up from ENDC and RigaI as left here.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On the success path the connection is closed here. Execution then falls through to
        ' Errore with Err.Number equal to 0.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Both the normal path and the error path reach this label. The error branch runs only when
' Err.Number is not zero.
Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error adds one line to Error.log in the application's startup folder. The line
            ' holds the date and time, the error number and the description.
            Dim path As String = Application.StartupPath & "\Error.log"

            File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & _
                                            " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & _
                                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Readers left open by a failed query are closed before the connection, and only if
            ' they were created and are still open.
            If Result4 IsNot Nothing AndAlso Not Result4.IsClosed Then Result4.Close()
            If Result3 IsNot Nothing AndAlso Not Result3.IsClosed Then Result3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' The paging counters go back to their start values so a new print run begins from
            ' page 1. HasMorePages stays False, so the current job stops.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
        Else

        End If
        ' The fonts are disposed on both paths because every exit from the handler passes through
        ' here.
        font.Dispose()
        font1.Dispose()
        font2.Dispose()
        font3.Dispose()
        font4.Dispose()
        font5.Dispose()

    End Sub


End Class
