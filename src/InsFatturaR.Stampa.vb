' Renders one invoice page each time PrintDocument2 raises PrintPage. It draws a stretched
' background image, the issuer's details from the first row of DatiFatture, customer and document
' data from the form's controls, and up to 20 item rows from DataGridView1. The shared fields
' STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte carry the paging position
' from one call to the next, and the first call expects STARTC and ENDC at 0 and NumPagParziale at
' 1, the values the reset leaves. Only the last page gets the per-rate taxable and tax block and
' the document totals. Amounts are placed by estimating their width from the character count, and
' their decimals are padded by testing the text for a comma.
Partial Class InsFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Errors up to the image draw are ignored. From the On Error GoTo onward, any failure
        ' jumps to errore_stampa.
        On Error Resume Next
        Dim procedimento As Integer
        Dim divisore As String
        Dim cmd As New OleDb.OleDbCommand
        ' The connection is opened here if closed, and at the end of the page it is closed whether
        ' or not this call opened it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        procedimento = 0
        ' Fonts are created on every page and disposed together at the end of the handler, on both
        ' the normal and the error path.
        Dim FontName As New Font("Arial", 8)
        Dim FontIni1 As New Font("Arial", 10)
        Dim FontIniB1 As New Font("Arial", 11, FontStyle.Bold)
        Dim FontPagam As New Font("Arial", 10)
        Dim FontNomeUte As New Font("Arial", 16, FontStyle.Bold)
        Dim FontAppunti As New Font("Arial", 7, FontStyle.Bold)
        Dim SQL, Cursore, Errore As String
        ' *****************
        ' LOGO
        ' *****************
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' The image is drawn first at 800 by 1200 from the origin, so all later text lands on top
        ' of it. This statement also clears Err, so the handler below sees Err.Number 0 on the
        ' normal path.
        On Error GoTo errore_stampa
        ' *****************
        ' DATI INTESTAZIONE
        ' *****************
        SQL = "Select * FROM DatiFatture"
        ' Only the first row of DatiFatture is read, and its fields are taken by ordinal 1 to 9,
        ' so the printout depends on the table's column order. If the table is empty, Read returns
        ' False and the first field access fails into errore_stampa.
        Dim cmdDatiA4 As New OleDb.OleDbCommand(SQL, objConnection)
        Dim DR As OleDb.OleDbDataReader = cmdDatiA4.ExecuteReader
        DR.Read()
        'Inizio Azienda
        Cursore = DR(1).ToString : e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 40)
        'Via
        Cursore = "Via " & DR(2).ToString & " N° " & DR(3).ToString
        e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 60)
        'CAP, Comune e Provincia
        Cursore = "CAP " & DR(4).ToString & " - " & DR(5).ToString & " - " & DR(6).ToString
        e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 80)
        'P.iva
        Cursore = DR(7).ToString : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 505, 175)
        'C.F.
        Cursore = DR(8).ToString : e.Graphics.DrawString(Cursore, FontName, Brushes.Black, 640, 175)
        'Sanità
        If DR(9).ToString <> "" Then
            ' The health registration line is printed only when column 9 is not empty.
            Cursore = "Reg. Sanità N° " & DR(9).ToString
            e.Graphics.DrawString(Cursore, FontIniB1, Brushes.Black, 450, 100)
        End If
        ' The reader is closed before the rest of the page is drawn, so no reader is left open on
        ' the connection when it is closed at the end.
        DR.Close()
        ' *****************
        ' DATI CLIENTE
        ' *****************
        Cursore = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        ' Customer data come from the form's text boxes as they stand when printing, not from the
        ' database. Each line is drawn at x 40, 25 units below the previous one.
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 20)
        Cursore = TextBox4.Text & "   N° " & TextBox5.Text
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 45)
        Cursore = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 70)
        Cursore = "Piva " & TextBox8.Text & " - CF " & TextBox9.Text
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 95)
        'Tipo documento
        Cursore = "Fattura" : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 175)
        'Numero e serie documento
        If ComboBox7.Text <> " " Then Cursore = TextBox24.Text & "/" & ComboBox7.Text Else Cursore = TextBox24.Text
        ' Subtracting 5 per character of the number approximates right alignment against x 210:
        ' "15" starts at 200 and "150" at 195. The series is appended after a slash unless
        ' ComboBox7 holds a single space, and its length does not shift the start.
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)
        'Data documento
        Cursore = TextBox2.Text : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 280, 175)
        'Pagina
        Cursore = NumPagParziale & "/" & NumPagine
        ' The page counter shows the current page over the total, both kept in shared fields
        ' across PrintPage calls.
        e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 375, 175)
        'Tipo di Pagamento
        Cursore = ComboBox4.Text : e.Graphics.DrawString(Cursore, FontIni1, Brushes.Black, 40, 240)

        ' *****************
        ' DETTAGLIO CLIENTE
        ' *****************
        'NOTE VARIE
        If TextBox23.Text <> "" Then
        End If
        'Descrizione pagamento
        If ComboBox6.Visible = True Then
        End If
        ' *****************
        ' RIGHE
        ' *****************
        If NumPagParziale = NumPagine Then
            ' STARTC takes the previous page's ENDC, so rows continue where the last page stopped.
            ' A middle page advances 20 rows and the last page runs to NumeroRighe. With 45 rows
            ' and 3 pages, the pages print rows 0-19, then 20-39, then 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        ' Rows are indexed absolutely, so the y position subtracts 500 units for each earlier
        ' page. Row 23 on page 2 lands at 280 + 575 - 500 = 355, the same place as row 3 on page
        ' 1. The inner check keeps drawing only while RIGHEfatte is below NumeroRighe.
        For righe As Integer = STARTC To ENDC - 1
            'controlla di aver stampati tutti gli articoli
            'STARTC e ENDC gestiscono gli articoli da mostrare in rapporto alle pagine
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'ARTICOLO
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(0).Value & " " & DataGridView1.Rows(righe).Cells(1).Value, FontIni1, Brushes.Black, 460 - Int(DataGridView1.Rows(righe).Cells(1).Value.ToString.Length) * 5, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))

                'QUANTITA'
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(2).Value, FontIni1, Brushes.Black, 40, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))
                'UNIT
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(3).Value, FontIni1, Brushes.Black, 148, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))

                'Prezzo Unitario
                If UBound(Split(DataGridView1.Rows(righe).Cells(4).Value.ToString, ",")) = 1 Then
                    ' A price text with exactly one comma is printed as is and moved 20 units
                    ' right; any other text gets ",00" appended with no shift. Example: "12,5"
                    ' starts at 580 - 20 + 20 = 580, while "12" prints as "12,00" at 570.
                    procedimento = 20
                    divisore = ""
                Else
                    procedimento = 0
                    divisore = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(4).Value & divisore, FontIni1, Brushes.Black, 580 - Int(DataGridView1.Rows(righe).Cells(4).Value.ToString.Length) * 5 + procedimento, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))

                'Prezzo Tot
                If UBound(Split(DataGridView1.Rows(righe).Cells(5).Value.ToString, ",")) = 1 Then
                    ' The row total follows the same rule, anchored at x 700.
                    procedimento = 20
                    divisore = ""
                Else
                    procedimento = 0
                    divisore = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(righe).Cells(5).Value & divisore, FontIni1, Brushes.Black, 700 - Int(DataGridView1.Rows(righe).Cells(5).Value.ToString.Length) * 5 + procedimento, 280 + righe * 25 - ((NumPagParziale - 1) * 20 * 25))
                RIGHEfatte = righe + 1 ' le righe partono da 0 pertanto dopo la prima riga sono a 1 
            End If
        Next
        ' *****************
        ' TOTALI
        ' *****************
        If NumPagParziale = NumPagine Then
            ' Totals are built only on the last page. Each of the four rate buckets keeps two
            ' sums: column 5 into TotPrezzoIVAn and column 7 into TotIvaton.
            Dim TotPrezzoIVA1, TotIVA1, TotPrezzoIVA2, TotIVA2, TotPrezzoIVA3, TotIVA3, TotPrezzoIVA4, TotIVA4, TotIvato1, TotIvato2, TotIvato3, TotIvato4 As Double
            Dim ConDec1, ConDec2, ConDec3, ConDec4, ConDec6 As String
            Dim ConDec5 As String
            Dim SubTotal As Double
            Dim TotMerce, TotIVAGeneral As Double
            TotPrezzoIVA1 = 0 : TotPrezzoIVA2 = 0 : TotPrezzoIVA3 = 0 : TotPrezzoIVA4 = 0 : TotIVA1 = 0 : TotIVA2 = 0 : TotIVA3 = 0 : TotIVA4 = 0
            TotIvato1 = 0 : TotIvato2 = 0 : TotIvato3 = 0 : TotIvato4 = 0 : SubTotal = 0
            ConDec2 = "" : ConDec6 = ""
            ' The loop covers every grid row, not just this page's, so the sums describe the whole
            ' invoice.
            For riga As Integer = 0 To DataGridView1.RowCount - 1

                ' The row's rate text in column 6 is compared with the four rate boxes on
                ' Principale. The first match wins, and a row that matches none adds to no bucket.
                Select Case DataGridView1.Rows(riga).Cells(6).Value.ToString
                    Case Principale.IVA1.Text : TotPrezzoIVA1 = TotPrezzoIVA1 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato1 = TotIvato1 + DataGridView1.Rows(riga).Cells(7).Value
                    Case Principale.IVA2.Text : TotPrezzoIVA2 = TotPrezzoIVA2 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato2 = TotIvato2 + DataGridView1.Rows(riga).Cells(7).Value
                    Case Principale.IVA3.Text : TotPrezzoIVA3 = TotPrezzoIVA3 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato3 = TotIvato3 + DataGridView1.Rows(riga).Cells(7).Value
                    Case Principale.IVA4.Text : TotPrezzoIVA4 = TotPrezzoIVA4 + DataGridView1.Rows(riga).Cells(5).Value : TotIvato4 = TotIvato4 + DataGridView1.Rows(riga).Cells(7).Value
                End Select
                SubTotal = SubTotal + DataGridView1.Rows(riga).Cells(7).Value
                ' The rate block is drawn once, when the loop reaches index ENDC - 1, so the
                ' printed figures are the sums of rows 0 through that index.
                If riga = ENDC - 1 Then
                    ' ConDec4 keeps the text up to one digit after the comma and is used only to
                    ' estimate the width. Without a comma, the whole text is kept and ",00" is appended to the value.
                    ConDec4 = If(TotPrezzoIVA1.ToString.IndexOf(",") < 0, TotPrezzoIVA1.ToString, TotPrezzoIVA1.ToString.Substring(0, TotPrezzoIVA1.ToString.IndexOf(",") + 2))
                    ' The branches rely on ToString writing a decimal comma. With one decimal a
                    ' "0" is added and the text moves 10 right; with two or more decimals nothing
                    ' is added and the shift is 10; with no comma ",00" is added with no shift.
                    ' Example: 122.5 prints "122,50" at 210 - 25 + 10 = 195, 100 prints "100,00"
                    ' at 210 - 15 = 195, and 12.34 starts at 210 - 20 + 10 = 200.
                    If UBound(Split(TotPrezzoIVA1, ",")) = 1 Then
                        If TotPrezzoIVA1.ToString.LastIndexOf(",") = TotPrezzoIVA1.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec4.LastIndexOf(",") = ConDec4.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If

                    'Imponibile1
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, FontIni1, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(TotPrezzoIVA1 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec4.ToString.Length) * 5 + procedimento, 873)

                    'Iva1
                    procedimento = 0 : TotIVA1 = "0,00"
                    e.Graphics.DrawString(TotIVA1 & ",00", FontIni1, Brushes.Black, 300 - Int(TotIVA1.ToString.Length) * 5 + procedimento, 873)

                    'Imponibile2
                    ConDec3 = If(TotPrezzoIVA2.ToString.IndexOf(",") < 0, TotPrezzoIVA2.ToString, TotPrezzoIVA2.ToString.Substring(0, TotPrezzoIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotPrezzoIVA2, ",")) = 1 Then
                        If TotPrezzoIVA2.ToString.LastIndexOf(",") = TotPrezzoIVA2.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec3.LastIndexOf(",") = ConDec3.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA2.Text & "%", FontIni1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(TotPrezzoIVA2 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec3.ToString.Length) * 5 + procedimento, 895)

                    'Iva2
                    TotIVA2 = (TotPrezzoIVA2 - TotIvato2) / 100 * Principale.IVA2.Text
                    ' Rounding to two decimals away from zero settles a half cent on the larger
                    ' magnitude instead of on the even digit, which is the .NET default.
                    TotIVA2 = Math.Round(TotIVA2, 2, MidpointRounding.AwayFromZero)
                    ' The tax uses the same padding rule, anchored at x 300 for the tax column.
                    ConDec2 = If(TotIVA2.ToString.IndexOf(",") < 0, TotIVA2.ToString, TotIVA2.ToString.Substring(0, TotIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA2, ",")) = 1 Then
                        If TotIVA2.ToString.LastIndexOf(",") = TotIVA2.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec2.LastIndexOf(",") = ConDec2.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA2 & divisore, FontIni1, Brushes.Black, 300 - Int(ConDec2.ToString.Length) * 5 + procedimento, 895)


                    'Imponibile3
                    ConDec1 = If(TotPrezzoIVA3.ToString.IndexOf(",") < 0, TotPrezzoIVA3.ToString, TotPrezzoIVA3.ToString.Substring(0, TotPrezzoIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotPrezzoIVA3, ",")) = 1 Then
                        If TotPrezzoIVA3.ToString.LastIndexOf(",") = TotPrezzoIVA3.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec1.LastIndexOf(",") = ConDec1.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA3.Text & "%", FontIni1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(TotPrezzoIVA3 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec1.ToString.Length) * 5 + procedimento, 917)

                    'Iva3
                    TotIVA3 = (TotPrezzoIVA3 - TotIvato3) / 100 * Principale.IVA3.Text
                    TotIVA3 = Math.Round(TotIVA3, 2, MidpointRounding.AwayFromZero)
                    ConDec1 = If(TotIVA3.ToString.IndexOf(",") < 0, TotIVA3.ToString, TotIVA3.ToString.Substring(0, TotIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA3, ",")) = 1 Then
                        If TotIVA3.ToString.LastIndexOf(",") = TotIVA3.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec1.LastIndexOf(",") = ConDec1.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA3 & divisore, FontIni1, Brushes.Black, 300 - Int(ConDec1.ToString.Length) * 5 + procedimento, 917)

                    'Imponibile4
                    ConDec5 = If(TotPrezzoIVA4.ToString.IndexOf(",") < 0, TotPrezzoIVA4.ToString, TotPrezzoIVA4.ToString.Substring(0, TotPrezzoIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ConDec5, ",")) = 1 Then
                        If TotPrezzoIVA4.ToString.LastIndexOf(",") = TotPrezzoIVA4.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec5.LastIndexOf(",") = ConDec5.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(Principale.IVA4.Text & "%", FontIni1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(TotPrezzoIVA4 & divisore, FontIni1, Brushes.Black, 210 - Int(ConDec5.ToString.Length) * 5 + procedimento, 939)

                    'Iva4
                    TotIVA4 = (TotPrezzoIVA4 - TotIvato4) / 100 * Principale.IVA4.Text
                    TotIVA4 = Math.Round(TotIVA4, 2, MidpointRounding.AwayFromZero)
                    ConDec6 = If(TotIVA4.ToString.IndexOf(",") < 0, TotIVA4.ToString, TotIVA4.ToString.Substring(0, TotIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotIVA4, ",")) = 1 Then
                        If TotIVA4.ToString.LastIndexOf(",") = TotIVA4.ToString.Length - 2 Then
                            procedimento = 10 : divisore = "0"
                        ElseIf ConDec6.LastIndexOf(",") = ConDec6.Length - 1 Then
                            procedimento = 20 : divisore = "00"
                        Else
                            procedimento = 10 : divisore = ""
                        End If
                    Else
                        procedimento = 0 : divisore = ",00"
                    End If
                    e.Graphics.DrawString(TotIVA4 & divisore, FontIni1, Brushes.Black, 300 - Int(ConDec6.ToString.Length) * 5 + procedimento, 939)

                End If
            Next

            'Totale Imponibile
            SubTotal = TotIvato1 + TotIvato2 + TotIvato3 + TotIvato4
            ConDec5 = If(SubTotal.ToString.IndexOf(",") < 0, SubTotal.ToString, SubTotal.ToString.Substring(0, SubTotal.ToString.IndexOf(",") + 2))
            If UBound(Split(SubTotal, ",")) = 1 Then
                If SubTotal.ToString.LastIndexOf(",") = SubTotal.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec5.LastIndexOf(",") = ConDec5.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(SubTotal & divisore, FontIni1, Brushes.Black, 250 - Int(ConDec5.ToString.Length) * 5 + procedimento, 807)
            'Totale Documento
            Dim TotDoc
            ' TotDoc is declared without a type, so it holds the Double sum of the four column 5
            ' buckets as Object. It prints at x 90 with the same comma rule.
            TotDoc = TotPrezzoIVA1 + TotPrezzoIVA2 + TotPrezzoIVA3 + TotPrezzoIVA4
            ConDec4 = If(TotDoc.ToString.IndexOf(",") < 0, TotDoc.ToString, TotDoc.ToString.Substring(0, TotDoc.ToString.IndexOf(",") + 2))
            If UBound(Split(TotDoc, ",")) = 1 Then
                If TotDoc.ToString.LastIndexOf(",") = TotDoc.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec4.LastIndexOf(",") = ConDec4.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TotDoc & divisore, FontIni1, Brushes.Black, 90 - Int(ConDec4.ToString.Length) * 5 + procedimento, 807)

            'Totale IVA
            TotMerce = TotDoc - SubTotal + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))
            ' TotMerce is TotDoc minus SubTotal plus the three discount boxes, an empty box counting
            ' as 0. CDbl fails on non-numeric text, which ends the page at errore_stampa. Example:
            ' 122 - 100 + 0 + 0 + 0 = 22.
            ConDec2 = If(TotMerce.ToString.IndexOf(",") < 0, TotMerce.ToString, TotMerce.ToString.Substring(0, TotMerce.ToString.IndexOf(",") + 2))
            If UBound(Split(TotMerce, ",")) = 1 Then
                If TotMerce.ToString.LastIndexOf(",") = TotMerce.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec2.LastIndexOf(",") = ConDec2.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If

            ' The width estimate here uses the full TotMerce text rather than the one-decimal cut.
            ' Example: 22 prints "22,00" starting at 700 - 10 = 690.
            e.Graphics.DrawString(TotMerce & divisore, FontIni1, Brushes.Black, 700 - Int(TotMerce.ToString.Length) * 5 + procedimento, 807)
            'IVA Totale
            TotIVAGeneral = TotIVA1 + TotIVA2 + TotIVA3 + TotIVA4
            ConDec2 = If(TotIVAGeneral.ToString.IndexOf(",") < 0, TotIVAGeneral.ToString, TotIVAGeneral.ToString.Substring(0, TotIVAGeneral.ToString.IndexOf(",") + 2))
            If UBound(Split(TotIVAGeneral, ",")) = 1 Then
                If TotIVAGeneral.ToString.LastIndexOf(",") = TotIVAGeneral.ToString.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf ConDec2.LastIndexOf(",") = ConDec2.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    procedimento = 10 : divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TotIVAGeneral & divisore, FontIni1, Brushes.Black, 595 - Int(ConDec2.ToString.Length) * 5 + procedimento, 840)
            Dim TotFatt As Object = TotMerce + TotIVAGeneral
            'Totale Fatture
            TotFatt = DataGridView3(1, 0).Value
            If UBound(Split(TotFatt, ",")) = 1 Then
                procedimento = 20 : divisore = ""
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TotFatt & divisore, FontIni1, Brushes.Black, 700 - Int(TotFatt.ToString.Length) * 5 + procedimento, 840)

            'Sconti
            'Sconto1
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                ' Each discount box is printed as typed at a fixed x, so procedimento does not
                ' move it; only the suffix follows the comma rule. "5,5" gets "0", "5," gets "00",
                ' "5,25" gets nothing, and "5" gets ",00".
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & divisore, FontIni1, Brushes.Black, 100, 840)
            'Sconto2
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & divisore, FontIni1, Brushes.Black, 250, 840)
            'Sconto3
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    procedimento = 10 : divisore = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    procedimento = 20 : divisore = "00"
                Else
                    divisore = ""
                End If
            Else
                procedimento = 0 : divisore = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & divisore, FontIni1, Brushes.Black, 430, 840)

            ' After the last page HasMorePages is False and the shared fields are reset for the
            ' next job, with NumeroRighe and NumPagine recomputed from the grid. NumPagine = Int(1
            ' + rows / 20 - 0.01): 20 rows give Int(1.99) = 1 and 21 rows give Int(2.04) = 2.
            e.HasMorePages = False
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : NumeroRighe = DataGridView1.Rows.Count : NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01)) : RIGHEfatte = 0 : RigaI = 0
        Else
            ' Otherwise the framework calls this handler again for the next page. The incremented
            ' NumPagParziale shifts the row positions and decides when the last page is reached.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed whatever its state was before printing. Execution then falls
        ' through the label, where Err.Number is 0 and the error branch is skipped.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' *****************
        ' ERRORE DI STAMPA
        ' *****************
errore_stampa:
        ' On error, any open reader and the connection are closed and the paging fields are reset,
        ' so the next print starts from row 0 on page 1, while NumeroRighe and NumPagine keep
        ' their values. HasMorePages is assigned only on the success paths, so it stays at its
        ' default False and the job ends with this page.
        If Err.Number <> 0 Then
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then DR.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
            ' The user sees the error number and form name. The full entry, with day/month/year,
            ' hour:minute, number and description, is appended to Error.log in the application's
            ' startup folder.
            Errore = "Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(Errore)
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        ' The fonts are released here for both paths, because the normal path also falls through
        ' to this point.
        FontName.Dispose() : FontIni1.Dispose() : FontIniB1.Dispose() : FontPagam.Dispose() : FontNomeUte.Dispose() : FontAppunti.Dispose()
    End Sub

End Class
