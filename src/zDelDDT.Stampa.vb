' Prints a DDT transport document page by page from this form. A PrintPage handler draws a
' background image and a sender header read from the DatiDDT table. It then draws the recipient
' and document fields from the form's controls and a window of DataGridView1 rows, and on the last
' page a VAT summary and totals. Paging state lives in the shared fields STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe and RIGHEfatte, which the handler advances on each call
' and resets when the last page or an error is reached. A separate handler discards typed keys in
' ComboBox3.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing


Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Called once per page by PrintDocument1, in page order. It relies on the paging fields being
    ''' set before the first page, and it leaves them reset after the last page or after an error so
    ''' the next print starts again from row 0.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the On Error GoTo below, any error, such as a failure to open the connection or a
        ' missing background image, is skipped and drawing carries on.
        On Error Resume Next

        Dim ciclo, app As Integer
        Dim app2, PATHLOGO As String
        Dim cmd1 As New MySqlCommand
        Dim myReaderDDT As MySqlDataReader
        Dim Query As String

        ' Reuses the shared connection, opening it only when it is closed, so the header query
        ' below can run.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd1.Connection = objConnection

        Dim somma As String
        Dim prz
        Dim tot As Double
        app = 0
        Dim minifont8 As New Font("Arial", 8) 'Font testata mini
        Dim minifont10 As New Font("Arial", 10) 'Font riepilogo mini
        Dim font10 As New Font("Arial", 11, FontStyle.Bold) 'Font testata
        Dim font12 As New Font("Arial", 10) 'Font riepilogo
        Dim font15 As New Font("Arial", 16, FontStyle.Bold) 'Font Descrizione Prodotti
        Dim font5 As New Font("Arial", 7, FontStyle.Bold) 'Font Logo


        ' The background form image is drawn first and stretched to 800x1200, so all text after it
        ' is drawn on top.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to L0, which disposes the fonts, resets the paging state
        ' and logs the error.
        On Error GoTo L0
        Query = "Select * FROM DatiDDT"
        Dim myCommandDDT As New MySqlCommand(Query, objConnection)
        myReaderDDT = myCommandDDT.ExecuteReader()
        myReaderDDT.Read()
        ' Only the first DatiDDT row is read, and column 10 holds the logo file path. If the table
        ' is empty, reading the column raises an error and control goes to L0.
        PATHLOGO = myReaderDDT(10)
        If System.IO.File.Exists(PATHLOGO) = True Then
            ' The image is disposed right after drawing, which releases the logo file. The sender
            ' lines are then drawn small under the logo, from y=111 to y=151.
            Dim LogoImg As Image = Image.FromFile(PATHLOGO)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            LogoImg.Dispose()

            app2 = myReaderDDT(1).ToString

            e.Graphics.DrawString(app2, font5, Brushes.Black, 40, 111)
            app2 = myReaderDDT(2).ToString & "   N° " & myReaderDDT(3).ToString
            e.Graphics.DrawString(app2, font5, Brushes.Black, 40, 121)
            app2 = "CAP " & myReaderDDT(4).ToString & " - " & myReaderDDT(5).ToString & " - " & myReaderDDT(6).ToString
            e.Graphics.DrawString(app2, font5, Brushes.Black, 40, 131)
            app2 = "Piva " & myReaderDDT(7).ToString & " - CF " & myReaderDDT(8).ToString
            e.Graphics.DrawString(app2, font5, Brushes.Black, 40, 141)
            app2 = "Reg. Sanità N° " & myReaderDDT(9).ToString
            e.Graphics.DrawString(app2, font5, Brushes.Black, 40, 151)
        Else
            ' When no logo file exists, the same sender fields are drawn in the larger bold font
            ' from the top, at y=20 to y=120.
            app2 = myReaderDDT(1).ToString
            e.Graphics.DrawString(app2, font10, Brushes.Black, 40, 20)
            ''''''''''''''''''''''''''''
            app2 = myReaderDDT(2).ToString & "   N° " & myReaderDDT(3).ToString
            e.Graphics.DrawString(app2, font10, Brushes.Black, 40, 45)
            ''''''''''''''''''''''''''''
            app2 = "CAP " & myReaderDDT(4).ToString & " - " & myReaderDDT(5).ToString & " - " & myReaderDDT(6).ToString
            e.Graphics.DrawString(app2, font10, Brushes.Black, 40, 70)
            'Piva 
            app2 = "Piva " & myReaderDDT(7).ToString & " - CF " & myReaderDDT(8).ToString
            e.Graphics.DrawString(app2, font10, Brushes.Black, 40, 95)
            'REG SANITARIO
            app2 = "Reg. Sanità N° " & myReaderDDT(9).ToString
            e.Graphics.DrawString(app2, font10, Brushes.Black, 40, 120)
        End If
        myReaderDDT.Close()
        ''''''''''''''''''''''''''''''''''''''''''
        app2 = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(app2, font12, Brushes.Black, 450, 40)
        app2 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(app2, font12, Brushes.Black, 450, 60)
        app2 = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(app2, font12, Brushes.Black, 450, 80)
        ''''''''''''''''''''''''''''''''''''''''''
        app2 = TextBox8.Text
        e.Graphics.DrawString(app2, font12, Brushes.Black, 505, 175)
        app2 = TextBox9.Text
        e.Graphics.DrawString(app2, minifont8, Brushes.Black, 640, 175)
        Dim DATAAPPO As DateTime
        ' Builds the document date from the day/month/year text. The implicit string-to-DateTime
        ' conversion follows the current culture.
        DATAAPPO = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        app2 = "DDT"
        e.Graphics.DrawString(app2, font12, Brushes.Black, 40, 175)
        app2 = ComboBox7.Text
        e.Graphics.DrawString(app2, font12, Brushes.Black, 210, 175)
        app2 = DATAAPPO
        e.Graphics.DrawString(app2, font12, Brushes.Black, 280, 175)
        ' Page counter shown as current/total, for example "2/3".
        app2 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(app2, font12, Brushes.Black, 375, 175)
        app2 = "Motivo del DDT : " & TextBox23.Text
        e.Graphics.DrawString(app2, font12, Brushes.Black, 280, 235)
        app2 = "Vettore : " & TextBox26.Text
        e.Graphics.DrawString(app2, minifont8, Brushes.Black, 40, 205)
        app2 = "Porto : " & TextBox25.Text
        e.Graphics.DrawString(app2, minifont8, Brushes.Black, 280, 205)
        app2 = "Destinazione : " & TextBox24.Text
        e.Graphics.DrawString(app2, minifont8, Brushes.Black, 505, 205)
        ' The transport start date is drawn as day/month/year, without leading zeros.
        app2 = "Inizio Trasporto : " & DateTimePicker1.Value.Date.Day.ToString & "/" & DateTimePicker1.Value.Date.Month.ToString & "/" & DateTimePicker1.Value.Date.Year.ToString
        e.Graphics.DrawString(app2, minifont8, Brushes.Black, 40, 240)

        app2 = "Timbro e Firma"
        e.Graphics.DrawString(app2, minifont8, Brushes.Black, 390, 860)

        ' Each page but the last prints the next 20 rows. The last page prints from the previous
        ' end up to NumeroRighe. For example, with 45 rows: page 1 prints 0-19, page 2 prints
        ' 20-39 and page 3 prints 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' The y position is 280 + ciclo*25 - (page-1)*500, so the first row of every page lands at
        ' y=280. For example, row 20 on page 2 gives 280+500-500 = 280.
        For ciclo = STARTC To (ENDC - 1)
            ' Rows are drawn only while the rows done so far are fewer than the total. RIGHEfatte
            ' is advanced to ciclo+1 after each drawn row.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Cells 0 and 1 share one string. Its x is moved 5 units left per character of
                ' cell 1, to keep its right edge roughly aligned.
                e.Graphics.DrawString(DataGridView1.Rows(ciclo).Cells(0).Value & " " & DataGridView1.Rows(ciclo).Cells(1).Value, font12, Brushes.Black, (460 - Int(DataGridView1.Rows(ciclo).Cells(1).Value.ToString.Length) * 5), 280 + ciclo * 25 - (NumPagParziale - 1) * 20 * 25)
                'CodProdotto
                e.Graphics.DrawString(DataGridView1.Rows(ciclo).Cells(2).Value, font12, Brushes.Black, 40, 280 + ciclo * 25 - (NumPagParziale - 1) * 20 * 25)

                'TITOLO
                e.Graphics.DrawString(DataGridView1.Rows(ciclo).Cells(3).Value, font12, Brushes.Black, 148, 280 + ciclo * 25 - (NumPagParziale - 1) * 20 * 25)

                'PrezzoUnitario
                If (UBound(Split(DataGridView1.Rows(ciclo).Cells(4).Value.ToString, ",")) = 1) Then
                    ' A value containing one comma already has decimals: it gets no suffix and is
                    ' moved 20 units right. Otherwise ",00" is appended. For example, "12,5" (4
                    ' characters) goes to 580-20+20 = 580, while "12" is drawn as "12,00" at
                    ' 580-10 = 570.
                    app = 20
                    app2 = ""
                Else
                    app = 0
                    app2 = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(ciclo).Cells(4).Value & app2, font12, Brushes.Black, 580 - Int(DataGridView1.Rows(ciclo).Cells(4).Value.ToString.Length) * 5 + app, 280 + ciclo * 25 - (NumPagParziale - 1) * 20 * 25)
                'PrezzoTotale
                If (UBound(Split(DataGridView1.Rows(ciclo).Cells(5).Value.ToString, ",")) = 1) Then
                    app = 20
                    app2 = ""
                Else
                    app = 0
                    app2 = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(ciclo).Cells(5).Value & app2, font12, Brushes.Black, 700 - Int(DataGridView1.Rows(ciclo).Cells(5).Value.ToString.Length) * 5 + app, 280 + ciclo * 25 - (NumPagParziale - 1) * 20 * 25)

                RIGHEfatte = ciclo + 1
            End If
        Next

        ' The VAT summary and totals are drawn only on the last page.
        If NumPagParziale = NumPagine Then ' OK DIV PER 0
            Dim ESENTE, TOTV10, TOTV20, TOTV4, TOTV0 As Double
            Dim Currency, Currency10, Currency20, Currency4, Subtotale As Double
            Dim IVA4, IVA10, IVA20 As Double
            Dim STAMPA2D As String
            Dim STAMPA2 As String
            Dim STAMPAESENTE2 As String
            TOTV0 = 0
            TOTV4 = 0
            TOTV10 = 0
            TOTV20 = 0
            ESENTE = 0
            IVA4 = 0
            IVA10 = 0
            IVA20 = 0
            Subtotale = 0
            Currency = 0
            Currency4 = 0
            Currency10 = 0
            Currency20 = 0
            STAMPAESENTE2 = ""
            somma = ""
            For i = 0 To DataGridView1.RowCount - 1

                ' Rows are bucketed by the VAT value in column 6. Both "0" and "Esente" go to the
                ' zero-rate bucket. Column 5 adds to the rate's total and column 7 to its Currency
                ' amount. Any other value adds to no bucket.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case "0"
                        TOTV0 += DataGridView1.Rows(i).Cells(5).Value
                        Currency += DataGridView1.Rows(i).Cells(7).Value
                    Case "Esente"
                        TOTV0 += DataGridView1.Rows(i).Cells(5).Value
                        Currency += DataGridView1.Rows(i).Cells(7).Value
                    Case "4"
                        TOTV4 += DataGridView1.Rows(i).Cells(5).Value
                        Currency4 += DataGridView1.Rows(i).Cells(7).Value
                    Case "10"
                        TOTV10 += DataGridView1.Rows(i).Cells(5).Value
                        Currency10 += DataGridView1.Rows(i).Cells(7).Value
                    Case "20"
                        TOTV20 += DataGridView1.Rows(i).Cells(5).Value
                        Currency20 += DataGridView1.Rows(i).Cells(7).Value
                End Select
                Subtotale += DataGridView1.Rows(i).Cells(7).Value

                ' The summary table is drawn when the loop reaches row ENDC-1. On the last page
                ' that is NumeroRighe-1, so the sums include every row up to it.
                If (i = ENDC - 1) Then
                    ' Keeps at most one digit after the comma, for example "12,345" becomes
                    ' "12,3". This string only measures the width for placing the full value at
                    ' 210 - length*5.
                    STAMPAESENTE2 = If(TOTV0.ToString.IndexOf(",") < 0, TOTV0.ToString, TOTV0.ToString.Substring(0, TOTV0.ToString.IndexOf(",") + 2))

                    If (UBound(Split(TOTV0, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If

                    e.Graphics.DrawString("Esente " & ComboBox6.Text, font12, Brushes.Black, 54, 873) ' 1 esente
                    e.Graphics.DrawString(TOTV0 & app2, font12, Brushes.Black, 210 - Int(STAMPAESENTE2.ToString.Length) * 5 + app, 873) '1
                    app = 0

                    ' The exempt line shows a zero VAT amount, and ESENTE carries that zero into
                    ' TOTIVA below.
                    ESENTE = "0,00"
                    e.Graphics.DrawString(ESENTE & ",00", font12, Brushes.Black, 300 - Int(ESENTE.ToString.Length) * 5 + app, 873) '1
                    ''''''''''''''''''''''''''''''
                    STAMPA2 = If(TOTV4.ToString.IndexOf(",") < 0, TOTV4.ToString, TOTV4.ToString.Substring(0, TOTV4.ToString.IndexOf(",") + 2))

                    If (UBound(Split(TOTV4, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If
                    e.Graphics.DrawString("4%", font12, Brushes.Black, 97, 895) ' 4
                    e.Graphics.DrawString(TOTV4 & app2, font12, Brushes.Black, 210 - Int(STAMPA2.ToString.Length) * 5 + app, 895) '4

                    ' VAT is charged on the rate total minus its column-7 amount, then rounded to
                    ' 2 decimals with halves away from zero. For example, TOTV4=150 and
                    ' Currency4=50 give (100/100)*4 = 4.
                    IVA4 = ((TOTV4 - Currency4) / 100) * 4
                    IVA4 = Math.Round(IVA4, 2, MidpointRounding.AwayFromZero)
                    STAMPA2 = If(IVA4.ToString.IndexOf(",") < 0, IVA4.ToString, IVA4.ToString.Substring(0, IVA4.ToString.IndexOf(",") + 2))

                    If (UBound(Split(IVA4, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If
                    e.Graphics.DrawString(IVA4 & app2, font12, Brushes.Black, 300 - Int(STAMPA2.ToString.Length) * 5 + app, 895) '4
                    ''''''''''''''''''''''''''''
                    STAMPA2D = If(TOTV10.ToString.IndexOf(",") < 0, TOTV10.ToString, TOTV10.ToString.Substring(0, TOTV10.ToString.IndexOf(",") + 2))
                    If (UBound(Split(TOTV10, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If
                    e.Graphics.DrawString("10%", font12, Brushes.Black, 90, 917) ' 1
                    e.Graphics.DrawString(TOTV10 & app2, font12, Brushes.Black, 210 - Int(STAMPA2D.ToString.Length) * 5 + app, 917) '1


                    ' Same VAT calculation at 10%: TOTV10=250 and Currency10=50 give (200/100)*10
                    ' = 20.
                    IVA10 = ((TOTV10 - Currency10) / 100) * 10
                    IVA10 = Math.Round(IVA10, 2, MidpointRounding.AwayFromZero)
                    STAMPA2 = If(IVA10.ToString.IndexOf(",") < 0, IVA10.ToString, IVA10.ToString.Substring(0, IVA10.ToString.IndexOf(",") + 2))

                    If (UBound(Split(IVA10, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If
                    e.Graphics.DrawString(IVA10 & app2, font12, Brushes.Black, 300 - Int(STAMPA2.ToString.Length) * 5 + app, 917) '10
                    '^^^^^^^^^^^^^^^^^^^^^^
                    STAMPA2D = If(TOTV20.ToString.IndexOf(",") < 0, TOTV20.ToString, TOTV20.ToString.Substring(0, TOTV20.ToString.IndexOf(",") + 2))
                    If (UBound(Split(STAMPA2D, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If
                    e.Graphics.DrawString("20%", font12, Brushes.Black, 90, 939) ' 1
                    e.Graphics.DrawString(TOTV20 & app2, font12, Brushes.Black, 210 - Int(STAMPA2D.ToString.Length) * 5 + app, 939) '20

                    ' Same VAT calculation at 20%, drawn on the y=939 row of the summary table.
                    IVA20 = ((TOTV20 - Currency20) / 100) * 20
                    IVA20 = Math.Round(IVA20, 2, MidpointRounding.AwayFromZero)
                    STAMPA2 = If(IVA20.ToString.IndexOf(",") < 0, IVA20.ToString, IVA20.ToString.Substring(0, IVA20.ToString.IndexOf(",") + 2))

                    If (UBound(Split(IVA20, ",")) = 1) Then
                        app = 20
                        app2 = ""
                    Else
                        app = 0
                        app2 = ",00"
                    End If
                    e.Graphics.DrawString(IVA20 & app2, font12, Brushes.Black, 300 - Int(STAMPA2.ToString.Length) * 5 + app, 939) '2

                End If
            Next
            ' Subtotale is recomputed here as the sum of the four Currency buckets, so the running
            ' sum kept in the loop is replaced.
            Subtotale = Currency + Currency4 + Currency10 + Currency20

            STAMPA2D = If(Subtotale.ToString.IndexOf(",") < 0, Subtotale.ToString, Subtotale.ToString.Substring(0, Subtotale.ToString.IndexOf(",") + 2))
            If (UBound(Split(Subtotale, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(Subtotale & app2, font12, Brushes.Black, 250 - Int(STAMPA2D.ToString.Length) * 5 + app, 807) '2

            ' prz is the grand total of column 5 over all rate buckets, drawn at the left of the
            ' y=807 line.
            prz = TOTV0 + TOTV4 + TOTV10 + TOTV20
            STAMPAESENTE2 = If(prz.ToString.IndexOf(",") < 0, prz.ToString, prz.ToString.Substring(0, prz.ToString.IndexOf(",") + 2))

            If (UBound(Split(prz, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(prz & app2, font12, Brushes.Black, 90 - Int(STAMPAESENTE2.ToString.Length) * 5 + app, 807) '2
            ''''''
            tot = prz - Subtotale + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            somma = If(tot.ToString.IndexOf(",") < 0, tot.ToString, tot.ToString.Substring(0, tot.ToString.IndexOf(",") + 2))

            If (UBound(Split(tot, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(tot & app2, font12, Brushes.Black, 700 - Int(tot.ToString.Length) * 5 + app, 807) '4

            Dim TOTIVA As Double
            Dim STAMPA As String
            ' Total VAT is the sum of the exempt zero and the three rounded per-rate VAT amounts.
            TOTIVA = ESENTE + IVA4 + IVA10 + IVA20
            STAMPA = If(TOTIVA.ToString.IndexOf(",") < 0, TOTIVA.ToString, TOTIVA.ToString.Substring(0, TOTIVA.ToString.IndexOf(",") + 2))

            If (UBound(Split(TOTIVA, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(TOTIVA & app2, font12, Brushes.Black, 595 - Int(STAMPA.ToString.Length) * 5 + app, 840) '4

            Dim TOTDOCUMENTO
            TOTDOCUMENTO = tot + TOTIVA

            ' The document total printed is taken from DataGridView3, column 1 of row 0.
            TOTDOCUMENTO = DataGridView3.Item(1, 0).Value

            If (UBound(Split(TOTDOCUMENTO, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(TOTDOCUMENTO & app2, font12, Brushes.Black, 700 - Int(TOTDOCUMENTO.ToString.Length) * 5 + app, 840) '4



            ' The three extra amounts are drawn at fixed x positions of 100, 250 and 430. The
            ' comma check here only decides whether ",00" is appended.
            If (UBound(Split(TextBox15.Text, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & app2, font12, Brushes.Black, 100, 840) '4
            If (UBound(Split(TextBox16.Text, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & app2, font12, Brushes.Black, 250, 840) '4
            If (UBound(Split(TextBox17.Text, ",")) = 1) Then
                app = 20
                app2 = ""
            Else
                app = 0
                app2 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & app2, font12, Brushes.Black, 430, 840) '4

            ' Ends the job and resets the paging state for the next print. NumPagine = Int(1 +
            ' rows/20 - 0.01), so 20 rows give Int(1.99) = 1 page and 21 rows give Int(2.04) = 2
            ' pages.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = (DataGridView1.Rows.Count)
            NumPagine = (Int(1 + (((DataGridView1.Rows.Count) / 20) - 0.01)))
            RIGHEfatte = 0
        Else


            ' Requests another page. The next call continues from the ENDC reached on this page.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If
        ''''''''''''''''''
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Reached both after normal completion and on an error. The fonts are disposed either way.
L0:
        minifont8.Dispose()
        minifont10.Dispose()
        font10.Dispose()
        font12.Dispose()
        font15.Dispose()
        font5.Dispose()
        ' On the error path, the reader and connection are closed and the paging state is reset as
        ' after a finished job. The user is shown a message and a line is appended to Error.log in
        ' the application's startup folder.
        If Err.Number <> 0 Then
            If myReaderDDT IsNot Nothing AndAlso Not myReaderDDT.IsClosed Then myReaderDDT.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = (DataGridView1.Rows.Count)
            NumPagine = (Int(1 + (((DataGridView1.Rows.Count) / 20) - 0.01)))
            RIGHEfatte = 0
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(Path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub



    ''' <summary>
    ''' Marks every key press as handled, so text cannot be typed into ComboBox3.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

End Class
