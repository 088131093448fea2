' Draws one page of an invoice each time the print document raises PrintPage: a background image,
' the recipient header read from the database by invoice number and year, the sender and invoice
' data typed into the form, then up to 20 item rows from DataGridView1. Paging state lives in form
' fields (STARTC, ENDC, NumPagParziale, NumPagine, RIGHEfatte, NumeroRighe) that persist between
' calls. Each non-final page advances that state and asks for another page. The final page instead
' prints the VAT summary for the four rates FIVA1 to FIVA4 and the totals, then resets the state
' for the next job. Any error resets paging, shows a message and appends a line to Error.log in
' the startup folder.
Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Resume Next covers only opening the connection and drawing the background image, so a
        ' failure there is skipped silently. If the connection did not open, the first query below
        ' raises and goes to the handler instead.
        On Error Resume Next
        Dim testom As New OleDb.OleDbCommand
        ' The connection is opened per page and closed again at the end of this handler, so each
        ' PrintPage call opens and closes it once.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        testom.Connection = objConnection

        Dim StampaDataSDED As DateTime 'data spedizione
        Dim Blank As Integer
        Dim CmdTesta As OleDb.OleDbCommand
        Dim CmdTesta1 As OleDb.OleDbCommand
        Dim DRTesta As OleDb.OleDbDataReader
        Dim DRTesta1 As OleDb.OleDbDataReader

        Blank = 0
        ' All six fonts are disposed after the error label, which both the normal path and the
        ' error path reach.
        Dim font As New Font("Arial", 8)
        Dim font10 As New Font("Arial", 10)
        Dim font11Grass As New Font("Arial", 11, FontStyle.Bold)
        Dim font10Grass As New Font("Arial", 10)


        Dim FontTitolo As New Font("Arial", 16, FontStyle.Bold)
        Dim font7grass As New Font("Arial", 7, FontStyle.Bold)


        ' The background is stretched to 800 by 1200 in the page's drawing units, with its
        ' top-left corner at the page origin; every coordinate below is placed on top of this
        ' image.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200) 'x-sin a destra 800=A4 
        ' From here on, any runtime error jumps to ERR_Renamed, which resets paging, reports the
        ' error and releases readers, connection and fonts.
        On Error GoTo ERR_Renamed

        Dim SQLS, STR As String
        Dim TotaleImponibile22 As Double
        Dim IMP20 As String
        Dim TotaleIva20, TotaleIva20NC As Double
        Dim IMP21 As String
        Dim TotaleIva21, TotaleIva21NC As Double
        Dim IMP22, IMP22I As String
        Dim TotaleIva22, TotaleIva22NC As Double
        Dim Totale As Object, Totale1_Renamed As Object
        Dim TotaleImpS As String
        Dim TotaleFatturaNC, TotaleFatturaNC1 As Double
        Dim TotaleFatturaNC2 As String
        Dim TotaleScontato1, TotaleScontato2, TotaleScontato3 As Double
        Dim TotaleScontatoS1, TotaleScontatoS2, TotaleScontatoS3 As String
        Dim TotaleNC As Double
        Dim TotaleScontatoNC, TotaleScontatoNC2 As String
        Dim TotaleScontatoNC1 As Double
        Dim TotaleIvaNC As Double
        Dim Numero As Integer

        Dim Psc2 As String

        ' Looks up the invoice's ID by number (ComboBox7) and year (ComboBox1), limited to rows
        ' whose Numerazione is empty. CInt raises on non-numeric combo text, which sends control
        ' to the handler.
        SQLS = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"
        CmdTesta1 = New OleDb.OleDbCommand(SQLS, objConnection)
        CmdTesta1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        CmdTesta1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        DRTesta1 = CmdTesta1.ExecuteReader()
        DRTesta1.Read()
        ' When no invoice matches, Read returns False and reading column 0 raises, so printing
        ' stops in the handler instead of drawing a header.
        Numero = DRTesta1(0) 'Datareader mi da l'ID corrispondente al numero che ho selezionato nella combobox.
        DRTesta1.Close()


        ' The header row is fetched by the integer ID found above; only the first row returned is
        ' drawn.
        SQLS = "Select * FROM IntestazioneFatturaR Where Fattura=" & Numero & ""
        CmdTesta = New OleDb.OleDbCommand(SQLS, objConnection)
        DRTesta = CmdTesta.ExecuteReader()


        ' Columns are read by position, from 1 to 9, and column 0 is never printed, so the table's
        ' column order must match these indices. Columns 2 and 3 fill the 'Via … N°' line and
        ' columns 4 to 6 fill the 'CAP' line.
        DRTesta.Read()
        STR = DRTesta(1).ToString()
        e.Graphics.DrawString(STR, font11Grass, Brushes.Black, 450, 40)
        STR = "Via " & DRTesta(2).ToString() & " N° " & DRTesta(3).ToString()
        e.Graphics.DrawString(STR, font11Grass, Brushes.Black, 450, 60)
        STR = "CAP " & DRTesta(4).ToString() & " - " & DRTesta(5).ToString() & " - " & DRTesta(6).ToString()
        e.Graphics.DrawString(STR, font11Grass, Brushes.Black, 450, 80)
        STR = DRTesta(7).ToString()
        e.Graphics.DrawString(STR, font10Grass, Brushes.Black, 505, 175) 'DATA FATTURA
        STR = DRTesta(8).ToString()
        e.Graphics.DrawString(STR, font, Brushes.Black, 640, 175) 'N° FATTURA  
        ' The registration line at y 100 is drawn only when column 9 is non-empty. A null value
        ' also prints nothing, because DBNull's ToString gives an empty string.
        If DRTesta(9).ToString() <> "" Then
            STR = "Reg. Sanità N° " & DRTesta(9).ToString()
            e.Graphics.DrawString(STR, font11Grass, Brushes.Black, 450, 100) 'REG. SANITA' N°
        End If
        DRTesta.Close()


        'MITTENTE
        STR = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 20) 'mittente
        STR = TextBox4.Text + "   N° " + TextBox5.Text
        e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 45) 'mittente civico
        STR = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 70) 'citta del mittente + cap
        STR = "Piva " + TextBox8.Text + " - CF " + TextBox9.Text
        e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 95) ' CF in testa fattura

        ' Day, month and year are joined with slashes and converted implicitly to a DateTime using
        ' the current culture; text that does not form a valid date raises and goes to the
        ' handler. Turning it back into text for drawing uses the same culture.
        StampaDataSDED = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text 'Giorno + mese + anno


        STR = "Fattura"
        e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 175)

        'N° FATTURA
        If ComboBox10.Text <> " " Then
            STR = TextBox24.Text + "/" + ComboBox10.Text
        Else
            STR = TextBox24.Text
        End If
        ' The x offset moves left 5 units per character of the number, a rough right alignment
        ' against x 210: a three-character number starts at 195, a five-character one at 185. The
        ' suffix is not counted in the shift.
        e.Graphics.DrawString(STR, font10, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175) 'N° FATTURA
        STR = StampaDataSDED
        e.Graphics.DrawString(STR, font10, Brushes.Black, 280, 175) 'data spedizione
        ' NumPagParziale is the page being drawn and NumPagine the page total computed for the
        ' job; both are form fields kept between calls.
        STR = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(STR, font10, Brushes.Black, 375, 175) 'pagina / numero pagine

        'RIEPILOGO TRASPORTO
        STR = ComboBox4.Text
        e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 240) 'Causale trasporto
        ' The receipt number line at y 205 is printed only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            STR = "N° sc: " + TextBox23.Text
            e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 205) ' Numero scontrino
        End If

        ' The exemption line depends on ComboBox6 being visible, not on its content, so hiding the
        ' combo is what suppresses it.
        If ComboBox6.Visible = True Then
            STR = "Iva Esente per " + ComboBox6.Text + " : " + TextBox13.Text
            e.Graphics.DrawString(STR, font10, Brushes.Black, 40, 963) ' Iva esente su Fattura
        End If

        '#### CICLO DI STAMPA DELLE RIGHE ATTIVE####
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        For i As Integer = STARTC To ENDC - 1
            ' The guard stops drawing once RIGHEfatte reaches NumeroRighe, so a range running past
            ' the last row draws nothing for the extra indices.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Row y is 280 plus 25 per row on this page. Subtracting (page - 1) × 20 × 25
                ' rebases the grid index, so index 20 on page 2 lands at 280 + 500 - 500 = 280,
                ' the same place as index 0 on page 1. The description is right-aligned near x 460
                ' using only column 1's length, with column 0 drawn in front of it.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, font10, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString().Length) * 5, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'descrizione per numero righe
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, font10, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'Codice Articolo
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, font10, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'Quantita
                ' Amounts are grid text with a comma decimal separator. Exactly one comma means
                ' decimals are present, so nothing is appended and the text moves 20 units right;
                ' otherwise ',00' is appended. For '12,5' x is 580 - 20 + 20 = 580; for '12' x is
                ' 580 - 10 = 570 and '12,00' is drawn.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    Blank = 20
                    Psc2 = ""
                Else : Blank = 0 : Psc2 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & Psc2, font10, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString().Length) * 5 + Blank, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) ' PrezzoUnitario
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    Blank = 20
                    Psc2 = ""
                Else : Blank = 0 : Psc2 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & Psc2, font10, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString().Length) * 5 + Blank, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25)) 'PrezzoTotale
                ' RIGHEfatte counts the rows drawn so far across all pages; it is the value the
                ' guard above checks.
                RIGHEfatte = i + 1
            End If
        Next i

        '###### stampa tabella finale con riepilogo per iva######
        If NumPagParziale = NumPagine Then


            TotaleIva20 = 0
            TotaleIva21 = 0
            TotaleIva22 = 0
            TotaleImponibile22 = 0
            TotaleNC = 0
            TotaleScontato1 = 0
            TotaleScontato2 = 0
            TotaleScontato3 = 0
            TotaleFatturaNC1 = 0
            TotaleIva20NC = 0
            TotaleIvaNC = 0
            TotaleIva21NC = 0
            TotaleIva22NC = 0


            TotaleImpS = ""
            TotaleScontatoNC2 = ""
            ' Each row's rate text in column 6 selects one of four buckets: column 5 goes to that
            ' rate's taxable amount and column 7 to its deduction. Select Case stops at the first
            ' match, so if two FIVA rates are equal only the first bucket receives the row. A row
            ' matching none of the four is added to no bucket.
            For i As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        TotaleIva20 = TotaleIva20 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIva20NC = TotaleIva20NC + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        TotaleIva21 = TotaleIva21 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIvaNC = TotaleIvaNC + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        TotaleIva22 = TotaleIva22 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIva21NC = TotaleIva21NC + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        TotaleImponibile22 = TotaleImponibile22 + DataGridView1.Rows(i).Cells(5).Value
                        TotaleIva22NC = TotaleIva22NC + DataGridView1.Rows(i).Cells(7).Value
                End Select

                ' After the loop, this running sum is replaced by the sum of the four deduction
                ' buckets, so the printed deduction total leaves out rows whose rate matched none
                ' of the four.
                TotaleFatturaNC1 = TotaleFatturaNC1 + DataGridView1.Rows(i).Cells(7).Value

                ' The summary block runs once, when i equals ENDC - 1. On the last page ENDC is
                ' NumeroRighe, so the block sees complete buckets only if NumeroRighe equals the
                ' grid's row count.
                If i = ENDC - 1 Then
                    ' The amount's text is cut to the integer part, the comma and one decimal
                    ' digit, so '12,345' becomes '12,3'. The x offset uses this cut text and Blank
                    ' adds 10 back, so the start depends only on the integer part: 12, 12,5 and
                    ' 12,34 all start at x 200.
                    IMP20 = If(TotaleIva20.ToString.IndexOf(",") < 0, TotaleIva20.ToString, TotaleIva20.ToString.Substring(0, TotaleIva20.ToString.IndexOf(",") + 2))
                    ' One decimal digit gets a '0' appended, so '12,5' prints as '12,50'. Two or
                    ' more digits print unchanged, and a value with no comma gets ',00'. These
                    ' tests assume the current culture writes decimals with a comma.
                    If UBound(Split(TotaleIva20, ",")) = 1 Then
                        If TotaleIva20.ToString.LastIndexOf(",") = TotaleIva20.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf IMP20.LastIndexOf(",") = IMP20.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    ' The first rate's label also shows ComboBox6's text after the percentage.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, font10, Brushes.Black, 54, 873) 'imponibile
                    e.Graphics.DrawString(TotaleIva20 & Psc2, font10, Brushes.Black, 210 - Int(IMP20.ToString.Length) * 5 + Blank, 873)
                    Blank = 0

                    ' The first rate's tax is set to zero, not computed; the text '0,00' converts
                    ' to 0. It prints as '0,00' and adds nothing to the tax total below.
                    TotaleNC = "0,00"
                    e.Graphics.DrawString(TotaleNC & ",00", font10, Brushes.Black, 300 - Int(TotaleNC.ToString.Length) * 5 + Blank, 873) 'totale iva

                    IMP21 = If(TotaleIva21.ToString.IndexOf(",") < 0, TotaleIva21.ToString, TotaleIva21.ToString.Substring(0, TotaleIva21.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIva21, ",")) = 1 Then
                        If TotaleIva21.ToString.LastIndexOf(",") = TotaleIva21.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf IMP21.LastIndexOf(",") = IMP21.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", font10, Brushes.Black, 97, 895) 'imponibile
                    e.Graphics.DrawString(TotaleIva21 & Psc2, font10, Brushes.Black, 210 - Int(IMP21.ToString.Length) * 5 + Blank, 895)

                    ' Tax is the rate's percentage of the taxable amount minus its column-7
                    ' deduction, rounded to two decimals with halves away from zero. Taxable 100,
                    ' deduction 10 and rate 22 give 90 / 100 × 22 = 19,8, printed as '19,80'.
                    TotaleScontato1 = (TotaleIva21 - TotaleIvaNC) / 100 * FIVA2
                    TotaleScontato1 = Math.Round(TotaleScontato1, 2, MidpointRounding.AwayFromZero)

                    TotaleScontatoS1 = If(TotaleScontato1.ToString.IndexOf(",") < 0, TotaleScontato1.ToString, TotaleScontato1.ToString.Substring(0, TotaleScontato1.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleScontato1, ",")) = 1 Then
                        If TotaleScontato1.ToString.LastIndexOf(",") = TotaleScontato1.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf TotaleScontatoS1.LastIndexOf(",") = TotaleScontatoS1.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    e.Graphics.DrawString(TotaleScontato1 & Psc2, font10, Brushes.Black, 300 - Int(TotaleScontatoS1.ToString.Length) * 5 + Blank, 895) 'totale iva


                    IMP22 = If(TotaleIva22.ToString.IndexOf(",") < 0, TotaleIva22.ToString, TotaleIva22.ToString.Substring(0, TotaleIva22.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleIva22, ",")) = 1 Then
                        If TotaleIva22.ToString.LastIndexOf(",") = TotaleIva22.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf IMP22.LastIndexOf(",") = IMP22.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", font10, Brushes.Black, 90, 917) 'imponibile
                    e.Graphics.DrawString(TotaleIva22 & Psc2, font10, Brushes.Black, 210 - Int(IMP22.ToString.Length) * 5 + Blank, 917)

                    ' The third rate works the same way, using TotaleIva22 with the deduction
                    ' bucket TotaleIva21NC.
                    TotaleScontato2 = (TotaleIva22 - TotaleIva21NC) / 100 * FIVA3
                    TotaleScontato2 = Math.Round(TotaleScontato2, 2, MidpointRounding.AwayFromZero)

                    TotaleScontatoS2 = If(TotaleScontato2.ToString.IndexOf(",") < 0, TotaleScontato2.ToString, TotaleScontato2.ToString.Substring(0, TotaleScontato2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleScontato2, ",")) = 1 Then
                        If TotaleScontato2.ToString.LastIndexOf(",") = TotaleScontato2.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf TotaleScontatoS2.LastIndexOf(",") = TotaleScontatoS2.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    e.Graphics.DrawString(TotaleScontato2 & Psc2, font10, Brushes.Black, 300 - Int(TotaleScontatoS2.ToString.Length) * 5 + Blank, 917) 'totale iva

                    IMP22I = If(TotaleImponibile22.ToString.IndexOf(",") < 0, TotaleImponibile22.ToString, TotaleImponibile22.ToString.Substring(0, TotaleImponibile22.ToString.IndexOf(",") + 2))
                    ' Splitting the cut text gives the same comma count as splitting the amount,
                    ' because the cut keeps the comma.
                    If UBound(Split(IMP22I, ",")) = 1 Then
                        If TotaleImponibile22.ToString.LastIndexOf(",") = TotaleImponibile22.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf IMP22I.LastIndexOf(",") = IMP22I.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", font10, Brushes.Black, 90, 939) 'imponibile
                    e.Graphics.DrawString(TotaleImponibile22 & Psc2, font10, Brushes.Black, 210 - Int(IMP22I.ToString.Length) * 5 + Blank, 939)

                    ' The fourth rate uses TotaleImponibile22 with the deduction bucket
                    ' TotaleIva22NC.
                    TotaleScontato3 = (TotaleImponibile22 - TotaleIva22NC) / 100 * FIVA4
                    TotaleScontato3 = Math.Round(TotaleScontato3, 2, MidpointRounding.AwayFromZero)

                    TotaleScontatoS3 = If(TotaleScontato3.ToString.IndexOf(",") < 0, TotaleScontato3.ToString, TotaleScontato3.ToString.Substring(0, TotaleScontato3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotaleScontato3, ",")) = 1 Then
                        If TotaleScontato3.ToString.LastIndexOf(",") = TotaleScontato3.ToString.Length - 2 Then
                            Blank = 10
                            Psc2 = "0"
                        ElseIf TotaleScontatoS3.LastIndexOf(",") = TotaleScontatoS3.Length - 1 Then
                            Blank = 20
                            Psc2 = "00"
                        Else
                            Blank = 10
                            Psc2 = ""
                        End If
                    Else : Blank = 0 : Psc2 = ",00"
                    End If
                    e.Graphics.DrawString(TotaleScontato3 & Psc2, font10, Brushes.Black, 300 - Int(TotaleScontatoS3.ToString.Length) * 5 + Blank, 939) 'totale iva
                End If


            Next i

            TotaleFatturaNC1 = TotaleIva20NC + TotaleIvaNC + TotaleIva21NC + TotaleIva22NC
            TotaleFatturaNC2 = If(TotaleFatturaNC1.ToString.IndexOf(",") < 0, TotaleFatturaNC1.ToString, TotaleFatturaNC1.ToString.Substring(0, TotaleFatturaNC1.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleFatturaNC1, ",")) = 1 Then
                If TotaleFatturaNC1.ToString.LastIndexOf(",") = TotaleFatturaNC1.ToString.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TotaleFatturaNC2.LastIndexOf(",") = TotaleFatturaNC2.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Blank = 10
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            ' This uses the same cut-text alignment as the rate lines, measured from x 250 at y
            ' 807.
            e.Graphics.DrawString(TotaleFatturaNC1 & Psc2, font10, Brushes.Black, 250 - Int(TotaleFatturaNC2.ToString.Length) * 5 + Blank, 807)

            ' Totale is the sum of the four taxable buckets, held in an Object; its text and the
            ' comma tests behave as they do for the Doubles above.
            Totale = TotaleIva20 + TotaleIva21 + TotaleIva22 + TotaleImponibile22


            TotaleImpS = If(Totale.ToString.IndexOf(",") < 0, Totale.ToString, Totale.ToString.Substring(0, Totale.ToString.IndexOf(",") + 2))
            If UBound(Split(Totale, ",")) = 1 Then
                If Totale.ToString.LastIndexOf(",") = Totale.ToString.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TotaleImpS.LastIndexOf(",") = TotaleImpS.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Blank = 10
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            e.Graphics.DrawString(Totale & Psc2, font10, Brushes.Black, 90 - Int(TotaleImpS.ToString.Length) * 5 + Blank, 807) 'totoale fattura


            ' Multiplying by 1 forces the three text fields to numbers. Non-numeric text
            ' raises and goes to the handler.
            TotaleFatturaNC = (Totale - TotaleFatturaNC1) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' TotaleFatturaNC is the taxable total minus the deductions plus the three text-box
            ' amounts. Totale 200, deductions 20 and entries '5', blank and '1,5' give 186,5,
            ' printed as '186,50'.
            TotaleScontatoNC2 = If(TotaleFatturaNC.ToString.IndexOf(",") < 0, TotaleFatturaNC.ToString, TotaleFatturaNC.ToString.Substring(0, TotaleFatturaNC.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleFatturaNC, ",")) = 1 Then
                If TotaleFatturaNC.ToString.LastIndexOf(",") = TotaleFatturaNC.ToString.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TotaleScontatoNC2.LastIndexOf(",") = TotaleScontatoNC2.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Blank = 10
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            ' Here the offset comes from the full text length, not the cut text: '186,5' gives 700
            ' - 25 + 10 = 685.
            e.Graphics.DrawString(TotaleFatturaNC & Psc2, font10, Brushes.Black, 700 - Int(TotaleFatturaNC.ToString.Length) * 5 + Blank, 807)

            ' The tax total adds the first rate's fixed zero to the three computed taxes, each
            ' already rounded to two decimals.
            TotaleScontatoNC1 = TotaleNC + TotaleScontato1 + TotaleScontato2 + TotaleScontato3
            TotaleScontatoNC = If(TotaleScontatoNC1.ToString.IndexOf(",") < 0, TotaleScontatoNC1.ToString, TotaleScontatoNC1.ToString.Substring(0, TotaleScontatoNC1.ToString.IndexOf(",") + 2))
            If UBound(Split(TotaleScontatoNC1, ",")) = 1 Then
                If TotaleScontatoNC1.ToString.LastIndexOf(",") = TotaleScontatoNC1.ToString.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TotaleScontatoNC.LastIndexOf(",") = TotaleScontatoNC.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Blank = 10
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            e.Graphics.DrawString(TotaleScontatoNC1 & Psc2, font10, Brushes.Black, 595 - Int(TotaleScontatoNC.ToString.Length) * 5 + Blank, 840) 'totale iva


            Totale1_Renamed = TotaleFatturaNC + TotaleScontatoNC1
            ' The figure drawn at 700, 840 is read from DataGridView3's column 1, row 0,
            ' overriding the assignment just before. If that grid has no rows, this raises and
            ' goes to the handler.
            Totale1_Renamed = DataGridView3.Item(1, 0).Value
            ' This follows the item rows' single-comma rule: one comma shifts the text 20 right
            ' with nothing appended; otherwise ',00' is appended.
            If UBound(Split(Totale1_Renamed, ",")) = 1 Then
                Blank = 20
                Psc2 = ""
            Else : Blank = 0 : Psc2 = ",00"
            End If

            e.Graphics.DrawString(Totale1_Renamed & Psc2, font10, Brushes.Black, 700 - Int(Totale1_Renamed.ToString.Length) * 5 + Blank, 840) 'totale fattura scontott0

            ' The three text-box amounts are drawn at fixed x 100, 250 and 430 and are only
            ' padded. One decimal digit gets '0', a trailing comma gets '00', and text with no
            ' comma, empty text included, gets ',00'.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Psc2, font10, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Psc2, font10, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Blank = 10
                    Psc2 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Blank = 20
                    Psc2 = "00"
                Else
                    Psc2 = ""
                End If
            Else : Blank = 0 : Psc2 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Psc2, font10, Brushes.Black, 430, 840)


            ' Paging state is reset so the next print job starts at row 0 on page 1. NumPagine is
            ' Int(1 + rows / 20 - 0.01): 20 rows give Int(1.99) = 1, 21 rows give Int(2.04) = 2,
            ' and 40 rows give 2.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Setting HasMorePages makes the print document raise PrintPage again. The incremented
            ' page number and the saved ENDC give the next page's row range.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If


        ' On the normal path the connection is closed here; the check after the label covers the
        ' error path.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Normal execution also falls through this label; Err.Number is then 0, so only the cleanup below
' runs.
ERR_Renamed:
        ' If the system generates an error, 
        ' an error message is displayed.
        If Err.Number <> 0 Then
            ' Only these paging counters are reset; NumeroRighe and NumPagine keep their values.
            ' HasMorePages is set only near the end of the page, so an error before that point
            ' leaves it False and the job stops after this page.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            ' The error is shown in a message box and also appended as one line to Error.log in
            ' the application's startup folder, with the date, time, error number and description.
            MsgBox("Unexpected error" & Err.Number.ToString() &
                " in Form " & Me.Name.ToString() & vbCrLf &
            "Contattare il Fornitore del Software per segnalare l'errore.")
            'INIZIO Gestione ERR.Log
            System.IO.File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            'FINE Gestione ERR.Log
        Else
        End If
        ' A reader can still be open if an error jumped out between ExecuteReader and Close. The
        ' Nothing checks cover errors raised before a reader was created.
        If DRTesta1 IsNot Nothing AndAlso Not DRTesta1.IsClosed Then DRTesta1.Close()
        If DRTesta IsNot Nothing AndAlso Not DRTesta.IsClosed Then DRTesta.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        font.Dispose()
        font10.Dispose()
        font11Grass.Dispose()
        font10Grass.Dispose()
        FontTitolo.Dispose()
        font7grass.Dispose()
    End Sub

End Class
