' Prints the invoice open in this form, one page per PrintPage event. Each page gets a background
' image, the company header from the IntestazioneFattura row linked to the invoice chosen in the
' combo boxes, the customer block, and a slice of the item grid. Form-level counters (STARTC,
' ENDC, RigaI, RIGHEfatte, NumPagParziale, NumPagine, NumeroRighe) carry the position from one
' page to the next. Only the last page prints the tax breakdown and totals, then resets those
' counters for the next print job. Amounts are formatted and placed by splitting on a comma, so
' the layout relies on the decimal separator being a comma.
Imports System.Windows
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Printing
Imports System.IO
Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call draws one page and sets e.HasMorePages. The print framework calls it again until
    ''' that flag is False. The page to draw is known only from the shared counters left by the
    ''' previous call, so they must be set before the first page and must not be changed by other
    ''' code while a job is printing.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Errors are ignored while the connection is reopened, the fonts are made and the
        ' background is drawn. A missing background image therefore does not stop the rest of the
        ' page.
        On Error Resume Next
        Dim StRSQL, logo As String
        Dim IDFatture, s, l, i, RIGHEspare, HEIGHT As Integer
        Dim FontTestata, FontNomeCliente, FontVoci, FontIvaTotale, FontTitolo, FontintestatSx As Font
        Dim DATA As Date
        Dim UNIDS, PREZZOTOtale, SCONTATOPercentuale, SCONTATOImporto, IVAPAGAMENTO, IMPORTOFINALE As Double
        Dim NOME, CODD, DESCRIZIONE, COD_IVA_SCORP, NOMECLIENTE, CIVICOCLIENTE, INDIRIZZOCLIENTE, CAPCLIENTE, CITTACLIENTE, PROVINCIACLIENTE, PIVACLIENTE, CFCLIENTE As String
        Dim PREZZOSCONTATO As Double
        Dim ID_FATTURE As String
        Dim FIVA, NETTO, IMPONIBILE, DISPARI, TotaleIVA1, TotaleIVA2, TotaleIVA3, TotaleIVA4, xT, cad As Double
        Dim IMPOSTA As Object
        Dim temp As String
        Dim pari, m As Integer
        Dim mask, Mask1 As String
        Dim ImportoTotale As Double
        Dim s1, s2, s3, s4, s5, s6, s7, s8, s9, imponibiledisc As String
        Dim TotaleRighe As Object
        'Connessione al database
        Dim cmd, cmd1 As OleDb.OleDbCommand
        Dim rscmd1, rscmd As OleDb.OleDbDataReader
        Dim IDFattura As Integer
        Dim objCommandtemp As New OleDb.OleDbCommand
        'Riprendo la connessione se si è interrotta
        'Connessione
        If objConnection.State = ConnectionState.Closed Then
            ' The connection is shared with the rest of the form and is closed at the end of every
            ' page, so each page reopens it here.
            objConnection.Open()
        End If
        objCommandtemp.Connection = objConnection
        'Inizializzo font, e variabili
        pari = 0
        'Inizio costruzione grafica pagina
        FontTestata = New Font("Arial", 8)
        FontNomeCliente = New Font("Arial", 10)
        FontTitolo = New Font("Arial", 11, FontStyle.Bold)
        FontintestatSx = New Font("Arial", 10)
        FontIvaTotale = New Font("Arial", 16, FontStyle.Bold)
        FontVoci = New Font("Arial", 7, FontStyle.Bold)
        'Aggancio la grafica all'evento print
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any runtime error jumps to err1. That path logs the error and leaves
        ' e.HasMorePages at its default of False, so printing stops after this page.
        On Error GoTo err1
        'TESTATA SOCIETA' 
        StRSQL = "SELECT ID" & " FROM Fatture" & " WHERE (Numero=?" & " AND Anno=?" & " AND Numerazione =?)"
        cmd1 = New OleDb.OleDbCommand(StRSQL, objConnection)
        cmd1.Parameters.AddWithValue("Numero", ComboBox7.Text)
        cmd1.Parameters.AddWithValue("Anno", ComboBox1.Text)
        cmd1.Parameters.AddWithValue("Numerazione", ComboBox10.Text)
        ' Read is not checked. If no invoice matches, reading the ID raises an error and control
        ' goes to err1.
        rscmd1 = cmd1.ExecuteReader()
        rscmd1.Read()
        IDFattura = rscmd1.Item(0)
        rscmd1.Close()
        ' The ID is an Integer read from the database, so concatenating it gives a numeric literal
        ' in the SQL text.
        StRSQL = "Select *" & " FROM IntestazioneFattura" & " Where Fattura=" & IDFattura
        cmd = New OleDb.OleDbCommand(StRSQL, objConnection)
        rscmd = cmd.ExecuteReader()
        rscmd.Read()

        'Campo per eventuale logo da caricare
        logo = rscmd.Item(10)
        ' Column 10 holds a logo file path. With a logo, the company lines go under it in the
        ' small 7-point font at y 111 to 151. Without one, they use the 11-point bold font
        ' starting at y 20.
        If File.Exists(logo) = True Then
            Dim imgLogo As Image = Image.FromFile(logo)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed. Disposing right
            ' after drawing releases it.
            imgLogo.Dispose()

            temp = rscmd.Item(1).ToString
            e.Graphics.DrawString(temp, FontVoci, Brushes.Black, 40, 111)

            temp = rscmd.Item(2).ToString & "   N° " & rscmd.Item(3).ToString
            e.Graphics.DrawString(temp, FontVoci, Brushes.Black, 40, 121)

            temp = "CAP " & rscmd.Item(4).ToString & " - " & rscmd.Item(5).ToString & " - " & rscmd.Item(6).ToString
            e.Graphics.DrawString(temp, FontVoci, Brushes.Black, 40, 131)

            temp = "Piva " & rscmd.Item(7).ToString & " - CF " & rscmd.Item(8).ToString
            e.Graphics.DrawString(temp, FontVoci, Brushes.Black, 40, 141)

            ' The registration line is printed only when column 9 has text, so an empty value
            ' leaves that row blank.
            If rscmd.Item(9).ToString <> "" Then
                temp = "Reg. Sanità N° " & rscmd.Item(9).ToString
                e.Graphics.DrawString(temp, FontVoci, Brushes.Black, 40, 151)
            End If
        Else
            ' Same columns 1 to 9 as the logo branch, but larger and higher on the page because
            ' there is no logo to avoid.
            temp = rscmd.Item(1).ToString
            e.Graphics.DrawString(temp, FontTitolo, Brushes.Black, 40, 20)

            temp = rscmd.Item(2).ToString & "   N° " & rscmd.Item(3).ToString
            e.Graphics.DrawString(temp, FontTitolo, Brushes.Black, 40, 45)

            temp = "CAP " & rscmd.Item(4).ToString & " - " & rscmd.Item(5).ToString & " - " & rscmd.Item(6).ToString
            e.Graphics.DrawString(temp, FontTitolo, Brushes.Black, 40, 70)

            temp = "Piva " & rscmd.Item(7).ToString & " - CF " & rscmd.Item(8).ToString
            e.Graphics.DrawString(temp, FontTitolo, Brushes.Black, 40, 95)

            If rscmd.Item(9).ToString <> "" Then
                temp = "Reg. Sanità N° " & rscmd.Item(9).ToString
                e.Graphics.DrawString(temp, FontTitolo, Brushes.Black, 40, 120)
            End If
        End If

        ' The reader must be closed before the connection is closed at the end of the page.
        rscmd.Close()

        'Intesta la fattura con i dati cliente
        'NOMECLIENTE
        temp = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 450, 40)
        'INDIRIZZOCLIENTE"  
        If CheckBox3.Checked = True Then
            ' CheckBox3 decides whether "Via " is printed before the street text.
            temp = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            temp = TextBox4.Text & " N° " & TextBox5.Text
        End If
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 450, 60)
        'CAPCLIENTE & CITTACLIENTE & PROVINCIACLIENTE
        temp = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 450, 80)
        'PIVACLIENTE
        temp = TextBox8.Text
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 505, 175)
        'CFCLIENTE
        temp = TextBox9.Text
        e.Graphics.DrawString(temp, FontTestata, Brushes.Black, 640, 175)
        'Data
        DATA = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        temp = "Fattura"
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 40, 175)

        ' Int on the year text raises an error, and jumps to err1, if ComboBox1 is not numeric.
        If Int(ComboBox1.Text) < 2013 Then
            'NumeroFattura se Anno inferiore a 2013

            If ComboBox10.Text <> " " Then
                temp = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                temp = ComboBox7.Text
            End If
            e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 210, 175)
        Else
            'NumeroFattura se Anno Superiore al 2012
            If ComboBox10.Text <> " " Then
                temp = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                temp = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            ' From 2013 the number includes the year. The x position moves left 5 units per
            ' character so longer numbers end near x 210. For example, "15/2014/A" has 9
            ' characters and starts at 210 - 45 = 165.
            e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 210 - (temp.Length * 5), 175)

        End If

        ' Fine  di numerazione
        'Data
        temp = DATA
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 280, 175)
        'Numero Pagina
        temp = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 375, 175)
        'Causale
        temp = ComboBox4.Text
        e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 40, 240)
        If TextBox23.Text <> "" Then
            temp = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 40, 205)
        End If
        ' The VAT exemption line appears only while ComboBox6 is visible. It sits at y 963, below
        ' the tax rows at 873 to 939.
        If ComboBox6.Visible = True Then
            temp = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(temp, FontNomeCliente, Brushes.Black, 40, 963)
        End If
        ' In questa parte Calcola il numero delle Ultime Righe per metterlo vicino alla riga al di sopra del Totale IVA  
        If NumPagParziale = NumPagine Then
            ' On the last page, the range runs up to the total number of printed lines. Otherwise
            ' it advances by one page's worth. For example, with 45 lines and 20 per page, page 1
            ' covers 0 to 19, page 2 covers 20 to 39 and page 3 covers 40 to 44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' s counts printed lines, not grid rows. The y position 280 + s*25 -
        ' (page-1)*RigheAssegnatePerPagina*25 restarts each page at 280. For example, on page 2
        ' with 20 lines per page, s = 20 gives 280 + 500 - 500 = 280.
        For s = STARTC To ENDC - 1
            ' Stops drawing once RIGHEfatte reaches NumeroRighe. Later iterations only advance
            ' RigaI.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'Stampa Codice prodotto
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, FontNomeCliente, Brushes.Black, 40, 280 + (s * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                ' Descriptions shorter than 35 characters fit on one line. Longer ones are split
                ' into 35-character pieces in the Else branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    'Stampa Descrizione prodotto
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, FontNomeCliente, Brushes.Black, 148, 280 + (s * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    'Stampa Quantità e prezzo unitario(Senza sconto)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        m = 20
                        mask = ""
                    Else
                        m = 0
                        mask = ",00"
                    End If

                    ' EStrazione del valore dopo la virgola e conta i caratteri
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        ' The x position moves left 5 units per character, so quantities end
                        ' roughly at the same right edge. The test above skips a value of exactly
                        ' "0,00".
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & mask, FontNomeCliente, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + m, 280 + (s * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    'Stampa Prezzo
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        ' Same comma rule as the quantity, applied to cell 5 in the column ending
                        ' near x 700.
                        m = 20
                        mask = ""
                    Else
                        m = 0
                        mask = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & mask, FontNomeCliente, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + m, 280 + (s * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    ' A single-line item uses one printed line of the NumeroRighe budget.
                    RIGHEfatte = RIGHEfatte + 1
                Else


                    'Calcola le quantità di voci con tanto di descrizione per fare andare a capo la descrizione le volte che servono
                    HEIGHT = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1

                    ' Worked example: an 80-character description gives HEIGHT = Int(80/35) + 1 =
                    ' 3. The loop prints characters 0 to 34 and 35 to 69, advancing s after each.
                    ' It then prints the remaining 10 characters, and quantity and price go on
                    ' that third line. A description of exactly 35 characters gives HEIGHT 2 and a
                    ' second, empty piece.
                    RIGHEspare = 0
                    'Stampa Descrizione prodotto
                    For l = 0 To HEIGHT - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= ((l + 1) * 35) Then
                            RIGHEspare = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * l, RIGHEspare), FontNomeCliente, Brushes.Black, 148, (280 + (s * 25)) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            ' Advancing the For variable inside the loop moves later output down
                            ' one line. The Next at the end of the item adds the final step to the
                            ' following row.
                            s = s + 1
                        Else

                            ' The last piece is whatever is left after l full 35-character pieces.
                            RIGHEspare = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (l * 35)

                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * l, RIGHEspare), FontNomeCliente, Brushes.Black, 148, (280 + (s * 25)) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next

                    ' HEIGHT matches the per-row count used to compute NumeroRighe, so RIGHEfatte
                    ' and NumeroRighe stay in step.
                    RIGHEfatte = RIGHEfatte + HEIGHT
                    REM Stampa Quantità e prezzo unitario(Senza sconto)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        m = 20
                        mask = ""
                    Else
                        m = 0
                        mask = ",00"
                    End If

                    ' Estrazione del valore dopo la virgola e conta i caratteri
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & mask, FontNomeCliente, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + m, (280 + (s * 25)) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                    'Stampa Prezzo
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        m = 20
                        mask = ""
                    Else
                        m = 0
                        mask = ",00"
                    End If

                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & mask, FontNomeCliente, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + m, (280 + (s * 25)) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    End If
                End If
                'Stampa percentuale e prezzo scontato se c'è qualche sconto nella fattura.
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then
                    ' When cell 1 is not "0", cells 0 and 1 are printed together on the item's
                    ' last line. The x position moves left 5 units per character of cell 1.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, FontNomeCliente, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), (280 + (s * 25)) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                End If
            End If
            ' RigaI advances once per loop pass. It is the grid row index and survives between
            ' pages.
            RigaI = RigaI + 1 ' Incrementa il contatore righe

        Next
        ' Ultime Righe
        'Stampa Imponibile Totale Scontato e Totale Iva Scontato

        'Estrare i Primi Dati (Legati agli Ammontari)

        If NumPagParziale = NumPagine Then

            ' All accumulators are cleared so the totals cover the whole grid, not just the rows
            ' shown on this page.
            TotaleIVA1 = 0
            TotaleIVA2 = 0
            TotaleIVA3 = 0
            TotaleIVA4 = 0
            SCONTATOImporto = 0
            SCONTATOPercentuale = 0
            cad = 0
            IMPORTOFINALE = 0
            PREZZOTOtale = 0
            IMPONIBILE = 0
            IVAPAGAMENTO = 0
            PREZZOSCONTATO = 0
            ImportoTotale = 0
            s3 = ""
            imponibiledisc = ""

            ' Every grid row is included here, not only the ones printed on this page.
            For I = 0 To DataGridView1.RowCount - 1

                ' Cell 6 text is matched against the four rates. Each rate adds cell 5 to its
                ' TotaleIVAn and cell 7 to its own second accumulator. A row whose cell 6 matches
                ' none of the four adds only to PREZZOTOtale, which is recomputed after the loop.
                Select Case DataGridView1.Rows(I).Cells(6).Value.ToString
                    Case FIVA1
                        TotaleIVA1 = TotaleIVA1 + DataGridView1.Rows(I).Cells(5).Value
                        IMPONIBILE = IMPONIBILE + DataGridView1.Rows(I).Cells(7).Value
                    Case FIVA2
                        TotaleIVA2 = TotaleIVA2 + DataGridView1.Rows(I).Cells(5).Value
                        IVAPAGAMENTO = IVAPAGAMENTO + DataGridView1.Rows(I).Cells(7).Value
                    Case FIVA3
                        TotaleIVA3 = TotaleIVA3 + DataGridView1.Rows(I).Cells(5).Value
                        PREZZOSCONTATO = PREZZOSCONTATO + DataGridView1.Rows(I).Cells(7).Value
                    Case FIVA4
                        TotaleIVA4 = TotaleIVA4 + DataGridView1.Rows(I).Cells(5).Value
                        ImportoTotale = ImportoTotale + DataGridView1.Rows(I).Cells(7).Value
                End Select

                PREZZOTOtale = PREZZOTOtale + DataGridView1.Rows(I).Cells(7).Value

                ' The summary block runs once, on the final pass, so every row is already counted.
                If I = DataGridView1.RowCount - 1 Then

                    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''PRIMO MONTANTE''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    s1 = If(TotaleIVA1.ToString.IndexOf(",") < 0, TotaleIVA1.ToString, TotaleIVA1.ToString.Substring(0, (TotaleIVA1.ToString.IndexOf(",") + 2)))

                    ' Formatting rule repeated for each amount below. The amount is pictured with
                    ' a comma decimal, as in "12,5". One decimal digit adds "0" and shifts 10
                    ' units right, so "12,5" prints "12,50" at 210 - 20 + 10 = 200. No decimals
                    ' adds ",00", so "12" prints "12,00" at 210 - 10 = 200. Two decimals add
                    ' nothing and leave m as set before.
                    If UBound(Split(TotaleIVA1, ",")) = 1 Then
                        If (TotaleIVA1.ToString.LastIndexOf(",") = TotaleIVA1.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (s1.LastIndexOf(",") = s1.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"

                    End If

                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontNomeCliente, Brushes.Black, 54, 873)

                    ' s1 keeps at most one decimal digit, so the x offset is based on that
                    ' shortened length.
                    e.Graphics.DrawString(TotaleIVA1 & mask, FontNomeCliente, Brushes.Black, 210 - (Int(s1.ToString.Length) * 5) + m, 873)

                    m = 0

                    ' The string "0,00" converts to zero in a comma-decimal culture, so this
                    ' column always prints "0,00" near x 295.
                    SCONTATOImporto = "0,00"

                    e.Graphics.DrawString((SCONTATOImporto) & ",00", FontNomeCliente, Brushes.Black, 300 - (Int(SCONTATOImporto.ToString.Length) * 5) + m, 873)

                    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''SECONDO MONTANTE''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    s5 = If(TotaleIVA2.ToString.IndexOf(",") < 0, TotaleIVA2.ToString, TotaleIVA2.ToString.Substring(0, (TotaleIVA2.ToString.IndexOf(",") + 2)))

                    If UBound(Split(TotaleIVA2, ",")) = 1 Then
                        If (TotaleIVA2.ToString.LastIndexOf(",") = TotaleIVA2.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (s5.LastIndexOf(",") = s5.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FontNomeCliente, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotaleIVA2 & mask, FontNomeCliente, Brushes.Black, 210 - (Int(s5.ToString.Length) * 5) + m, 895)
                    ' For example, TotaleIVA2 = 122, IVAPAGAMENTO = 100 and FIVA2 = 22 give (122 -
                    ' 100) / 100 * 22 = 4.84. Rounding is to two decimals, with halves away from
                    ' zero.
                    SCONTATOPercentuale = (TotaleIVA2 - IVAPAGAMENTO) / 100 * FIVA2
                    SCONTATOPercentuale = Math.Round(SCONTATOPercentuale, 2, MidpointRounding.AwayFromZero)
                    s4 = If(SCONTATOPercentuale.ToString.IndexOf(",") < 0, SCONTATOPercentuale.ToString, SCONTATOPercentuale.ToString.Substring(0, (SCONTATOPercentuale.ToString.IndexOf(",") + 2)))

                    If UBound(Split(SCONTATOPercentuale, ",")) = 1 Then
                        If (SCONTATOPercentuale.ToString.LastIndexOf(",") = SCONTATOPercentuale.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (s4.LastIndexOf(",") = s4.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"
                    End If
                    e.Graphics.DrawString(SCONTATOPercentuale & mask, FontNomeCliente, Brushes.Black, 300 - (Int(s4.ToString.Length) * 5) + m, 895)

                    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''TERZO MONTANTE''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    s6 = If(TotaleIVA3.ToString.IndexOf(",") < 0, TotaleIVA3.ToString, TotaleIVA3.ToString.Substring(0, (TotaleIVA3.ToString.IndexOf(",") + 2)))

                    If UBound(Split(TotaleIVA3, ",")) = 1 Then
                        If (TotaleIVA3.ToString.LastIndexOf(",") = TotaleIVA3.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (s6.LastIndexOf(",") = s6.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"

                    End If

                    e.Graphics.DrawString(FIVA3 & "%", FontNomeCliente, Brushes.Black, 90, 917)

                    e.Graphics.DrawString(TotaleIVA3 & mask, FontNomeCliente, Brushes.Black, 210 - (Int(s6.ToString.Length) * 5) + m, 917)

                    ' Same calculation as the second rate, using TotaleIVA3, PREZZOSCONTATO and
                    ' FIVA3.
                    cad = (TotaleIVA3 - PREZZOSCONTATO) / 100 * FIVA3
                    cad = Math.Round(cad, 2, MidpointRounding.AwayFromZero)
                    s7 = If(cad.ToString.IndexOf(",") < 0, cad.ToString, cad.ToString.Substring(0, (cad.ToString.IndexOf(",") + 2)))
                    If UBound(Split(cad, ",")) = 1 Then
                        If (cad.ToString.LastIndexOf(",") = cad.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (s7.LastIndexOf(",") = s7.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"

                    End If

                    e.Graphics.DrawString(cad & mask, FontNomeCliente, Brushes.Black, 300 - (Int(s7.ToString.Length) * 5) + m, 917)

                    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''QUARTO MONTANTE''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Mask1 = If(TotaleIVA4.ToString.IndexOf(",") < 0, TotaleIVA4.ToString, TotaleIVA4.ToString.Substring(0, (TotaleIVA4.ToString.IndexOf(",") + 2)))
                    ' Unlike the other blocks, the comma count is taken on the shortened Mask1
                    ' text. The result is the same, because shortening keeps the comma.
                    If UBound(Split(Mask1, ",")) = 1 Then
                        If (TotaleIVA4.ToString.LastIndexOf(",") = TotaleIVA4.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (Mask1.LastIndexOf(",") = Mask1.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"

                    End If
                    e.Graphics.DrawString(FIVA4 & "%", FontNomeCliente, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotaleIVA4 & mask, FontNomeCliente, Brushes.Black, 210 - (Int(Mask1.ToString.Length) * 5) + m, 939)
                    ' Same calculation as the other rates, using TotaleIVA4, ImportoTotale and
                    ' FIVA4.
                    IMPORTOFINALE = (TotaleIVA4 - ImportoTotale) / 100 * FIVA4
                    IMPORTOFINALE = Math.Round(IMPORTOFINALE, 2, MidpointRounding.AwayFromZero)
                    s8 = If(IMPORTOFINALE.ToString.IndexOf(",") < 0, IMPORTOFINALE.ToString, IMPORTOFINALE.ToString.Substring(0, (IMPORTOFINALE.ToString.IndexOf(",") + 2)))
                    If UBound(Split(IMPORTOFINALE, ",")) = 1 Then
                        If (IMPORTOFINALE.ToString.LastIndexOf(",") = IMPORTOFINALE.ToString.Length - 2) Then
                            m = 10
                            mask = "0"
                        ElseIf (s8.LastIndexOf(",") = s8.Length - 1) Then
                            m = 20
                            mask = "00"
                        Else
                            mask = ""
                        End If
                    Else
                        m = 0
                        mask = ",00"

                    End If

                    e.Graphics.DrawString(IMPORTOFINALE & mask, FontNomeCliente, Brushes.Black, 300 - (Int(s8.ToString.Length) * 5) + m, 939)

                End If

            Next

            ' PREZZOTOtale is replaced by the sum of the four cell-7 accumulators. It printed
            ' value covers only rows matching one of the four rates.
            PREZZOTOtale = IMPONIBILE + IVAPAGAMENTO + PREZZOSCONTATO + ImportoTotale

            s2 = If(PREZZOTOtale.ToString.IndexOf(",") < 0, PREZZOTOtale.ToString, PREZZOTOtale.ToString.Substring(0, (PREZZOTOtale.ToString.IndexOf(",") + 2)))
            If UBound(Split(PREZZOTOtale, ",")) = 1 Then
                If (PREZZOTOtale.ToString.LastIndexOf(",") = PREZZOTOtale.ToString.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (s2.LastIndexOf(",") = s2.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If
            e.Graphics.DrawString(PREZZOTOtale & mask, FontNomeCliente, Brushes.Black, 250 - (Int(s2.ToString.Length) * 5) + m, 807)

            ' TotaleRighe is an Object holding the Double sum of the four cell-5 totals. The Split
            ' and ToString calls below work on its text.
            TotaleRighe = TotaleIVA1 + TotaleIVA2 + TotaleIVA3 + TotaleIVA4

            s3 = If(TotaleRighe.ToString.IndexOf(",") < 0, TotaleRighe.ToString, TotaleRighe.ToString.Substring(0, (TotaleRighe.ToString.IndexOf(",") + 2)))
            If UBound(Split(TotaleRighe, ",")) = 1 Then
                If (TotaleRighe.ToString.LastIndexOf(",") = TotaleRighe.ToString.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (s3.LastIndexOf(",") = s3.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If

            e.Graphics.DrawString(TotaleRighe & mask, FontNomeCliente, Brushes.Black, 90 - (Int(s3.ToString.Length) * 5) + m, 807)

            ' Multiplying by 1 makes Visual Basic convert each text box to a number. A
            ' non-numeric box raises a conversion error, and the page jumps to err1.
            DISPARI = TotaleRighe - PREZZOTOtale + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            ' The text boxes are added as numbers above. Before that, an empty or blank box counts
            ' as zero.
            imponibiledisc = If(DISPARI.ToString.IndexOf(",") < 0, DISPARI.ToString, DISPARI.ToString.Substring(0, (DISPARI.ToString.IndexOf(",") + 2)))
            If UBound(Split(DISPARI, ",")) = 1 Then
                If (DISPARI.ToString.LastIndexOf(",") = DISPARI.ToString.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (imponibiledisc.LastIndexOf(",") = imponibiledisc.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If

            ' Unlike the other totals, the x offset here uses the full text length of DISPARI
            ' rather than the shortened copy.
            e.Graphics.DrawString(DISPARI & mask, FontNomeCliente, Brushes.Black, 700 - (Int(DISPARI.ToString.Length) * 5) + m, 807)

            ' NETTO adds the four computed values. The first is the zero set above.
            NETTO = SCONTATOImporto + SCONTATOPercentuale + cad + IMPORTOFINALE

            s9 = If(NETTO.ToString.IndexOf(",") < 0, NETTO.ToString, NETTO.ToString.Substring(0, (NETTO.ToString.IndexOf(",") + 2)))

            If UBound(Split(NETTO, ",")) = 1 Then
                If (NETTO.ToString.LastIndexOf(",") = NETTO.ToString.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (s9.LastIndexOf(",") = s9.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If

            e.Graphics.DrawString(NETTO & mask, FontNomeCliente, Brushes.Black, 595 - (Int(s9.ToString.Length) * 5) + m, 840)

            IMPOSTA = DISPARI + NETTO

            ' The value printed in this box is read from row 0, column 1 of DataGridView3 and
            ' formatted from its own text.
            IMPOSTA = DataGridView3.Item(1, 0).Value

            If UBound(Split(IMPOSTA, ",")) = 1 Then
                m = 20
                mask = ""
            Else
                m = 0
                mask = ",00"
            End If
            e.Graphics.DrawString(IMPOSTA & mask, FontNomeCliente, Brushes.Black, 700 - (Int(IMPOSTA.ToString.Length) * 5) + m, 840)

            ' The three text boxes are printed at fixed x positions. Only the mask applies, so "5"
            ' prints "5,00" and "5,5" prints "5,50".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If (TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If
            e.Graphics.DrawString(TextBox15.Text & mask, FontNomeCliente, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If (TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If
            e.Graphics.DrawString(TextBox16.Text & mask, FontNomeCliente, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If (TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2) Then
                    m = 10
                    mask = "0"
                ElseIf (TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1) Then
                    m = 20
                    mask = "00"
                Else
                    mask = ""
                End If
            Else
                m = 0
                mask = ",00"

            End If
            e.Graphics.DrawString(TextBox17.Text & mask, FontNomeCliente, Brushes.Black, 430, 840)

            ' Last page: printing stops, and the counters are reset so the next print job starts
            ' again from page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            ' Each row needs Int(length/35) + 1 printed lines, the same count used for wrapped
            ' descriptions. For example, descriptions of 10 and 80 characters need 1 + 3 = 4
            ' lines.
            For H = 0 To DataGridView1.Rows.Count - 1

                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(H).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Rounds the page count up. With 20 lines per page, 40 lines give Int(2.99) = 2 pages,
            ' 41 lines give Int(3.04) = 3 pages, and 4 lines give 1 page. The -0.01 keeps an exact
            ' multiple from adding a page.
            NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))
            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Asks the framework for another PrintPage call. STARTC will begin at this page's
            ' ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        'FINE
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Normal completion also reaches this label, but with Err.Number at zero, so nothing further
' happens.
err1:
        If Err.Number <> 0 Then

            ' Shows the error number and form name, then appends a timestamped entry with the
            ' description to Error.log in the application's startup folder.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String
            path = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Either reader may still be open if the error happened between ExecuteReader and
            ' Close. The connection is closed last, after the readers.
            If rscmd1 IsNot Nothing AndAlso Not rscmd1.IsClosed Then rscmd1.Close()
            If rscmd IsNot Nothing AndAlso Not rscmd.IsClosed Then rscmd.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If
    End Sub

End Class
