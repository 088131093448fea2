' Draws the invoice one page at a time from the PrintPage event of PrintDocument2. Each call draws
' a background image, then the issuer header from the first row of the DatiFatture table, then the
' customer block, the document number and the date from the form's text boxes, then a window of up
' to 20 rows from DataGridView1. Paging state lives in form-level fields (STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte). The handler advances them between calls and
' resets them after the last page, so the next job starts from page one. On the last page it also
' adds up amounts per rate, computes the tax for each rate and the totals, and prints them in the
' footer. Errors after the header query go to a handler that shows a message and appends a line to
' Error.log. The cleanup code then closes the connection and the reader and disposes the fonts.
Imports System.Data.OleDb
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Security.Permissions
Imports System.Data.Common
Imports System.IO.File
Imports System.Object
Imports System.Data.Odbc
Imports System.Drawing.Printing
Imports System.Math
Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The print engine calls this once per page. Setting e.HasMorePages to True makes it call
    ''' again for the next page, and the form fields carry the row window from one call to the next.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until On Error GoTo L0, failures are silently skipped, so a failed connection open or a
        ' missing background image does not stop the page.
        On Error Resume Next
        Dim objConnection1 As New OleDbCommand

        ' The connection is opened only if it is closed. It is closed again at the end of a page
        ' or in the cleanup after L0.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        objConnection1.Connection = objConnection

        Dim somma As Integer = 0
        Dim somma8 As Double
        Dim somma9 As Double
        Dim somma10 As Double
        Dim somma11 As Double
        Dim somma20 As Double
        Dim somma21 As Double
        Dim somma22 As Double
        Dim somma23 As Double

        Dim scontou As Double
        Dim scontou2 As Double
        Dim scontou3 As Double
        Dim scontou4 As Double

        Dim strspazio As String = ""
        Dim totaledascontare As Object
        Dim totaley As Double
        Dim totaleFinaledascontare As Double
        Dim totaleIva As Double
        Dim TotaleFinaleImporto As Object
        Dim testo As String = ""

        Dim FontTitoliNFisc As New Font("Arial", 8)

        Dim FontCliente As New Font("Arial", 10)

        Dim FontPI As New Font("Arial", 11, FontStyle.Bold)
        Dim font As New Font("Arial", 10)
        Dim FontNumFisc As New Font("Arial", 16, FontStyle.Bold)
        Dim FontRider As New Font("Arial", 7, FontStyle.Bold)

        ' The background is stretched to 800x1200. Every coordinate below is a position on top of
        ' this pre-drawn form.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'Intestazione
        On Error GoTo L0

        ' From here on, any failure jumps to L0 and skips the rest of the drawing and the paging
        ' update. Because e.HasMorePages is left at its default, the job ends on that page.
        Dim strQry As String
        strQry = "Select * FROM DatiFatture "
        Dim Comm As OleDbCommand = New OleDbCommand(strQry, objConnection)
        Dim dr As OleDbDataReader = Comm.ExecuteReader
        ' Only the first row of DatiFatture is used. If the table is empty, the first dr.Item
        ' access fails and control goes to L0.
        dr.Read()
        ' Column 10 holds a logo path. If the file exists, the logo is drawn with a compact 7pt
        ' header under it (rows 10 px apart from y 111). Otherwise the header is drawn alone in
        ' 11pt bold (rows 25 px apart from y 20).
        Dim file_name As String = dr.Item(10)
        If File.Exists(file_name) Then
            Dim logo As Image = Image.FromFile(file_name)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file open until the image is disposed, so the logo is
            ' released as soon as it is drawn.
            logo.Dispose()


            testo = dr.Item(1).ToString
            e.Graphics.DrawString(testo, FontRider, Brushes.Black, 40, 111)
            testo = dr.Item(2).ToString & "   N° " & dr.Item(3).ToString
            e.Graphics.DrawString(testo, FontRider, Brushes.Black, 40, 121)
            testo = "CAP " & dr.Item(4).ToString & " - " & dr.Item(5).ToString & " - " & dr.Item(6).ToString
            e.Graphics.DrawString(testo, FontRider, Brushes.Black, 40, 131)
            ' Both columns 7 and 8 filled prints both. An empty column 8 prints only the Piva
            ' part, even if column 7 is empty too. Otherwise only the CF part is printed. Trailing
            ' spaces count as empty.
            If dr.Item(7).ToString.ToString().TrimEnd(" ") <> "" And dr.Item(8).ToString.ToString().TrimEnd(" ") <> "" Then
                testo = "Piva " & dr.Item(7).ToString & " - CF " & dr.Item(8).ToString
            ElseIf dr.Item(8).ToString.ToString().TrimEnd(" ") = "" Then
                testo = "Piva " & dr.Item(7).ToString
            Else
                testo = "CF " & dr.Item(8).ToString
            End If
            e.Graphics.DrawString(testo, FontRider, Brushes.Black, 40, 141)

            ' The registration line is drawn only when column 9 has text.
            If dr.Item(9).ToString <> "" Then
                testo = "Reg. Sanità N° " & dr.Item(9).ToString
                e.Graphics.DrawString(testo, FontRider, Brushes.Black, 40, 151)
            End If

        Else
            testo = dr.Item(1).ToString
            e.Graphics.DrawString(testo, FontPI, Brushes.Black, 40, 20)
            testo = dr.Item(2).ToString & "   N° " & dr.Item(3).ToString
            e.Graphics.DrawString(testo, FontPI, Brushes.Black, 40, 45)
            testo = "CAP " & dr.Item(4).ToString & " - " & dr.Item(5).ToString & " - " & dr.Item(6).ToString
            e.Graphics.DrawString(testo, FontPI, Brushes.Black, 40, 70)
            If dr.Item(7).ToString.ToString().TrimEnd(" ") <> "" And dr.Item(8).ToString.ToString().TrimEnd(" ") <> "" Then
                testo = "Piva " & dr.Item(7).ToString & " - CF " & dr.Item(8).ToString
            ElseIf dr.Item(8).ToString.ToString().TrimEnd(" ") = "" Then
                testo = "Piva " & dr.Item(7).ToString
            Else
                testo = "CF " & dr.Item(8).ToString
            End If
            e.Graphics.DrawString(testo, FontPI, Brushes.Black, 40, 95)

            If dr.Item(9).ToString <> "" Then
                testo = "Reg. Sanità N° " & dr.Item(9).ToString
                e.Graphics.DrawString(testo, FontPI, Brushes.Black, 40, 120)
            End If
        End If

        ' The REA line sits at y 200 in both header layouts, below the deepest header row.
        If dr.Item(15).ToString.ToString().TrimEnd(" ") <> "" Then
            testo = "REA N° " & dr.Item(15).ToString
            e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 40, 200)
        End If

        ' The reader is closed once the header is read, because nothing further down reads from
        ' the database.
        dr.Close()

        ' Customer name, street and town go in the right-hand column at x 450, 20 px apart.
        testo = TextBox54.Text
        e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 450, 40)
        ' A leading "Via " in the street text is dropped before "Via " is prepended.
        testo = "Via " & If(TextBox63.Text.StartsWith("Via "), TextBox63.Text.Substring(4), TextBox63.Text) & " N° " & TextBox62.Text
        e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 450, 60)
        testo = TextBox61.Text & " - " & TextBox60.Text & " (" & TextBox59.Text & ")"
        e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 450, 80)

        ' Text shorter than 13 characters is drawn in 10pt at x 505. Longer text switches to 8pt
        ' at x 640.
        If TextBox56.TextLength < 13 Then
            testo = TextBox56.Text
            e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 505, 175)
        Else
            testo = TextBox56.Text
            e.Graphics.DrawString(testo, FontTitoliNFisc, Brushes.Black, 640, 175)
        End If

        ' TextBox74 is read by position: characters 0-3, 5-6 and 8-9 are rebuilt as
        ' day/month/year. For example, "2015-03-07" becomes "07/03/2015", which is then converted
        ' to Date using the current culture. Shorter text makes Substring fail, and control jumps
        ' to L0.
        Dim ds As String = TextBox74.Text.Substring(8, 2) & "/" & TextBox74.Text.Substring(5, 2) & "/" & TextBox74.Text.Substring(0, 4)
        Dim Data As Date = ds

        testo = "Fattura"
        e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 40, 175)
        ' Before year 2013 the number is printed alone, or as number/suffix. From 2013 the year is
        ' inserted, as number/year or number/year/suffix. In the later form the text is shifted
        ' left 5 px per character: "12/2015" has 7 characters, so x = 210 - 35 = 175. A blank or
        ' single-space ComboBox6 counts as no suffix.
        If Int(TextBox74.Text.Substring(0, 4)) < 2013 Then
            If ComboBox6.Text <> " " And ComboBox6.Text <> "" Then
                testo = TextBox75.Text & "/" & ComboBox6.Text
            Else
                testo = TextBox75.Text
            End If
            e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 210, 175)

        Else
            If ComboBox6.Text <> " " And ComboBox6.Text <> "" Then
                testo = TextBox75.Text & "/" & TextBox74.Text.Substring(0, 4) & "/" & ComboBox6.Text
            Else
                testo = TextBox75.Text & "/" & TextBox74.Text.Substring(0, 4)
            End If
            e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 210 - testo.Length * 5, 175)
        End If
        ' Assigning the Date to a String formats it with the current culture's short date pattern.
        testo = Data
        e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 280, 175)
        ' The page counter reads current/total, for example "2/3".
        testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 375, 175)

        ' The payment label depends only on whether TextBox196 is empty.
        If TextBox196.Text = "" Then
            testo = "Rimessa Diretta"
            e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 40, 240)
        Else
            testo = "Accredito Bancario"
            e.Graphics.DrawString(testo, FontCliente, Brushes.Black, 40, 240)
        End If

        ' Middle pages advance the window by 20 rows, and the last page ends at NumeroRighe. For
        ' example, with 45 rows and NumPagine = 3 the windows are 0-19, 20-39 and 40-44. A
        ' single-page invoice goes straight from 0 to NumeroRighe.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Row y is 280 + 25*j - (page - 1)*500, which puts the first row of every page at y 280.
        ' For example, j = 23 on page 2 gives 280 + 575 - 500 = 355, the fourth slot.
        For j As Integer = STARTC To ENDC - 1
            ' This is the same as RIGHEfatte < NumeroRighe. RIGHEfatte counts the rows already
            ' printed, so no row is drawn past NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Column 1 is drawn after column 0 and pulled left 5 px per character of column 1,
                ' so it ends near x 460. It is skipped when column 1 is "0".
                If DataGridView1.Rows(j).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(j).Cells(0).Value & " " & DataGridView1.Rows(j).Cells(1).Value, FontCliente, Brushes.Black, 460 - Int(DataGridView1.Rows(j).Cells(1).Value.ToString.Length) * 5, 280 + (j * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                e.Graphics.DrawString(DataGridView1.Rows(j).Cells(2).Value, FontCliente, Brushes.Black, 40, 280 + (j * 25) - ((NumPagParziale - 1) * 20 * 25))
                ' Descriptions longer than 36 characters drop to the 8pt font so they fit the
                ' column.
                If DataGridView1.Rows(j).Cells(3).Value.ToString.Length > 36 Then
                    e.Graphics.DrawString(DataGridView1.Rows(j).Cells(3).Value, FontTitoliNFisc, Brushes.Black, 148, 280 + (j * 25) - ((NumPagParziale - 1) * 20 * 25))
                Else
                    e.Graphics.DrawString(DataGridView1.Rows(j).Cells(3).Value, FontCliente, Brushes.Black, 148, 280 + (j * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If
                ' Text with exactly one comma is printed as is and shifted 20 px right. Anything
                ' else gets ",00" appended: "12" prints as "12,00", and "12,5" prints unchanged.
                If UBound(Split(DataGridView1.Rows(j).Cells(4).Value.ToString, ",")) = 1 Then
                    somma = 20
                    strspazio = ""
                Else
                    somma = 0
                    strspazio = ",00"
                End If
                ' A zero amount written exactly as "0,00" leaves the cell blank on paper.
                If DataGridView1.Rows(j).Cells(4).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(j).Cells(4).Value & strspazio, FontCliente, Brushes.Black, 580 - Int(DataGridView1.Rows(j).Cells(4).Value.ToString.Length) * 5 + somma, 280 + (j * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                If UBound(Split(DataGridView1.Rows(j).Cells(5).Value.ToString, ",")) = 1 Then
                    somma = 20
                    strspazio = ""
                Else
                    somma = 0
                    strspazio = ",00"
                End If
                If DataGridView1.Rows(j).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(j).Cells(5).Value & strspazio, FontCliente, Brushes.Black, 700 - Int(DataGridView1.Rows(j).Cells(5).Value.ToString.Length) * 5 + somma, 280 + (j * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                ' Recording j + 1 lets the guard above stop once every row has been printed.
                RIGHEfatte = j + 1
            End If
        Next

        ' in ultima pagina inserisco i totali
        If NumPagParziale = NumPagine Then

            ' All accumulators start from zero because the loop below re-reads the whole grid, not
            ' just this page's window.
            somma10 = 0
            somma20 = 0
            somma21 = 0
            somma8 = 0
            scontou = 0
            scontou2 = 0
            scontou3 = 0
            scontou4 = 0
            totaley = 0
            somma9 = 0
            somma22 = 0
            somma23 = 0
            somma11 = 0

            Dim espr As String = ""
            Dim espr1 As String = ""
            ' Column 6 of every row is matched as text against the four rates FIVA1 to FIVA4.
            ' Column 5 is summed per rate into somma10/somma20/somma21/somma8, and column 7 into
            ' somma9/somma22/somma23/somma11. Select Case takes the first match, so if two rates
            ' are equal, only the earlier one gets the row. A row matching no rate still adds to
            ' totaley.
            For k As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(k).Cells(6).Value.ToString
                    Case CStr(FIVA1)
                        somma10 = somma10 + DataGridView1.Rows(k).Cells(5).Value
                        somma9 = somma9 + DataGridView1.Rows(k).Cells(7).Value
                    Case CStr(FIVA2)
                        somma20 = somma20 + DataGridView1.Rows(k).Cells(5).Value
                        somma22 = somma22 + DataGridView1.Rows(k).Cells(7).Value
                    Case CStr(FIVA3)
                        somma21 = somma21 + DataGridView1.Rows(k).Cells(5).Value
                        somma23 = somma23 + DataGridView1.Rows(k).Cells(7).Value
                    Case CStr(FIVA4)
                        somma8 = somma8 + DataGridView1.Rows(k).Cells(5).Value
                        somma11 = somma11 + DataGridView1.Rows(k).Cells(7).Value
                End Select
                totaley = totaley + DataGridView1.Rows(k).Cells(7).Value

                ' The footer rows are drawn once, when k reaches ENDC - 1. On the last page ENDC
                ' equals NumeroRighe, so normally every row has been summed by then.
                If k = ENDC - 1 Then
                    ' esprImp1 keeps the text up to one digit after the comma; "1234,56" gives
                    ' "1234,5", six characters, so x = 210 - 30 + somma. With one decimal the
                    ' value gets "0" appended and shifts 10 px: "12,5" becomes "12,50". With no
                    ' comma it gets ",00" and somma 0. These checks assume Double.ToString writes
                    ' a comma as the decimal separator.
                    Dim esprImp1 As String = somma10.ToString().Substring(0, somma10.ToString().IndexOf(",") + 2)
                    If UBound(Split(somma10, ",")) = 1 Then
                        If somma10.ToString().LastIndexOf(",") = somma10.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprImp1.LastIndexOf(",") = esprImp1.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If

                    'aliquota IVA
                    e.Graphics.DrawString(FIVA1 & "%", FontCliente, Brushes.Black, 97, 873)
                    e.Graphics.DrawString(somma10 & strspazio, FontCliente, Brushes.Black, 210 - Int(esprImp1.ToString.Length) * 5 + somma, 873)
                    somma = 0
                    ' Tax for this rate is (column 5 sum - column 7 sum) / 100 * the rate in
                    ' Principale.IVA1.Text, rounded to cents with halves away from zero. For
                    ' example, 250,35 at rate 10 gives 25,035, which rounds to 25,04.
                    scontou = (somma10 - somma9) / 100 * Principale.IVA1.Text
                    scontou = Math.Round(scontou, 2, MidpointRounding.AwayFromZero)
                    Dim esprIva1 As String = scontou.ToString().Substring(0, scontou.ToString().IndexOf(",") + 2)
                    If UBound(Split(scontou, ",")) = 1 Then
                        If scontou.ToString().LastIndexOf(",") = scontou.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprIva1.LastIndexOf(",") = esprIva1.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If
                    e.Graphics.DrawString(scontou & strspazio, FontCliente, Brushes.Black, 300 - Int(scontou.ToString.Length) * 5 + somma, 873)

                    Dim esprImp2 As String = somma20.ToString().Substring(0, somma20.ToString().IndexOf(",") + 2)
                    If UBound(Split(somma20, ",")) = 1 Then
                        If somma20.ToString().LastIndexOf(",") = somma20.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprImp2.LastIndexOf(",") = esprImp2.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FontCliente, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(somma20 & strspazio, FontCliente, Brushes.Black, 210 - Int(esprImp2.ToString.Length) * 5 + somma, 895)
                    ' The second rate uses FIVA2 directly, with the same rounding and the same
                    ' padding rules.
                    scontou2 = (somma20 - somma22) / 100 * FIVA2
                    scontou2 = Math.Round(scontou2, 2, MidpointRounding.AwayFromZero)
                    Dim esprIva2 As String = scontou2.ToString().Substring(0, scontou2.ToString().IndexOf(",") + 2)
                    If UBound(Split(scontou2, ",")) = 1 Then
                        If scontou2.ToString().LastIndexOf(",") = scontou2.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprIva2.LastIndexOf(",") = esprIva2.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If
                    e.Graphics.DrawString(scontou2 & strspazio, FontCliente, Brushes.Black, 300 - Int(esprIva2.ToString.Length) * 5 + somma, 895)

                    Dim esprImp3 As String = somma21.ToString().Substring(0, somma21.ToString().IndexOf(",") + 2)
                    If UBound(Split(somma21, ",")) = 1 Then
                        If somma21.ToString().LastIndexOf(",") = somma21.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprImp3.LastIndexOf(",") = esprImp3.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", FontCliente, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(somma21 & strspazio, FontCliente, Brushes.Black, 210 - Int(esprImp3.ToString.Length) * 5 + somma, 917)
                    ' The third rate uses FIVA3 and is drawn on the row at y 917, 22 px below the
                    ' second.
                    scontou3 = (somma21 - somma23) / 100 * FIVA3
                    scontou3 = Math.Round(scontou3, 2, MidpointRounding.AwayFromZero)
                    Dim esprIva3 As String = scontou3.ToString().Substring(0, scontou3.ToString().IndexOf(",") + 2)
                    If UBound(Split(scontou3, ",")) = 1 Then
                        If scontou3.ToString().LastIndexOf(",") = scontou3.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprIva3.LastIndexOf(",") = esprIva3.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If
                    e.Graphics.DrawString(scontou3 & strspazio, FontCliente, Brushes.Black, 300 - Int(esprIva3.ToString.Length) * 5 + somma, 917)

                    Dim esprImp4 As String = somma8.ToString().Substring(0, somma8.ToString().IndexOf(",") + 2)
                    If UBound(Split(esprImp4, ",")) = 1 Then
                        If somma8.ToString().LastIndexOf(",") = somma8.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprImp4.LastIndexOf(",") = esprImp4.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", FontCliente, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(somma8 & strspazio, FontCliente, Brushes.Black, 210 - Int(esprImp4.ToString.Length) * 5 + somma, 939)
                    ' The fourth rate uses FIVA4 on the row at y 939.
                    scontou4 = (somma8 - somma11) / 100 * FIVA4
                    scontou4 = Math.Round(scontou4, 2, MidpointRounding.AwayFromZero)
                    Dim esprIva4 As String = scontou4.ToString().Substring(0, scontou4.ToString().IndexOf(",") + 2)
                    If UBound(Split(scontou4, ",")) = 1 Then
                        If scontou4.ToString().LastIndexOf(",") = scontou4.ToString().Length - 2 Then
                            somma = 10
                            strspazio = "0"
                        ElseIf esprIva4.LastIndexOf(",") = esprIva4.Length - 1 Then
                            somma = 20
                            strspazio = "00"
                        Else
                            strspazio = ""
                        End If
                    Else
                        somma = 0
                        strspazio = ",00"
                    End If
                    e.Graphics.DrawString(scontou4 & strspazio, FontCliente, Brushes.Black, 300 - Int(esprIva4.ToString.Length) * 5 + somma, 939)

                End If
            Next
            ' totaley is replaced by the sum of the four per-rate column 7 totals, so rows
            ' matching no rate drop out of it.
            totaley = somma9 + somma22 + somma23 + somma11

            Dim esprTot As String = totaley.ToString().Substring(0, totaley.ToString().IndexOf(",") + 2)
            If UBound(Split(totaley, ",")) = 1 Then
                If totaley.ToString().LastIndexOf(",") = totaley.ToString().Length - 2 Then
                    somma = 10
                    strspazio = "0"
                ElseIf esprTot.LastIndexOf(",") = esprTot.Length - 1 Then
                    somma = 20
                    strspazio = "00"
                Else
                    strspazio = ""
                End If
            Else
                somma = 0
                strspazio = ",00"
            End If

            ' The column 7 total, the column 5 total and the net figure share the row at y 807, at
            ' x 250, 90 and 700.
            e.Graphics.DrawString(totaley & strspazio, FontCliente, Brushes.Black, 250 - Int(esprTot.ToString.Length) * 5 + somma, 807)

            ' totaledascontare is an Object, so the padding checks below work on the boxed Double
            ' through late binding.
            totaledascontare = somma10 + somma20 + somma21 + somma8

            espr = totaledascontare.ToString().Substring(0, totaledascontare.ToString().IndexOf(",") + 2)
            If UBound(Split(totaledascontare, ",")) = 1 Then
                If totaledascontare.ToString().LastIndexOf(",") = totaledascontare.ToString().Length - 2 Then
                    somma = 10
                    strspazio = "0"
                ElseIf espr.LastIndexOf(",") = espr.Length - 1 Then
                    somma = 20
                    strspazio = "00"
                Else
                    strspazio = ""
                End If
            Else
                somma = 0
                strspazio = ",00"
            End If

            e.Graphics.DrawString(totaledascontare & strspazio, FontCliente, Brushes.Black, 90 - Int(espr.ToString.Length) * 5 + somma, 807)

            ' Net amount: the column 5 total minus the column 7 total.
            totaleFinaledascontare = totaledascontare - totaley

            espr1 = totaleFinaledascontare.ToString().Substring(0, totaleFinaledascontare.ToString().IndexOf(",") + 2)
            If UBound(Split(totaleFinaledascontare, ",")) = 1 Then
                If totaleFinaledascontare.ToString().LastIndexOf(",") = totaleFinaledascontare.ToString().Length - 2 Then
                    somma = 10
                    strspazio = "0"
                ElseIf espr1.LastIndexOf(",") = espr1.Length - 1 Then
                    somma = 20
                    strspazio = "00"
                Else
                    strspazio = ""
                End If
            Else
                somma = 0
                strspazio = ",00"
            End If

            e.Graphics.DrawString(totaleFinaledascontare & strspazio, FontCliente, Brushes.Black, 700 - Int(totaleFinaledascontare.ToString.Length) * 5 + somma, 807)

            ' The total tax adds the already-rounded per-rate figures, so it matches the sum of
            ' the printed tax lines.
            totaleIva = scontou + scontou2 + scontou3 + scontou4

            Dim esprIva As String = totaleIva.ToString().Substring(0, totaleIva.ToString().IndexOf(",") + 2)
            If UBound(Split(totaleIva, ",")) = 1 Then
                If totaleIva.ToString().LastIndexOf(",") = totaleIva.ToString().Length - 2 Then
                    somma = 10
                    strspazio = "0"
                ElseIf esprIva.LastIndexOf(",") = esprIva.Length - 1 Then
                    somma = 20
                    strspazio = "00"
                Else
                    strspazio = ""
                End If
            Else
                somma = 0
                strspazio = ",00"
            End If

            e.Graphics.DrawString(totaleIva & strspazio, FontCliente, Brushes.Black, 595 - Int(esprIva.ToString.Length) * 5 + somma, 840)

            TotaleFinaleImporto = totaleFinaledascontare + totaleIva
            ' The grand total printed is taken from the first row, second column of DataGridView3.
            TotaleFinaleImporto = DataGridView3(1, 0).Value
            ' This uses the same one-comma rule as the item amounts, so "1250,5" prints as is and
            ' "1250" gets ",00".
            If UBound(Split(TotaleFinaleImporto, ",")) = 1 Then
                somma = 20
                strspazio = ""
            Else
                somma = 0
                strspazio = ",00"
            End If

            e.Graphics.DrawString(TotaleFinaleImporto & strspazio, FontCliente, Brushes.Black, 700 - Int(TotaleFinaleImporto.ToString.Length) * 5 + somma, 840)

            ' The job is finished. The paging fields are reset so the next print starts at page 1.
            ' NumPagine = Int(1 + rows/20 - 0.01): 40 rows give 2, 41 rows give 3, and 0 rows give
            ' 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
        Else
            ' Asking for another page makes the print engine call this handler again with the next
            ' page number.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed here when the page completes; after a jump to L0 it is closed at the end.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Both a normal finish and a jump from an error reach this label. Err.Number tells them apart.
L0:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & _
                        "Contattare il Fornitore del Software per segnalare l'errore.")

            ' The log line is appended (the last argument is True) to Error.log in the application
            ' folder, with day/month/year, hour:minute, error number and description.
            My.Computer.FileSystem.WriteAllText( _
            Application.StartupPath & "\Error.log", _
                DateAndTime.Day(Date.Now).ToString & "/" & Month(Date.Now).ToString & "/" & Year(Date.Now).ToString & _
                " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
               " - Descrizione Tecnica: " & Err.Description & vbNewLine, _
               True)
        Else
        End If

        ' This cleanup runs on both paths. The fonts are created fresh on every page call, so they
        ' are disposed each time.
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        FontTitoliNFisc.Dispose()
        FontCliente.Dispose()
        FontPI.Dispose()
        font.Dispose()
        FontNumFisc.Dispose()
        FontRider.Dispose()

    End Sub


End Class
