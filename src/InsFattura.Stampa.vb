' Draws one page of an invoice each time the print document asks for a page, using form controls,
' the invoice grid and the first row of the DatiFatture table. The company header comes from the
' database, the customer block and invoice number from the form's text boxes, and the item rows
' from DataGridView1, twenty per page. Paging state lives in form fields (STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe, RIGHEfatte): each call advances them and sets
' HasMorePages, and the last page draws the per-rate totals and then resets them for the next
' print. Amounts are handled as text with a comma as decimal separator and right-aligned by
' shifting x five units per character.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Math
Imports MySql.Data
Imports System.Data.Sql
Imports System.Data.OleDb
Imports System.IO



Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form


  
    ''' <summary>
    ''' Called once per printed page. Nothing carries over between pages in locals; the paging
    ''' fields must already hold the values left by the reset at the end of the last page (page 1,
    ''' STARTC and ENDC at 0, NumPagine derived from the row count) before the first call.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        ' Until the handler switches below, errors are skipped and drawing carries on, so a failed
        ' connection open or a missing background image does not stop the page.
        On Error Resume Next


        Dim objCmd As New OleDbCommand
        ' The connection is reopened on each page because every page ends by closing it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmd.Connection = objConnection

        Dim c As Integer = 0
        Dim d As String

      
        Dim font8 As New Font("Arial", 8)
        Dim font10 As New Font("Arial", 10)
        Dim font11bold As New Font("Arial", 11, FontStyle.Bold)
        Dim font11 As New Font("Arial", 10)
        Dim font16 As New Font("Arial", 16, FontStyle.Bold)
        Dim font7 As New Font("Arial", 7, FontStyle.Bold)



        ' The background form image is stretched over 800 by 1200 units of the page; everything
        ' else is drawn on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error skips the rest of the page and goes to L0, where the reader
        ' and the connection are closed.
        On Error GoTo L0

        Dim sqlselect As String
        sqlselect = "Select * FROM DatiFatture"
        Dim myCmdselect As New OleDbCommand(sqlselect, objConnection)
        ' Only the first row of DatiFatture is read, and its columns are addressed by position. If
        ' the table is empty, Read returns False and the first column access raises an error,
        ' which jumps to L0.
        Dim DrSelect As OleDbDataReader = myCmdselect.ExecuteReader
        DrSelect.Read()

        Dim testo As String


        ' CStr on a null column raises an error, which also goes to L0.
        Dim LogoImagePath As String = CStr(DrSelect(10))


        ' With a logo on disk, the logo fills the top-left box and the company lines shrink to
        ' 7-point text under it (y 111 to 151); without one, the same lines are drawn in bold
        ' 11-point from y 20, 25 units apart.
        If IO.File.Exists(LogoImagePath) Then
            Dim logoImg As Image = Image.FromFile(LogoImagePath)
            e.Graphics.DrawImage(logoImg, 40, 10, 200, 100)
            ' Disposing releases the lock that Image.FromFile keeps on the logo file.
            logoImg.Dispose()

            testo = DrSelect(1).ToString()
            e.Graphics.DrawString(testo, font7, Brushes.Black, 40, 111)

            testo = DrSelect(2).ToString() & "   N° " & DrSelect(3).ToString()
            e.Graphics.DrawString(testo, font7, Brushes.Black, 40, 121)

            testo = "CAP " & DrSelect(4).ToString() & " - " & DrSelect(5).ToString() & " - " & DrSelect(6).ToString()
            e.Graphics.DrawString(testo, font7, Brushes.Black, 40, 131)


            testo = "Piva " & DrSelect(7).ToString() & " - CF " & DrSelect(8).ToString()
            e.Graphics.DrawString(testo, font7, Brushes.Black, 40, 141)

            ' Column 9 is optional: an empty value leaves its line out.
            If DrSelect(9).ToString() <> "" Then
                testo = "Reg. Sanità N° " & DrSelect(9).ToString()
                e.Graphics.DrawString(testo, font7, Brushes.Black, 40, 151)

            End If

        Else
            '   disegna la ragione sociale

            testo = DrSelect(1).ToString()
            e.Graphics.DrawString(testo, font11bold, Brushes.Black, 40, 20)

            testo = DrSelect(2).ToString() & "   N° " & DrSelect(3).ToString()
            e.Graphics.DrawString(testo, font11bold, Brushes.Black, 40, 45)

            testo = "CAP " & DrSelect(4).ToString() & " - " & DrSelect(5).ToString() & " - " & DrSelect(6).ToString()
            e.Graphics.DrawString(testo, font11bold, Brushes.Black, 40, 70)


            testo = "Piva " & DrSelect(7).ToString() & " - CF " & DrSelect(8).ToString()
            e.Graphics.DrawString(testo, font11bold, Brushes.Black, 40, 95)

            If DrSelect(9).ToString() <> "" Then
                testo = "Reg. Sanità N° " & DrSelect(9).ToString()
                e.Graphics.DrawString(testo, font11bold, Brushes.Black, 40, 120)

            End If

        End If

        ' The reader is closed here so the connection is free for later use; L0 closes it only if
        ' it is still open.
        DrSelect.Close()


        ' The customer block sits at x 450, one line every 20 units, taken straight from the form.
        testo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(testo, font10, Brushes.Black, 450, 40)


        ' CheckBox2 decides whether "Via " is put before the street text.
        If CheckBox2.Checked Then
            testo = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        Else
            testo = TextBox4.Text & " N° " & TextBox5.Text

        End If


        e.Graphics.DrawString(testo, font10, Brushes.Black, 450, 60)

        testo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(testo, font10, Brushes.Black, 450, 80)

        testo = TextBox8.Text
        e.Graphics.DrawString(testo, font10, Brushes.Black, 505, 175)

        testo = TextBox9.Text
        e.Graphics.DrawString(testo, font8, Brushes.Black, 640, 175)


        testo = "Fattura"
        e.Graphics.DrawString(testo, font10, Brushes.Black, 40, 175)

        ' The last four characters of TextBox2 are read as a year; text shorter than four
        ' characters or not numeric raises an error and goes to L0. Before 2013 the number is
        ' printed alone, plus the ComboBox7 suffix, at x 210. From 2013 on the year is added and
        ' the text is shifted left five units per character: "12/2014" has 7 characters, so it
        ' starts at 210 - 35 = 175.
        If Int(TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)) < 2013 Then
            ' A single space in ComboBox7 means no suffix.
            If Not ComboBox7.Text = " " Then
                testo = TextBox1.Text & "/" & ComboBox7.Text
            Else
                testo = TextBox1.Text

            End If
            e.Graphics.DrawString(testo, font10, Brushes.Black, 210, 175)
        Else
            If Not ComboBox7.Text = " " Then
                testo = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4) & "/" & ComboBox7.Text
            Else
                testo = TextBox1.Text & "/" & TextBox2.Text.Substring(TextBox2.Text.Length - 4, 4)

            End If
            e.Graphics.DrawString(testo, font10, Brushes.Black, 210 - (testo.Length * 5), 175)
        End If


      
        testo = TextBox2.Text
        e.Graphics.DrawString(testo, font10, Brushes.Black, 280, 175)


        ' The page counter reads "current/total", e.g. "2/3".
        testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(testo, font10, Brushes.Black, 375, 175)

        testo = ComboBox4.Text
        e.Graphics.DrawString(testo, font10, Brushes.Black, 40, 240)

        If Not TextBox23.Text = "" Then
            testo = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(testo, font10, Brushes.Black, 40, 205)

        End If
      
        ' The exemption line appears only while ComboBox6 is shown on the form.
        If ComboBox6.Visible Then
            testo = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(testo, font10, Brushes.Black, 40, 963)

        End If


        ' Picks this page's row slice from STARTC up to ENDC - 1: twenty rows per page, and up to
        ' NumeroRighe on the last page. With 45 rows on three pages, page 1 gets rows 0-19, page 2
        ' gets 20-39 and page 3 gets 40-44. STARTC copies the previous ENDC, so pages must be
        ' printed in order.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe

        Else

            STARTC = ENDC
            ENDC = ENDC + 20
        End If


        Dim i As Integer

        ' Each row is drawn 25 units below the previous one. Subtracting (page - 1) * 20 * 25
        ' brings the first row of every page back to y 280: row 20 on page 2 lands at 280 + 500 -
        ' 500 = 280.
        For i = STARTC To ENDC - 1

            ' RIGHEfatte counts rows already drawn and is set to i + 1 after each one; once it
            ' reaches NumeroRighe, no further row is printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then


                ' Columns 0 and 1 are printed together, ending near x 460; the pair is skipped
                ' when column 1 is "0".
                If Not DataGridView1.Rows(i).Cells(1).Value = "0" Then

                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, font10, Brushes.Black, 460 - (Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5), 280 + (i * 25) - ((NumPagParziale - 1) * (20) * 25))

                End If
            
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, font10, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * (20) * 25))

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, font10, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * (20) * 25))

                ' Columns 4 and 5 are amounts kept as text. A value with exactly one comma already
                ' has decimals and is moved 20 units right; a value without one gets ",00" added.
                ' "15" prints as "15,00" starting at 580 - 10 = 570, while "15,5" prints unchanged
                ' at 580 - 20 + 20 = 580.
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    c = 20
                    d = ""
                Else
                    c = 0
                    d = ",00"
                End If



                ' Only amounts written exactly as "0,00" are left blank; "0" has no comma, so it
                ' still prints as "0,00".
                If Not DataGridView1.Rows(i).Cells(4).Value = "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & d, font10, Brushes.Black, 580 - (Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5) + c, 280 + (i * 25) - ((NumPagParziale - 1) * (20) * 25))
                End If

                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    c = 20
                    d = ""
                Else
                    c = 0
                    d = ",00"
                End If


                If Not DataGridView1.Rows(i).Cells(5).Value = "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & d, font10, Brushes.Black, 700 - (Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5) + c, 280 + (i * 25) - ((NumPagParziale - 1) * (20) * 25))

                End If
                RIGHEfatte = i + 1
            End If

        Next i

        ' Only the last page carries the summary: taxable amounts and tax per rate, the grand
        ' totals and the values of TextBox15 to TextBox17.
        If NumPagParziale = NumPagine Then
            Dim s1, I1, A1, Y1, M1, M2, M3, M4, M1d, M2d, M3d, M4d, TOTIV As Double
            Dim TOTIVA As String
            Dim p1, p11, p12, p13, p14 As String
            Dim TOTIMP, TOTFATT As Object
            Dim r As Integer

            M3d = 0
            M4d = 0
            M2d = 0
            M1d = 0
            S1 = 0
            I1 = 0
            A1 = 0
            TOTIV = 0
            M2 = 0
            M1 = 0
            Y1 = 0
            M4 = 0
            M3 = 0
            p1 = ""
            p11 = ""


            Dim totsconto As Double

            ' Sums over every grid row, not only this page's rows. Each row goes into a bucket by
            ' matching column 6 against the four rate texts on Principale: column 5 is added to
            ' M1d..M4d and column 7 to M1..M4. A row matching no rate joins no bucket, and if two
            ' rate texts are equal, only the first matching Case takes the row.
            For r = 0 To DataGridView1.RowCount - 1


                Select Case DataGridView1.Rows(r).Cells(6).Value.ToString


                    Case Principale.IVA1.Text
                        M1d = M1d + DataGridView1.Rows(r).Cells(5).Value
                        M1 = M1 + DataGridView1.Rows(r).Cells(7).Value


                    Case Principale.IVA2.Text
                        M2d = M2d + DataGridView1.Rows(r).Cells(5).Value
                        M2 = M2 + DataGridView1.Rows(r).Cells(7).Value

                    Case Principale.IVA3.Text
                        M3d = M3d + DataGridView1.Rows(r).Cells(5).Value
                        M3 = M3 + DataGridView1.Rows(r).Cells(7).Value

                    Case Principale.IVA4.Text
                        M4d = M4d + DataGridView1.Rows(r).Cells(5).Value
                        M4 = M4 + DataGridView1.Rows(r).Cells(7).Value

                End Select
               
                TOTIV = TOTIV + DataGridView1.Rows(r).Cells(7).Value

                ' The summary block is drawn once, on the row with index ENDC - 1. Its sums are
                ' complete only when that is the last grid row, which holds when NumeroRighe
                ' equals the row count.
                If r = ENDC - 1 Then

                    ' Every amount below is formatted the same way. p12 (or p1, p13, p14) is the
                    ' number as text, cut one digit after the comma, and is used to place it. One
                    ' decimal gets "0" added and shifts 10 right; two decimals add nothing and
                    ' shift 10; no comma adds ",00". For example, 12.5 gives "12,5" (4 characters)
                    ' and prints "12,50" at 210 - 20 + 10 = 200, while 1234 prints "1234,00" at
                    ' 210 - 20 = 190.
                    p12 = If(M1d.ToString.IndexOf(",") < 0, M1d.ToString, M1d.ToString.Substring(0, M1d.ToString.IndexOf(",") + 2))
                    If UBound(Split(M1d, ",")) = 1 Then

                        If M1d.ToString.LastIndexOf(",") = M1d.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p12.LastIndexOf(",") = p12.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If
                        
                    Else
                        c = 0
                        d = ",00"
                    End If


                    ' The first rate's label also carries ComboBox6's text. Its tax column always
                    ' shows "0,00": s1 is zero and adds nothing to the tax total.
                    e.Graphics.DrawString(Principale.IVA1.Text & "%" & ComboBox6.Text, font10, Brushes.Black, 97, 873)
                    e.Graphics.DrawString(M1d & d, font10, Brushes.Black, 210 - (Int(p12.ToString.Length) * 5) + c, 873)

                    c = 0

                    s1 = CDbl("0,00")
                    e.Graphics.DrawString(s1 & ",00", font10, Brushes.Black, 300 - (Int(s1.ToString.Length) * 5) + c, 873)

                    p13 = If(M2d.ToString.IndexOf(",") < 0, M2d.ToString, M2d.ToString.Substring(0, M2d.ToString.IndexOf(",") + 2))
                    If UBound(Split(M2d, ",")) = 1 Then

                        If M2d.ToString.LastIndexOf(",") = M2d.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p13.LastIndexOf(",") = p13.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If

                    Else
                        c = 0
                        d = ",00"

                    End If

                    e.Graphics.DrawString(Principale.IVA2.Text & "%", font10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(M2d & d, font10, Brushes.Black, 210 - (Int(p13.ToString.Length) * 5) + c, 895)


                    ' Tax for the second rate is (M2d - M2) divided by 100 and multiplied by the
                    ' rate, then rounded to cents with halves away from zero. M2d 122, M2 22 and a
                    ' rate of 22 give 100 / 100 * 22 = 22. CDbl raises an error on a rate text
                    ' that is not a number, which jumps to L0.
                    A1 = (M2d - M2) / 100 * CDbl(Principale.IVA2.Text)


                    A1 = Math.Round(A1, 2, MidpointRounding.AwayFromZero)


                    p12 = If(a1.ToString.IndexOf(",") < 0, a1.ToString, a1.ToString.Substring(0, a1.ToString.IndexOf(",") + 2))

                    If UBound(Split(a1, ",")) = 1 Then


                        If a1.ToString.LastIndexOf(",") = a1.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p12.LastIndexOf(",") = p12.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If

                    Else
                        c = 0
                        d = ",00"
                    End If

                    e.Graphics.DrawString(a1 & d, font10, Brushes.Black, 300 - (Int(p12.ToString.Length) * 5) + c, 895)

                    p1 = If(M3d.ToString.IndexOf(",") < 0, M3d.ToString, M3d.ToString.Substring(0, M3d.ToString.IndexOf(",") + 2))
                    If UBound(Split(M3d, ",")) = 1 Then

                        If M3d.ToString.LastIndexOf(",") = M3d.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p1.LastIndexOf(",") = p1.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If

                    Else
                        c = 0
                        d = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA3.Text & "%", font10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(M3d & d, font10, Brushes.Black, 210 - (Int(p1.ToString.Length) * 5) + c, 917)

                    ' The third and fourth rates use the same computation, and their results feed
                    ' the tax total.
                    I1 = (M3d - M3) / 100 * CDbl(Principale.IVA3.Text)

                    i1 = Math.Round(i1, 2, MidpointRounding.AwayFromZero)

                    p13 = i1.ToString.Substring(0, I1.ToString.IndexOf(",") + 2)

                    If UBound(Split(i1, ",")) = 1 Then

                        If i1.ToString.LastIndexOf(",") = i1.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p13.LastIndexOf(",") = p13.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If
                      
                    Else
                        c = 0
                        d = ",00"

                    End If

                    e.Graphics.DrawString(i1 & d, font10, Brushes.Black, 300 - (Int(p13.ToString.Length) * 5) + c, 917)

                    P14 = If(M4d.ToString.IndexOf(",") < 0, M4d.ToString, M4d.ToString.Substring(0, M4d.ToString.IndexOf(",") + 2))
                    If UBound(Split(p14, ",")) = 1 Then

                        If M4d.ToString.LastIndexOf(",") = M4d.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p14.LastIndexOf(",") = p14.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If

                    Else
                        c = 0
                        d = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA4.Text & "%", font10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(M4d & d, font10, Brushes.Black, 210 - (Int(p14.ToString.Length) * 5) + c, 939)

                    Y1 = (M4d - M4) / 100 * CDbl(Principale.IVA4.Text)

                    y1 = Math.Round(y1, 2, MidpointRounding.AwayFromZero)
                    P13 = If(y1.ToString.IndexOf(",") < 0, y1.ToString, y1.ToString.Substring(0, y1.ToString.IndexOf(",") + 2))

                    If UBound(Split(y1, ",")) = 1 Then

                        If y1.ToString.LastIndexOf(",") = y1.ToString.Length - 2 Then
                            c = 10
                            d = "0"
                        ElseIf p13.LastIndexOf(",") = p13.Length - 1 Then
                            c = 20
                            d = "00"
                        Else
                            c = 10
                            d = ""
                        End If

                    Else
                        c = 0
                        d = ",00"

                    End If

                    e.Graphics.DrawString(y1 & d, font10, Brushes.Black, 300 - (Int(p13.ToString.Length) * 5) + c, 939)

                End If

            Next

            ' TOTIV is rebuilt from the four buckets, replacing the running sum from the loop, so
            ' rows with no matching rate are not in it.
            TOTIV = m1 + m2 + m3 + m4


            TOTIVA = If(TOTIV.ToString.IndexOf(",") < 0, TOTIV.ToString, TOTIV.ToString.Substring(0, TOTIV.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTIV, ",")) = 1 Then

                If TOTIV.ToString.LastIndexOf(",") = TOTIV.ToString.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf TOTIVA.LastIndexOf(",") = TOTIVA.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    c = 10
                    d = ""
                End If

            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(TOTIV & d, font10, Brushes.Black, 250 - (Int(TOTIVA.ToString.Length) * 5) + c, 807)


            ' TOTIMP is the sum of the column 5 buckets. Although declared as Object, it holds a
            ' Double and is formatted like the other amounts.
            TOTIMP = M1d + M2d + M3d + M4d

            p1 = If(TOTIMP.ToString.IndexOf(",") < 0, TOTIMP.ToString, TOTIMP.ToString.Substring(0, TOTIMP.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTIMP, ",")) = 1 Then

                If TOTIMP.ToString.LastIndexOf(",") = TOTIMP.ToString.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf p1.LastIndexOf(",") = p1.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    c = 10
                    d = ""
                End If

            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(TOTIMP & d, font10, Brushes.Black, 90 - (Int(p1.ToString.Length) * 5) + c, 807)


            ' Multiplying by 1 turns the text boxes into numbers. A non-numeric box
            ' raises an error and jumps to L0, so nothing after this line is drawn.
            totsconto = TOTIMP - TOTIV + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)

            ' As a worked case, TOTIMP 122 and TOTIV 22, with only TextBox15 holding 5, give 122 -
            ' 22 + 5 = 105. It is right-aligned at 700 by its full text length, not the cut text.
            p13 = If(totsconto.ToString.IndexOf(",") < 0, totsconto.ToString, totsconto.ToString.Substring(0, totsconto.ToString.IndexOf(",") + 2))

            If UBound(Split(totsconto, ",")) = 1 Then


                If totsconto.ToString.LastIndexOf(",") = totsconto.ToString.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf p13.LastIndexOf(",") = p13.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    c = 10
                    d = ""
                End If

            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(totsconto & d, font10, Brushes.Black, 700 - (Int(totsconto.ToString.Length) * 5) + c, 807)


            ' The total tax is the sum of the four per-rate taxes, each already rounded to cents.
            i1 = s1 + A1 + I1 + Y1


            p1 = If(i1.ToString.IndexOf(",") < 0, i1.ToString, i1.ToString.Substring(0, i1.ToString.IndexOf(",") + 2))

            If UBound(Split(i1, ",")) = 1 Then

                If i1.ToString.LastIndexOf(",") = i1.ToString.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf p1.LastIndexOf(",") = p1.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    c = 10
                    d = ""
                End If
            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(i1 & d, font10, Brushes.Black, 595 - (Int(p1.ToString.Length) * 5) + c, 840)


            ' The invoice total is not computed here. It is read from column 1 of the first row of
            ' DataGridView3, and only the comma check decides whether ",00" is added.
            TOTFATT = DataGridView3(1, 0).Value

            If UBound(Split(TOTFATT, ",")) = 1 Then

                c = 20
                d = ""
            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(TOTFATT & d, font10, Brushes.Black, 700 - (Int(TOTFATT.ToString.Length) * 5) + c, 840)


            ' TextBox15 to TextBox17 are printed at fixed x positions, so the shift c set here has
            ' no effect. Only the padding d matters: "5,5" prints as "5,50".
            If UBound(Split(TextBox15.Text, ",")) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    d = ""
                End If
            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & d, font10, Brushes.Black, 100, 840)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then

                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    d = ""
                End If
            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & d, font10, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then

                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    c = 10
                    d = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    c = 20
                    d = "00"
                Else
                    d = ""
                End If

            Else
                c = 0
                d = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & d, font10, Brushes.Black, 430, 840)


            ' Ends the print job and resets the paging fields for the next one. NumPagine rounds
            ' up to whole pages of 20: 45 rows give Int(1 + 2.25 - 0.01) = 3, and 40 rows give
            ' Int(2.99) = 2. The 0.01 keeps an exact multiple of 20 from adding an empty page.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count


            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
            RigaI = 0

        Else

            ' Rows remain, so the print document raises PrintPage again and the next call draws
            ' the next slice.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If


        ' The connection is closed here, and again after L0 when the error jump was taken.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

L0:
        ' Reached on every page, with or without an error. Err.Number is nonzero only after an
        ' error jump, because the On Error GoTo above cleared any error skipped earlier. The error
        ' is shown and appended to Error.log in the startup folder, and paging is reset so the
        ' next print starts at page 1. HasMorePages is not set on this path, so printing stops
        ' after this page.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            STARTC = 0 : ENDC = 0 : NumPagParziale = 1 : RIGHEfatte = 0 : RigaI = 0
        End If
        ' Both may still be open after an error jump; on the normal path they are already closed
        ' and these checks do nothing.
        If DrSelect IsNot Nothing AndAlso Not DrSelect.IsClosed Then DrSelect.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The fonts are created on every page, so they are disposed on every page.
        font8.Dispose() : font10.Dispose() : font11bold.Dispose() : font11.Dispose() : font16.Dispose() : font7.Dispose()


    End Sub
   

  
End Class
