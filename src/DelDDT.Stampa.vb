' Prints the DDT held on the form. Button7_Click counts the grid rows, works out how many 20-row
' pages are needed and opens a fresh print preview on PrintDocument1. The preview then calls the
' PrintPage handler once for each page. Each call draws the background image, the sender header
' from the first DatiDDT record, the recipient and transport fields from the form's controls, and
' the next slice of DataGridView1 rows; only the last page adds the per-rate summary and the
' document totals. The form-level counters NumPagine, NumeroRighe, STARTC, ENDC, NumPagParziale
' and RIGHEfatte carry the position from one page call to the next, and they are reset after the
' last page or after an error.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class DelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the page count and row count that the PrintPage handler relies on, then opens a new
    ''' preview so every preview starts from the current grid contents.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' An empty grid still gets one page, so the header and the totals area are printed.
        If DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Subtracting 0.01 before truncating keeps an exact multiple of 20 from adding a page:
            ' 20 rows give Int(1 + 1 - 0.01) = 1, 21 rows give Int(1 + 1.05 - 0.01) = 2, and 40
            ' rows give 2.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
        End If
        ' Any previous preview dialog is disposed before it is replaced, so repeated clicks don't
        ' pile up dialogs.
        If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
        PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        ' The printer name comes from TextBox8 on the Principale form; when that box is empty, the
        ' document keeps its current printer.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Draws one page per call. STARTC and ENDC choose which grid rows go on this page, and setting
    ''' HasMorePages to True makes the print system call the handler again for the next page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler is switched below, errors are skipped, so a failed connection open or
        ' background draw does not stop the page.
        On Error Resume Next
        Dim NETTO As Double
        Dim DataDDT As Date
        Dim cmdRead As New System.Data.OleDb.OleDbCommand
        Dim DecimaliSpazio As Integer
        Dim Controllo As String
        ' Each page call opens the shared connection if it is closed, and the end of the handler
        ' closes it again.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmdRead.Connection = objConnection
        DecimaliSpazio = 0
        Dim RigaFont As New Font("Arial", 8)
        Dim RigaFontS As New Font("Arial", 10)
        Dim Rigagrande As New Font("Arial", 11, FontStyle.Bold)
        Dim TitoloSotto As New Font("Arial", 10)
        Dim Rigapiccola As New Font("Arial", 16, FontStyle.Bold)
        Dim RigaFontN As New Font("Arial", 7, FontStyle.Bold)
        ' The background is drawn first at a fixed 800 by 1200 size, so every later string sits on
        ' top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error jumps to L0. That skips the rest of the page and the HasMorePages
        ' setting, so printing ends after this page.
        On Error GoTo L0
        ' Only the first DatiDDT record is read. Column 10 holds the logo file path and columns 1
        ' to 9 hold the header text.
        Dim SQL As String = "Select * FROM DatiDDT"
        Dim com As New OleDb.OleDbCommand(SQL, objConnection)
        Dim reader As OleDb.OleDbDataReader = com.ExecuteReader()
        Dim Logo As String
        reader.Read()
        Logo = reader(10)
        Dim Righe As String
        Dim i As Integer

        Dim Esenti1 As Double
        Dim Esenti10 As Double
        Dim Resto10 As String
        Dim Esenti20 As Double
        Dim Resto20E As String
        Dim Esenti13 As Double
        Dim Esenti5 As String
        Dim ESE22 As Double
        Dim Resto As String
        Dim Spese5 As Double
        Dim Resto5 As String
        Dim Spese20 As Double
        Dim Resto20 As String
        Dim Spese13 As Double
        Dim Resto4 As String
        Dim TotaleDocumento As Object
        Dim SpeseT As Object
        Dim TotaleNetto As String
        Dim TotaleSpeseF As String
        Dim Esenti22 As Double
        Dim ESE As String
        Dim Pagato As Double
        Dim Spese0 As Double
        Dim Spese10 As Double
        Dim Spese As Double
        Dim Spese22 As Double
        Dim TotaleSpese As String

        ' When the logo file exists, the header goes under it in 7pt bold at y 111 to 151.
        ' Otherwise the header starts at y 20 in 11pt bold with 25-unit spacing.
        If System.IO.File.Exists(Logo) Then
            Dim LogoImg As Image = Image.FromFile(Logo)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            ' Disposing the image right after drawing releases the file that Image.FromFile keeps
            ' open.
            LogoImg.Dispose()
            Righe = reader(1).ToString
            e.Graphics.DrawString(Righe, RigaFontN, Brushes.Black, 40, 111)
            Righe = reader(2).ToString + "   N° " + reader(3).ToString
            e.Graphics.DrawString(Righe, RigaFontN, Brushes.Black, 40, 121)
            Righe = "CAP " + reader(4).ToString + " - " + reader(5).ToString + " - " + reader(6).ToString
            e.Graphics.DrawString(Righe, RigaFontN, Brushes.Black, 40, 131)
            Righe = "Piva " + reader(7).ToString + " - CF " + reader(8).ToString
            e.Graphics.DrawString(Righe, RigaFontN, Brushes.Black, 40, 141)
            Righe = reader(9).ToString
            e.Graphics.DrawString(Righe, RigaFontN, Brushes.Black, 40, 151)
        Else
            Righe = reader(1).ToString
            e.Graphics.DrawString(Righe, Rigagrande, Brushes.Black, 40, 20)
            Righe = reader(2).ToString + "   N° " + reader(3).ToString
            e.Graphics.DrawString(Righe, Rigagrande, Brushes.Black, 40, 45)
            Righe = "CAP " + reader(4).ToString + " - " + reader(5).ToString + " - " + reader(6).ToString
            e.Graphics.DrawString(Righe, Rigagrande, Brushes.Black, 40, 70)
            Righe = "Piva " + reader(7).ToString + " - CF " + reader(8).ToString
            e.Graphics.DrawString(Righe, Rigagrande, Brushes.Black, 40, 95)
            Righe = reader(9).ToString
            e.Graphics.DrawString(Righe, Rigagrande, Brushes.Black, 40, 120)
        End If

        ' The reader is closed here, before the form fields are drawn, so the connection is not
        ' held by an open reader for the rest of the page.
        reader.Close()

        ' The recipient block is drawn at x 450, in rows 20 units apart.
        Righe = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 450, 40)
        Righe = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 450, 60)
        Righe = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 450, 80)


        Righe = TextBox8.Text
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 505, 175)

        Righe = TextBox9.Text
        e.Graphics.DrawString(Righe, RigaFont, Brushes.Black, 640, 175)

        ' The day/month/year text is converted to a Date implicitly. The result follows the
        ' current culture's date order, and text that is not a date raises an error that jumps to
        ' L0.
        DataDDT = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        Righe = "DDT"
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 40, 175)

        Righe = ComboBox7.Text
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 210, 175)

        Righe = DataDDT
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 280, 175)


        ' Prints the page as "current/total", for example "2/3".
        Righe = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 375, 175)

        Righe = "Motivo del DDT : " + TextBox23.Text
        e.Graphics.DrawString(Righe, TitoloSotto, Brushes.Black, 280, 235)

        Righe = "Vettore : " + TextBox26.Text
        e.Graphics.DrawString(Righe, RigaFont, Brushes.Black, 40, 205)

        Righe = "Porto : " + TextBox25.Text
        e.Graphics.DrawString(Righe, RigaFont, Brushes.Black, 280, 205)

        Righe = "Destinazione : " + TextBox24.Text
        e.Graphics.DrawString(Righe, RigaFont, Brushes.Black, 505, 205)

        ' The transport start date is built from its parts without leading zeros, so day 5 of
        ' month 3 prints as "5/3/" followed by the year.
        Righe = "Inizio Trasporto : " + DateTimePicker1.Value.Date.Day.ToString + "/" + DateTimePicker1.Value.Date.Month.ToString + "/" + DateTimePicker1.Value.Date.Year.ToString
        e.Graphics.DrawString(Righe, RigaFont, Brushes.Black, 40, 240)

        ' Each page starts where the previous one ended. Pages before the last take the next 20
        ' rows, and the last page runs to NumeroRighe. With 45 rows and ENDC starting at 0: page 1
        ' covers rows 0 to 19, page 2 covers 20 to 39, and page 3 covers 40 to 44.
        If NumPagParziale = NumPagine Then ' attivare se l'ultima pagina e stampata con questa
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC  ' scheda percui stampa la successiva
            ENDC = ENDC + 20
        End If

        ' Rows are 25 units apart. Subtracting (page - 1) * 500 puts the first row of every page
        ' back at y 280; for example, row 20 on page 2 lands at 280 + 500 - 500 = 280.
        For i = STARTC To ENDC - 1
            'Linea x spazzare le variabili di ogni riga del datagrid e stamparlo
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Subtracting 5 units per character roughly right-aligns the text on x 460; for
                ' example, a two-character value starts at 450.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, TitoloSotto, Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, TitoloSotto, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, TitoloSotto, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Text with exactly one comma, such as "12,5", is printed as it is and moved 20
                ' units right. Any other text, such as "12", gets ",00" appended and prints as
                ' "12,00". Every amount below goes through the same check.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    DecimaliSpazio = 20
                    Controllo = ""
                Else
                    DecimaliSpazio = 0
                    Controllo = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & Controllo, TitoloSotto, Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + DecimaliSpazio, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Column 5 gets the same decimal check and is right-aligned near x 700.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    DecimaliSpazio = 20
                    Controllo = ""
                Else
                    DecimaliSpazio = 0
                    Controllo = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & Controllo, TitoloSotto, Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + DecimaliSpazio, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                RIGHEfatte = i + 1
            End If ' e.g. con queste parentesi stampa le righe successive senza rifare quello sopra 
        Next

        ' Only the last page computes and prints the totals, and it uses every grid row, not just
        ' the rows on this page.
        If NumPagParziale = NumPagine Then

            ' All accumulators start at zero, because totals from an earlier print must not carry
            ' over.
            ESE22 = 0
            Spese13 = 0
            Spese5 = 0
            Spese20 = 0
            Esenti1 = 0
            Esenti13 = 0
            Esenti10 = 0
            Esenti20 = 0
            Pagato = 0
            Spese0 = 0
            Spese22 = 0
            Spese10 = 0
            Spese = 0
            TotaleSpeseF = ""
            TotaleNetto = ""
            For K As Integer = 0 To (DataGridView1.RowCount - 1)
                ' variabili messe perche' possa dare esente fuori dal campo immagine spese
                Select Case DataGridView1.Rows(K).Cells(6).Value.ToString
                    Case "0"
                        ESE22 = ESE22 + DataGridView1.Rows(K).Cells(5).Value
                        Spese0 = Spese0 + DataGridView1.Rows(K).Cells(7).Value
                    Case "4"
                        Spese13 = Spese13 + DataGridView1.Rows(K).Cells(5).Value
                        Spese22 = Spese22 + DataGridView1.Rows(K).Cells(7).Value
                    Case "10"
                        Spese5 = Spese5 + DataGridView1.Rows(K).Cells(5).Value
                        Spese10 = Spese10 + DataGridView1.Rows(K).Cells(7).Value
                    Case "20"
                        Spese20 = Spese20 + DataGridView1.Rows(K).Cells(5).Value
                        Spese = Spese + DataGridView1.Rows(K).Cells(7).Value
                End Select
                ' This running sum over every row is replaced after the loop by the sum of the
                ' four column-7 buckets.
                Pagato = Pagato + DataGridView1.Rows(K).Cells(7).Value
                ' On the last page ENDC equals the row count, so K = ENDC - 1 is the final row.
                ' The summary is therefore drawn once, after all buckets are complete.
                If K = ENDC - 1 Then
                    ' This text is only used to measure width for positioning. It runs up to one
                    ' digit after the comma, e.g. "1234,56" gives "1234,5". With no comma, the whole text is kept.
                    Resto = If(ESE22.ToString.IndexOf(",") < 0, ESE22.ToString, ESE22.ToString.Substring(0, ESE22.ToString.IndexOf(",") + 2))
                    If UBound(Split(ESE22, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    ' The exempt line is drawn at y 873. Its tax column is fixed at zero and is
                    ' printed with ",00" appended.
                    e.Graphics.DrawString("Esente " & ComboBox6.Text, TitoloSotto, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(ESE22 & Controllo, TitoloSotto, Brushes.Black, 210 - Int(Resto.ToString.Length) * 5 + DecimaliSpazio, 873)
                    DecimaliSpazio = 0
                    Esenti1 = "0,00"
                    e.Graphics.DrawString(Esenti1 & ",00", TitoloSotto, Brushes.Black, 300 - Int(Esenti1.ToString.Length) * 5 + DecimaliSpazio, 873)

                    '4% Spese
                    Resto4 = If(Spese13.ToString.IndexOf(",") < 0, Spese13.ToString, Spese13.ToString.Substring(0, Spese13.ToString.IndexOf(",") + 2))
                    If UBound(Split(Spese13, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    e.Graphics.DrawString("4%", TitoloSotto, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(Spese13 & Controllo, TitoloSotto, Brushes.Black, 210 - Int(Resto4.ToString.Length) * 5 + DecimaliSpazio, 895)

                    ' The 4% tax is the column-5 bucket minus the column-7 bucket, times 4/100,
                    ' rounded to two decimals away from zero. For example, 150 and 50 give 100 * 4
                    ' / 100 = 4, printed as "4,00".
                    Esenti13 = (Spese13 - Spese22) / 100 * 4
                    Esenti13 = Math.Round(Esenti13, 2, MidpointRounding.AwayFromZero)
                    Esenti5 = If(Esenti13.ToString.IndexOf(",") < 0, Esenti13.ToString, Esenti13.ToString.Substring(0, Esenti13.ToString.IndexOf(",") + 2))
                    If UBound(Split(Esenti13, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    e.Graphics.DrawString(Esenti13 & Controllo, TitoloSotto, Brushes.Black, 300 - Int(Esenti5.ToString.Length) * 5 + DecimaliSpazio, 895)

                    '10% Spese
                    Resto5 = If(Spese5.ToString.IndexOf(",") < 0, Spese5.ToString, Spese5.ToString.Substring(0, Spese5.ToString.IndexOf(",") + 2))
                    If UBound(Split(Spese5, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    e.Graphics.DrawString("10%", TitoloSotto, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(Spese5 & Controllo, TitoloSotto, Brushes.Black, 210 - Int(Resto5.ToString.Length) * 5 + DecimaliSpazio, 917)

                    ' The 10% tax works the same way; for example, 200 and 50 give 150 * 10 / 100
                    ' = 15.
                    Esenti10 = (Spese5 - Spese10) / 100 * 10
                    Esenti10 = Math.Round(Esenti10, 2, MidpointRounding.AwayFromZero)
                    Resto10 = If(Esenti10.ToString.IndexOf(",") < 0, Esenti10.ToString, Esenti10.ToString.Substring(0, Esenti10.ToString.IndexOf(",") + 2))
                    If UBound(Split(Esenti10, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    e.Graphics.DrawString(Esenti10 & Controllo, TitoloSotto, Brushes.Black, 300 - Int(Resto10.ToString.Length) * 5 + DecimaliSpazio, 917)

                    '20% Spese
                    Resto20 = If(Spese20.ToString.IndexOf(",") < 0, Spese20.ToString, Spese20.ToString.Substring(0, Spese20.ToString.IndexOf(",") + 2))
                    ' Checking the shortened text gives the same result as checking Spese20,
                    ' because the shortening keeps the comma.
                    If UBound(Split(Resto20, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    e.Graphics.DrawString("20%", TitoloSotto, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(Spese20 & Controllo, TitoloSotto, Brushes.Black, 210 - Int(Resto20.ToString.Length) * 5 + DecimaliSpazio, 939)

                    ' The 20% tax works the same way; for example, 100 and 0 give 20.
                    Esenti20 = (Spese20 - Spese) / 100 * 20
                    Esenti20 = Math.Round(Esenti20, 2, MidpointRounding.AwayFromZero)
                    Resto20E = If(Esenti20.ToString.IndexOf(",") < 0, Esenti20.ToString, Esenti20.ToString.Substring(0, Esenti20.ToString.IndexOf(",") + 2))
                    If UBound(Split(Esenti20, ",")) = 1 Then
                        DecimaliSpazio = 20
                        Controllo = ""
                    Else
                        DecimaliSpazio = 0
                        Controllo = ",00"
                    End If
                    e.Graphics.DrawString(Esenti20 & Controllo, TitoloSotto, Brushes.Black, 300 - Int(Resto20E.ToString.Length) * 5 + DecimaliSpazio, 939)
                End If
            Next
            ' Pagato becomes the sum of the four column-7 buckets and is printed at y 807,
            ' right-aligned near x 250.
            Pagato = Spese0 + Spese22 + Spese10 + Spese
            TotaleSpese = If(Pagato.ToString.IndexOf(",") < 0, Pagato.ToString, Pagato.ToString.Substring(0, Pagato.ToString.IndexOf(",") + 2))
            If UBound(Split(Pagato, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(Pagato & Controllo, TitoloSotto, Brushes.Black, 250 - Int(TotaleSpese.ToString.Length) * 5 + DecimaliSpazio, 807)

            ' SpeseT is the sum of the four column-5 buckets and is printed at y 807,
            ' right-aligned near x 90.
            SpeseT = ESE22 + Spese13 + Spese5 + Spese20
            TotaleSpeseF = If(SpeseT.ToString.IndexOf(",") < 0, SpeseT.ToString, SpeseT.ToString.Substring(0, SpeseT.ToString.IndexOf(",") + 2))
            If UBound(Split(SpeseT, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(SpeseT & Controllo, TitoloSotto, Brushes.Black, 90 - Int(TotaleSpeseF.ToString.Length) * 5 + DecimaliSpazio, 807)


            ' Multiplying by 1 turns the extra-charge text boxes into numbers.
            ' Non-numeric text raises an error, which jumps to L0 and leaves the totals unprinted.
            NETTO = SpeseT - Pagato + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' For positioning, NETTO uses the length of its full text, not of the shortened text.
            ' For example, SpeseT 500, Pagato 50, TextBox15 holding 10 and the other two boxes
            ' empty give 460.
            TotaleNetto = If(NETTO.ToString.IndexOf(",") < 0, NETTO.ToString, NETTO.ToString.Substring(0, NETTO.ToString.IndexOf(",") + 2))
            If UBound(Split(NETTO, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(NETTO & Controllo, TitoloSotto, Brushes.Black, 700 - Int(NETTO.ToString.Length) * 5 + DecimaliSpazio, 807)

            ' The total tax adds the four tax amounts and is printed at y 840, right-aligned near
            ' x 595.
            Esenti22 = Esenti1 + Esenti13 + Esenti10 + Esenti20
            ESE = If(Esenti22.ToString.IndexOf(",") < 0, Esenti22.ToString, Esenti22.ToString.Substring(0, Esenti22.ToString.IndexOf(",") + 2))
            If UBound(Split(Esenti22, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(Esenti22 & Controllo, TitoloSotto, Brushes.Black, 595 - Int(ESE.ToString.Length) * 5 + DecimaliSpazio, 840)

            ' The document total is not computed here: it is read from the second column of the
            ' first row of DataGridView3. If that row is missing, an error jumps to L0.
            TotaleDocumento = DataGridView3.Item(1, 0).Value
            If UBound(Split(TotaleDocumento, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(TotaleDocumento & Controllo, TitoloSotto, Brushes.Black, 700 - Int(TotaleDocumento.ToString.Length) * 5 + DecimaliSpazio, 840)


            ' The three extra-charge boxes are printed as typed, at fixed x positions 100, 250 and
            ' 430, with ",00" appended unless the text holds exactly one comma.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Controllo, TitoloSotto, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Controllo, TitoloSotto, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                DecimaliSpazio = 20
                Controllo = ""
            Else
                DecimaliSpazio = 0
                Controllo = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Controllo, TitoloSotto, Brushes.Black, 430, 840)

            ' Ends the print job after this page.
            e.HasMorePages = False

            ' Resetting the counters lets the next run start from row 0 on page 1, for example
            ' when the preview renders the pages again for printing.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Asks for one more call and moves the page counter on, so the next call takes the
            ' following 20-row slice.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed here when the page finishes without error, and below on an error.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
L0:
        ' Both the normal path and the error path reach this point, so the fonts are always
        ' released here.
        RigaFont.Dispose()
        RigaFontS.Dispose()
        Rigagrande.Dispose()
        TitoloSotto.Dispose()
        Rigapiccola.Dispose()
        RigaFontN.Dispose()
        ' A nonzero Err.Number marks the error path. The page is abandoned, and the reader and
        ' connection are closed if they are still open.
        If Err.Number <> 0 Then
            ' The reader can be Nothing if the error happened before ExecuteReader returned.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            ' This is the same reset as after the last page, so a new print after an error starts
            ' again at page 1.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPath As String = Application.StartupPath & "\Error.log"
            ' Appends one line to Error.log in the application's startup folder, holding the time,
            ' Err.Number, Err.Erl, the form name and Err.Description.
            System.IO.File.AppendAllText(sPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Each key press is marked as handled, so typed characters never reach the combo box's text.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' ComboBox2 gets the same treatment: typed characters are discarded.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

End Class
