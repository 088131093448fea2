' Prints a transport document (DDT) one page at a time and handles a few input events on the same
' form. The PrintPage handler draws a background image, then a company header read from the first
' row of the DatiDDT table, then the recipient and document fields from the form's text boxes,
' then a slice of DataGridView1 rows, and on the last page the per-rate summary and the totals.
' Pagination lives in form fields (STARTC, ENDC, NumeroRighe, NumPagine, RIGHEfatte,
' NumPagParziale) that carry over between PrintPage calls, and the last page resets them so a
' reprint starts from row 0. The combo and checkbox handlers block typing and reload customer data
' through riempidaticlienti.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class InsDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Data Source is read from Principale.TextBox5 once, when the form's fields are
    ''' initialized, so a path typed there later does not change this connection.
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' These values survive between PrintPage calls: STARTC and ENDC bound the half-open row range
    ''' of the current page, NumeroRighe and NumPagine are the row and page counts, and RIGHEfatte
    ''' counts the rows already drawn.
    ''' </summary>
    Dim NumeroRighe, STARTC, ENDC, NumPagine, RIGHEfatte As Integer
    Dim CLIENTE() As Integer

    ''' <summary>
    ''' Text boxes whose contents are drawn on the page: 20/19/21 form the recipient name line, 4/5
    ''' the street and number, 7/3/22 the city line, 8 the type, 9 the date, 1/2 the number, and
    ''' 15/16/17 amounts that are added to the taxable total. DataGridView1 holds the item rows and
    ''' DataGridView3 the document total.
    ''' </summary>
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button


    ''' <summary>
    ''' Runs once per printed page. The pages form one sequence driven by e.HasMorePages, and the
    ''' page slice is chosen from fields left by the previous call, so this handler must not be
    ''' called out of order.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Errors from opening the connection, creating the fonts and drawing the background are
        ' ignored until the error mode switches to the errore label below.
        On Error Resume Next

        Dim CARATTERI As Integer
        Dim PIVIR As String

        Dim objCommand As New OleDbCommand
        Dim fontcarac7, fontcarac10, fontcarac11, fontcarac9, fontcapotit, fontcapotit2 As Font
        Dim logoditta As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection
        CARATTERI = 0

        fontcarac7 = New Font("Arial", 8)
        fontcarac10 = New Font("Arial", 10)
        fontcarac11 = New Font("Arial", 11, FontStyle.Bold)
        fontcarac9 = New Font("Arial", 10)
        fontcapotit = New Font("Arial", 16, FontStyle.Bold)
        fontcapotit2 = New Font("Arial", 7, FontStyle.Bold)

        ' The image from ArcImg.PictureBox1 fills the page at 800x1200 and serves as the form
        ' background, so it is drawn first and everything else goes on top.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        On Error GoTo errore

        ' Only the first row of DatiDDT is read: column 10 holds the logo file path and columns 1
        ' to 9 the company details. If the table is empty, Read returns False, the next index
        ' throws, and control jumps to errore.
        Dim StringaMysql As String = "Select * FROM DatiDDT"

        Dim Command As OleDb.OleDbCommand = New OleDb.OleDbCommand(StringaMysql, objConnection)
        Dim objdatareader4 As OleDb.OleDbDataReader = Command.ExecuteReader()
        Dim linea As String
        objdatareader4.Read()
        logoditta = objdatareader4(10).ToString

        ' With a logo the header is drawn in 7pt bold under the image, at y 111 to 151 in steps of
        ' 10. Without one it is drawn in 11pt bold from y 20 in steps of 25. The image is disposed
        ' right after drawing so the file is not held open.
        If System.IO.File.Exists(logoditta) Then
            Dim imglogo As Image = Image.FromFile(logoditta)
            e.Graphics.DrawImage(imglogo, 40, 10, 200, 100)
            imglogo.Dispose()

            linea = objdatareader4(1).ToString 'NOME ATTIVITA
            e.Graphics.DrawString(linea, fontcapotit2, System.Drawing.Brushes.Black, 40, 111)
            linea = objdatareader4(2).ToString + "   N° " + objdatareader4(3).ToString
            e.Graphics.DrawString(linea, fontcapotit2, System.Drawing.Brushes.Black, 40, 121)
            linea = "CAP " + objdatareader4(4).ToString + " - " + objdatareader4(5).ToString + " - " + objdatareader4(6).ToString
            e.Graphics.DrawString(linea, fontcapotit2, System.Drawing.Brushes.Black, 40, 131)
            linea = "Piva " + objdatareader4(7).ToString + " - CF " + objdatareader4(8).ToString
            e.Graphics.DrawString(linea, fontcapotit2, System.Drawing.Brushes.Black, 40, 141)
            linea = objdatareader4(9).ToString
            e.Graphics.DrawString(linea, fontcapotit2, System.Drawing.Brushes.Black, 40, 151)
        Else

            linea = objdatareader4(1).ToString 'NOME ATTIVITA
            e.Graphics.DrawString(linea, fontcarac11, System.Drawing.Brushes.Black, 40, 20)
            linea = objdatareader4(2).ToString + "   N° " + objdatareader4(3).ToString
            e.Graphics.DrawString(linea, fontcarac11, System.Drawing.Brushes.Black, 40, 45)
            linea = "CAP " + objdatareader4(4).ToString + " - " + objdatareader4(5).ToString + " - " + objdatareader4(6).ToString
            e.Graphics.DrawString(linea, fontcarac11, System.Drawing.Brushes.Black, 40, 70)
            linea = "Piva " + objdatareader4(7).ToString + " - CF " + objdatareader4(8).ToString
            e.Graphics.DrawString(linea, fontcarac11, System.Drawing.Brushes.Black, 40, 95)
            linea = objdatareader4(9).ToString
            e.Graphics.DrawString(linea, fontcarac11, System.Drawing.Brushes.Black, 40, 120)
        End If

        ' The header values have all been copied into drawn strings, so the reader can be closed
        ' before the form fields are drawn.
        objdatareader4.Close()

        ' The recipient block sits at x 450, one line every 20 units from y 40.
        linea = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 450, 40)
        linea = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 450, 60)
        linea = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 450, 80)

        'TIPO DDT
        linea = TextBox8.Text
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 505, 175)

        'Data DDT
        linea = TextBox9.Text
        e.Graphics.DrawString(linea, fontcarac7, System.Drawing.Brushes.Black, 640, 175)

        'Numero DDT
        linea = "DDT"
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 40, 175)

        linea = TextBox1.Text
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 210, 175)
        linea = TextBox2.Text
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 280, 175)

        'NUMERO DI PAGINA
        linea = NumPagParziale & "/" & NumPagine
        ' Prints the current page over the total, e.g. "2/3".
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 375, 175)

        'MOTIVO
        linea = "Motivo del DDT : " + TextBox23.Text
        e.Graphics.DrawString(linea, fontcarac10, System.Drawing.Brushes.Black, 280, 235)


        'VETTORE
        linea = "Vettore : " + TextBox26.Text
        e.Graphics.DrawString(linea, fontcarac7, System.Drawing.Brushes.Black, 40, 205)

        'PORTO
        linea = "Porto : " + TextBox25.Text
        e.Graphics.DrawString(linea, fontcarac7, System.Drawing.Brushes.Black, 280, 205)

        'DESTINAZIONE
        linea = "Destinazione : " + TextBox24.Text


        e.Graphics.DrawString(linea, fontcarac7, System.Drawing.Brushes.Black, 505, 205)


        'DATA INIZIO TRASPORTO
        linea = "Inizio Trasporto : " + DateTimePicker1.Value.Date.Day.ToString + "/" + DateTimePicker1.Value.Date.Month.ToString + "/" + DateTimePicker1.Value.Date.Year.ToString
        ' Day, month and year are joined without zero padding, so day 5 of month 3 prints as
        ' "5/3/" followed by the year.
        e.Graphics.DrawString(linea, fontcarac7, System.Drawing.Brushes.Black, 40, 240)

        'Scrive qui il numero della riga dove deve ARRIVARE il codice del cliente


        If NumPagParziale = NumPagine Then
            ' Each page starts where the previous one ended. A page that is not the last gets 20
            ' rows, and the last page runs to NumeroRighe. With 45 rows and 3 pages the ranges are
            ' 0 to 19, 20 to 39 and 40 to 44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC += 20
        End If

        'Scrive il n. della riga dove parte il codice cliente 
        'Scrive il codice cliente grazie a quel + che permette di fare andare le righe in crescita
        'E il nome grazie alla lunghezza
        For i As Integer = STARTC To ENDC - 1


            ' RIGHEfatte only grows and is reset to 0 after the last page, so this check stops
            ' drawing once every counted row has been printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then


                ' y = 280 + i*25 - (page-1)*500 puts each row on the current page: row 23 on page
                ' 2 gives 280+575-500 = 355, the same y as row 3 on page 1. The x is pulled left 5
                ' units per character of cell 1 to roughly right-align the text.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, _
                                      fontcarac9, System.Drawing.Brushes.Black, 460 - Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)

                ' Cells 2 and 3 are left-aligned at fixed x positions 40 and 148.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, fontcarac9, System.Drawing.Brushes.Black, 40, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, fontcarac9, System.Drawing.Brushes.Black, 148, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)

                ' A value with exactly one comma (Split gives two parts) is printed as is and
                ' shifted 20 units right. Any other value gets ",00" appended and no shift, so
                ' "12,5" prints as "12,5" and "12" prints as "12,00". This test is repeated for
                ' every amount below.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    CARATTERI = 20
                    PIVIR = ""
                Else
                    CARATTERI = 0
                    PIVIR = ",00"
                End If

                ' Cell 4 is right-aligned near x 580 and cell 5 near x 700, using the same
                ' 5-units-per-character rule.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & PIVIR, fontcarac10, System.Drawing.Brushes.Black, 580 - Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5 + CARATTERI, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)

                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    CARATTERI = 20
                    PIVIR = ""
                Else
                    CARATTERI = 0
                    PIVIR = ",00"
                End If

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & PIVIR, fontcarac10, System.Drawing.Brushes.Black, 700 - Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5 + CARATTERI, 280 + i * 25 - (NumPagParziale - 1) * 20 * 25)

                ' Stores how many rows have been drawn, so the check above can tell when the
                ' printed rows reach NumeroRighe.
                RIGHEfatte = i + 1

            End If
        Next

        ' Only the last page carries the summary, the totals and the reset of the pagination
        ' fields.
        If NumPagParziale = NumPagine Then

            Dim valore_Esente, valore_fourpivr, valore_dieci, valore_venti, valore_ivaesente, valore_ivafourpivr, valore_ivadieci, valore_ivaventi, valore_totiva, valortotaleimp, imponibile_Esente, _
            imponibile_fourpivr, imponibile_dieci, imponibile_venti, valore_Generico_iva_imponi As Double

            Dim totaleivaperiva As Object

            Dim valore_Generico_str, valore_Generico_iva_str, valore_Generico_imp_str, Capitalizza_tot_valori_str, capitaleizza_totale_iva_str, valortotaleimp_str, valore_Generico_imp_pura_str, valore_Generico_iva_imponi_str As String

            'CALCOLO LE VARIE ALIQUOTE
            valore_Esente = 0
            ' The four bands are keyed on the text of column 6: "0", "4", "10" and "20".
            valore_fourpivr = 0
            valore_dieci = 0
            valore_venti = 0

            imponibile_Esente = 0
            imponibile_fourpivr = 0
            imponibile_dieci = 0
            imponibile_venti = 0

            valore_totiva = 0
            valore_ivaesente = 0
            valore_ivafourpivr = 0
            valore_ivadieci = 0
            valore_ivaventi = 0
            capitaleizza_totale_iva_str = ""
            valortotaleimp_str = ""

            'Aggiunge i vari totali di riga, facendolo in tutte le pagine e non solo in quella che arrivo al totale.

            For i As Integer = 0 To DataGridView1.RowCount - 1

                ' Sums every grid row, not just this page's rows: column 5 goes into valore_* and
                ' column 7 into valore_iva*, grouped by the rate text in column 6. A row with any
                ' other rate text fits no band.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString

                    Case "0"
                        valore_Esente += DataGridView1.Rows(i).Cells(5).Value
                        valore_ivaesente = valore_ivaesente + DataGridView1.Rows(i).Cells(7).Value

                    Case "4"
                        valore_fourpivr += DataGridView1.Rows(i).Cells(5).Value
                        valore_ivafourpivr = valore_ivafourpivr + DataGridView1.Rows(i).Cells(7).Value
                    Case "10"
                        valore_dieci += DataGridView1.Rows(i).Cells(5).Value
                        valore_ivadieci = valore_ivadieci + DataGridView1.Rows(i).Cells(7).Value
                    Case "20"
                        valore_venti += DataGridView1.Rows(i).Cells(5).Value
                        valore_ivaventi = valore_ivaventi + DataGridView1.Rows(i).Cells(7).Value
                End Select
                ' This running sum is replaced after the loop by the sum of the four bands, so
                ' rows outside the bands do not reach the printed figure.
                valore_totiva = valore_totiva + DataGridView1.Rows(i).Cells(7).Value

                ' The band summary is drawn once, when the loop reaches row ENDC - 1, which on the
                ' last page is NumeroRighe - 1. When NumeroRighe equals the grid's row count, the
                ' band sums are already complete at that point.
                If i = ENDC - 1 Then

                    ' This string is used only to size the x offset. With a comma it keeps the
                    ' integer part, the comma and one digit ("123,45" gives "123,4"). Without a
                    ' comma the whole text is kept.
                    valore_Generico_str = If(valore_Esente.ToString.IndexOf(",") < 0, valore_Esente.ToString, valore_Esente.ToString.Substring(0, valore_Esente.ToString.IndexOf(",") + 2))

                    ' Split on a Double turns the number into text using the current culture, so
                    ' the comma test depends on a comma being the decimal separator.
                    If UBound(Split(valore_Esente, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    ' Summary rows are 22 units apart (y 873, 895, 917, 939). The label is at the
                    ' left, the band total is aligned near x 210, and the computed amount near x
                    ' 300.
                    e.Graphics.DrawString("Esente " + ComboBox6.Text, fontcarac9, System.Drawing.Brushes.Black, 54, 873)
                    e.Graphics.DrawString(valore_Esente & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 210 - Int(valore_Generico_str.ToString.Length) * 5 + CARATTERI, 873)


                    CARATTERI = 0
                    ' The exempt band's computed amount is always zero. Appending ",00" to its
                    ' text "0" prints "0,00".
                    imponibile_Esente = CDbl("0,00")
                    e.Graphics.DrawString(imponibile_Esente & ",00", fontcarac9, System.Drawing.Brushes.Black, 300 - Int(imponibile_Esente.ToString.Length) * 5 + CARATTERI, 873)


                    valore_Generico_iva_str = If(valore_fourpivr.ToString.IndexOf(",") < 0, valore_fourpivr.ToString, valore_fourpivr.ToString.Substring(0, valore_fourpivr.ToString.IndexOf(",") + 2))

                    If UBound(Split(valore_fourpivr, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    e.Graphics.DrawString("4%", fontcarac9, System.Drawing.Brushes.Black, 97, 895)
                    e.Graphics.DrawString(valore_fourpivr & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 210 - Int(valore_Generico_iva_str.ToString.Length) * 5 + CARATTERI, 895)

                    ' Takes rate percent of (band total minus column-7 sum), rounded to 2 decimals
                    ' with midpoints away from zero. A band total of 104 and a column-7 sum of 4
                    ' give 100/100*4 = 4,00, and an unrounded 2.345 becomes 2.35.
                    imponibile_fourpivr = ((valore_fourpivr - valore_ivafourpivr) / 100) * 4
                    imponibile_fourpivr = Math.Round(imponibile_fourpivr, 2, MidpointRounding.AwayFromZero)
                    valore_Generico_imp_pura_str = If(imponibile_fourpivr.ToString.IndexOf(",") < 0, imponibile_fourpivr.ToString, imponibile_fourpivr.ToString.Substring(0, imponibile_fourpivr.ToString.IndexOf(",") + 2))

                    If UBound(Split(imponibile_fourpivr, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    e.Graphics.DrawString(imponibile_fourpivr & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 300 - Int(valore_Generico_imp_pura_str.ToString.Length) * 5 + CARATTERI, 895)


                    valore_Generico_iva_str = If(valore_dieci.ToString.IndexOf(",") < 0, valore_dieci.ToString, valore_dieci.ToString.Substring(0, valore_dieci.ToString.IndexOf(",") + 2))

                    If UBound(Split(valore_dieci, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    e.Graphics.DrawString("10%", fontcarac9, System.Drawing.Brushes.Black, 90, 917)
                    e.Graphics.DrawString(valore_dieci & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 210 - Int(valore_Generico_iva_str.ToString.Length) * 5 + CARATTERI, 917)

                    ' Same formula at 10 percent: 110 and 10 give 100/100*10 = 10.
                    imponibile_dieci = ((valore_dieci - valore_ivadieci) / 100) * 10

                    imponibile_dieci = Math.Round(imponibile_dieci, 2, MidpointRounding.AwayFromZero)
                    valore_Generico_imp_str = If(imponibile_dieci.ToString.IndexOf(",") < 0, imponibile_dieci.ToString, imponibile_dieci.ToString.Substring(0, imponibile_dieci.ToString.IndexOf(",") + 2))

                    If UBound(Split(imponibile_dieci, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    e.Graphics.DrawString(imponibile_dieci & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 300 - Int(valore_Generico_imp_str.ToString.Length) * 5 + CARATTERI, 917)

                    valore_Generico_iva_str = If(valore_venti.ToString.IndexOf(",") < 0, valore_venti.ToString, valore_venti.ToString.Substring(0, valore_venti.ToString.IndexOf(",") + 2))

                    If UBound(Split(valore_Generico_iva_str, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    e.Graphics.DrawString("20%", fontcarac9, System.Drawing.Brushes.Black, 90, 939)
                    e.Graphics.DrawString(valore_venti & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 210 - Int(valore_Generico_iva_str.ToString.Length) * 5 + CARATTERI, 939)

                    ' Same formula at 20 percent: 120 and 20 give 100/100*20 = 20.
                    imponibile_venti = ((valore_venti - valore_ivaventi) / 100) * 20

                    imponibile_venti = Math.Round(imponibile_venti, 2, MidpointRounding.AwayFromZero)

                    valore_Generico_imp_str = If(imponibile_venti.ToString.IndexOf(",") < 0, imponibile_venti.ToString, imponibile_venti.ToString.Substring(0, imponibile_venti.ToString.IndexOf(",") + 2))

                    If UBound(Split(imponibile_venti, ",")) = 1 Then
                        CARATTERI = 20
                        PIVIR = ""
                    Else
                        CARATTERI = 0
                        PIVIR = ",00"
                    End If

                    e.Graphics.DrawString(imponibile_venti & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 300 - Int(valore_Generico_imp_str.ToString.Length) * 5 + CARATTERI, 939)
                End If

            Next

            ' Sum of the four column-7 band sums, drawn right-aligned near x 250 at y 807.
            valore_totiva = valore_ivaesente + valore_ivafourpivr + valore_ivadieci + valore_ivaventi

            Capitalizza_tot_valori_str = If(valore_totiva.ToString.IndexOf(",") < 0, valore_totiva.ToString, valore_totiva.ToString.Substring(0, valore_totiva.ToString.IndexOf(",") + 2))

            If UBound(Split(valore_totiva, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            'Qui scrive il totale iva senza euro ne niente
            e.Graphics.DrawString(valore_totiva & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 250 - Int(Capitalizza_tot_valori_str.ToString.Length) * 5 + CARATTERI, 807)


            ' Sum of the four column-5 band sums, drawn near x 90 at y 807. It is kept as an
            ' Object holding a Double.
            totaleivaperiva = valore_Esente + valore_fourpivr + valore_dieci + valore_venti
            'QUI SCRIVE IL TOTALE IVA PER OGNI ALIQUOTA.
            capitaleizza_totale_iva_str = If(totaleivaperiva.ToString.IndexOf(",") < 0, totaleivaperiva.ToString, totaleivaperiva.ToString.Substring(0, totaleivaperiva.ToString.IndexOf(",") + 2))

            If UBound(Split(totaleivaperiva, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            e.Graphics.DrawString(totaleivaperiva & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 90 - Int(capitaleizza_totale_iva_str.ToString.Length) * 5 + CARATTERI, 807)


            'QUI SOTTO SCRIVE LO SCORPORA SCONTI CHE FA SOLO COSI' PRIMA SCONTI DA PIE' DI PAGINA QUI SOTTO E GLI ENTONITI IVA
            valortotaleimp = totaleivaperiva - valore_totiva + (If(TextBox15.Text.Trim() = "", 0, CDbl(TextBox15.Text)) * 1) + (If(TextBox16.Text.Trim() = "", 0, CDbl(TextBox16.Text)) * 1) + (If(TextBox17.Text.Trim() = "", 0, CDbl(TextBox17.Text)) * 1)

            ' valortotaleimp is the column-5 total minus the column-7 total plus TextBox15, 16 and
            ' 17, with a blank box counted as 0 and non-numeric text sending control to errore.
            ' For example 122 - 22 + 5 + 0 + 0 = 105.
            valortotaleimp_str = If(valortotaleimp.ToString.IndexOf(",") < 0, valortotaleimp.ToString, valortotaleimp.ToString.Substring(0, valortotaleimp.ToString.IndexOf(",") + 2))

            If UBound(Split(valortotaleimp, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            ' Placed near x 700 on the same y 807 line, with the offset taken from the full text
            ' length.
            e.Graphics.DrawString(valortotaleimp & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 700 - Int(valortotaleimp.ToString.Length) * 5 + CARATTERI, 807)

            'QUI A RIEPILOGO COSI COME L'IVA ..
            valore_Generico_iva_imponi = imponibile_Esente + imponibile_fourpivr + imponibile_dieci + imponibile_venti

            ' Sum of the four computed band amounts, drawn near x 595 at y 840.
            valore_Generico_iva_imponi_str = If(valore_Generico_iva_imponi.ToString.IndexOf(",") < 0, valore_Generico_iva_imponi.ToString, valore_Generico_iva_imponi.ToString.Substring(0, valore_Generico_iva_imponi.ToString.IndexOf(",") + 2))

            If UBound(Split(valore_Generico_iva_imponi, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            e.Graphics.DrawString(valore_Generico_iva_imponi & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 595 - Int(valore_Generico_iva_imponi_str.ToString.Length) * 5 + CARATTERI, 840)

            'TOTALE DOCUMENTO

            Dim totalefatt As Object

            totalefatt = valortotaleimp + valore_Generico_iva_imponi
            ' The printed document total is read from column 1, row 0 of DataGridView3.
            totalefatt = DataGridView3.Item(1, 0).Value

            If UBound(Split(totalefatt, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            e.Graphics.DrawString(totalefatt & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 700 - Int(totalefatt.ToString.Length) * 5 + CARATTERI, 840)


            ' TextBox15, 16 and 17 are drawn as typed at fixed x 100, 250 and 430, so the comma
            ' test only decides whether ",00" is appended.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                CARATTERI = 20
                PIVIR = ""
            Else
                CARATTERI = 0
                PIVIR = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & PIVIR, fontcarac9, System.Drawing.Brushes.Black, 430, 840)

            ' Ends the job and resets the shared fields so the next print starts at page 1, row 0.
            ' NumPagine = Int(1 + rows/20 - 0.01), so 20 rows give Int(1.99) = 1 page, 21 rows
            ' give Int(2.04) = 2, 40 rows give 2, and 0 rows give 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0

            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0


        Else

            ' Asks for another page. The next call moves STARTC and ENDC forward by 20 from the
            ' current ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' On the normal path the connection is closed here. Control then falls into the errore
        ' label with Err.Number at 0, so the error block is skipped.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errore:
        ' On error the reader and connection are closed if still open, a message box is shown, and
        ' a line with the date, time, error number and description is appended to Error.log in the
        ' application's startup folder.
        If Err.Number <> 0 Then
            If objdatareader4 IsNot Nothing AndAlso Not objdatareader4.IsClosed Then objdatareader4.Close()
            If objConnection IsNot Nothing AndAlso objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitori del Software per segnalare l'errore.")
            Dim LOG As String
            LOG = Application.StartupPath & "\Error.log"
            File.AppendAllText(LOG, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

        ' The fonts are disposed on both the normal and the error path, because both reach this
        ' point.
        fontcarac7.Dispose()
        fontcarac10.Dispose()
        fontcarac11.Dispose()
        fontcarac9.Dispose()
        fontcapotit.Dispose()
        fontcapotit2.Dispose()

    End Sub

    ''' <summary>
    ''' Marking each keypress as handled stops typed text, so the value can only be picked from the
    ''' list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub

    ''' <summary>
    ''' A customer choice enables Button3 and reloads the customer fields. Button6 is enabled only
    ''' when the grid has rows and ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()

        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else : Button6.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Toggling the checkbox reloads the customer fields through the same routine as a customer
    ''' change.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

End Class
