' Prints an order sheet one page at a time as the PrintPage handler of PrintDocument1. Each page
' gets a background image, the issuer block from the first row of DatiOrdinazione, header fields
' from the form's controls, then up to twenty rows of DataGridView1. The paging position lives in
' form-level fields (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte); each call
' advances them and sets HasMorePages, so the printing framework calls the handler again for the
' next page. The last page also groups all grid rows by the four FIVA values, prints per-group and
' grand totals, and resets the paging fields. After the background step, an error jumps to L0,
' which releases resources, resets paging, shows a message and appends to Error.log.
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first page depends on the paging fields holding what the reset at the end of the last
    ''' page writes: ENDC 0, NumPagParziale 1, RIGHEfatte 0, and NumPagine and NumeroRighe taken
    ''' from the grid row count.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler switches to GoTo L0, failures are skipped, so a failure while opening
        ' the connection or drawing the background does not stop the page.
        On Error Resume Next
        Dim cmd1 As OleDbCommand = New OleDbCommand
        ' The connection is opened only when closed, and the normal path closes it again after the
        ' page is drawn.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd1.Connection = objConnection

        Dim descr As String
        Dim d As DateTime
        Dim SPAZIO As Integer

        ' SPAZIO is an extra x shift added when placing each number; every amount below sets it
        ' again before drawing.
        SPAZIO = 0

        Dim ArialFont08 As New System.Drawing.Font("Arial", 8)
        Dim ArialFont10 As New System.Drawing.Font("Arial", 10)
        Dim ArialFont11 As New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        Dim ArialFont12 As New System.Drawing.Font("Arial", 10)
        Dim ArialFont14B As New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        Dim ArialFont07B As New System.Drawing.Font("Arial", 7, FontStyle.Bold)

        ' The background is stretched to 800 by 1200 page units from the origin, so everything
        ' else is drawn on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        '---PRENDE IL LOGO DA DATIORDINAZIONE----------------------------------------
        On Error GoTo L0
        Dim AppOr As String = "Select * FROM DatiOrdinazione"
        Dim cmdPrg As New OleDbCommand(AppOr, objConnection)
        ' Only the first row is read. Column 10 holds a logo file path and columns 1 to 9 hold the
        ' issuer lines. The reader is closed before any other use of the connection, and L0 closes
        ' it if an error comes first.
        Dim reader As OleDbDataReader = cmdPrg.ExecuteReader()
        reader.Read()
        Dim Volla As String = reader(10)
        Dim appres As String

        ' With a logo file present, the issuer lines go under the 200 by 100 logo in 7 point bold,
        ' 10 units apart from y 111. Otherwise they take the logo's place in 11 point bold, 25
        ' units apart from y 20.
        If IO.File.Exists(Volla) Then
            Dim logo As System.Drawing.Image = System.Drawing.Image.FromFile(Volla)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so the logo is
            ' released as soon as it is drawn.
            logo.Dispose()
            appres = reader(1).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont07B, Brushes.Black, 40, 111)
            appres = reader(2).ToString & "   N° " & reader(3).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont07B, Brushes.Black, 40, 121)
            appres = "CAP " & reader(4).ToString & " - " & reader(5).ToString & " - " & reader(6).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont07B, Brushes.Black, 40, 131)
            appres = "Piva " & reader(7).ToString & " - CF " & reader(8).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont07B, Brushes.Black, 40, 141)
            appres = reader(9).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont07B, Brushes.Black, 40, 151)
        Else
            appres = reader(1).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont11, Brushes.Black, 40, 20)
            appres = reader(2).ToString & "   N° " & reader(3).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont11, Brushes.Black, 40, 45)
            appres = "CAP " & reader(4).ToString & " - " & reader(5).ToString & " - " & reader(6).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont11, Brushes.Black, 40, 70)
            appres = "Piva " & reader(7).ToString & " - CF " & reader(8).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont11, Brushes.Black, 40, 95)
            appres = reader(9).ToString ' tabella datiordinazione
            e.Graphics.DrawString(appres, ArialFont11, Brushes.Black, 40, 120)
        End If
        reader.Close()

        ' The customer block sits in the right column at x 450, with the tax codes further down on
        ' the y 175 header line.
        appres = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text ' intestazione clientecognome e nome
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 450, 40)
        appres = "Via " & TextBox4.Text & " N° " & TextBox5.Text ' indirizzo residenza
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 450, 60)
        appres = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")" ' città cap provincia
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 450, 80)
        appres = TextBox8.Text '  pariva
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 505, 175)
        appres = TextBox9.Text '  Codice FISCALE
        e.Graphics.DrawString(appres, ArialFont08, Brushes.Black, 640, 175)

        On Error Resume Next
        ' The day, month and year texts are joined with slashes and converted to DateTime using
        ' the current culture. If that conversion fails, the skipped assignment leaves d at its
        ' default value, which is then printed.
        d = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text ' Data
        On Error GoTo L0
        appres = "Ordinazione" '  Descrizione ordinazione
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 40, 175)

        appres = ComboBox7.Text '  magazzino
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 210, 175)

        appres = d '  data
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 280, 175)
        ' The page label reads "current/total", for example "2/3".
        appres = NumPagParziale & "/" & NumPagine '  N° Pagina selezionata
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 375, 175)

        appres = ComboBox4.Text '  Pagamento
        e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 40, 240)
        ' The validity line is drawn only when its box has text. It sits at y 205, above the
        ' payment line at y 240.
        If TextBox23.Text <> "" Then
            appres = "Validità " & TextBox23.Text '  Validità
            e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 40, 205)
        End If

        ' The exemption line follows ComboBox6's visibility rather than its content.
        If ComboBox6.Visible = True Then
            appres = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text '  Iva esente 
            e.Graphics.DrawString(appres, ArialFont10, Brushes.Black, 40, 963)
        End If


        ' Each page starts where the previous one ended. Non-last pages take the next twenty rows,
        ' and the last page runs to NumeroRighe. With 45 rows and NumPagine 3, the pages draw rows
        ' 0–19, 20–39 and 40–44.
        If NumPagParziale = NumPagine Then ' se siamo all'utima pagina
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' The loop uses absolute grid row indexes. The y formula below converts them to a position
        ' on the current page.
        For i As Integer = STARTC To ENDC - 1
            ' This is the same as RIGHEfatte < NumeroRighe. Once the drawn-row counter reaches the
            ' row count, the rest of the range draws nothing.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Each row's y is 280 + i*25 minus 500 for every earlier page, so row i lands at
                ' 280 + (i mod 20)*25. For example, i = 23 on page 2 gives 280 + 575 − 500 = 355.
                ' The x moves left 5 units per character of cell 1, roughly right-aligning that
                ' text at 460.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, ArialFont10, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, ArialFont10, Brushes.Black, 40, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, ArialFont10, Brushes.Black, 148, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                ' A value whose text has exactly one comma prints as it is, shifted 20 to the
                ' right. Any other value gets ",00" appended. "12" prints "12,00" at 580 − 10 =
                ' 570, while "12,50" prints as it is at 580 − 25 + 20 = 575.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    SPAZIO = 20
                    descr = ""
                Else
                    SPAZIO = 0
                    descr = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & descr, ArialFont10, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + SPAZIO, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)

                ' Cell 5 uses the same comma rule, aligned on 700 instead of 580.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    SPAZIO = 20
                    descr = ""
                Else
                    SPAZIO = 0
                    descr = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & descr, ArialFont10, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + SPAZIO, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                ' The drawn-row counter is set from the index, not incremented, so it always
                ' equals the last drawn absolute row plus one.
                RIGHEfatte = i + 1
            End If

        Next

        ' Fine righe
        'fine ultima pagina
        If NumPagParziale = NumPagine Then

            ' These totals exist only on the last page. They are rebuilt from the whole grid each
            ' time, not accumulated across pages.
            Dim FIVA1tot As Double = 0
            Dim FIVA2tot As Double = 0
            Dim SCONTO2PER As Double = 0
            Dim FIVA3tot As Double = 0
            Dim SCONTO3PER As Double = 0
            Dim SCONTO1 As Double = 0
            Dim ImponibileI4 As String
            Dim FIVA4tot As Double
            Dim SCONTO4PER As Double = 0
            Dim ImponibileI123 As String
            Dim ImponibileI1234 As String = 0
            Dim SCONTOTOT As Double = 0
            Dim SCONTOTOTtext As String
            Dim IIII As Double = 0
            Dim ImponibileI14 As Double = 0
            Dim IMPIVA As Object
            Dim PREVtot As Double = 0
            Dim PREVtot1 As Double = 0
            Dim PREVtot2 As Double = 0
            Dim PREVtot3 As Double = 0
            Dim PREVtot4 As Double = 0

            Dim ImponibileText As String = "0"
            Dim ImponibileI14Text As String = ""
            Dim OutDeci As String = ""

            ' Every grid row is scanned, not just this page's. A row is matched on the text of
            ' cell 6 against FIVA1 to FIVA4: cell 5 goes into that group's FIVA total and cell 7
            ' into its PREV total. Select Case takes the first matching Case, so if two FIVA
            ' values are equal, only the first group receives the row. A row matching none of them
            ' is counted only in PREVtot below.
            For i As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        FIVA1tot += DataGridView1.Rows(i).Cells(5).Value
                        PREVtot1 += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        FIVA2tot += DataGridView1.Rows(i).Cells(5).Value
                        PREVtot2 += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        FIVA3tot += DataGridView1.Rows(i).Cells(5).Value
                        PREVtot3 += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        FIVA4tot += DataGridView1.Rows(i).Cells(5).Value
                        PREVtot4 += DataGridView1.Rows(i).Cells(7).Value
                End Select

                ' This running total includes rows outside the four groups, but it is overwritten
                ' after the loop by the sum of the group totals.
                PREVtot += DataGridView1.Rows(i).Cells(7).Value

                ' The group block is drawn once, when the loop reaches ENDC − 1. The totals
                ' include every row only when that index is the last grid row.
                If i = ENDC - 1 Then

                    ' The comma tests assume the current culture writes a comma as the decimal
                    ' separator. The truncated text keeps the integer part, the comma and one
                    ' decimal and is used only to measure width. One decimal, such as "12,5", gets
                    ' "0" appended and SPAZIO 10. No comma, such as "12", gets ",00" and SPAZIO 0.
                    ' Two decimals print as they are with SPAZIO 10.
                    ImponibileText = If(FIVA1tot.ToString.IndexOf(",") < 0, FIVA1tot.ToString, FIVA1tot.ToString.Substring(0, FIVA1tot.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA1tot, ",")) = 1 Then
                        If FIVA1tot.ToString.LastIndexOf(",") = FIVA1tot.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf ImponibileText.LastIndexOf(",") = ImponibileText.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If

                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If
                    ' The FIVA1 line at y 873 also shows ComboBox6's text. Its computed column is
                    ' fixed at zero rather than calculated.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, ArialFont10, Brushes.Black, 54, 873)

                    e.Graphics.DrawString(FIVA1tot & descr, ArialFont10, Brushes.Black, 210 - Int(ImponibileText.ToString.Length) * 5 + SPAZIO, 873)
                    SPAZIO = 0
                    ' SCONTO1 is a Double, so the string converts to 0, and the drawn text becomes
                    ' "0" & ",00" = "0,00".
                    SCONTO1 = "0,00"
                    e.Graphics.DrawString(SCONTO1 & ",00", ArialFont10, Brushes.Black, 300 - Int(SCONTO1.ToString.Length) * 5 + SPAZIO, 873)

                    ImponibileI4 = If(FIVA2tot.ToString.IndexOf(",") < 0, FIVA2tot.ToString, FIVA2tot.ToString.Substring(0, FIVA2tot.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA2tot, ",")) = 1 Then
                        If FIVA2tot.ToString.LastIndexOf(",") = FIVA2tot.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf ImponibileI4.LastIndexOf(",") = ImponibileI4.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If
                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If

                    ' The FIVA2 group line sits at y 895, 22 units below FIVA1. FIVA3 and FIVA4
                    ' follow at 917 and 939.
                    e.Graphics.DrawString(FIVA2 & "%", ArialFont10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(FIVA2tot & descr, ArialFont10, Brushes.Black, 210 - Int(ImponibileI4.ToString.Length) * 5 + SPAZIO, 895)

                    ' The amount is the group's cell-5 total minus its cell-7 total, divided by
                    ' 100 and multiplied by FIVA2, then rounded to two decimals with halves away
                    ' from zero. For example, 150 − 50 with FIVA2 = 10 gives 10, printed "10,00",
                    ' and 0.125 would round to 0.13.
                    SCONTO2PER = (FIVA2tot - PREVtot2) / 100 * FIVA2
                    SCONTO2PER = Math.Round(SCONTO2PER, 2, MidpointRounding.AwayFromZero)
                    OutDeci = If(SCONTO2PER.ToString.IndexOf(",") < 0, SCONTO2PER.ToString, SCONTO2PER.ToString.Substring(0, SCONTO2PER.ToString.IndexOf(",") + 2))
                    If UBound(Split(SCONTO2PER, ",")) = 1 Then
                        If SCONTO2PER.ToString.LastIndexOf(",") = SCONTO2PER.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf OutDeci.LastIndexOf(",") = OutDeci.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If
                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If
                    e.Graphics.DrawString(SCONTO2PER & descr, ArialFont10, Brushes.Black, 300 - Int(OutDeci.ToString.Length) * 5 + SPAZIO, 895)

                    ImponibileI123 = If(FIVA3tot.ToString.IndexOf(",") < 0, FIVA3tot.ToString, FIVA3tot.ToString.Substring(0, FIVA3tot.ToString.IndexOf(",") + 2))
                    If UBound(Split(FIVA3tot, ",")) = 1 Then
                        If FIVA3tot.ToString.LastIndexOf(",") = FIVA3tot.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf ImponibileI123.LastIndexOf(",") = ImponibileI123.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If
                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", ArialFont10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(FIVA3tot & descr, ArialFont10, Brushes.Black, 210 - Int(ImponibileI123.ToString.Length) * 5 + SPAZIO, 917)
                    ' The FIVA3 amount uses the same formula and rounding, drawn at y 917.
                    SCONTO3PER = (FIVA3tot - PREVtot3) / 100 * FIVA3
                    SCONTO3PER = Math.Round(SCONTO3PER, 2, MidpointRounding.AwayFromZero)
                    OutDeci = If(SCONTO3PER.ToString.IndexOf(",") < 0, SCONTO3PER.ToString, SCONTO3PER.ToString.Substring(0, SCONTO3PER.ToString.IndexOf(",") + 2))
                    If UBound(Split(SCONTO3PER, ",")) = 1 Then
                        If SCONTO3PER.ToString.LastIndexOf(",") = SCONTO3PER.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf OutDeci.LastIndexOf(",") = OutDeci.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If
                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If
                    e.Graphics.DrawString(SCONTO3PER & descr, ArialFont10, Brushes.Black, 300 - Int(OutDeci.ToString.Length) * 5 + SPAZIO, 917)

                    ImponibileI4 = If(FIVA4tot.ToString.IndexOf(",") < 0, FIVA4tot.ToString, FIVA4tot.ToString.Substring(0, FIVA4tot.ToString.IndexOf(",") + 2))
                    ' The comma count is taken from the truncated text rather than the total.
                    ' Truncation keeps the comma, so the one-comma test gives the same answer.
                    If UBound(Split(ImponibileI4, ",")) = 1 Then
                        If FIVA4tot.ToString.LastIndexOf(",") = FIVA4tot.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf ImponibileI4.LastIndexOf(",") = ImponibileI4.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If
                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", ArialFont10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(FIVA4tot & descr, ArialFont10, Brushes.Black, 210 - Int(ImponibileI4.ToString.Length) * 5 + SPAZIO, 939)

                    ' The FIVA4 amount uses the same formula and rounding, drawn at y 939.
                    SCONTO4PER = (FIVA4tot - PREVtot4) / 100 * FIVA4
                    SCONTO4PER = Math.Round(SCONTO4PER, 2, MidpointRounding.AwayFromZero)
                    OutDeci = If(SCONTO4PER.ToString.IndexOf(",") < 0, SCONTO4PER.ToString, SCONTO4PER.ToString.Substring(0, SCONTO4PER.ToString.IndexOf(",") + 2))
                    If UBound(Split(SCONTO4PER, ",")) = 1 Then
                        If SCONTO4PER.ToString.LastIndexOf(",") = SCONTO4PER.ToString.Length - 2 Then
                            SPAZIO = 10 : descr = "0"
                        ElseIf OutDeci.LastIndexOf(",") = OutDeci.Length - 1 Then
                            SPAZIO = 20 : descr = "00"
                        Else
                            SPAZIO = 10
                            descr = ""
                        End If
                    Else
                        SPAZIO = 0
                        descr = ",00"
                    End If
                    e.Graphics.DrawString(SCONTO4PER & descr, ArialFont10, Brushes.Black, 300 - Int(OutDeci.ToString.Length) * 5 + SPAZIO, 939)


                End If
            Next

            ' The printed total is rebuilt from the four groups only, so cell-7 values of rows
            ' outside FIVA1 to FIVA4 are left out.
            PREVtot = PREVtot1 + PREVtot2 + PREVtot3 + PREVtot4
            ImponibileI1234 = If(PREVtot.ToString.IndexOf(",") < 0, PREVtot.ToString, PREVtot.ToString.Substring(0, PREVtot.ToString.IndexOf(",") + 2))
            If UBound(Split(PREVtot, ",")) = 1 Then
                If PREVtot.ToString.LastIndexOf(",") = PREVtot.ToString.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf ImponibileI1234.LastIndexOf(",") = ImponibileI1234.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    SPAZIO = 10
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            ' The PREV total goes on the y 807 totals line, aligned on x 250.
            e.Graphics.DrawString(PREVtot & descr, ArialFont10, Brushes.Black, 250 - Int(ImponibileI1234.ToString.Length) * 5 + SPAZIO, 807)

            ' IIII is the cell-5 total over the four groups, drawn on the same line at x 90.
            IIII = FIVA1tot + FIVA2tot + FIVA3tot + FIVA4tot
            OutDeci = If(IIII.ToString.IndexOf(",") < 0, IIII.ToString, IIII.ToString.Substring(0, IIII.ToString.IndexOf(",") + 2))
            If UBound(Split(IIII, ",")) = 1 Then
                If IIII.ToString.LastIndexOf(",") = IIII.ToString.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf OutDeci.LastIndexOf(",") = OutDeci.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    SPAZIO = 10
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If

            e.Graphics.DrawString(IIII & descr, ArialFont10, Brushes.Black, 90 - Int(OutDeci.ToString.Length) * 5 + SPAZIO, 807)

            ' Multiplying by 1 forces the three charge boxes to numbers. Non-numeric text
            ' raises an error, which jumps to L0.
            ImponibileI14 = (IIII - PREVtot) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' The result is the group totals minus the PREV total, plus the three charge boxes,
            ' with blank boxes counted as 0. For example, IIII 300, PREVtot 100 and TextBox15 "10"
            ' give 210, printed "210,00". Its x offset measures the full text, not the truncated
            ' one.
            ImponibileI14Text = If(ImponibileI14.ToString.IndexOf(",") < 0, ImponibileI14.ToString, ImponibileI14.ToString.Substring(0, ImponibileI14.ToString.IndexOf(",") + 2))
            If UBound(Split(ImponibileI14, ",")) = 1 Then
                If ImponibileI14.ToString.LastIndexOf(",") = ImponibileI14.ToString.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf ImponibileI14Text.LastIndexOf(",") = ImponibileI14Text.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    SPAZIO = 10
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            e.Graphics.DrawString(ImponibileI14 & descr, ArialFont10, Brushes.Black, 700 - Int(ImponibileI14.ToString.Length) * 5 + SPAZIO, 807)

            ' The sum of the four group amounts is printed at x 595 on the y 840 line.
            SCONTOTOT = SCONTO1 + SCONTO2PER + SCONTO3PER + SCONTO4PER


            SCONTOTOTtext = If(SCONTOTOT.ToString.IndexOf(",") < 0, SCONTOTOT.ToString, SCONTOTOT.ToString.Substring(0, SCONTOTOT.ToString.IndexOf(",") + 2))
            If UBound(Split(SCONTOTOT, ",")) = 1 Then
                If SCONTOTOT.ToString.LastIndexOf(",") = SCONTOTOT.ToString.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf SCONTOTOTtext.LastIndexOf(",") = SCONTOTOTtext.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    SPAZIO = 10
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            e.Graphics.DrawString(SCONTOTOT & descr, ArialFont10, Brushes.Black, 595 - Int(SCONTOTOTtext.ToString.Length) * 5 + SPAZIO, 840) ' qui

            IMPIVA = (ImponibileI14) + SCONTOTOT

            ' The value printed at x 700 on the y 840 line is cell (1, 0) of DataGridView3. IMPIVA
            ' is an Object, so its ToString length sets the offset.
            IMPIVA = DataGridView3.Item(1, 0).Value

            ' This value uses only the one-comma test: as it is with SPAZIO 20, otherwise ",00"
            ' appended. Single decimals get no padding.
            If UBound(Split(IMPIVA, ",")) = 1 Then
                SPAZIO = 20 : descr = ""
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            e.Graphics.DrawString(IMPIVA & descr, ArialFont10, Brushes.Black, 700 - Int(IMPIVA.ToString.Length) * 5 + SPAZIO, 840) ' qui imponibileIVA

            ' Each charge box prints the typed text at a fixed x (100, 250 or 430), so SPAZIO does
            ' not move it. The padding rule still applies: "5,5" becomes "5,50", "5," becomes
            ' "5,00" and "5" becomes "5,00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & descr, ArialFont10, Brushes.Black, 100, 840)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & descr, ArialFont10, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    SPAZIO = 10 : descr = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    SPAZIO = 20 : descr = "00"
                Else
                    descr = ""
                End If
            Else
                SPAZIO = 0
                descr = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & descr, ArialFont10, Brushes.Black, 430, 840)

            ' Ending the job resets every paging field, so the next print starts again from page
            ' one with the current row count.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' The 0.01 stops an exact multiple of twenty from adding an extra page. For example,
            ' 40 rows gives Int(1 + 2 - 0.01) = 2 and 41 rows gives Int(3.04) = 3; zero rows still
            ' gives one page.
            NumPagine = Math.Max(1, Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))) ' 3,2 int=3 e 3 si ha il numero totale di pagine
            RIGHEfatte = 0

        Else
            ' ENDC is left where this page stopped, so the next call's range starts there.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed here only when the page finishes without an error; L0 closes it
        ' otherwise.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Normal flow also reaches this label; the page fonts are released, and with Err.Number 0 the
' method exits.
L0:
        ArialFont08.Dispose()
        ArialFont10.Dispose()
        ArialFont11.Dispose()
        ArialFont12.Dispose()
        ArialFont14B.Dispose()
        ArialFont07B.Dispose()
        If Err.Number = 0 Then Exit Sub
        ' After an error, the reader is closed if it was left open between the query and its Close
        ' call. The connection is closed and the paging fields get the same reset as after a last
        ' page, so a retry starts from page one.
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        e.HasMorePages = False
        STARTC = 0
        ENDC = 0
        NumPagParziale = 1
        NumeroRighe = DataGridView1.Rows.Count
        ' Same page count as the normal reset: 40 rows give 2 pages, 41 give 3, and an empty grid
        ' still gives 1.
        NumPagine = Math.Max(1, Int(1 + (DataGridView1.Rows.Count / 20 - 0.01)))
        RIGHEfatte = 0

        Dim appErrMsg As String

        ' The message shows Err.Number and the form name so the failure can be identified.
        appErrMsg = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                    "Contattare il Fornitore del Software per segnalare l'errore."
        MsgBox(appErrMsg)

        ' AppendAllText creates Error.log in the startup folder if it is missing. Each failure
        ' adds one line with day/month/year, hour:minute, Err.Number, Err.Erl, the form name and
        ' Err.Description.
        Dim NomeFile As String = Application.StartupPath & "\Error.log"
        IO.File.AppendAllText(NomeFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                                        " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

End Class
