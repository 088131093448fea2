' Prints one page of a DDT each time the PrintPage event fires. Each page gets a background image
' and a sender heading from the first DatiDDT row, with a logo when its file path exists. It also
' gets customer and transport fields from the form's controls and up to 20 rows of DataGridView1.
' STARTC, ENDC, NumPagParziale, NumPagine, RIGHEfatte and NumeroRighe keep their values between
' events: a page that isn't the last moves ENDC on by 20 and asks for another page. The last page
' adds the per-rate taxable, VAT and discount totals and the document totals, then resets that
' state for the next print run. Amounts are right-aligned by guessing five units of width per
' character.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The PrintDocument calls this once per page, and it calls again only while the handler leaves
    ''' HasMorePages True.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the switch to errorHand after the background image, a failing statement is skipped
        ' and execution goes on with the next one, so opening the connection or creating a font
        ' can fail without notice.
        On Error Resume Next

        Dim ComandoSql As New MySql.Data.MySqlClient.MySqlCommand
        ' The connection is closed again at the end of the page and in the cleanup block, so each
        ' page opens it afresh.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ComandoSql.Connection = objConnection
        Dim I1, I3 As Integer
        Dim SpazioCod As String
        Dim InizioDDT As Date
        Dim Font9 As System.Drawing.Font
        Dim Font10 As System.Drawing.Font
        Dim Font11 As System.Drawing.Font
        Dim Font11r As System.Drawing.Font
        Dim Font16 As System.Drawing.Font
        Dim Font8 As System.Drawing.Font
        Dim ComandoSql1 As String
        Dim Dcomando1 As MySqlCommand
        Dim Dlettura1 As MySqlDataReader
        Dim LogoFile As Image
        Dim posdue, IvaEsente, IvaQ4, IvaQ10, IvaQ20 As Double
        Dim ImponibileEsente, ImponibileQ4, ImponibileQ10, ImponibileQ20 As Double
        Dim ScontoEsente, ScontoQ4, ScontoQ10, ScontoQ20 As Double
        Dim TOT, TIva As Double
        Dim TI, TotaleDoc As Object
        Dim ImportoImpEsente As String
        Dim ImportoImpQ4 As String
        Dim ImportoImpQ10 As String
        Dim ImportoImpQ20 As String
        Dim ImportoIVAQ4 As String
        Dim ImportoIvaQ10 As String
        Dim ImportoIvaQ20 As String
        Dim ImportoPosd, ImportoTI, ImportoTO, ImportoTIva As String
        ' Extra horizontal shift added to an amount's x position: 20 when its text already holds
        ' exactly one comma, 0 when ",00" is appended instead.
        Dim deci As Integer
        deci = 0
        'A4 595.22 x 841.89 punti

        Font9 = New System.Drawing.Font("Arial", 8)
        Font10 = New System.Drawing.Font("Arial", 10)
        Font11 = New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        Font11r = New System.Drawing.Font("Arial", 10)
        Font16 = New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        ' Font names don't match sizes: Font9 is 8 point regular and Font8 is 7 point bold.
        Font8 = New System.Drawing.Font("Arial", 7, FontStyle.Bold)

        'Stampa Intestazione Bianco=220  Nero= 1200
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'Stampa Intestazione nominale Fornitore
        '''''''STAMPA LOGO'''''''''''''''''''''''''''
        On Error GoTo errorHand
        ' Only the first row returned is used, and its columns are read by position: 1 to 9 make
        ' up the heading text and 10 holds the logo file path.
        ComandoSql1 = "Select * FROM DatiDDT"
        Dcomando1 = New MySqlCommand(ComandoSql1, objConnection)
        Dlettura1 = Dcomando1.ExecuteReader

        Dlettura1.Read()

        Dim Percorso As String = CStr(Dlettura1(10))
        If IO.File.Exists(Percorso) = True Then

            ' The file stays open while the Image lives, and the cleanup block disposes it.
            LogoFile = Image.FromFile(Percorso)
            e.Graphics.DrawImage(LogoFile, 40, 10, 200, 100)
            Dim Intestazione1 As String = (Dlettura1(1).ToString)

            e.Graphics.DrawString(Intestazione1, Font8, Brushes.Black, 40, 111)
            Intestazione1 = (Dlettura1(2).ToString) & "   N° " & (Dlettura1(3).ToString)
            e.Graphics.DrawString(Intestazione1, Font8, Brushes.Black, 40, 121)
            Intestazione1 = "CAP " & (Dlettura1(4).ToString) & " - " & (Dlettura1(5).ToString) & " - " & (Dlettura1(6).ToString)
            e.Graphics.DrawString(Intestazione1, Font8, Brushes.Black, 40, 131)
            Intestazione1 = "Piva " & (Dlettura1(7).ToString) & " - CF " & (Dlettura1(8).ToString)
            e.Graphics.DrawString(Intestazione1, Font8, Brushes.Black, 40, 141)
            Intestazione1 = "Reg. Sanità N° " & (Dlettura1(9).ToString)
            e.Graphics.DrawString(Intestazione1, Font8, Brushes.Black, 40, 151)

        Else
            Dim Intestazione1 As String = (Dlettura1(1).ToString)

            e.Graphics.DrawString(Intestazione1, Font11, Brushes.Black, 40, 20)
            Intestazione1 = (Dlettura1(2).ToString) & "   N° " & (Dlettura1(3).ToString)
            e.Graphics.DrawString(Intestazione1, Font11, Brushes.Black, 40, 45)
            Intestazione1 = "CAP " & (Dlettura1(4).ToString) & " - " & (Dlettura1(5).ToString) & " - " & (Dlettura1(6).ToString)
            e.Graphics.DrawString(Intestazione1, Font11, Brushes.Black, 40, 70)
            Intestazione1 = "Piva " & (Dlettura1(7).ToString) & " - CF " & (Dlettura1(8).ToString)
            e.Graphics.DrawString(Intestazione1, Font11, Brushes.Black, 40, 95)
            Intestazione1 = "Reg. Sanità N° " & (Dlettura1(9).ToString)
            e.Graphics.DrawString(Intestazione1, Font11, Brushes.Black, 40, 120)
        End If

        ' The reader is closed before anything else, since a MySQL connection allows only one open
        ' reader at a time.
        Dlettura1.Close()
        '''STAMPA INTESTAZIONE CLIENTE''''

        Dim IntestazioneTxt As String = (TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text)
        ' The customer block sits at x 450, with its three lines at y 40, 60 and 80.
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 450, 40)
        IntestazioneTxt = "Via " & (TextBox4.Text & " N° " & TextBox5.Text)
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 450, 60)
        IntestazioneTxt = (TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")")
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 450, 80)

        'Stampa Destinatario se diverso

        IntestazioneTxt = TextBox8.Text
        ' The separate recipient fields share the y 175 line with the document number, date and
        ' page count.
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 505, 175)
        IntestazioneTxt = TextBox9.Text
        e.Graphics.DrawString(IntestazioneTxt, Font9, Brushes.Black, 640, 175)

        '****************PREPARAZIONE STAMPA
        InizioDDT = (GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        IntestazioneTxt = "DDT"
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 40, 175)
        IntestazioneTxt = ComboBox7.Text
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 210, 175)

        ' InizioDDT is a Date converted from the text GIORNO/ComboBox9/ComboBox1, so turning it
        ' back into text here follows the current culture's short date format rather than the text
        ' it came from.
        IntestazioneTxt = InizioDDT
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 280, 175)
        ' Prints as the current page over the total, for example 2/3.
        IntestazioneTxt = CStr(NumPagParziale) & "/" & CStr(NumPagine)
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 375, 175)
        IntestazioneTxt = ("Motivo del DDT : " & TextBox23.Text)
        e.Graphics.DrawString(IntestazioneTxt, Font10, Brushes.Black, 280, 235)
        IntestazioneTxt = ("Vettore : " & TextBox26.Text)
        e.Graphics.DrawString(IntestazioneTxt, Font9, Brushes.Black, 40, 205)
        IntestazioneTxt = ("Porto : " & TextBox25.Text)
        e.Graphics.DrawString(IntestazioneTxt, Font9, Brushes.Black, 280, 205)
        IntestazioneTxt = ("Destinazione : " & TextBox24.Text)
        e.Graphics.DrawString(IntestazioneTxt, Font9, Brushes.Black, 505, 205)
        'TRASPORTO (FISSO AL GIORNO DI EMISSIONE DDT)
        IntestazioneTxt = "Inizio Trasporto : " & DateTimePicker1.Value.Date.Day.ToString & "/" & DateTimePicker1.Value.Date.Month.ToString & "/" & DateTimePicker1.Value.Date.Year.ToString
        ' Day and month have no zero padding, so day 5 of month 3 prints as 5/3/ followed by the
        ' year.
        e.Graphics.DrawString(IntestazioneTxt, Font9, Brushes.Black, 40, 240)
        IntestazioneTxt = "Timbro e Firma"
        e.Graphics.DrawString(IntestazioneTxt, Font9, Brushes.Black, 390, 860)

        ' Each page after the first starts where the previous one ended. With 45 rows and 3 pages:
        ' page 1 covers indexes 0 to 19, page 2 covers 20 to 39, and the last page covers 40 to
        ' 44. This relies on ENDC being 0 before the first page.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe

        Else
            STARTC = ENDC
            ENDC = ENDC + 20


        End If

        For i1 = STARTC To ENDC - 1

            ' RIGHEfatte counts rows already printed. Stopping once it reaches NumeroRighe keeps a
            ' row from being drawn past the end of the grid.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' The y formula takes 500 (20 rows of 25) off for each earlier page, so every page
                ' starts at y 280. Page 2, row 20 gives 280 + 500 − 500 = 280. The x position
                ' moves left by 5 per character of cell 1, roughly right-aligning that text on
                ' 460.
                e.Graphics.DrawString(DataGridView1.Rows(i1).Cells(0).Value & " " & DataGridView1.Rows(i1).Cells(1).Value, Font10, Brushes.Black, 460 - Int(DataGridView1.Rows(i1).Cells(1).Value.ToString.Length) * 5, 280 + i1 * 25 - (NumPagParziale - 1) * 20 * 25)
                ' Cell 2 is drawn at x 40 and cell 3 at x 148, both left-aligned.
                e.Graphics.DrawString(DataGridView1.Rows(i1).Cells(2).Value, Font10, Brushes.Black, 40, 280 + i1 * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(i1).Cells(3).Value, Font10, Brushes.Black, 148, 280 + i1 * 25 - (NumPagParziale - 1) * 20 * 25)

                ' "12,5" splits into two parts (UBound 1), so it prints unchanged at 580 − 20 + 20
                ' = 580. "12" gets ",00" and prints as "12,00" at 580 − 10 = 570. Text with two
                ' commas also gets ",00".
                If UBound(Split(DataGridView1.Rows(i1).Cells(4).Value.ToString, ",")) = 1 Then
                    deci = 20
                    SpazioCod = ""
                Else
                    deci = 0
                    SpazioCod = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i1).Cells(4).Value & SpazioCod, Font10, Brushes.Black, 580 - Int(DataGridView1.Rows(i1).Cells(4).Value.ToString.Length) * 5 + deci, 280 + i1 * 25 - (NumPagParziale - 1) * 20 * 25)
                ' Same comma rule for cell 5, measured from a right edge near 700.
                If UBound(Split(DataGridView1.Rows(i1).Cells(5).Value.ToString, ",")) = 1 Then
                    deci = 20
                    SpazioCod = ""
                Else
                    deci = 0
                    SpazioCod = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i1).Cells(5).Value & SpazioCod, Font10, Brushes.Black, 700 - Int(DataGridView1.Rows(i1).Cells(5).Value.ToString.Length) * 5 + deci, 280 + i1 * 25 - (NumPagParziale - 1) * 20 * 25)
                RIGHEfatte = i1 + 1

            End If

        Next

        ' Totals are drawn only on the last page, after that page's rows.
        If NumPagParziale = NumPagine Then
            'Stampa Calcolo IVA su Esente'
            'SOMMA IMPONIBILE 
            ImponibileEsente = 0
            ImponibileQ4 = 0
            ImponibileQ10 = 0
            ImponibileQ20 = 0
            'SOMMA IVA 
            IvaEsente = 0
            IvaQ4 = 0
            IvaQ10 = 0
            IvaQ20 = 0
            'SOMMA TOTALE
            posdue = 0
            ScontoEsente = 0
            ScontoQ4 = 0
            ScontoQ10 = 0
            ScontoQ20 = 0

            ImportoTI = ""
            ImportoTO = ""
            ' The loop runs over every grid row, not just this page's, because the totals cover
            ' the whole document.
            For i3 = 0 To DataGridView1.RowCount - 1

                ' Cell 6 holds the rate as text, and "0" and "Esente" go into the same exempt
                ' bucket. Text matching no case adds nothing to any taxable or per-rate discount
                ' sum, though posdue still picks up its discount until it is recalculated after
                ' the loop.
                Select Case DataGridView1.Rows(i3).Cells(6).Value.ToString

                    Case "0"
                        ' Cell 5 is the taxable amount and cell 7 the discount, added by late
                        ' binding from the cell values.
                        ImponibileEsente = ImponibileEsente + DataGridView1.Rows(i3).Cells(5).Value
                        ScontoEsente = ScontoEsente + DataGridView1.Rows(i3).Cells(7).Value
                    Case "Esente"
                        ImponibileEsente = ImponibileEsente + DataGridView1.Rows(i3).Cells(5).Value
                        ScontoEsente = ScontoEsente + DataGridView1.Rows(i3).Cells(7).Value
                    Case "4"
                        ImponibileQ4 = ImponibileQ4 + DataGridView1.Rows(i3).Cells(5).Value
                        ScontoQ4 = ScontoQ4 + DataGridView1.Rows(i3).Cells(7).Value
                    Case "10"
                        ImponibileQ10 = ImponibileQ10 + DataGridView1.Rows(i3).Cells(5).Value
                        ScontoQ10 = ScontoQ10 + DataGridView1.Rows(i3).Cells(7).Value
                    Case "20"
                        ImponibileQ20 = ImponibileQ20 + DataGridView1.Rows(i3).Cells(5).Value
                        ScontoQ20 = ScontoQ20 + DataGridView1.Rows(i3).Cells(7).Value
                End Select

                posdue = posdue + DataGridView1.Rows(i3).Cells(7).Value

                ' On the last page ENDC equals NumeroRighe, so the summary is drawn once, at the
                ' final row, when the sums already include every row up to it.
                If i3 = ENDC - 1 Then

                    ' Keeps the text up to one digit after the comma and uses it only to measure
                    ' width for alignment. "1234,56" gives "1234,5". With no comma, the whole text is kept.
                    ImportoImpEsente = If(ImponibileEsente.ToString.IndexOf(",") < 0, ImponibileEsente.ToString, ImponibileEsente.ToString.Substring(0, ImponibileEsente.ToString.IndexOf(",") + 2))

                    ' This comma test reads the Double as text, so it works only when the current
                    ' culture writes decimals with a comma.
                    If UBound(Split(ImponibileEsente, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If
                    ' Summary lines run 22 units apart: exempt at y 873, then 4% at 895, 10% at
                    ' 917 and 20% at 939. Taxable amounts right-align near x 210 and VAT near x
                    ' 300.
                    e.Graphics.DrawString("Esente " & ComboBox6.Text, Font10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(ImponibileEsente & SpazioCod, Font10, Brushes.Black, 210 - Int(ImportoImpEsente.ToString.Length) * 5 + deci, 873)
                    deci = 0
                    ' Exempt VAT is set to zero here, and ",00" is added to its text when drawn,
                    ' giving "0,00".
                    IvaEsente = "0,00"
                    e.Graphics.DrawString(IvaEsente & ",00", Font10, Brushes.Black, 300 - Int(IvaEsente.ToString.Length) * 5 + deci, 873)

                    ImportoImpQ4 = If(ImponibileQ4.ToString.IndexOf(",") < 0, ImponibileQ4.ToString, ImponibileQ4.ToString.Substring(0, ImponibileQ4.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImponibileQ4, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString("4%", Font10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ImponibileQ4 & SpazioCod, Font10, Brushes.Black, 210 - Int(ImportoImpQ4.ToString.Length) * 5 + deci, 895)
                    ' VAT is charged on taxable minus discount, while the printed taxable amount
                    ' is before discount. A taxable sum of 100 with a discount of 10 gives 90 /
                    ' 100 × 4 = 3.6, shown as "3,6" at 300 − 15 + 20 = 305.
                    IvaQ4 = (ImponibileQ4 - ScontoQ4) / 100 * 4
                    ' Rounds to cents with halves going up in size, so 0.125 becomes 0.13.
                    IvaQ4 = Math.Round(IvaQ4, 2, MidpointRounding.AwayFromZero)
                    ImportoIVAQ4 = If(IvaQ4.ToString.IndexOf(",") < 0, IvaQ4.ToString, IvaQ4.ToString.Substring(0, IvaQ4.ToString.IndexOf(",") + 2))
                    If UBound(Split(IvaQ4, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If

                    e.Graphics.DrawString(IvaQ4 & SpazioCod, Font10, Brushes.Black, 300 - Int(ImportoIVAQ4.ToString.Length) * 5 + deci, 895)

                    ImportoImpQ10 = If(ImponibileQ10.ToString.IndexOf(",") < 0, ImponibileQ10.ToString, ImponibileQ10.ToString.Substring(0, ImponibileQ10.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImponibileQ10, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString("10%", Font10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(ImponibileQ10 & SpazioCod, Font10, Brushes.Black, 210 - Int(ImportoImpQ10.ToString.Length) * 5 + deci, 917)
                    ' Same calculation at 10%: a taxable sum of 50 with no discount gives 5, which
                    ' prints as "5,00" with no shift.
                    IvaQ10 = (ImponibileQ10 - ScontoQ10) / 100 * 10
                    IvaQ10 = Math.Round(IvaQ10, 2, MidpointRounding.AwayFromZero)
                    ImportoIvaQ10 = If(IvaQ10.ToString.IndexOf(",") < 0, IvaQ10.ToString, IvaQ10.ToString.Substring(0, IvaQ10.ToString.IndexOf(",") + 2))
                    If UBound(Split(IvaQ10, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString(IvaQ10 & SpazioCod, Font10, Brushes.Black, 300 - Int(ImportoIvaQ10.ToString.Length) * 5 + deci, 917)


                    'ImportoIVA20
                    ImportoImpQ20 = If(ImponibileQ20.ToString.IndexOf(",") < 0, ImponibileQ20.ToString, ImponibileQ20.ToString.Substring(0, ImponibileQ20.ToString.IndexOf(",") + 2))
                    If UBound(Split(ImportoImpQ20, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If
                    e.Graphics.DrawString("20%", Font10, Brushes.Black, 90, 939)

                    e.Graphics.DrawString(ImponibileQ20 & SpazioCod, Font10, Brushes.Black, 210 - Int(ImportoImpQ20.ToString.Length) * 5 + deci, 939)
                    ' Same calculation at 20%, drawn on the y 939 line.
                    IvaQ20 = (ImponibileQ20 - ScontoQ20) / 100 * 20
                    IvaQ20 = Math.Round(IvaQ20, 2, MidpointRounding.AwayFromZero)
                    ImportoIvaQ20 = If(IvaQ20.ToString.IndexOf(",") < 0, IvaQ20.ToString, IvaQ20.ToString.Substring(0, IvaQ20.ToString.IndexOf(",") + 2))
                    If UBound(Split(IvaQ20, ",")) = 1 Then
                        deci = 20
                        SpazioCod = ""
                    Else
                        deci = 0
                        SpazioCod = ",00"
                    End If

                    e.Graphics.DrawString(IvaQ20 & SpazioCod, Font10, Brushes.Black, 300 - Int(ImportoIvaQ20.ToString.Length) * 5 + deci, 939)

                End If

            Next

            ' Replaces the running total from the loop with the sum of the four per-rate
            ' discounts.
            posdue = (ScontoEsente + ScontoQ4 + ScontoQ10 + ScontoQ20)


            ImportoPosd = If(posdue.ToString.IndexOf(",") < 0, posdue.ToString, posdue.ToString.Substring(0, posdue.ToString.IndexOf(",") + 2))
            If UBound(Split(posdue, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If

            ' The discount total is drawn at y 807, right-aligned near x 250.
            e.Graphics.DrawString(posdue & SpazioCod, Font10, Brushes.Black, 250 - Int(ImportoPosd.ToString.Length) * 5 + deci, 807)

            'STAMPA TOTALE IMPONIBILE
            TI = ImponibileEsente + ImponibileQ4 + ImponibileQ10 + ImponibileQ20

            ' TI is an Object holding the Double sum of the four taxable buckets. It is drawn at y
            ' 807, right-aligned near x 90.
            ImportoTI = If(TI.ToString.IndexOf(",") < 0, TI.ToString, TI.ToString.Substring(0, TI.ToString.IndexOf(",") + 2))
            If UBound(Split(TI, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If
            e.Graphics.DrawString(TI & SpazioCod, Font10, Brushes.Black, 90 - Int(ImportoTI.ToString.Length) * 5 + deci, 807)

            'STAMPA TOTALE 

            TOT = ((TI) - posdue + (If(TextBox15.Text.Trim() = "", 0, CDbl(TextBox15.Text)) * 1) + (If(TextBox16.Text.Trim() = "", 0, CDbl(TextBox16.Text)) * 1) + (If(TextBox17.Text.Trim() = "", 0, CDbl(TextBox17.Text)) * 1))

            ' TOT is taxable minus discounts plus the amounts in TextBox15, 16 and 17, with a
            ' blank box counted as 0. For example, 100 − 10 + 5 + 0 + 2 = 97. Non-numeric text in
            ' a box makes CDbl throw, which sends execution to errorHand.
            ImportoTO = If(TOT.ToString.IndexOf(",") < 0, TOT.ToString, TOT.ToString.Substring(0, TOT.ToString.IndexOf(",") + 2))
            If UBound(Split(TOT, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If
            ' TOT is drawn at y 807, right-aligned near x 700.
            e.Graphics.DrawString(TOT & SpazioCod, Font10, Brushes.Black, 700 - Int(TOT.ToString.Length) * 5 + deci, 807)

            'STAMPA TOTALE IVA   B29
            TIva = (IvaEsente + IvaQ4 + IvaQ10 + IvaQ20)

            ' Total VAT is the sum of the four rounded per-rate amounts, drawn at y 840.
            ImportoTIva = If(TIva.ToString.IndexOf(",") < 0, TIva.ToString, TIva.ToString.Substring(0, TIva.ToString.IndexOf(",") + 2))
            If UBound(Split(TIva, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If

            e.Graphics.DrawString(TIva & SpazioCod, Font10, Brushes.Black, 595 - Int(ImportoTIva.ToString.Length) * 5 + deci, 840)

            TotaleDoc = (TOT + TIva)

            ' The printed document total is read from row 0, column 1 of DataGridView3, replacing
            ' the TOT + TIva value set just above.
            TotaleDoc = DataGridView3(1, 0).Value
            If UBound(Split(TotaleDoc, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If

            e.Graphics.DrawString(TotaleDoc & SpazioCod, Font10, Brushes.Black, 700 - Int(TotaleDoc.ToString.Length) * 5 + deci, 840)


            ' The three extra amounts are printed exactly as typed, plus ",00" when there isn't
            ' exactly one comma. They sit at fixed x positions 100, 250 and 430, so they are
            ' left-aligned.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & SpazioCod, Font10, Brushes.Black, 100, 840)
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If


            e.Graphics.DrawString(TextBox16.Text & SpazioCod, Font10, Brushes.Black, 250, 840)
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                deci = 20
                SpazioCod = ""
            Else
                deci = 0
                SpazioCod = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & SpazioCod, Font10, Brushes.Black, 430, 840)
            ' Ends the print job; the lines after it reset the paging state so a new print run,
            ' such as printing after a preview, starts again at page 1 and row 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0

            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' Pages hold 20 rows. The −0.01 keeps an exact multiple from adding a page: 20 rows
            ' give Int(1.99) = 1, 21 rows give Int(2.04) = 2, and 45 rows give Int(3.24) = 3.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0

        Else

            ' Asks for another page; the next call moves the row window on by 20.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If
        ' After this, normal execution runs into the cleanup block, which checks the state again,
        ' so the connection isn't closed twice.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Normal execution also falls through to this label. Err.Number is then 0 and nothing happens.
' After an error, HasMorePages keeps its default of False, so printing stops.
errorHand:
        ' The reader is Nothing if the error came before ExecuteReader, hence the check before
        ' closing it.
        If Dlettura1 IsNot Nothing AndAlso Not Dlettura1.IsClosed Then Dlettura1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Disposing the image frees the logo file that Image.FromFile kept open.
        If LogoFile IsNot Nothing Then LogoFile.Dispose()
        If Font9 IsNot Nothing Then Font9.Dispose()
        If Font10 IsNot Nothing Then Font10.Dispose()
        If Font11 IsNot Nothing Then Font11.Dispose()
        If Font11r IsNot Nothing Then Font11r.Dispose()
        If Font16 IsNot Nothing Then Font16.Dispose()
        If Font8 IsNot Nothing Then Font8.Dispose()
        ' Any nonzero error number counts as True here.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application folder, creating the file if it
            ' doesn't exist. The line holds the date and time, error number, form name and error
            ' description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Marking each key press as handled keeps typed characters out of ComboBox3, so its text
    ''' changes only through selection.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

End Class
