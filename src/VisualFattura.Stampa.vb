' Prints one invoice page per PrintPage event. Each page gets a background image, the issuer
' header read through OleDb, and customer and document fields copied from the form's controls. The
' body holds up to 20 rows of DataGridView1, and the last page adds the per-rate tax summary and
' the totals. The invoice ID is found from the number, year and numbering combos and is then used
' to fetch the header row. Amounts are handled as comma-decimal text, and one repeated block works
' out the padding and horizontal shift that right-align each figure.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. The page window lives in form-level fields (STARTC, ENDC,
    ''' NumPagParziale, NumPagine, RIGHEfatte, NumeroRighe), so they must be set before printing
    ''' starts. The last page, or an error, resets them for the next run.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        ' Until the handler is switched below, runtime errors in opening the connection or drawing
        ' the background are skipped silently, and execution continues with the next statement.
        On Error Resume Next

        Dim comando As New OleDbCommand
        Dim DATAFATTURA As Date

        ' The connection is opened only when it is closed. It is closed again at the end of the
        ' normal path and in the error block, so each page opens and closes it on its own.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comando.Connection = objConnection

        Dim cmdImmagini As OleDbCommand
        Dim dbImmagini As OleDbDataReader
        Dim ImmaginiAz As String
        ' numdecim and Risultato are scratch values shared by every amount below. Risultato is the
        ' text appended so a figure shows two decimals, and numdecim is extra x offset added after
        ' the width-based left shift.
        Dim numdecim As Integer = 0
        Dim Risultato As String

        ' The fonts are created on every page and disposed at the end of the method. Both the
        ' normal path and the error path reach that disposal, because the label is reached by
        ' falling through.
        Dim FontNome As New Drawing.Font("Arial", 8)
        Dim FontIntest As New Drawing.Font("Arial", 10)
        Dim FontIntestGrass As New Drawing.Font("Arial", 11, FontStyle.Bold)
        Dim FontRighe As New Drawing.Font("Arial", 10)
        Dim FontSoc As New Drawing.Font("Arial", 16, FontStyle.Bold)
        Dim FontInstitution As New System.Drawing.Font("Arial", 7, FontStyle.Bold)


        ' The background is drawn first so that all later text lands on top of it. It is stretched
        ' to 800 by 1200 page units from the origin.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any runtime error jumps to errore, which closes the readers and
        ' connection, resets paging, shows a message and logs the error.
        On Error GoTo errore

        Dim sql As String
        Dim i As Integer


        Dim Mbase As Double
        Dim strmbase As String

        Dim Iva1 As Double

        Dim Mbase2 As Double
        Dim strmbase2 As String

        Dim Iva2 As Double
        Dim strIva2 As String

        Dim Mbase3 As Double
        Dim strmbase3 As String

        Dim Iva3 As Double
        Dim strIva3 As String

        Dim Mbase4 As Double
        Dim strmbase4 As String

        Dim Iva4 As Double
        Dim strIva4 As String

        Dim Imp1 As Double
        Dim Imp2 As Double
        Dim Imp3 As Double
        Dim Imp4 As Double

        ' Both names are declared without a type, so they are Object. TotaleFattura later holds
        ' whatever value the DataGridView3 cell contains.
        Dim TotaleFattura, TotaleMbase

        Dim ImponibileTotale As Double
        Dim strImponibileTotale As String

        Dim SommImp As String

        Dim TotIVA As Double
        Dim strTotIVA As String

        Dim dbIntest As OleDbDataReader
        Dim cmdIntest As OleDbCommand

        Dim io As Integer

        Dim Rit As Double
        Dim STRRIT As String

        'LEGGE LA PATH DELL IMMAGINE ASSOCIATO ALLA FATTURA SE OGNI FATTURA HA UN LOGO DIVERSO DALLE ALTRE

        Dim IDFattura As Integer


        ' OleDb binds "?" placeholders by position, not by name. The three AddWithValue calls must
        ' therefore stay in the same order as Numero, Anno, Numerazione in the query text.
        sql = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)"
        cmdIntest = New OleDbCommand(sql, objConnection)
        cmdIntest.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmdIntest.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmdIntest.Parameters.AddWithValue("@Numerazione", ComboBox11.Text)


        ' Only the first matching row is read. If no invoice matches, Read returns False, the
        ' dbIntest(0) access raises an error, and control goes to errore.
        dbIntest = cmdIntest.ExecuteReader
        dbIntest.Read()

        IDFattura = dbIntest(0)

        dbIntest.Close()

        ' The integer ID found above is concatenated directly into the query text to select the
        ' header row linked to this invoice.
        sql = "Select * FROM IntestazioneFattura Where Fattura=" & IDFattura

        cmdImmagini = New OleDbCommand(sql, objConnection)

        dbImmagini = cmdImmagini.ExecuteReader

        dbImmagini.Read()
        'SE C'E UN LOGO O RAGIONE SOCIALE
        ImmaginiAz = dbImmagini(10)
        ' Column 10 of the header row holds an image path. When that file exists, the logo goes at
        ' the top left and the header text is drawn small, 10 units apart, below it. Otherwise the
        ' header is drawn in the large bold font starting at y 20, 25 units apart. Columns 1 to 9
        ' are read by ordinal, so the column order of IntestazioneFattura matters.
        If File.Exists(ImmaginiAz) Then

            Dim logo As System.Drawing.Image = System.Drawing.Image.FromFile(ImmaginiAz)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed, so disposing it
            ' here releases the logo file right after drawing.
            logo.Dispose()
            sql = dbImmagini(1).ToString
            e.Graphics.DrawString(sql, FontInstitution, Brushes.Black, 40, 111)
            sql = dbImmagini(2).ToString & "   N° " & dbImmagini(3).ToString
            e.Graphics.DrawString(sql, FontInstitution, Brushes.Black, 40, 121)
            sql = "CAP " & dbImmagini(4).ToString & " - " & dbImmagini(5).ToString & " - " & dbImmagini(6).ToString
            e.Graphics.DrawString(sql, FontInstitution, Brushes.Black, 40, 131)
            sql = "Piva " & dbImmagini(7).ToString & " - CF " & dbImmagini(8).ToString
            e.Graphics.DrawString(sql, FontInstitution, Brushes.Black, 40, 141)
            ' The column 9 line is optional and is printed only when the column has text.
            If dbImmagini(9).ToString <> "" Then
                sql = "Reg. Sanità N° " & dbImmagini(9).ToString
                e.Graphics.DrawString(sql, FontInstitution, Brushes.Black, 40, 151)
            End If

        Else


            sql = dbImmagini(1).ToString
            e.Graphics.DrawString(sql, FontIntestGrass, Brushes.Black, 40, 20)
            sql = dbImmagini(2).ToString & "   N° " & dbImmagini(3).ToString
            e.Graphics.DrawString(sql, FontIntestGrass, Brushes.Black, 40, 45)
            sql = "CAP " & dbImmagini(4).ToString & " - " & dbImmagini(5).ToString & " - " & dbImmagini(6).ToString
            e.Graphics.DrawString(sql, FontIntestGrass, Brushes.Black, 40, 70)
            sql = "Piva " & dbImmagini(7).ToString & " - CF " & dbImmagini(8).ToString
            e.Graphics.DrawString(sql, FontIntestGrass, Brushes.Black, 40, 95)
            If dbImmagini(9).ToString <> "" Then
                sql = "Reg. Sanità N° " & dbImmagini(9).ToString
                e.Graphics.DrawString(sql, FontIntestGrass, Brushes.Black, 40, 120)
            End If
        End If
        dbImmagini.Close()

        ' The customer block starts at x 450, and its three lines are 20 units apart.
        sql = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 450, 40)

        'indirizzo cliente
        If CheckBox2.Checked = True Then
            ' When CheckBox2 is checked, "Via " is put in front of the street text.
            sql = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            sql = TextBox4.Text & " N° " & TextBox5.Text
        End If

        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 450, 60)

        sql = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 450, 80)

        'codice fiscale
        sql = TextBox8.Text
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 505, 175)

        'partita iva
        sql = TextBox9.Text
        e.Graphics.DrawString(sql, FontNome, Brushes.Black, 640, 175)

        'Data fattura

        DATAFATTURA = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        'Tipo documento
        sql = "Fattura"
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 40, 175)

        'numerazione documento
        If Int(ComboBox1.Text) < 2013 Then

            ' Up to 2012 the printed number is Number/Numbering, and from 2013 the year goes in
            ' between. A numbering combo holding a single space means there is no suffix. For
            ' example, number 15, year 2014 and numbering A give "15/2014/A".
            If Not ComboBox11.Text = " " Then

                sql = ComboBox7.Text & "/" & ComboBox11.Text
            Else
                sql = ComboBox7.Text
            End If
            e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 210, 175)

        Else
            If Not ComboBox11.Text = " " Then
                sql = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox11.Text
            Else
                sql = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            ' The x is moved left 5 units per character so that longer numbers end near the same
            ' point. "15/2014/A" has 9 characters, so it starts at 210 - 45 = 165.
            e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 210 - (sql.Length * 5), 175)

        End If

        'data documento
        sql = DATAFATTURA
        ' The date is built from GIORNO and the month and year combos and passes through a Date
        ' value. It therefore prints in the current culture's date form, and text that cannot be
        ' parsed sends control to errore.
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 280, 175)

        'pagine stampate
        sql = NumPagParziale & "/" & NumPagine
        ' This page counter reads current/total, for example "2/3".
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 375, 175)

        'condizioni di pagamento
        sql = ComboBox4.Text
        e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 40, 240)


        'numero sc
        If Not TextBox23.Text = "" Then
            ' The reference line is printed only when TextBox23 is not empty.
            sql = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 40, 205)
        End If


        ' The exemption note appears only while ComboBox6 is visible, and it is placed near the
        ' tax summary at y 963.
        If ComboBox6.Visible = True Then
            sql = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(sql, FontIntest, Brushes.Black, 40, 963)
        End If



        'calcolo della stampa continua della giusta riga nella giusta posizione
        If NumPagParziale = NumPagine Then
            ' This sets the row window for the page. Each earlier page takes the 20 rows from
            ' ENDC, and the last page runs up to NumeroRighe. With 45 rows and 3 pages, the pages
            ' print rows 0-19, 20-39 and 40-44. The first page relies on ENDC being 0 beforehand.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        For i = STARTC To ENDC - 1


            ' This test is the same as RIGHEfatte < NumeroRighe. It stops any drawing once every
            ' grid row has already been printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                'DESCRITTIVO
                If DataGridView1.Rows(i).Cells(1).Value <> "0" Then
                    ' The y position is 280 + 25 * (i - 20 * (page - 1)), so each page restarts at
                    ' 280. Row 23 on page 2 lands at 280 + 75 = 355. Cells 0 and 1 are drawn
                    ' together, shifted left by 5 units per character of cell 1, and skipped when
                    ' cell 1 is "0".
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, FontIntest, Brushes.Black, 460 - (Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5), 280 + (i * 25 - (NumPagParziale - 1) * 20 * 25))
                End If
                'QUANTITA
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, FontIntest, Brushes.Black, 40, 280 + (i * 25 - (NumPagParziale - 1) * 20 * 25))

                'PREZZO UNITARIO
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, FontIntest, Brushes.Black, 148, 280 + (i * 25 - (NumPagParziale - 1) * 20 * 25))

                ' A value split by comma into exactly two parts already has decimals, so nothing
                ' is appended and the text moves 20 units right. Otherwise ",00" is appended, so
                ' "12" prints as "12,00". Either way, a cell holding exactly "0,00" is not drawn.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    numdecim = 20
                    Risultato = ""
                Else
                    numdecim = 0
                    Risultato = ",00"
                End If

                'MBASE UNITARIO CON SCONTO ABBUONO
                If DataGridView1.Rows(i).Cells(4).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & Risultato, FontIntest, Brushes.Black, 580 - (Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5) + numdecim, 280 + (i * 25 - (NumPagParziale - 1) * 20 * 25))
                End If

                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    numdecim = 20
                    Risultato = ""
                Else
                    numdecim = 0
                    Risultato = ",00"
                End If

                'MBASE COMPLESSIVO
                If DataGridView1.Rows(i).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & Risultato, FontIntest, Brushes.Black, 700 - (Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5) + numdecim, 280 + (i * 25 - (NumPagParziale - 1) * 20 * 25))
                End If

                ' RIGHEfatte records how many rows have been emitted so far, across pages.
                RIGHEfatte = i + 1

            End If

        Next

        ' The last page builds the tax summary from every row of the grid, not just the rows in
        ' this page's window.
        If NumPagParziale = NumPagine Then


            Mbase = 0
            Mbase2 = 0
            Mbase3 = 0
            Mbase4 = 0

            Iva1 = 0
            Iva2 = 0
            Iva3 = 0
            Iva4 = 0

            ImponibileTotale = 0

            Imp1 = 0
            Imp2 = 0
            Imp3 = 0
            Imp4 = 0

            SommImp = ""
            STRRIT = ""

            ' Each row's rate text in cell 6 is matched against FIVA1 to FIVA4. Cell 5 is summed
            ' into the matching Mbase and cell 7 into the matching Imp. Select Case takes only the
            ' first matching case, so if two rates are equal, the later group gets nothing. Rows
            ' matching no rate join no group.
            For io = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(io).Cells(6).Value.ToString


                    Case FIVA1

                        Mbase = Mbase + DataGridView1.Rows(io).Cells(5).Value
                        Imp1 = Imp1 + DataGridView1.Rows(io).Cells(7).Value

                    Case FIVA2

                        Mbase2 = Mbase2 + DataGridView1.Rows(io).Cells(5).Value
                        Imp2 = Imp2 + DataGridView1.Rows(io).Cells(7).Value

                    Case FIVA3

                        Mbase3 = Mbase3 + DataGridView1.Rows(io).Cells(5).Value
                        Imp3 = Imp3 + DataGridView1.Rows(io).Cells(7).Value

                    Case FIVA4

                        Mbase4 = Mbase4 + DataGridView1.Rows(io).Cells(5).Value
                        Imp4 = Imp4 + DataGridView1.Rows(io).Cells(7).Value


                End Select

                ImponibileTotale = ImponibileTotale + DataGridView1.Rows(io).Cells(7).Value

                ' On the last page ENDC equals NumeroRighe. This block therefore runs once, right
                ' after the final row has been added, so every group sum is complete when it is
                ' drawn.
                If io = ENDC - 1 Then

                    ' This keeps the integer part plus one decimal digit, and is used only to
                    ' measure the width for right alignment: 123,45 gives "123,4". With no comma,
                    ' the whole text is kept.
                    strmbase = If(Mbase.ToString.IndexOf(",") < 0, Mbase.ToString, Mbase.ToString.Substring(0, Mbase.ToString.IndexOf(",") + 2))
                    ' The width is measured on the text truncated to one decimal. 123,4 gets "0"
                    ' added and a shift of 10, giving x = 210 - 25 + 10 = 195. 123,45 gets nothing
                    ' added and also starts at 195. 123 gets ",00" with no shift, giving x = 210 -
                    ' 15 = 195. All three line up.
                    If UBound(Split(Mbase, ",")) = 1 Then
                        If Mbase.ToString.LastIndexOf(",") = Mbase.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strmbase.LastIndexOf(",") = strmbase.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    ' The first rate row carries the ComboBox6 text in its label. The four rate
                    ' rows sit at y 873, 895, 917 and 939.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontIntest, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Mbase & Risultato, FontIntest, Brushes.Black, 210 - (Int(strmbase.ToString.Length) * 5) + numdecim, 873)

                    numdecim = 0
                    ' The first group's tax is set to zero and printed as "0,00" at x 295. It
                    ' therefore adds nothing to TotIVA.
                    Iva1 = "0,00"
                    e.Graphics.DrawString(Iva1 & ",00", FontIntest, Brushes.Black, 300 - (Int(Iva1.ToString.Length) * 5) + numdecim, 873)

                    strmbase2 = If(Mbase2.ToString.IndexOf(",") < 0, Mbase2.ToString, Mbase2.ToString.Substring(0, Mbase2.ToString.IndexOf(",") + 2))
                    If UBound(Split(Mbase2, ",")) = 1 Then
                        If Mbase2.ToString.LastIndexOf(",") = Mbase2.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strmbase2.LastIndexOf(",") = strmbase2.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    e.Graphics.DrawString(FIVA2 & "%", FontIntest, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(Mbase2 & Risultato, FontIntest, Brushes.Black, 210 - (Int(strmbase2.ToString.Length) * 5) + numdecim, 895)

                    ' Tax is (Mbase2 - Imp2) / 100 * FIVA2, rounded to 2 decimals with halves away
                    ' from zero. For example, 150 - 50 at rate 10 gives 10, which prints as
                    ' "10,00".
                    Iva2 = (Mbase2 - Imp2) / 100 * FIVA2
                    Iva2 = Math.Round(Iva2, 2, MidpointRounding.AwayFromZero)
                    strIva2 = If(Iva2.ToString.IndexOf(",") < 0, Iva2.ToString, Iva2.ToString.Substring(0, Iva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva2, ",")) = 1 Then
                        If Iva2.ToString.LastIndexOf(",") = Iva2.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strIva2.LastIndexOf(",") = strIva2.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    e.Graphics.DrawString(Iva2 & Risultato, FontIntest, Brushes.Black, 300 - (Int(strIva2.ToString.Length) * 5) + numdecim, 895)

                    strmbase3 = If(Mbase3.ToString.IndexOf(",") < 0, Mbase3.ToString, Mbase3.ToString.Substring(0, Mbase3.ToString.IndexOf(",") + 2))
                    If UBound(Split(Mbase3, ",")) = 1 Then
                        If Mbase3.ToString.LastIndexOf(",") = Mbase3.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strmbase3.LastIndexOf(",") = strmbase3.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", FontIntest, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(Mbase3 & Risultato, FontIntest, Brushes.Black, 210 - (Int(strmbase3.ToString.Length) * 5) + numdecim, 917)

                    Iva3 = (Mbase3 - Imp3) / 100 * FIVA3
                    Iva3 = Math.Round(Iva3, 2, MidpointRounding.AwayFromZero)
                    strIva3 = If(Iva3.ToString.IndexOf(",") < 0, Iva3.ToString, Iva3.ToString.Substring(0, Iva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva3, ",")) = 1 Then
                        If Iva3.ToString.LastIndexOf(",") = Iva3.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strIva3.LastIndexOf(",") = strIva3.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    e.Graphics.DrawString(Iva3 & Risultato, FontIntest, Brushes.Black, 300 - (Int(strIva3.ToString.Length) * 5) + numdecim, 917)

                    strmbase4 = If(Mbase4.ToString.IndexOf(",") < 0, Mbase4.ToString, Mbase4.ToString.Substring(0, Mbase4.ToString.IndexOf(",") + 2))
                    ' Splitting the truncated strmbase4 gives the same test as splitting Mbase4,
                    ' because truncation keeps the comma whenever there is one.
                    If UBound(Split(strmbase4, ",")) = 1 Then
                        If Mbase4.ToString.LastIndexOf(",") = Mbase4.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strmbase4.LastIndexOf(",") = strmbase4.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", FontIntest, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(Mbase4 & Risultato, FontIntest, Brushes.Black, 210 - (Int(strmbase4.ToString.Length) * 5) + numdecim, 939)

                    Iva4 = (Mbase4 - Imp4) / 100 * FIVA4
                    Iva4 = Math.Round(Iva4, 2, MidpointRounding.AwayFromZero)
                    strIva4 = If(Iva4.ToString.IndexOf(",") < 0, Iva4.ToString, Iva4.ToString.Substring(0, Iva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(Iva4, ",")) = 1 Then
                        If Iva4.ToString.LastIndexOf(",") = Iva4.ToString.Length - 2 Then
                            numdecim = 10
                            Risultato = "0"
                        ElseIf strIva4.LastIndexOf(",") = strIva4.Length - 1 Then
                            numdecim = 20
                            Risultato = "00"
                        Else
                            numdecim = 10
                            Risultato = ""
                        End If
                    Else
                        numdecim = 0
                        Risultato = ",00"
                    End If

                    e.Graphics.DrawString(Iva4 & Risultato, FontIntest, Brushes.Black, 300 - (Int(strIva4.ToString.Length) * 5) + numdecim, 939)

                End If

            Next

            ' The taxable total is recomputed from the four groups only, so rows whose rate
            ' matched no group are left out. It is printed right-aligned toward x 250 on the
            ' totals line at y 807.
            ImponibileTotale = Imp1 + Imp2 + Imp3 + Imp4
            strImponibileTotale = If(ImponibileTotale.ToString.IndexOf(",") < 0, ImponibileTotale.ToString, ImponibileTotale.ToString.Substring(0, ImponibileTotale.ToString.IndexOf(",") + 2))

            If UBound(Split(ImponibileTotale, ",")) = 1 Then
                If ImponibileTotale.ToString.LastIndexOf(",") = ImponibileTotale.ToString.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf strImponibileTotale.LastIndexOf(",") = strImponibileTotale.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    numdecim = 10
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(ImponibileTotale & Risultato, FontIntest, Brushes.Black, 250 - (Int(strImponibileTotale.ToString.Length) * 5) + numdecim, 807)

            ' This is the sum of the four cell 5 groups, right-aligned toward x 90 on the same
            ' totals line.
            TotaleMbase = Mbase + Mbase2 + Mbase3 + Mbase4
            SommImp = If(TotaleMbase.ToString.IndexOf(",") < 0, TotaleMbase.ToString, TotaleMbase.ToString.Substring(0, TotaleMbase.ToString.IndexOf(",") + 2))

            If UBound(Split(TotaleMbase, ",")) = 1 Then
                If TotaleMbase.ToString.LastIndexOf(",") = TotaleMbase.ToString.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf SommImp.LastIndexOf(",") = SommImp.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    numdecim = 10
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(TotaleMbase & Risultato, FontIntest, Brushes.Black, 90 - (Int(SommImp.ToString.Length) * 5) + numdecim, 807)

            ' Blank extra-amount boxes count as 0, and the "* 1" converts box text to a number
            ' using the current culture. For example, 300 - 200 plus "10" and two blanks gives
            ' 110. This figure is aligned using its full text length, not the one-decimal
            ' truncation.
            Rit = TotaleMbase - ImponibileTotale + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            STRRIT = If(Rit.ToString.IndexOf(",") < 0, Rit.ToString, Rit.ToString.Substring(0, Rit.ToString.IndexOf(",") + 2))

            If UBound(Split(Rit, ",")) = 1 Then
                If Rit.ToString.LastIndexOf(",") = Rit.ToString.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf STRRIT.LastIndexOf(",") = STRRIT.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    numdecim = 10
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(Rit & Risultato, FontIntest, Brushes.Black, 700 - (Int(Rit.ToString.Length) * 5) + numdecim, 807)

            ' Only groups 2 to 4 can contribute here, because Iva1 was set to zero above.
            TotIVA = Iva1 + Iva2 + Iva3 + Iva4
            strTotIVA = If(TotIVA.ToString.IndexOf(",") < 0, TotIVA.ToString, TotIVA.ToString.Substring(0, TotIVA.ToString.IndexOf(",") + 2))

            If UBound(Split(TotIVA, ",")) = 1 Then
                If TotIVA.ToString.LastIndexOf(",") = TotIVA.ToString.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf strTotIVA.LastIndexOf(",") = strTotIVA.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    numdecim = 10
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(TotIVA & Risultato, FontIntest, Brushes.Black, 595 - (Int(strTotIVA.ToString.Length) * 5) + numdecim, 840)

            TotaleFattura = Rit + TotIVA
            ' The computed Rit + TotIVA is replaced by cell (1, 0) of DataGridView3, so the grand
            ' total printed is that cell's value.
            TotaleFattura = DataGridView3(1, 0).Value

            If UBound(Split(TotaleFattura, ",")) = 1 Then
                numdecim = 20
                Risultato = ""
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(TotaleFattura & Risultato, FontIntest, Brushes.Black, 700 - (Int(TotaleFattura.ToString.Length) * 5) + numdecim, 840)

            ' The three extra amounts are drawn at fixed x positions 100, 250 and 430. Only the
            ' padding suffix matters here: "5,5" prints as "5,50" and "5" as "5,00".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & Risultato, FontIntest, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & Risultato, FontIntest, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    numdecim = 10
                    Risultato = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    numdecim = 20
                    Risultato = "00"
                Else
                    Risultato = ""
                End If
            Else
                numdecim = 0
                Risultato = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & Risultato, FontIntest, Brushes.Black, 430, 840)

            ' Ending the job resets the window to page 1 so the next print starts fresh. NumPagine
            ' uses Int(1 + rows / 20 - 0.01): 45 rows give 3 pages and 40 rows give 2.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0

        Else
            ' Asking for another page leaves ENDC where it is, so the next event's window begins
            ' at the first row not yet printed.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ' After closing the connection, execution falls into errore with Err.Number at 0, so only
        ' the font disposal runs.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        ' The error path closes any open reader and the connection and resets the page window.
        ' NumeroRighe and NumPagine are left unchanged. HasMorePages is not set, so printing
        ' stops. A message is shown and a line with the time, error number and description is
        ' appended to Error.log in the startup folder.
        If Err.Number <> 0 Then
            If dbIntest IsNot Nothing AndAlso Not dbIntest.IsClosed Then dbIntest.Close()
            If dbImmagini IsNot Nothing AndAlso Not dbImmagini.IsClosed Then dbImmagini.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim newline As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(newline, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        ' This disposal runs on both the normal path and the error path.
        FontNome.Dispose()
        FontIntest.Dispose()
        FontIntestGrass.Dispose()
        FontRighe.Dispose()
        FontSoc.Dispose()
        FontInstitution.Dispose()

    End Sub

End Class
