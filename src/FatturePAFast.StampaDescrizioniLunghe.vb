' Draws one page of an invoice each time PrintDocument1 raises PrintPage. The page holds a
' background image, the issuer header from the first DatiFatture row, customer and invoice data
' from the form's text boxes, and a slice of the DataGridView1 rows; the last page also gets the
' per-rate and overall totals. Paging state lives in form-level fields (STARTC, ENDC, RigaI,
' RIGHEfatte, NumPagParziale, NumPagine, NumeroRighe). These are read before they are set, so they
' must hold their starting values when the first page is printed, and they carry over from one
' call to the next until the last page resets them. Amounts are right-aligned by moving x five
' units left per character, and they are padded to two decimals by looking for a comma in their
' text. Errors after the header query jump to a common exit that closes the reader and connection,
' shows a message and appends a line to Error.log.
Imports System.IO

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler switches to GoTo L0 below, failing statements are skipped, so a
        ' missing background image does not stop the page.
        On Error Resume Next

        Dim DataDiStampa As Date
        Dim cmd7 As New OleDb.OleDbCommand
        ' Opens the shared connection only if it is closed; both the normal path and the L0 exit
        ' close it again before the handler returns.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd7.Connection = objConnection


        Dim Lunghezza As Integer = 35
        Dim SpazioCod As String
        Dim Penalizzazione As Integer = 0
        Dim H1 As Integer
        Dim m As Integer
        Dim i As Integer
        Dim JJ As Integer
        Dim s As String
        Dim fnt8 As New Font("Arial", 8)
        Dim fnt10 As New Font("Arial", 10)
        Dim fnt10B As New Font("Arial", 11, FontStyle.Bold)
        Dim fnt10GG As New Font("Arial", 10)
        Dim fnt16 As New Font("Arial", 16, FontStyle.Bold)
        Dim fnt5 As New Font("Arial", 7, FontStyle.Bold)
        Dim Leggi As OleDb.OleDbDataReader
        Dim DatiEmittente As String

        ' The background is drawn first and covers the 800 by 1200 area, so every later DrawString
        ' lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on any error jumps to L0, where the reader and connection are closed and the
        ' error is reported; HasMorePages then stays False, so the print job ends after this page.
        On Error GoTo L0
        'Dati del soggetto emittente riportati in intestazione
        Dim Query As String = "Select * FROM DatiFatture "
        Dim cmd10 As New OleDb.OleDbCommand(Query, objConnection)
        ' Only the first row of DatiFatture is used; if the table has no rows, the column reads
        ' below fail and control goes to L0.
        Leggi = cmd10.ExecuteReader
        Leggi.Read()
        ' Column 10 holds a file path, and whether that file exists decides which of the two
        ' header layouts is used.
        DatiEmittente = CStr(Leggi(10))
        If System.IO.File.Exists(DatiEmittente) Then
            'C'è il percorso del Logo
            Dim imgLogo As Image = Image.FromFile(DatiEmittente)
            ' With a logo, the logo takes the top-left box and the issuer lines follow below it in
            ' the small bold font, 10 units apart from y 111.
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' The image is disposed right after drawing, because Image.FromFile keeps the file
            ' locked until the image is released.
            imgLogo.Dispose()


            s = (Leggi(1).ToString)
            e.Graphics.DrawString(s, fnt5, Brushes.Black, 40, 111)
            s = (Leggi(2).ToString) & "   N° " & (Leggi(3).ToString)
            e.Graphics.DrawString(s, fnt5, Brushes.Black, 40, 121)
            s = "CAP " & (Leggi(4).ToString) & " - " & Leggi(5).ToString & " - " & Leggi(6).ToString
            e.Graphics.DrawString(s, fnt5, Brushes.Black, 40, 131)
            ' Both VAT number and tax code are printed when both are non-blank; otherwise a blank
            ' tax code prints "Piva" with column 7 (even if that is blank too), and a blank VAT
            ' number prints "CF" with column 8.
            If Leggi(7).ToString.ToString.TrimEnd(" ") <> "" And Leggi(8).ToString.ToString.TrimEnd(" ") <> "" Then
                s = "Piva " & (Leggi(7).ToString) & " - CF " & (Leggi(8).ToString)
            Else
                If Leggi(8).ToString.ToString.TrimEnd(" ") = "" Then
                    s = "Piva " & (Leggi(7).ToString)
                Else
                    s = "CF " & (Leggi(8).ToString)
                End If
            End If
            e.Graphics.DrawString(s, fnt5, Brushes.Black, 40, 141)
            ' The health registration line is drawn only when column 9 is not empty.
            If Leggi(9).ToString <> "" Then
                s = "Reg. Sanità N° " & (Leggi(9).ToString)
                e.Graphics.DrawString(s, fnt5, Brushes.Black, 40, 151)
            End If
        Else
            'Non c'è il percorso del Logo
            s = (Leggi(1).ToString)
            ' Without a logo file, the same issuer lines use the larger 11-point bold font and
            ' start at y 20, 25 units apart.
            e.Graphics.DrawString(s, fnt10B, Brushes.Black, 40, 20)
            s = (Leggi(2).ToString) & "   N° " & (Leggi(3).ToString)
            e.Graphics.DrawString(s, fnt10B, Brushes.Black, 40, 45)
            s = "CAP " & (Leggi(4).ToString) & " - " & Leggi(5).ToString & " - " & Leggi(6).ToString
            e.Graphics.DrawString(s, fnt10B, Brushes.Black, 40, 70)

            If Leggi(7).ToString.ToString.TrimEnd(" ") <> "" And Leggi(8).ToString.ToString.TrimEnd(" ") <> "" Then
                s = "Piva " & (Leggi(7).ToString) & " - CF " & (Leggi(8).ToString)
            Else
                If Leggi(8).ToString.ToString.TrimEnd(" ") = "" Then
                    s = "Piva " & (Leggi(7).ToString)
                Else
                    s = "CF " & (Leggi(8).ToString)
                End If
            End If
            e.Graphics.DrawString(s, fnt10B, Brushes.Black, 40, 95)
            If Leggi(9).ToString <> "" Then
                s = "Reg. Sanità N° " & (Leggi(9).ToString)
                e.Graphics.DrawString(s, fnt10B, Brushes.Black, 40, 120)
            End If
        End If

        'REA N°
        If Leggi(15).ToString.ToString.TrimEnd(" ") <> "" Then
            ' Column 15 goes at y 200 in either header layout, and only when it is not blank after
            ' trimming trailing spaces.
            s = "REA N° " & (Leggi(15).ToString)
            e.Graphics.DrawString(s, fnt10, Brushes.Black, 40, 200)
        End If

        ' The reader is closed before the form data is printed; the L0 exit closes it only if it
        ' is still open.
        Leggi.Close()

        'Ragione Sociale
        s = Me.TextBox54.Text
        ' The customer block occupies the right column from x 450, fed directly from the form's
        ' text boxes.
        e.Graphics.DrawString(s, fnt10, Brushes.Black, 450, 40)

        'Indirizzo
        s = "Via " & If(Me.TextBox63.Text.StartsWith("Via "), Me.TextBox63.Text.Substring(4), Me.TextBox63.Text) & " N° " & Me.TextBox62.Text
        ' The street is prefixed with "Via " exactly once: with TextBox62 holding "5", both "Via
        ' Roma" and "Roma" print as "Via Roma N° 5".
        e.Graphics.DrawString(s, fnt10, Brushes.Black, 450, 60)
        'Comune
        s = Me.TextBox61.Text & " - " & Me.TextBox60.Text & " (" & Me.TextBox59.Text & ")"
        e.Graphics.DrawString(s, fnt10, Brushes.Black, 450, 80)
        'Codice Cliente
        If Me.TextBox56.TextLength < 13 Then
            ' Customer codes shorter than 13 characters use the 10-point font at x 505; longer
            ' ones switch to 8 points and move to x 640 so they fit.
            s = Me.TextBox56.Text
            e.Graphics.DrawString(s, fnt10, Brushes.Black, 505, 175)
        Else
            s = Me.TextBox56.Text
            e.Graphics.DrawString(s, fnt8, Brushes.Black, 640, 175)
        End If

        'Data di stampa
        DataDiStampa = CDate(Me.TextBox74.Text.Substring(8, 2) & "/" & Me.TextBox74.Text.Substring(5, 2) & "/" & Me.TextBox74.Text.Substring(0, 4))

        'Numero di Fattura e data di fatturazione
        s = "Fattura"
        e.Graphics.DrawString(s, fnt10, Brushes.Black, 40, 175)
        '-----Inizio aggiustamento numero fattura
        If Int(Me.TextBox74.Text.Substring(0, 4)) < 2013 Then
            ' For invoice years before 2013 the number is printed as is, with "/" and the
            ' ComboBox6 series appended when the combo is neither empty nor a single space, at a
            ' fixed x of 210.
            If Me.ComboBox6.Text <> " " And Me.ComboBox6.Text <> "" Then
                s = Me.TextBox75.Text & "/" & Me.ComboBox6.Text
            Else
                s = Me.TextBox75.Text
            End If
            e.Graphics.DrawString(s, fnt10, Brushes.Black, 210, 175)
        Else
            ' From 2013 on, the year (the first four characters of TextBox74) is inserted after
            ' the number, giving for example "15/2014/A".
            If Me.ComboBox6.Text <> " " And Me.ComboBox6.Text <> "" Then
                s = Me.TextBox75.Text & "/" & Me.TextBox74.Text.Substring(0, 4) & "/" & Me.ComboBox6.Text
            Else
                s = Me.TextBox75.Text & "/" & Me.TextBox74.Text.Substring(0, 4)
            End If
            ' The x position moves 5 units left per character, so the text ends near x 210;
            ' "15/2014/A" has 9 characters and starts at 165.
            e.Graphics.DrawString(s, fnt10, Brushes.Black, 210 - s.Length * 5, 175)
        End If
        '-----Fine aggiustamento numero fattura
        s = CStr(DataDiStampa)
        ' DataDiStampa was built from TextBox74 by taking characters 8-9, 5-6 and 0-3, so
        ' "2014-03-07" becomes "07/03/2014" before CDate parses it with the current culture; a
        ' text shorter than 10 characters makes Substring fail and jumps to L0.
        e.Graphics.DrawString(s, fnt10, Brushes.Black, 280, 175)
        ' Shows the current page against the total, for example "2/3", from the shared page
        ' counters.
        s = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(s, fnt10, Brushes.Black, 375, 175)

        'Info su modalità di pagamento
        If Me.TextBox196.Text = "" Then
            ' The payment line depends only on whether TextBox196 is empty: empty means "Rimessa
            ' Diretta", anything else means "Accredito Bancario".
            s = "Rimessa Diretta"
            e.Graphics.DrawString(s, fnt10, Brushes.Black, 40, 240)
        Else
            s = "Accredito Bancario"
            e.Graphics.DrawString(s, fnt10, Brushes.Black, 40, 240)
        End If

        ' Picks this page's slot range [STARTC, ENDC): intermediate pages advance by 20 slots and
        ' the last page runs to NumeroRighe. With 45 rows and 3 pages the ranges are 0-19, 20-39
        ' and 40-44.
        If NumPagParziale = NumPagine Then STARTC = ENDC : ENDC = NumeroRighe Else : STARTC = ENDC : ENDC = ENDC + 20

        'Righe da stampare sull'articolo
        For H1 = STARTC To (ENDC - 1)
            ' While fewer printed lines than NumeroRighe have been counted, the slot is printed;
            ' once the count is reached, the remaining slots draw nothing, but RigaI still
            ' advances. Items go at y = 280 + H1*25 -
            ' (NumPagParziale-1)*RigheAssegnatePerPagina*25, so H1 counts slots across the whole
            ' document and the subtraction brings them back to the top of the page: if
            ' RigheAssegnatePerPagina were 20, slot 20 on page 2 would land at y 280.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'Prima colonna
                e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(2).Value, fnt10, Brushes.Black, 40, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                'Descrizione Articolo
                If Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < Lunghezza + 1 Then
                    'Stampa le descrizioni lunghe fino a 35 caratteri
                    e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(3).Value, fnt10, Brushes.Black, 148, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    'Prezzo unitario
                    If UBound(Split(Me.DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",", , CompareMethod.Binary)) = 1 Then
                        ' A price whose text splits into exactly two parts on "," already has
                        ' decimals, so nothing is appended and x moves 20 right; otherwise ",00"
                        ' is appended and x is not shifted.
                        Penalizzazione = 20
                        SpazioCod = ""
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    If Me.DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        ' x = 580 - length*5 + Penalizzazione: "12,5" gives 580 - 20 + 20 = 580,
                        ' while "12" prints as "12,00" at 580 - 10 = 570. A price whose text is
                        ' exactly "0,00" is not printed at all.
                        e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(4).Value & SpazioCod, fnt10, Brushes.Black, 580 - Int(Me.DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + Penalizzazione, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If

                    'Valore
                    If UBound(Split(Me.DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",", , CompareMethod.Binary)) = 1 Then
                        ' The value column uses the same comma test as the price, aligned around x
                        ' 700 instead of 580.
                        Penalizzazione = 20
                        SpazioCod = ""
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    If Me.DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        ' Like the price, the value is skipped only when its text equals "0,00".
                        e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(5).Value & SpazioCod, fnt10, Brushes.Black, 700 - Int(Me.DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + Penalizzazione, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If

                    ' A description that fits on one line uses up one slot of the printed-line
                    ' count.
                    RIGHEfatte = RIGHEfatte + 1

                Else

                    ' JJ is the number of 35-character lines the description needs, Int((len - 1) / 35)
                    ' + 1. A 40-character text gives Int(1.11) + 1 = 2 lines, characters 0-34 and
                    ' 35-39. Price, value and discount then go on the last of those lines, because
                    ' H1 has already moved.
                    JJ = Int((Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / Lunghezza) + 1
                    ' m is the number of characters drawn for the current chunk: 35 for every full
                    ' chunk and the remainder for the last one.
                    m = 0
                    ' For a 70-character text, JJ is Int(69/35) + 1 = 2. On i = 0, 70 > 35 prints
                    ' characters 0-34 and advances H1. On i = 1, 70 > 70 is false, so m = 70 - 35
                    ' = 35 prints characters 35-69 without advancing H1.
                    For i = 0 To JJ - 1
                        If Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (i + 1) * Lunghezza Then
                            m = Lunghezza
                            e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(Lunghezza * i, m), fnt10, Brushes.Black, 148, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            ' Changing H1 inside the For also moves the loop, so the extra
                            ' description lines use up this page's slots and the next grid row
                            ' prints below them.
                            H1 = H1 + 1

                        Else
                            ' The last chunk leaves H1 where it is, so the following columns share
                            ' its y position.
                            m = Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (i * Lunghezza)
                            e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(Lunghezza * i, m), fnt10, Brushes.Black, 148, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                        End If
                    Next i
                    ' The printed-line count grows by the number of chunks, not by one, so long
                    ' descriptions bring the NumeroRighe limit forward.
                    RIGHEfatte = RIGHEfatte + JJ


                    'Prezzo unitario
                    If UBound(Split(Me.DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",", , CompareMethod.Binary)) = 1 Then
                        ' Same comma test and x formula as for a short description; only the y
                        ' position differs, because H1 now points at the last description line.
                        Penalizzazione = 20
                        SpazioCod = ""
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    ' A price whose text is exactly "0,00" is not printed here either.
                    If Me.DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(4).Value & SpazioCod, fnt10, Brushes.Black, 580 - Int(Me.DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + Penalizzazione, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If
                    'Valore
                    If UBound(Split(Me.DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",", , CompareMethod.Binary)) = 1 Then
                        Penalizzazione = 20
                        SpazioCod = ""
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    If Me.DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(5).Value & SpazioCod, fnt10, Brushes.Black, 700 - Int(Me.DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + Penalizzazione, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If

                End If

                'Scrive lo sconto sulla riga
                If Me.DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    ' The discount is drawn only when Cells(1) differs from "0". Cells(0), a space
                    ' and Cells(1) are joined and drawn at x = 460 - 5 per character of Cells(1),
                    ' on the same y as the price.
                    e.Graphics.DrawString(Me.DataGridView1.Rows(RigaI).Cells(0).Value & " " & Me.DataGridView1.Rows(RigaI).Cells(1).Value, fnt10GG, Brushes.Black, 460 - Int(Me.DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + H1 * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                End If
            End If
            ' RigaI moves one grid row per loop pass, however many printed lines that row took.
            RigaI = RigaI + 1
        Next H1

        ' Totals are computed and drawn only on the last page, and then the shared paging state is
        ' reset for the next print run.
        If NumPagParziale = NumPagine Then

            ' Index 1 to 4 of these totals follows the four rates FIVA1 to FIVA4: TotImpoN sums
            ' column 5 of the rows with that rate.
            Dim TotImpo1 As Double = 0.0 : Dim TotImpo2 As Double = 0.0 : Dim TotImpo3 As Double = 0.0 : Dim TotImpo4 As Double = 0.0
            Dim SubTotDaStampare1 As Double = 0.0 : Dim SubTotDaStampare2 As Double = 0.0 : Dim SubTotDaStampare3 As Double = 0.0 : Dim SubTotDaStampare4 As Double = 0.0
            Dim VarTwoD As String
            Dim VarTwoI As String
            Dim VarThreeD As String
            Dim VarThreeI As String
            Dim VarFourD As String
            Dim VarFourI As String
            Dim SubtotFatture As Object
            Dim Spese As Double = 0.0
            Dim VarTotFatture As String
            Dim SubTot As Double = 0.0
            Dim VarSubTot As String = ""
            Dim TotDaStampare As Double = 0.0
            Dim VarTotDaStampare As String
            Dim TotImposta As Double = 0.0
            Dim TotIVA As Double = 0.0
            Dim SubtotIVA As Double = 0.0
            Dim SubtotImposta As Double = 0.0
            Dim VarTotDaStampareA As String
            Dim VarRigiaSpese As String
            Dim TotFatture As Object


            ' Every grid row is scanned, not just those printed on this page, so the totals cover
            ' the whole document.
            For i = 0 To (Me.DataGridView1.RowCount - 1)
                ' Rows are grouped by matching column 6 against the text of FIVA1 to FIVA4; a row
                ' that matches none of them adds to no per-rate total.
                Select Case CStr(Me.DataGridView1.Rows(i).Cells(6).Value.ToString)
                    Case CStr(FIVA1)
                        TotImpo1 = TotImpo1 + Me.DataGridView1.Rows(i).Cells(5).Value
                        ' Column 7 goes into a separate accumulator per rate (SubtotImposta,
                        ' TotIVA, SubtotIVA, Spese), which is later subtracted from that rate's
                        ' column-5 total before the tax is worked out.
                        SubtotImposta = SubtotImposta + Me.DataGridView1.Rows(i).Cells(7).Value
                    Case CStr(FIVA2)
                        TotImpo2 = TotImpo2 + Me.DataGridView1.Rows(i).Cells(5).Value
                        TotIVA = TotIVA + Me.DataGridView1.Rows(i).Cells(7).Value
                    Case CStr(FIVA3)
                        TotImpo3 = TotImpo3 + Me.DataGridView1.Rows(i).Cells(5).Value
                        SubtotIVA = SubtotIVA + Me.DataGridView1.Rows(i).Cells(7).Value

                    Case CStr(FIVA4)
                        TotImpo4 = TotImpo4 + Me.DataGridView1.Rows(i).Cells(5).Value
                        Spese = Spese + Me.DataGridView1.Rows(i).Cells(7).Value
                End Select
                TotImposta = TotImposta + Me.DataGridView1.Rows(i).Cells(7).Value
                ' The rate lines are drawn during the pass for the last grid row, once every sum
                ' is complete; with an empty grid the loop never runs and no rate lines appear.
                If i = (Me.DataGridView1.RowCount - 1) Then
                    ' The substring keeps the text up to one digit after the comma, and its length
                    ' sets the x position. With no comma, the whole text is kept.
                    VarTwoD = If(TotImpo1.ToString.IndexOf(",") < 0, TotImpo1.ToString, TotImpo1.ToString.Substring(0, TotImpo1.ToString.IndexOf(",") + 2))
                    ' The comma tests depend on the current culture writing doubles with a comma.
                    ' For 123.5 the text "123,5" has its comma second from the end, so "0" is
                    ' appended and Penalizzazione is 10. For 100, "100" has no comma and becomes
                    ' "100,00". For 12.34, the shortened text "12,3" does not end in a comma, so
                    ' nothing is appended and Penalizzazione is 10.
                    If UBound(Split(TotImpo1, ",", , CompareMethod.Binary)) = 1 Then
                        If TotImpo1.ToString.LastIndexOf(",") = TotImpo1.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarTwoD.LastIndexOf(",") = VarTwoD.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "%", fnt10, Brushes.Black, 97, 873)
                    ' x = 210 - 5 per character of the shortened text + Penalizzazione: "123,5"
                    ' gives 210 - 25 + 10 = 195, and "100" gives 210 - 15 + 0 = 195, so both end
                    ' at the same place.
                    e.Graphics.DrawString(TotImpo1 & SpazioCod, fnt10, Brushes.Black, 210 - Int(VarTwoD.ToString.Length) * 5 + Penalizzazione, 873)
                    Penalizzazione = 0
                    ' Tax for the first rate is (TotImpo1 - SubtotImposta) / 100 times the number
                    ' typed in Principale.IVA1: TotImpo1 122, SubtotImposta 22 and 22 give 22.
                    SubTotDaStampare1 = (TotImpo1 - SubtotImposta) / 100 * Principale.IVA1.Text
                    ' Rounding to two decimals away from zero turns a midpoint such as 0.125 into
                    ' 0.13 rather than 0.12.
                    SubTotDaStampare1 = Math.Round(SubTotDaStampare1, 2, MidpointRounding.AwayFromZero)
                    VarTwoI = If(SubTotDaStampare1.ToString.IndexOf(",") < 0, SubTotDaStampare1.ToString, SubTotDaStampare1.ToString.Substring(0, SubTotDaStampare1.ToString.IndexOf(",") + 2))
                    If UBound(Split(SubTotDaStampare1, ",", , CompareMethod.Binary)) = 1 Then
                        If SubTotDaStampare1.ToString.LastIndexOf(",") = SubTotDaStampare1.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarTwoI.LastIndexOf(",") = VarTwoI.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    ' Each tax figure is drawn on the same y as its rate, with its right edge near
                    ' x 300.
                    e.Graphics.DrawString(SubTotDaStampare1 & SpazioCod, fnt10, Brushes.Black, 300 - Int(SubTotDaStampare1.ToString.Length) * 5 + Penalizzazione, 873)
                    VarThreeD = If(TotImpo2.ToString.IndexOf(",") < 0, TotImpo2.ToString, TotImpo2.ToString.Substring(0, TotImpo2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpo2, ",", , CompareMethod.Binary)) = 1 Then
                        If TotImpo2.ToString.LastIndexOf(",") = TotImpo2.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarThreeD.LastIndexOf(",") = VarThreeD.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", fnt10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotImpo2 & SpazioCod, fnt10, Brushes.Black, 210 - Int(VarThreeD.ToString.Length) * 5 + Penalizzazione, 895)
                    ' The second to fourth rates compute their tax from FIVA2 to FIVA4 directly,
                    ' each net of its own column-7 accumulator.
                    SubTotDaStampare2 = (TotImpo2 - TotIVA) / 100 * FIVA2
                    SubTotDaStampare2 = Math.Round(SubTotDaStampare2, 2, MidpointRounding.AwayFromZero)
                    VarThreeI = If(SubTotDaStampare2.ToString.IndexOf(",") < 0, SubTotDaStampare2.ToString, SubTotDaStampare2.ToString.Substring(0, SubTotDaStampare2.ToString.IndexOf(",") + 2))
                    If UBound(Split(SubTotDaStampare2, ",", , CompareMethod.Binary)) = 1 Then
                        If SubTotDaStampare2.ToString.LastIndexOf(",") = SubTotDaStampare2.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarThreeI.LastIndexOf(",") = VarThreeI.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(SubTotDaStampare2 & SpazioCod, fnt10, Brushes.Black, 300 - Int(VarThreeI.ToString.Length) * 5 + Penalizzazione, 895)
                    VarFourD = If(TotImpo3.ToString.IndexOf(",") < 0, TotImpo3.ToString, TotImpo3.ToString.Substring(0, TotImpo3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpo3, ",", , CompareMethod.Binary)) = 1 Then
                        If TotImpo3.ToString.LastIndexOf(",") = TotImpo3.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarFourD.LastIndexOf(",") = VarFourD.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", fnt10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TotImpo3 & SpazioCod, fnt10, Brushes.Black, 210 - Int(VarFourD.ToString.Length) * 5 + Penalizzazione, 917)
                    SubTotDaStampare3 = (TotImpo3 - SubtotIVA) / 100 * FIVA3
                    SubTotDaStampare3 = Math.Round(SubTotDaStampare3, 2, MidpointRounding.AwayFromZero)

                    VarFourI = If(SubTotDaStampare3.ToString.IndexOf(",") < 0, SubTotDaStampare3.ToString, SubTotDaStampare3.ToString.Substring(0, SubTotDaStampare3.ToString.IndexOf(",") + 2))
                    If UBound(Split(SubTotDaStampare3, ",", , CompareMethod.Binary)) = 1 Then
                        If SubTotDaStampare3.ToString.LastIndexOf(",") = SubTotDaStampare3.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarFourI.LastIndexOf(",") = VarFourI.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(SubTotDaStampare3 & SpazioCod, fnt10, Brushes.Black, 300 - Int(VarFourI.ToString.Length) * 5 + Penalizzazione, 917)
                    VarTotDaStampareA = If(TotImpo4.ToString.IndexOf(",") < 0, TotImpo4.ToString, TotImpo4.ToString.Substring(0, TotImpo4.ToString.IndexOf(",") + 2))
                    If UBound(Split(VarTotDaStampareA, ",", , CompareMethod.Binary)) = 1 Then
                        If TotImpo4.ToString.LastIndexOf(",") = TotImpo4.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarTotDaStampareA.LastIndexOf(",") = VarTotDaStampareA.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", fnt10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotImpo4 & SpazioCod, fnt10, Brushes.Black, 210 - Int(VarTotDaStampareA.ToString.Length) * 5 + Penalizzazione, 939)
                    ' Spese, the column-7 sum of the fourth rate's rows, is taken off TotImpo4
                    ' before that rate's tax is applied.
                    SubTotDaStampare4 = (TotImpo4 - Spese) / 100 * FIVA4
                    SubTotDaStampare4 = Math.Round(SubTotDaStampare4, 2, MidpointRounding.AwayFromZero)
                    VarRigiaSpese = If(SubTotDaStampare4.ToString.IndexOf(",") < 0, SubTotDaStampare4.ToString, SubTotDaStampare4.ToString.Substring(0, SubTotDaStampare4.ToString.IndexOf(",") + 2))
                    If UBound(Split(SubTotDaStampare4, ",", , CompareMethod.Binary)) = 1 Then
                        If SubTotDaStampare4.ToString.LastIndexOf(",") = SubTotDaStampare4.ToString.Length - 2 Then
                            Penalizzazione = 10
                            SpazioCod = "0"
                        Else
                            If VarRigiaSpese.LastIndexOf(",") = VarRigiaSpese.Length - 1 Then
                                Penalizzazione = 20
                                SpazioCod = "00"
                            Else
                                Penalizzazione = 10
                                SpazioCod = ""
                            End If
                        End If
                    Else
                        Penalizzazione = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(SubTotDaStampare4 & SpazioCod, fnt10, Brushes.Black, 300 - Int(VarRigiaSpese.ToString.Length) * 5 + Penalizzazione, 939)
                End If
            Next i
            'Stampa subtotale fattura
            TotImposta = SubtotImposta + TotIVA + SubtotIVA + Spese
            ' TotImposta is rebuilt here as the sum of the four column-7 accumulators, so rows
            ' whose rate matched none of FIVA1 to FIVA4 do not count towards it.
            VarTotFatture = If(TotImposta.ToString.IndexOf(",") < 0, TotImposta.ToString, TotImposta.ToString.Substring(0, TotImposta.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImposta, ",", , CompareMethod.Binary)) = 1 Then
                If TotImposta.ToString.LastIndexOf(",") = TotImposta.ToString.Length - 2 Then
                    Penalizzazione = 10
                    SpazioCod = "0"
                Else
                    If VarTotFatture.LastIndexOf(",") = VarTotFatture.Length - 1 Then
                        Penalizzazione = 20
                        SpazioCod = "00"
                    Else
                        Penalizzazione = 10
                        SpazioCod = ""
                    End If
                End If
            Else
                Penalizzazione = 0
                SpazioCod = ",00"
            End If
            e.Graphics.DrawString(TotImposta & SpazioCod, fnt10, Brushes.Black, 250 - Int(VarTotFatture.ToString.Length) * 5 + Penalizzazione, 807)
            ' SubtotFatture sums the four per-rate totals of column 5 and is printed at the left
            ' of the y 807 totals line.
            SubtotFatture = TotImpo1 + TotImpo2 + TotImpo3 + TotImpo4

            Dim VarSubFat As String = ""

            VarSubFat = If(SubtotFatture.ToString.IndexOf(",") < 0, SubtotFatture.ToString, SubtotFatture.ToString.Substring(0, SubtotFatture.ToString.IndexOf(",") + 2))
            If UBound(Split(SubtotFatture, ",", , CompareMethod.Binary)) = 1 Then
                If SubtotFatture.ToString.LastIndexOf(",") = SubtotFatture.ToString.Length - 2 Then
                    Penalizzazione = 10
                    SpazioCod = "0"
                Else
                    If VarSubFat.LastIndexOf(",") = VarSubFat.Length - 1 Then
                        Penalizzazione = 20
                        SpazioCod = "00"
                    Else
                        Penalizzazione = 10
                        SpazioCod = ""
                    End If
                End If
            Else
                Penalizzazione = 0
                SpazioCod = ",00"
            End If
            e.Graphics.DrawString(SubtotFatture & SpazioCod, fnt10, Brushes.Black, 90 - Int(VarSubFat.ToString.Length) * 5 + Penalizzazione, 807)
            ' SubTot is the column-5 sum less the column-7 sum, printed in the value column at x
            ' 700.
            SubTot = SubtotFatture - TotImposta
            VarSubTot = If(SubTot.ToString.IndexOf(",") < 0, SubTot.ToString, SubTot.ToString.Substring(0, SubTot.ToString.IndexOf(",") + 2))
            If UBound(Split(SubTot, ",", , CompareMethod.Binary)) = 1 Then
                If SubTot.ToString.LastIndexOf(",") = SubTot.ToString.Length - 2 Then
                    Penalizzazione = 10
                    SpazioCod = "0"
                Else
                    If VarSubTot.LastIndexOf(",") = VarSubTot.Length - 1 Then
                        Penalizzazione = 20
                        SpazioCod = "00"
                    Else
                        Penalizzazione = 10
                        SpazioCod = ""
                    End If
                End If
            Else
                Penalizzazione = 0
                SpazioCod = ",00"
            End If
            e.Graphics.DrawString(SubTot & SpazioCod, fnt10, Brushes.Black, 700 - Int(SubTot.ToString.Length) * 5 + Penalizzazione, 807)

            'Stampa Totale documento:    
            TotDaStampare = SubTotDaStampare1 + SubTotDaStampare2 + SubTotDaStampare3 + SubTotDaStampare4
            ' TotDaStampare is the sum of the four rounded tax amounts, so it matches the tax
            ' figures printed on the rate lines.
            VarTotDaStampare = If(TotDaStampare.ToString.IndexOf(",") < 0, TotDaStampare.ToString, TotDaStampare.ToString.Substring(0, TotDaStampare.ToString.IndexOf(",") + 2))
            If UBound(Split(TotDaStampare, ",", , CompareMethod.Binary)) = 1 Then
                If TotDaStampare.ToString.LastIndexOf(",") = TotDaStampare.ToString.Length - 2 Then
                    Penalizzazione = 10
                    SpazioCod = "0"
                Else
                    If VarTotDaStampare.LastIndexOf(",") = VarTotDaStampare.Length - 1 Then
                        Penalizzazione = 20
                        SpazioCod = "00"
                    Else
                        Penalizzazione = 10
                        SpazioCod = ""
                    End If
                End If
            Else
                Penalizzazione = 0
                SpazioCod = ",00"
            End If
            ' The tax total goes on the y 840 line ending near x 595, left of the document total.
            e.Graphics.DrawString(TotDaStampare & SpazioCod, fnt10, Brushes.Black, 595 - Int(VarTotDaStampare.ToString.Length) * 5 + Penalizzazione, 840)
            TotFatture = SubTot + TotDaStampare
            ' The document total that is printed comes from the first row, second column of
            ' DataGridView3.
            TotFatture = Me.DataGridView3.Item(1, 0).Value

            ' This value uses the simpler test from the item rows: one comma means no suffix and
            ' Penalizzazione 20; anything else gets ",00".
            If UBound(Split(TotFatture, ",", , CompareMethod.Binary)) = 1 Then
                Penalizzazione = 20
                SpazioCod = ""
            Else
                Penalizzazione = 0
                SpazioCod = ",00"
            End If

            e.Graphics.DrawString(TotFatture & SpazioCod, fnt10, Brushes.Black, 700 - Int(TotFatture.ToString.Length) * 5 + Penalizzazione, 840)

            ' Stopping the job here and zeroing the counters lets the next print run start again
            ' from page 1 and grid row 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = Me.DataGridView1.Rows.Count
            ' Pages hold 20 rows; subtracting 0.01 keeps exact multiples from gaining a page: 40
            ' rows give Int(2.99) = 2 pages, 41 give Int(3.04) = 3.
            NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count) / 20 - 0.01))
            RIGHEfatte = 0
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' STARTC, ENDC, RigaI and RIGHEfatte keep their values, so the next PrintPage call
            ' continues from the row where this one stopped.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' Closes the connection on the normal path before execution falls through into L0.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' L0 is reached both by falling through after a normal page and by the error jump; Err.Number is
' nonzero only in the second case.
L0:
        If Leggi IsNot Nothing AndAlso Not Leggi.IsClosed Then Leggi.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' On error, the user sees the error number and form name, and the page ends with whatever
        ' had been drawn up to the failing statement.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString _
                        & " in Form " & Me.Name.ToString & vbCrLf _
                        & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error appends one line to Error.log in the application folder, with
            ' day/month/year, hour:minute, the error number, the Erl value, the form name and the
            ' description.
            Dim Path = Application.StartupPath & "\Error.log"
            File.AppendAllText(Path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
        End If
        ' The fonts are released after L0, so they are disposed on both the normal and the error
        ' path.
        fnt8.Dispose()
        fnt10.Dispose()
        fnt10B.Dispose()
        fnt10GG.Dispose()
        fnt16.Dispose()
        fnt5.Dispose()
    End Sub
End Class
