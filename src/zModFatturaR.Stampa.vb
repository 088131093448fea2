' Renders an invoice form page by page for a PrintDocument. Each PrintPage call draws a background
' image, the issuing company's header read from MySQL, the customer block and invoice number taken
' from form controls, and a window of up to 20 rows from DataGridView1. Paging state lives in the
' form-level fields STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte, which
' each call reads and advances, so they must hold their starting values before the first page is
' requested. On the page where NumPagParziale equals NumPagine, the handler also totals the grid
' rows by VAT rate, prints the footer totals, stops paging and resets those fields for the next
' run. Errors after the background image is drawn are shown, logged and also reset the paging
' counters.
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.IO
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per page for as long as it sets HasMorePages to True. Nothing carries over
    ''' between pages except the form-level paging fields, which this handler both reads and
    ''' updates.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the GoTo below takes over, errors are ignored, so a failed connection open or a
        ' missing background image does not stop the page; the queries that follow would then fail
        ' and go to L0.
        On Error Resume Next
        Dim sSQL As String
        Dim cmdIntestazione As MySqlCommand = New MySqlCommand
        Dim cmdIntestazione2 As MySqlCommand
        Dim myReaderIntestazione As MySqlDataReader
        Dim myReaderIntestazione2 As MySqlDataReader
        Dim arialfont As Font
        Dim arialfontgrassa12 As Font
        Dim arialfontgrassa13 As Font
        Dim arialfontgrassa10 As Font
        Dim arialfontgrassa16 As Font
        Dim arialfontgrassa7 As Font
        Dim STDatabollo As String
        Dim RigaImpedisci As Integer
        Dim DATRITENUTA As Object
        Dim IntestazioneSeltCode As Integer

        'apre la connessione al database
        Dim cmdNew As MySqlCommand = New MySqlCommand
        ' The connection is opened only if it is closed, and it is closed again at the end of
        ' every completed page, so each page reopens it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdNew.Connection = objConnection

        ' RigaImpedisci is an extra rightward shift in pixels added to a value's x position; each
        ' formatting step below sets it again before drawing.
        RigaImpedisci = 0

        'crea i tipi di font usati nella stampa
        arialfont = New Font("Arial", 8)
        ' Despite its name, arialfontgrassa12 is 10-point regular Arial and carries most of the
        ' body text; arialfontgrassa13 (11-point bold) carries the company header.
        arialfontgrassa12 = New Font("Arial", 10)
        arialfontgrassa13 = New Font("Arial", 11, FontStyle.Bold)
        arialfontgrassa10 = New Font("Arial", 10)
        arialfontgrassa16 = New Font("Arial", 16, FontStyle.Bold)
        arialfontgrassa7 = New Font("Arial", 7, FontStyle.Bold)

        'stampa immagine del Modulo
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error jumps to L0 and skips the rest of the page, including the
        ' HasMorePages assignment. L0 then closes the connection and resets the paging state.
        On Error GoTo L0

        ''stampa INTESTAZIONE DELLA DITTA
        sSQL = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        ' The invoice is located by the number and year shown in ComboBox7 and ComboBox1, as bound
        ' parameters, among rows whose Numerazione is empty. Only the first match is read; if none
        ' matches, reading column 0 raises an error and the page ends at L0.
        cmdIntestazione2 = New MySqlCommand(sSQL, objConnection)
        cmdIntestazione2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdIntestazione2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        myReaderIntestazione2 = cmdIntestazione2.ExecuteReader
        myReaderIntestazione2.Read()
        IntestazioneSeltCode = CInt(myReaderIntestazione2(0))
        ' The reader is closed before the next command runs because a MySQL connection allows only
        ' one open reader at a time.
        myReaderIntestazione2.Close()
        ' The ID is concatenated into the SQL text; CInt has already made it a plain integer.
        sSQL = "Select * FROM IntestazioneFatturaR Where Fattura=" & IntestazioneSeltCode
        cmdIntestazione = New MySqlCommand(sSQL, objConnection)
        myReaderIntestazione = cmdIntestazione.ExecuteReader
        ' Only the first header row is used, and its columns are read by position rather than by
        ' name.
        myReaderIntestazione.Read()


        'riga2 nome della ditta in alto a destra
        STDatabollo = myReaderIntestazione(1).ToString
        ' Columns 1 to 6 form three lines at x 450, 20 pixels apart. Column 2 follows "Via",
        ' column 3 follows "N°" and column 4 follows "CAP", while columns 7 and 8 go on the row at
        ' y 175.
        e.Graphics.DrawString(STDatabollo, arialfontgrassa13, Brushes.Black, 450, 40)
        'riga3 indirizzo
        STDatabollo = "Via " & myReaderIntestazione(2).ToString & " N° " & myReaderIntestazione(3).ToString
        e.Graphics.DrawString(STDatabollo, arialfontgrassa13, Brushes.Black, 450, 60)
        'riga4 riga4 della ditta la città in alto a destra
        STDatabollo = "CAP " & myReaderIntestazione(4).ToString & " - " & myReaderIntestazione(5).ToString & " - " & myReaderIntestazione(6).ToString
        e.Graphics.DrawString(STDatabollo, arialfontgrassa13, Brushes.Black, 450, 80)
        'Codice Cliente
        STDatabollo = myReaderIntestazione(7).ToString
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 505, 175)
        'Data Iscrizione
        STDatabollo = myReaderIntestazione(8).ToString
        e.Graphics.DrawString(STDatabollo, arialfont, Brushes.Black, 640, 175)
        'Riga 7 in alto a destra , numero registrazione farmacia
        If myReaderIntestazione(9).ToString <> "" Then
            STDatabollo = "Reg. Sanità N° " & myReaderIntestazione(9).ToString
            e.Graphics.DrawString(STDatabollo, arialfontgrassa13, Brushes.Black, 450, 100)
        End If

        ' Closed once the header is drawn; nothing after this point reads the database.
        myReaderIntestazione.Close()

        'CLIENTE A SINISTRA
        STDatabollo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text         'Cognome e Nome
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 40, 20)
        STDatabollo = TextBox4.Text & "   N° " & TextBox5.Text         'Numerazione
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 40, 45)
        STDatabollo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"   ' indirizzo
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 40, 70)
        STDatabollo = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text  'Partita Iva Codice Fisc
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 40, 95)


        ' Day, month and year come from GIORNO, ComboBox9 and ComboBox1, joined with slashes and
        ' converted to Date using the current culture. An impossible day and month combination
        ' raises an error and ends the page at L0.
        Dim DataFattura As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        ''FUNZIONANTE
        'DATA FATTURA
        STDatabollo = "Fattura"
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 40, 175)
        ' If ComboBox10 holds anything other than a single space, a slash and its text are added
        ' after the number. The x position of 210 minus 5 pixels per character of TextBox24
        ' approximates right alignment: a three-character number starts at 195 and a
        ' five-character one at 185.
        If ComboBox10.Text <> " " Then
            e.Graphics.DrawString(TextBox24.Text & "/" & ComboBox10.Text, arialfontgrassa12, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)
        Else
            e.Graphics.DrawString(TextBox24.Text, arialfontgrassa12, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)
        End If
        ' Assigning the Date back to a string formats it with the current culture's short date
        ' pattern.
        STDatabollo = DataFattura
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 280, 175)

        'NUMERO PAGINA PARZIALE E NUMERO FINALE
        STDatabollo = NumPagParziale & "/" & NumPagine
        ' Prints the shared page counter, for example 2/3 on the second of three pages.
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 375, 175)

        'Note a sinistra
        STDatabollo = ComboBox4.Text
        e.Graphics.DrawString(STDatabollo, arialfontgrassa12, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
        End If

        If ComboBox6.Visible = True Then


        End If

        ' Picks this page's grid rows as the half-open range STARTC to ENDC. With 45 rows over
        ' three pages and ENDC starting at 0, page 1 covers 0 to 20 and page 2 covers 20 to 40.
        ' The last page sets ENDC from NumeroRighe and covers 40 to 45.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        ' Each row sits 25 pixels below the previous one, shifted up 500 pixels for every earlier
        ' page, so every page starts at y 280. Row 20 on page 2 gives 280 + 500 - 500 = 280, and
        ' row 21 gives 305.
        For index As Integer = STARTC To ENDC - 1
            ' Equivalent to RIGHEfatte < NumeroRighe; RIGHEfatte records how many rows have been
            ' drawn so far.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Cells 0 and 1 are joined and roughly right-aligned against x 460 using the
                ' length of cell 1 only, while cells 2 and 3 go at fixed columns 40 and 148. A
                ' cell whose value is Nothing makes ToString fail and ends the page at L0.
                e.Graphics.DrawString(DataGridView1.Rows(index).Cells(0).Value & " " & DataGridView1.Rows(index).Cells(1).Value, arialfontgrassa12, Brushes.Black, 460 - Int(DataGridView1.Rows(index).Cells(1).Value.ToString.Length) * 5, 280 + index * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(index).Cells(2).Value, arialfontgrassa12, Brushes.Black, 40, 280 + index * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(index).Cells(3).Value, arialfontgrassa12, Brushes.Black, 148, 280 + index * 25 - (NumPagParziale - 1) * 20 * 25)
                'Quantità
                If UBound(Split(DataGridView1.Rows(index).Cells(4).Value.ToString, ",")) = 1 Then
                    RigaImpedisci = 20
                    STDatabollo = ""
                Else
                    RigaImpedisci = 0
                    STDatabollo = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(index).Cells(4).Value & STDatabollo, arialfontgrassa12, Brushes.Black, 580 - Int(DataGridView1.Rows(index).Cells(4).Value.ToString.Length) * 5 + RigaImpedisci, 280 + index * 25 - (NumPagParziale - 1) * 20 * 25)
                ' Cell 5 is formatted the same way, aligned against x 700.
                If UBound(Split(DataGridView1.Rows(index).Cells(5).Value.ToString, ",")) = 1 Then
                    RigaImpedisci = 20
                    STDatabollo = ""
                Else
                    RigaImpedisci = 0
                    STDatabollo = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(index).Cells(5).Value & STDatabollo, arialfontgrassa12, Brushes.Black, 700 - Int(DataGridView1.Rows(index).Cells(5).Value.ToString.Length) * 5 + RigaImpedisci, 280 + index * 25 - (NumPagParziale - 1) * 20 * 25)

                ' Advancing RIGHEfatte is what lets the next page's guard compare against
                ' NumeroRighe.
                RIGHEfatte = index + 1

            End If
        Next


        ' Only on the last page are totals built, and they are built from every grid row, not just
        ' the rows on this page.
        If NumPagParziale = NumPagine Then
            Dim PTPrimo As Double = 0 'primo tipo iva //qui va incrementato"
            Dim PTSecondo As Double = 0 'secondo tipo iva //qui va incrementato"
            Dim PTTerzo As Double = 0 'terzo tipo iva //qui va incrementato
            Dim PTQuarto As Double = 0 'quarto tipo iva //qui va incrementato"
            Dim PTPrimoIVA As Double = 0 'primo tipo iva //qui va incrementato"
            Dim PTSecondoIVA As Double = 0 'secondo tipo iva //qui va incrementato"
            Dim PTTerzoIVA As Double = 0 'terzo tipo iva //qui va incrementato
            Dim PTQuartoIVA As Double = 0 'quarto tipo iva //qui va incrementato"
            Dim PTPrimoImp As Double = 0 'primo tipo iva imponibile //qui va incrementato"
            Dim PTSecondoImp As Double = 0 'secondo tipo imponibile iva //qui va incrementato"
            Dim PTTerzoImp As Double = 0 'terzo tipo iva imponibile //qui va incrementato
            Dim PTQuartoImp As Double = 0 'quarto tipo imponibile iva //qui va incrementato"
            Dim RitEN As Double = 0
            Dim RitEN2 As Double = 0
            Dim TotPT As String
            Dim TotIVA As Double = 0
            Dim TotImp As Double = 0
            Dim TotIvata As Object
            Dim TotRit As String = ""
            Dim TotImposta As String = ""
            For index As Integer = 0 To DataGridView1.RowCount - 1
                ' Cell 6 is compared as text with the four rates FIVA1 to FIVA4. On a match, cell
                ' 5 is added to that rate's PT amount and cell 7 to its IVA amount. A row matching
                ' none of the four still adds cell 7 to TotIVA but to no per-rate total. If two
                ' rates are equal, only the first matching Case runs.
                Select Case DataGridView1.Rows(index).Cells(6).Value.ToString
                    Case FIVA1
                        PTPrimo = PTPrimo + DataGridView1.Rows(index).Cells(5).Value
                        PTPrimoIVA = PTPrimoIVA + DataGridView1.Rows(index).Cells(7).Value
                    Case FIVA2
                        PTSecondo = PTSecondo + DataGridView1.Rows(index).Cells(5).Value
                        PTSecondoIVA = PTSecondoIVA + DataGridView1.Rows(index).Cells(7).Value
                    Case FIVA3
                        PTTerzo = PTTerzo + DataGridView1.Rows(index).Cells(5).Value
                        PTTerzoIVA = PTTerzoIVA + DataGridView1.Rows(index).Cells(7).Value
                    Case FIVA4
                        PTQuarto = PTQuarto + DataGridView1.Rows(index).Cells(5).Value
                        PTQuartoIVA = PTQuartoIVA + DataGridView1.Rows(index).Cells(7).Value
                End Select

                TotIVA = TotIVA + DataGridView1.Rows(index).Cells(7).Value

                'RIGA AI PIEDI
                If index = ENDC - 1 Then

                    ' The footer is drawn once, when the loop reaches index ENDC - 1, after rows 0
                    ' to ENDC - 1 have been summed. TotPT keeps at most one decimal digit and is
                    ' used only to measure width, so "12,345" becomes "12,3".
                    TotPT = If(PTPrimo.ToString.IndexOf(",") < 0, PTPrimo.ToString, PTPrimo.ToString.Substring(0, PTPrimo.ToString.IndexOf(",") + 2))

                    ' Pads the amount to two decimals and relies on a comma decimal separator.
                    ' With no comma, ",00" is appended and there is no shift. One decimal digit
                    ' appends "0" with a 10-pixel shift, a trailing comma appends "00" with a
                    ' 20-pixel shift, and longer decimals append nothing with a 10-pixel shift.
                    ' Example: 12.5 formats as "12,5" and gets "0"; TotPT has length 4, so "12,50"
                    ' prints at 210 - 20 + 10 = 200.
                    If UBound(Split(PTPrimo, ",")) = 1 Then
                        If PTPrimo.ToString.LastIndexOf(",") = PTPrimo.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf TotPT.LastIndexOf(",") = TotPT.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"

                    End If

                    'Imponibile prima aliquota


                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, arialfontgrassa12, Brushes.Black, 54, 873)

                    ' The amount column for each rate ends near x 210. On this first line only,
                    ' ComboBox6's text follows the rate label.
                    e.Graphics.DrawString(PTPrimo & STDatabollo, arialfontgrassa12, Brushes.Black, 210 - Int(TotPT.ToString.Length) * 5 + RigaImpedisci, 873)
                    RigaImpedisci = 0
                    ' The first rate's tax is not computed. It is set to zero and printed as
                    ' "0,00" in the tax column ending near x 300.
                    PTPrimoImp = "0,00"

                    e.Graphics.DrawString(PTPrimoImp & ",00", arialfontgrassa12, Brushes.Black, 300 - Int(PTPrimoImp.ToString.Length) * 5 + RigaImpedisci, 873)

                    ' Rate 2 repeats the same padding on its own line at y 895.
                    TotPT = If(PTSecondo.ToString.IndexOf(",") < 0, PTSecondo.ToString, PTSecondo.ToString.Substring(0, PTSecondo.ToString.IndexOf(",") + 2))
                    If UBound(Split(PTSecondo, ",")) = 1 Then
                        If PTSecondo.ToString.LastIndexOf(",") = PTSecondo.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf TotPT.LastIndexOf(",") = TotPT.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"
                    End If
                    'Imponibile Seconda Aliquota

                    e.Graphics.DrawString(FIVA2 & "%", arialfontgrassa12, Brushes.Black, 97, 895)

                    e.Graphics.DrawString(PTSecondo & STDatabollo, arialfontgrassa12, Brushes.Black, 210 - Int(TotPT.ToString.Length) * 5 + RigaImpedisci, 895)

                    ' The tax is the amount minus the summed cell 7 values, taken as a percentage
                    ' at the rate. Example: an amount of 122, a cell 7 sum of 22 and a rate of 22
                    ' give (122 - 22) / 100 * 22 = 22. Rounding to two places sends halves away
                    ' from zero, so 0.125 becomes 0.13.
                    PTSecondoImp = (PTSecondo - PTSecondoIVA) / 100 * FIVA2
                    PTSecondoImp = Round(PTSecondoImp, 2, MidpointRounding.AwayFromZero)


                    ' Applies the same one-decimal truncation, used only to position the tax
                    ' column.
                    Dim PTPrimoImp1 As String = If(PTSecondoImp.ToString.IndexOf(",") < 0, PTSecondoImp.ToString, PTSecondoImp.ToString.Substring(0, PTSecondoImp.ToString.IndexOf(",") + 2))

                    If UBound(Split(PTSecondoImp, ",")) = 1 Then
                        If PTSecondoImp.ToString.LastIndexOf(",") = PTSecondoImp.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf PTPrimoImp1.LastIndexOf(",") = PTPrimoImp1.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"

                    End If
                    e.Graphics.DrawString(PTSecondoImp & STDatabollo, arialfontgrassa12, Brushes.Black, 300 - Int(PTPrimoImp1.ToString.Length) * 5 + RigaImpedisci, 895)

                    ' Rate 3, at y 917, follows the same steps as rate 2.
                    TotPT = If(PTTerzo.ToString.IndexOf(",") < 0, PTTerzo.ToString, PTTerzo.ToString.Substring(0, PTTerzo.ToString.IndexOf(",") + 2))

                    If UBound(Split(PTTerzo, ",")) = 1 Then
                        If PTTerzo.ToString.LastIndexOf(",") = PTTerzo.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf TotPT.LastIndexOf(",") = TotPT.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", arialfontgrassa12, Brushes.Black, 90, 917)

                    e.Graphics.DrawString(PTTerzo & STDatabollo, arialfontgrassa12, Brushes.Black, 210 - Int(TotPT.ToString.Length) * 5 + RigaImpedisci, 917)

                    ' Tax for rate 3, computed and rounded like rate 2's.
                    PTTerzoImp = (PTTerzo - PTTerzoIVA) / 100 * FIVA3
                    PTTerzoImp = Round(PTTerzoImp, 2, MidpointRounding.AwayFromZero)
                    Dim PTTerzoImp1 As String = If(PTTerzoImp.ToString.IndexOf(",") < 0, PTTerzoImp.ToString, PTTerzoImp.ToString.Substring(0, PTTerzoImp.ToString.IndexOf(",") + 2))
                    If UBound(Split(PTTerzoImp, ",")) = 1 Then
                        If PTTerzoImp.ToString.LastIndexOf(",") = PTTerzoImp.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf PTTerzoImp1.LastIndexOf(",") = PTTerzoImp1.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"

                    End If


                    e.Graphics.DrawString(PTTerzoImp & STDatabollo, arialfontgrassa12, Brushes.Black, 300 - Int(PTTerzoImp1.ToString.Length) * 5 + RigaImpedisci, 917)

                    ' Rate 4 is at y 939. Here the comma test runs on the truncated TotPT rather
                    ' than on PTQuarto, which gives the same case because truncation keeps the
                    ' comma.
                    TotPT = If(PTQuarto.ToString.IndexOf(",") < 0, PTQuarto.ToString, PTQuarto.ToString.Substring(0, PTQuarto.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotPT, ",")) = 1 Then
                        If PTQuarto.ToString.LastIndexOf(",") = PTQuarto.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf TotPT.LastIndexOf(",") = TotPT.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"

                    End If

                    e.Graphics.DrawString(FIVA4 & "%", arialfontgrassa12, Brushes.Black, 90, 939)


                    e.Graphics.DrawString(PTQuarto & STDatabollo, arialfontgrassa12, Brushes.Black, 210 - Int(TotPT.ToString.Length) * 5 + RigaImpedisci, 939)


                    ' Tax for rate 4, computed and rounded like rate 2's.
                    PTQuartoImp = (PTQuarto - PTQuartoIVA) / 100 * FIVA4
                    PTQuartoImp = Round(PTQuartoImp, 2, MidpointRounding.AwayFromZero)
                    Dim PTPrimoImp4 As String = If(PTQuartoImp.ToString.IndexOf(",") < 0, PTQuartoImp.ToString, PTQuartoImp.ToString.Substring(0, PTQuartoImp.ToString.IndexOf(",") + 2))
                    If UBound(Split(PTQuartoImp, ",")) = 1 Then
                        If PTQuartoImp.ToString.LastIndexOf(",") = PTQuartoImp.ToString.Length - 2 Then
                            RigaImpedisci = 10
                            STDatabollo = "0"
                        ElseIf PTPrimoImp4.LastIndexOf(",") = PTPrimoImp4.Length - 1 Then
                            RigaImpedisci = 20
                            STDatabollo = "00"
                        Else
                            RigaImpedisci = 10
                            STDatabollo = ""
                        End If
                    Else
                        RigaImpedisci = 0
                        STDatabollo = ",00"
                    End If
                    e.Graphics.DrawString(PTQuartoImp & STDatabollo, arialfontgrassa12, Brushes.Black, 300 - Int(PTPrimoImp4.ToString.Length) * 5 + RigaImpedisci, 939)
                End If

            Next

            'nuove modifiche
            TotImp = PTPrimoIVA + PTSecondoIVA + PTTerzoIVA + PTQuartoIVA
            ' TotImp sums the per-rate cell 7 totals and is printed on the footer row at y 807,
            ' near x 250, with the same padding.
            TotRit = If(TotImp.ToString.IndexOf(",") < 0, TotImp.ToString, TotImp.ToString.Substring(0, TotImp.ToString.IndexOf(",") + 2))

            If UBound(Split(TotImp, ",")) = 1 Then
                If TotImp.ToString.LastIndexOf(",") = TotImp.ToString.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TotRit.LastIndexOf(",") = TotRit.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    RigaImpedisci = 10
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If

            'totale imponibile
            e.Graphics.DrawString(TotImp & STDatabollo, arialfontgrassa12, Brushes.Black, 250 - Int(TotRit.ToString.Length) * 5 + RigaImpedisci, 807)


            'dentro il blocco SE
            '************************************************************
            TotIvata = PTPrimo + PTSecondo + PTTerzo + PTQuarto
            ' TotIvata sums the four per-rate amounts. It is held as Object, so the comma checks
            ' work on the text of its Double. It is printed near x 90.
            TotImposta = If(TotIvata.ToString.IndexOf(",") < 0, TotIvata.ToString, TotIvata.ToString.Substring(0, TotIvata.ToString.IndexOf(",") + 2))

            If UBound(Split(TotIvata, ",")) = 1 Then
                If TotIvata.ToString.LastIndexOf(",") = TotIvata.ToString.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TotImposta.LastIndexOf(",") = TotImposta.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    RigaImpedisci = 10
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If

            ' totale ivata
            e.Graphics.DrawString(TotIvata & STDatabollo, arialfontgrassa12, Brushes.Black, 90 - Int(TotImposta.ToString.Length) * 5 + RigaImpedisci, 807)

            ' The three discount boxes are parsed with CDbl, so a non-numeric box raises
            ' an error and control goes to L0. Example: 150 - 50 + 5 + 0 + 0 = 105.
            RitEN = TotIvata - TotImp + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))

            'dentro il blocco SE
            '************************************************************
            TotRit = If(RitEN.ToString.IndexOf(",") < 0, RitEN.ToString, RitEN.ToString.Substring(0, RitEN.ToString.IndexOf(",") + 2))

            ' RitEN gets the same padding, but its x position uses the full RitEN text length
            ' rather than a truncated copy. Example: 105 prints "105,00" at 700 - 15 = 685.
            If UBound(Split(RitEN, ",")) = 1 Then
                If RitEN.ToString.LastIndexOf(",") = RitEN.ToString.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TotRit.LastIndexOf(",") = TotRit.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    RigaImpedisci = 10
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If
            'totale caratteristiche commerciali
            e.Graphics.DrawString(RitEN & STDatabollo, arialfontgrassa12, Brushes.Black, 700 - Int(RitEN.ToString.Length) * 5 + RigaImpedisci, 807)

            '************************************************************
            'nuove modifiche aggiunti i tre sconti

            RitEN2 = PTPrimoImp + PTSecondoImp + PTTerzoImp + PTQuartoImp

            'dentro il blocco SE
            '************************************************************
            TotImposta = If(RitEN2.ToString.IndexOf(",") < 0, RitEN2.ToString, RitEN2.ToString.Substring(0, RitEN2.ToString.IndexOf(",") + 2))

            ' RitEN2 adds the computed taxes of all four rates, the first being zero, and is
            ' printed at y 840 near x 595.
            If UBound(Split(RitEN2, ",")) = 1 Then
                If RitEN2.ToString.LastIndexOf(",") = RitEN2.ToString.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TotImposta.LastIndexOf(",") = TotImposta.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    RigaImpedisci = 10
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If

            'totale parziale imposta
            e.Graphics.DrawString(RitEN2 & STDatabollo, arialfontgrassa12, Brushes.Black, 595 - Int(TotImposta.ToString.Length) * 5 + RigaImpedisci, 840)


            'TOTALE
            DATRITENUTA = RitEN + RitEN2
            ' The total printed is the value in DataGridView3 column 1, row 0, which replaces the
            ' sum assigned just before it. A Nothing value there makes ToString fail and ends the
            ' page at L0.
            DATRITENUTA = DataGridView3.Item(1, 0).Value


            ' There are only two cases here: a single comma prints as it is with a 20-pixel shift,
            ' and anything else gets ",00".
            If UBound(Split(DATRITENUTA, ",")) = 1 Then
                RigaImpedisci = 20
                STDatabollo = ""
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If


            'dentro il blocco SE
            '************************************************************


            e.Graphics.DrawString(DATRITENUTA & STDatabollo, arialfontgrassa12, Brushes.Black, 700 - Int(DATRITENUTA.ToString.Length) * 5 + RigaImpedisci, 840)

            ' caratteristiche commerciali break 2
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                ' The three discount boxes are printed as typed, padded to two decimals by the
                ' same comma rules, at x 100, 250 and 430 on y 840.
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & STDatabollo, arialfontgrassa12, Brushes.Black, 100, 840)

            ' caratteristiche commerciali break 3
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & STDatabollo, arialfontgrassa12, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    RigaImpedisci = 10
                    STDatabollo = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    RigaImpedisci = 20
                    STDatabollo = "00"
                Else
                    STDatabollo = ""
                End If
            Else
                RigaImpedisci = 0
                STDatabollo = ",00"
            End If

            ' caratteristiche commerciali break 1
            e.Graphics.DrawString(TextBox17.Text & STDatabollo, arialfontgrassa12, Brushes.Black, 430, 840)

            'TOTALE FINALE FATTURA
            e.HasMorePages = False
            ' Resets the paging fields for the next run. NumPagine = Int(1 + rows / 20 - 0.01)
            ' gives 1 for 20 rows (1.99), 2 for 21 rows (2.04) and 3 for 41 rows; with no rows it
            ' gives 0.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' On any page but the last, another PrintPage call is requested and the counter
            ' advances. ENDC already holds this page's end, which becomes the next STARTC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If


        'chiude la connessione al database
        If objConnection.State = ConnectionState.Open Then
            ' On a completed page the connection is closed here; the next page reopens it.
            objConnection.Close()
        End If

L0:
        ' A normal completion also falls through to L0 with Err.Number at 0, so this block runs
        ' only after an error.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line is appended to Error.log beside the executable. It holds
            ' day/month/year, hour:minute, the error number, Erl, the form name and the
            ' description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' NumeroRighe and NumPagine are left unchanged here, so the next run uses the values
            ' from the last completed reset.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
        End If
        ' This point is reached on both paths, so the fonts created for this page are released
        ' every time.
        arialfont.Dispose()
        arialfontgrassa12.Dispose()
        arialfontgrassa13.Dispose()
        arialfontgrassa10.Dispose()
        arialfontgrassa16.Dispose()
        arialfontgrassa7.Dispose()
    End Sub
End Class
