' Draws one printed page of the invoice shown on the form each time PrintDocument2 raises
' PrintPage. Each page gets a letterhead image, the issuer header read from MySQL through the
' invoice's ID, customer and invoice fields from the form's controls, and up to 20 rows of
' DataGridView1; the last page also gets per-rate totals and grand totals. Paging state lives in
' fields shared between calls (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte):
' each page advances them and sets HasMorePages, and the last page resets them for the next job.
' Amounts are handled as comma-decimal text and right-aligned by estimating 5 px per character.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument2_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Until the next On Error statement, failures are skipped, so a failed connection open or
        ' a missing letterhead image does not stop the page.
        On Error Resume Next
        'carica Intestazione
        Dim Cmd = New MySqlCommand()
        ' Each page opens the connection here only if it is closed, then closes it again at the
        ' end of the normal path or in the handler at L0.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Cmd.Connection = objConnection
        ' Scost and Float are reused by every amount below: Float is the text appended so an
        ' amount shows two decimals, and Scost is the pixel nudge to the right that goes with it.
        Dim Scost As Integer = 0
        Dim Float As String
        ' All six fonts are disposed after L0, so both the normal path and the error path release
        ' them.
        Dim Font11 As New Font("Arial", 8)
        Dim font12 As New Font("Arial", 10)
        Dim Font13 As New Font("Arial", 11, FontStyle.Bold)
        Dim Font10 As New Font("Arial", 10)
        Dim Font2b As New Font("Arial", 16, FontStyle.Bold)
        Dim Font9 As New Font("Arial", 7, FontStyle.Bold)
        'Carta Intestata
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any error jumps to L0. The rest of the page is not drawn, HasMorePages keeps
        ' its default of False so printing ends, and the readers and the connection are closed.
        On Error GoTo L0
        'CARICO L'INTESTAZIONE
        Dim Cmd1 As MySqlCommand
        Dim Rs As MySqlDataReader
        Dim Cmd2 As MySqlCommand
        Dim Rs2 As MySqlDataReader
        Dim Query As String
        Dim cod_fatt As Integer

        ' Finds the invoice's ID from the values in ComboBox7, ComboBox1 and ComboBox10; if no row
        ' matches, reading Item(0) fails and control jumps to L0 before any header text is drawn.
        Query = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione =@Numerazione)"
        Cmd2 = New MySqlCommand(Query, objConnection)
        Cmd2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        Cmd2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Cmd2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Rs2 = Cmd2.ExecuteReader
        Rs2.Read()
        cod_fatt = Rs2.Item(0)
        ' Rs2 is closed before Cmd1 runs because the next reader uses the same connection, which
        ' cannot serve two open readers at once.
        Rs2.Close()

        ' The header row is found by the invoice ID; column 10 holds a logo file path and columns
        ' 1 to 9 hold the header text.
        Query = "Select * FROM IntestazioneFattura Where Fattura=" & cod_fatt
        Cmd1 = New MySqlCommand(Query, objConnection)
        Rs = Cmd1.ExecuteReader

        Rs.Read()
        Dim Str As String
        ' The header has two layouts. With an existing logo file, the logo fills the top-left box
        ' and the text follows in 7 pt bold at y 111 to 151, 10 px apart. Without it, the text
        ' starts at y 20 in 11 pt bold, 25 px apart.
        Dim LogoPath As String = Rs.Item(10)
        If File.Exists(LogoPath) Then
            Dim Logo As Image = Image.FromFile(LogoPath)
            e.Graphics.DrawImage(Logo, 40, 10, 200, 100)
            ' Disposing right after drawing releases the lock that Image.FromFile keeps on the
            ' file.
            Logo.Dispose()
            Str = Rs.Item(1).ToString
            e.Graphics.DrawString(Str, Font9, Brushes.Black, 40, 111)
            Str = Rs.Item(2).ToString & "   N° " & Rs.Item(3).ToString
            e.Graphics.DrawString(Str, Font9, Brushes.Black, 40, 121)
            Str = "CAP " & Rs.Item(4).ToString & " - " & Rs.Item(5).ToString & " - " & Rs.Item(6).ToString
            e.Graphics.DrawString(Str, Font9, Brushes.Black, 40, 131)
            ' Tax id line: if columns 7 and 8 are both filled, both are printed; if column 8 is
            ' empty, only the 'Piva' part is printed, even when column 7 is empty as well;
            ' otherwise only the 'CF' part is printed.
            If Rs.Item(7).ToString <> "" And Rs.Item(8).ToString <> "" Then
                Str = "Piva " & Rs.Item(7).ToString & " - CF " & Rs.Item(8).ToString
            ElseIf Rs.Item(8).ToString = "" Then
                Str = "Piva " & Rs.Item(7).ToString
            Else
                Str = "CF " & Rs.Item(8).ToString
            End If
            e.Graphics.DrawString(Str, Font9, Brushes.Black, 40, 141)
            ' The registration line is added only when column 9 is not empty.
            If Rs.Item(9).ToString <> "" Then
                Str = "Reg. Sanità N° " & Rs.Item(9).ToString
                e.Graphics.DrawString(Str, Font9, Brushes.Black, 40, 151)
            End If

        Else

            Str = Rs.Item(1).ToString
            e.Graphics.DrawString(Str, Font13, Brushes.Black, 40, 20)
            Str = Rs.Item(2).ToString & "   N° " & Rs.Item(3).ToString
            e.Graphics.DrawString(Str, Font13, Brushes.Black, 40, 45)
            Str = "CAP " & Rs.Item(4).ToString & " - " & Rs.Item(5).ToString & " - " & Rs.Item(6).ToString
            e.Graphics.DrawString(Str, Font13, Brushes.Black, 40, 70)
            If Rs.Item(7).ToString <> "" And Rs.Item(8).ToString <> "" Then
                Str = "Piva " & Rs.Item(7).ToString & " - CF " & Rs.Item(8).ToString
            ElseIf Rs.Item(8).ToString = "" Then
                Str = "Piva " & Rs.Item(7).ToString
            Else
                Str = "CF " & Rs.Item(8).ToString
            End If
            e.Graphics.DrawString(Str, Font13, Brushes.Black, 40, 95)
            If Rs.Item(9).ToString <> "" Then
                Str = "Reg. Sanità N° " & Rs.Item(9).ToString
                e.Graphics.DrawString(Str, Font13, Brushes.Black, 40, 120)
            End If
        End If
        Rs.Close()

        ' The customer block sits on the right at x 450 and comes from the form's text boxes, not
        ' from the database.
        Str = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text  'NOme
        e.Graphics.DrawString(Str, font12, Brushes.Black, 450, 40)
        ' CheckBox3 puts the 'Via ' prefix in front of the street.
        If CheckBox3.Checked Then
            Str = "Via " & TextBox4.Text & " N° " & TextBox5.Text  'Via NuM
        Else
            Str = TextBox4.Text & " N° " & TextBox5.Text  'Via NuM
        End If
        e.Graphics.DrawString(Str, font12, Brushes.Black, 450, 60)
        Str = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"  'cap città prov
        e.Graphics.DrawString(Str, font12, Brushes.Black, 450, 80)

        ' TextBox8 and TextBox9 share the invoice line at y 175; TextBox9 uses the smaller 8 pt
        ' font.
        Str = TextBox8.Text
        e.Graphics.DrawString(Str, font12, Brushes.Black, 505, 175)
        Str = TextBox9.Text
        e.Graphics.DrawString(Str, Font11, Brushes.Black, 640, 175)

        ' The text is converted to Date using the current culture's rules, so the day/month/year
        ' order must suit it, and text that is not a valid date jumps to L0. Assigned to Str
        ' below, the date becomes text again in the culture's date format.
        Dim datastampa As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        Str = "Fattura"
        e.Graphics.DrawString(Str, font12, Brushes.Black, 40, 175)
        ' Int on non-numeric year text jumps to L0. Years before 2013 print number/ComboBox10 or
        ' the number alone. Later years insert the year, e.g. number 15, year 2014 and ComboBox10
        ' 'A' give '15/2014/A'. A ComboBox10 value of a single space counts as empty.
        If Int(ComboBox1.Text) < 2013 Then
            If ComboBox10.Text <> " " Then
                Str = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                Str = ComboBox7.Text
            End If
            e.Graphics.DrawString(Str, font12, Brushes.Black, 210, 175)
        Else
            If ComboBox10.Text <> " " Then
                Str = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                Str = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            ' This longer form is shifted left 5 px per character to hold its right edge near x
            ' 210; e.g. '15/2014' has 7 characters and is drawn at x 175.
            e.Graphics.DrawString(Str, font12, Brushes.Black, 210 - (Str.Length * 5), 175)
        End If

        Str = datastampa
        e.Graphics.DrawString(Str, font12, Brushes.Black, 280, 175)
        ' Page counter such as '2/3'; NumPagParziale is advanced at the end of each page that is
        ' not the last.
        Str = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Str, font12, Brushes.Black, 375, 175)

        Str = ComboBox4.Text
        e.Graphics.DrawString(Str, font12, Brushes.Black, 40, 240)
        'scorporo
        If TextBox23.Text <> "" Then
            Str = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Str, font12, Brushes.Black, 40, 205)
        End If
        If CheckBox4.Checked Then
            Str = "Iva per Cassa"
            e.Graphics.DrawString(Str, font12, Brushes.Black, 265, 205)
        End If
        ' The exemption line at y 963 appears only while ComboBox6 is visible; the same ComboBox6
        ' text also labels the first rate in the totals.
        If ComboBox6.Visible Then
            Str = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Str, font12, Brushes.Black, 40, 963)
        End If
        If CheckBox5.Checked Then
            Str = "Prodotto con marcatura"
            e.Graphics.DrawString(Str, font12, Brushes.Black, 40, 1010)
            ' The four lines below draw a frame around the 50 x 30 image placed at (200, 1000).
            e.Graphics.DrawImage(PictureBox7.Image, 200, 1000, 50, 30)
            Dim Riga1 As New Point(200, 1000)
            Dim Riga2 As New Point(250, 1000)
            Dim Riga3 As New Point(250, 1030)
            Dim Riga4 As New Point(200, 1030)
            e.Graphics.DrawLine(Pens.Black, Riga1, Riga2)
            e.Graphics.DrawLine(Pens.Black, Riga2, Riga3)
            e.Graphics.DrawLine(Pens.Black, Riga3, Riga4)
            e.Graphics.DrawLine(Pens.Black, Riga4, Riga1)
        End If
        '0 start 20 end
        If NumPagParziale = NumPagine Then
            ' STARTC and ENDC persist between PrintPage calls. Each page starts where the previous
            ' one ended and takes 20 rows, while the last page takes the remainder. E.g. 45 rows
            ' over 3 pages give rows 0-19, 20-39 and 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If
        ' Rows are 25 px apart, and subtracting (NumPagParziale - 1) * 500 restarts every page at
        ' y 280, e.g. row 20 on page 2 lands at 280 + 500 - 500 = 280. The inner test holds while
        ' RIGHEfatte, set to cont + 1 after each drawn row, is below NumeroRighe.
        For cont = STARTC To ENDC - 1
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Cells 0 and 1 are drawn together only when cell 1 is not '0', shifted left 5 px
                ' per character of cell 1.
                If DataGridView1.Rows(cont).Cells(1).Value <> "0" Then
                    e.Graphics.DrawString(DataGridView1.Rows(cont).Cells(0).Value & " " & DataGridView1.Rows(cont).Cells(1).Value, font12, Brushes.Black, 460 - (Int(DataGridView1.Rows(cont).Cells(1).Value.ToString.Length) * 5), 280 + (cont * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                e.Graphics.DrawString(DataGridView1.Rows(cont).Cells(2).Value, font12, Brushes.Black, 40, 280 + (cont * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(cont).Cells(3).Value, font12, Brushes.Black, 148, 280 + (cont * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' Row amounts with exactly one comma are printed as they are, 20 px further right;
                ' amounts without a comma get ',00' appended. E.g. '12,50' prints unchanged, while
                ' '12' prints as '12,00'.
                If UBound(Split(DataGridView1.Rows(cont).Cells(4).Value.ToString, ",")) = 1 Then
                    Scost = 20
                    Float = ""
                Else
                    Scost = 0
                    Float = ",00"
                End If

                'CHECK IF PREZZO UNITARIO EQUAL ZERO
                If DataGridView1.Rows(cont).Cells(4).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(cont).Cells(4).Value & Float, font12, Brushes.Black, 580 - (Int(DataGridView1.Rows(cont).Cells(4).Value.ToString.Length) * 5) + Scost, 280 + (cont * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                If UBound(Split(DataGridView1.Rows(cont).Cells(5).Value.ToString, ",")) = 1 Then
                    Scost = 20
                    Float = ""
                Else
                    Scost = 0
                    Float = ",00"
                End If

                'CHECK IF PREZZO equal ZERO
                If DataGridView1.Rows(cont).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(cont).Cells(5).Value & Float, font12, Brushes.Black, 700 - (Int(DataGridView1.Rows(cont).Cells(5).Value.ToString.Length) * 5) + Scost, 280 + (cont * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                RIGHEfatte = cont + 1
            End If
        Next
        'TOTALI
        If NumPagParziale = NumPagine Then

            ' Totals are drawn only on the last page and cover every row of DataGridView1, not
            ' just the rows on this page.
            Dim iva1 As Double = 0
            Dim iva2 As Double = 0
            Dim iva3 As Double = 0
            Dim iva4 As Double = 0

            Dim imp1 As Double = 0
            Dim imp2 As Double = 0
            Dim imp3 As Double = 0
            Dim imp4 As Double = 0
            Dim vdrill As Double = 0

            Dim vdrill1 As Double = 0
            Dim vdrill2 As Double = 0
            Dim vdrill3 As Double = 0
            Dim vdrill4 As Double = 0

            Dim vdrilltemp As String = ""
            Dim vdrilltemp2 As String = ""

            Dim sIva1 As String
            Dim sIva2 As String
            Dim sImp2 As String
            Dim sIva3 As String
            Dim sImp3 As String
            Dim sIva4 As String
            Dim sImp4 As String

            ' Rows are grouped by the text of cell 6 against FIVA1 to FIVA4, with cell 5 summed
            ' into ivaN and cell 7 into vdrillN. If two FIVA values are equal, the first matching
            ' Case takes the row. A row matching none adds only to vdrill, which is recomputed
            ' from the four per-rate sums after the loop.
            For i = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        iva1 += DataGridView1.Rows(i).Cells(5).Value
                        vdrill1 += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        iva2 += DataGridView1.Rows(i).Cells(5).Value
                        vdrill2 += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        iva3 += DataGridView1.Rows(i).Cells(5).Value
                        vdrill3 += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        iva4 += DataGridView1.Rows(i).Cells(5).Value
                        vdrill4 += DataGridView1.Rows(i).Cells(7).Value
                End Select
                vdrill += DataGridView1.Rows(i).Cells(7).Value
                ' The per-rate block runs once, when i reaches ENDC - 1, which on the last page is
                ' NumeroRighe - 1; the sums at that point include rows 0 to ENDC - 1.
                If i = ENDC - 1 Then
                    ' The same pattern repeats for every total. sIva1 is the number's text cut to
                    ' one digit after the comma and is used to estimate width. One decimal digit
                    ' gets '0' appended and a 10 px nudge, two or more are printed as they are
                    ' with 10 px, and no comma gets ',00'. E.g. 1234,5 prints '1234,50' at 210 -
                    ' 6*5 + 10 = 190. ToString follows the current culture, so the comma tests
                    ' assume a comma decimal separator.
                    sIva1 = If(iva1.ToString.IndexOf(",") < 0, iva1.ToString, iva1.ToString.Substring(0, iva1.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva1, ",")) = 1 Then
                        If iva1.ToString.LastIndexOf(",") = iva1.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sIva1.LastIndexOf(",") = sIva1.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, font12, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(iva1 & Float, font12, Brushes.Black, 210 - (Int(sIva1.ToString.Length) * 5) + Scost, 873)
                    Scost = 0
                    ' Rate 1 always gets a tax of zero, printed as '0,00', and its label carries
                    ' the ComboBox6 text.
                    imp1 = "0,00"
                    e.Graphics.DrawString(imp1 & ",00", font12, Brushes.Black, 300 - (Int(imp1.ToString.Length) * 5) + Scost, 873)
                    sIva2 = If(iva2.ToString.IndexOf(",") < 0, iva2.ToString, iva2.ToString.Substring(0, iva2.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva2, ",")) = 1 Then
                        If iva2.ToString.LastIndexOf(",") = iva2.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sIva2.LastIndexOf(",") = sIva2.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", font12, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(iva2 & Float, font12, Brushes.Black, 210 - (Int(sIva2.ToString.Length) * 5) + Scost, 895)
                    ' Tax per rate is (amount sum - cell 7 sum) / 100 * rate, rounded to cents
                    ' with halves away from zero. E.g. 150 and 50 at rate 22 give 22, printed
                    ' '22,00'; 10 and 0 at rate 22 give 2,2, printed '2,20'.
                    imp2 = (iva2 - vdrill2) / 100 * FIVA2
                    imp2 = Math.Round(imp2, 2, MidpointRounding.AwayFromZero)
                    sImp2 = If(imp2.ToString.IndexOf(",") < 0, imp2.ToString, imp2.ToString.Substring(0, imp2.ToString.IndexOf(",") + 2))
                    If UBound(Split(imp2, ",")) = 1 Then
                        If imp2.ToString.LastIndexOf(",") = imp2.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sImp2.LastIndexOf(",") = sImp2.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(imp2 & Float, font12, Brushes.Black, 300 - (Int(sImp2.ToString.Length) * 5) + Scost, 895)

                    sIva3 = If(iva3.ToString.IndexOf(",") < 0, iva3.ToString, iva3.ToString.Substring(0, iva3.ToString.IndexOf(",") + 2))
                    If UBound(Split(iva3, ",")) = 1 Then
                        If iva3.ToString.LastIndexOf(",") = iva3.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sIva3.LastIndexOf(",") = sIva3.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", font12, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(iva3 & Float, font12, Brushes.Black, 210 - (Int(sIva3.ToString.Length) * 5) + Scost, 917)
                    imp3 = (iva3 - vdrill3) / 100 * FIVA3
                    imp3 = Math.Round(imp3, 2, MidpointRounding.AwayFromZero)
                    sImp3 = If(imp3.ToString.IndexOf(",") < 0, imp3.ToString, imp3.ToString.Substring(0, imp3.ToString.IndexOf(",") + 2))
                    If UBound(Split(imp3, ",")) = 1 Then
                        If imp3.ToString.LastIndexOf(",") = imp3.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sImp3.LastIndexOf(",") = sImp3.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(imp3 & Float, font12, Brushes.Black, 300 - (Int(sImp3.ToString.Length) * 5) + Scost, 917)

                    sIva4 = If(iva4.ToString.IndexOf(",") < 0, iva4.ToString, iva4.ToString.Substring(0, iva4.ToString.IndexOf(",") + 2))
                    If UBound(Split(sIva4, ",")) = 1 Then
                        If iva4.ToString.LastIndexOf(",") = iva4.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sIva4.LastIndexOf(",") = sIva4.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", font12, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(iva4 & Float, font12, Brushes.Black, 210 - (Int(sIva4.ToString.Length) * 5) + Scost, 939)
                    imp4 = (iva4 - vdrill4) / 100 * FIVA4
                    imp4 = Math.Round(imp4, 2, MidpointRounding.AwayFromZero)
                    sImp4 = If(imp4.ToString.IndexOf(",") < 0, imp4.ToString, imp4.ToString.Substring(0, imp4.ToString.IndexOf(",") + 2))
                    If UBound(Split(imp4, ",")) = 1 Then
                        If imp4.ToString.LastIndexOf(",") = imp4.ToString.Length - 2 Then
                            Scost = 10
                            Float = "0"
                        ElseIf sImp4.LastIndexOf(",") = sImp4.Length - 1 Then
                            Scost = 20
                            Float = "00"
                        Else
                            Scost = 10
                            Float = ""
                        End If
                    Else
                        Scost = 0
                        Float = ",00"
                    End If
                    e.Graphics.DrawString(imp4 & Float, font12, Brushes.Black, 300 - (Int(sImp4.ToString.Length) * 5) + Scost, 939)
                End If
            Next

            ' The cell 7 total at y 807 is the sum of the four per-rate sums, so rows whose cell 6
            ' matches no rate are left out.
            vdrill = vdrill1 + vdrill2 + vdrill3 + vdrill4
            Dim sVdrill As String = If(vdrill.ToString.IndexOf(",") < 0, vdrill.ToString, vdrill.ToString.Substring(0, vdrill.ToString.IndexOf(",") + 2))
            If UBound(Split(vdrill, ",")) = 1 Then
                If vdrill.ToString.LastIndexOf(",") = vdrill.ToString.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf sVdrill.LastIndexOf(",") = sVdrill.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Scost = 10
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(vdrill & Float, font12, Brushes.Black, 250 - (Int(sVdrill.ToString.Length) * 5) + Scost, 807)

            ' vvtot is the sum of the four rate amounts and is drawn at the left of the y 807
            ' line, near x 90.
            Dim vvtot As Object = iva1 + iva2 + iva3 + iva4
            vdrilltemp = If(vvtot.ToString.IndexOf(",") < 0, vvtot.ToString, vvtot.ToString.Substring(0, vvtot.ToString.IndexOf(",") + 2))
            If UBound(Split(vvtot, ",")) = 1 Then
                If vvtot.ToString.LastIndexOf(",") = vvtot.ToString.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf vdrilltemp.LastIndexOf(",") = vdrilltemp.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Scost = 10
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(vvtot & Float, font12, Brushes.Black, 90 - (Int(vdrilltemp.ToString.Length) * 5) + Scost, 807)

            Dim vtot As Double
            ' Multiplying the text by 1 forces a numeric conversion, so a non-numeric
            ' box jumps to L0. Total = amount sum - cell 7 sum + TextBox15 + TextBox16 +
            ' TextBox17.
            vtot = vvtot - vdrill + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            vdrilltemp2 = If(vtot.ToString.IndexOf(",") < 0, vtot.ToString, vtot.ToString.Substring(0, vtot.ToString.IndexOf(",") + 2))
            If UBound(Split(vtot, ",")) = 1 Then
                If vtot.ToString.LastIndexOf(",") = vtot.ToString.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf vdrilltemp2.LastIndexOf(",") = vdrilltemp2.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Scost = 10
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            ' Unlike the other totals, this position uses the length of the full vtot text rather
            ' than the one-decimal cut.
            e.Graphics.DrawString(vtot & Float, font12, Brushes.Black, 700 - (Int(vtot.ToString.Length) * 5) + Scost, 807)

            ' vivatot is the sum of the four taxes, of which imp1 is always 0.
            Dim vivatot As Double = imp1 + imp2 + imp3 + imp4
            Dim sVivatot As String = If(vivatot.ToString.IndexOf(",") < 0, vivatot.ToString, vivatot.ToString.Substring(0, vivatot.ToString.IndexOf(",") + 2))
            If UBound(Split(vivatot, ",")) = 1 Then
                If vivatot.ToString.LastIndexOf(",") = vivatot.ToString.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf sVivatot.LastIndexOf(",") = sVivatot.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Scost = 10
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(vivatot & Float, font12, Brushes.Black, 595 - (Int(sVivatot.ToString.Length) * 5) + Scost, 840)

            'Totale 
            Dim vtotest As Object = vtot + vivatot
            ' The grand total printed at y 840 is read from DataGridView3 column 1, row 0, and
            ' formatted with the simpler one-comma rule used for row amounts.
            vtotest = DataGridView3(1, 0).Value
            If UBound(Split(vtotest, ",")) = 1 Then
                Scost = 20
                Float = ""
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(vtotest & Float, font12, Brushes.Black, 700 - (Int(vtotest.ToString.Length) * 5) + Scost, 840)

            'Inps
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & Float, font12, Brushes.Black, 100, 840)
            'Ritenuta
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & Float, font12, Brushes.Black, 250, 840)
            'No vat
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Scost = 10
                    Float = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    Scost = 20
                    Float = "00"
                Else
                    Float = ""
                End If
            Else
                Scost = 0
                Float = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & Float, font12, Brushes.Black, 430, 840)

            ' Last page: printing stops and the paging fields are reset, so the next print job
            ' starts again from row 0 on page 1.
            e.HasMorePages = False

            'Calcolo 
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' The page count rounds up per 20 rows: 45 rows give Int(1 + 2.25 - 0.01) = Int(3.24)
            ' = 3, while exactly 40 rows give Int(2.99) = 2, so no empty page is added.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count / 20) - 0.01))
            RIGHEfatte = 0
        Else

            ' More pages follow: the framework calls this handler again, and it continues from the
            ' ENDC left here.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If
        ' On the normal path execution then falls into L0 with no pending error, so only the font
        ' disposal runs.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

L0:     'Error Handler
        ' Error path: it closes any reader still open and the connection, shows a message, and
        ' appends one line to Error.log in the application folder with the time, error number and
        ' description.
        If Err.Number = 0 Then
            'No Error
        Else
            If Rs2 IsNot Nothing AndAlso Not Rs2.IsClosed Then Rs2.Close()
            If Rs IsNot Nothing AndAlso Not Rs.IsClosed Then Rs.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filename As String = Application.StartupPath & "\Error.log"
            ' Date and time parts are written without zero padding, and the line ends with a line
            ' break so each error takes one line.
            Dim separ() As String = {Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + CStr(Date.Now.Hour) + ":" + CStr(Date.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf}
            File.AppendAllText(filename, String.Concat(separ))
        End If
        Font11.Dispose()
        font12.Dispose()
        Font13.Dispose()
        Font10.Dispose()
        Font2b.Dispose()
        Font9.Dispose()
    End Sub
End Class
