' Draws one page of an invoice each time the print document raises its page event: the issuer
' header comes from the database, while the customer, the document data and the line items come
' from the form's controls. Line items are paged twenty at a time through the form-level counters
' STARTC, ENDC, NumPagParziale, NumPagine, RIGHEfatte and NumeroRighe, which keep their values
' between page events. On the last page the handler also sums the rows per rate into the tax
' summary and the totals block, then resets those counters for the next print job. Amounts are
' placed by character count and padded by looking for a comma, so the layout relies on numbers
' formatting with a comma as the decimal separator.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelOLD = Microsoft.Office.Interop.Excel

Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per page. Setting HasMorePages to True at the end makes the print engine call it
    ''' again for the next page, so all paging state lives in form fields rather than locals.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Errors in this first section are ignored, so a missing or unreadable background image
        ' still lets the rest of the page print.
        On Error Resume Next

        Dim myCommand3 As New OleDbCommand

        ' Each page closes the connection when it finishes, so every page event reopens it here.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        myCommand3.Connection = objConnection

        Dim SPAZIO As Integer
        SPAZIO = 0
        Dim QI As String

        ' All six fonts are disposed at the very end, which is also reached after an error because
        ' Fine falls through to the Dispose calls.
        Dim Kfont As Font = New Font("Arial", 8)
        Dim Lfont As Font = New Font("Arial", 10)
        Dim Mfont As Font = New Font("Arial", 11, FontStyle.Bold)
        Dim Nfont As Font = New Font("Arial", 10)
        Dim Ofont As Font = New Font("Arial", 16, FontStyle.Bold)
        Dim smallfont As Font = New Font("Arial", 7, FontStyle.Bold)

        ' Draws the image held in ArcImg's PictureBox1 stretched to 800 by 1200 at the origin,
        ' before anything else, so all text lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)


        ' From here on, any error jumps to Fine. The remaining drawing is then skipped; Fine
        ' closes the readers and the connection, reports the error and resets the page counters.
        On Error GoTo Fine

        Dim COMMAND As String
        Dim I, ID As Integer
        Dim TOT1, TOTIVA3 As Double
        Dim TOTARR2 As String
        Dim TOTIVA4 As Double
        Dim TOTARR3 As String
        Dim TOTImp2 As Double
        Dim TOTARR As String
        Dim ALIQ1 As Double
        Dim IVARIT1 As String
        Dim ALIQ3 As Double
        Dim IVARIT3 As String
        Dim ALIQ4 As Double
        Dim IVARIT4 As String
        Dim ALIQ2 As Double
        Dim IVARIT2 As String
        Dim TOTALEFATTURA, SUBTOTALE As Object
        Dim RITENUTE As Double
        Dim RIT, SUBARR As String
        Dim TOTIVA As Double
        Dim RITENVIS As String
        Dim TOTImp, TOTImp4, TOTImp5, TOTImp3, TOTMERCE As Double
        Dim IMPARR As String
        Dim FileImg As String

        Dim DATAFATT As Date

        ' OleDb binds "?" placeholders by position, so the three AddWithValue calls must stay in
        ' the order Numero, Anno, Numerazione.
        COMMAND = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)"
        Dim myCommand4 As New OleDbCommand(COMMAND, objConnection)
        ' CInt raises an error on a non-numeric combo text, which jumps to Fine and prints nothing
        ' further on this page.
        myCommand4.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        myCommand4.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        myCommand4.Parameters.AddWithValue("?", ComboBox10.Text)
        Dim myReader4 As OleDbDataReader

        myReader4 = myCommand4.ExecuteReader

        ' The result of Read is not checked: if no invoice matches, reading column 0 raises an
        ' error and control goes to Fine.
        myReader4.Read()

        ID = myReader4(0)

        myReader4.Close()

        ' ID is an Integer, so concatenating it into the SQL yields only digits.
        COMMAND = "Select * FROM IntestazioneFattura Where Fattura=" & ID

        Dim myCommand7 As New OleDbCommand(COMMAND, objConnection)
        Dim myReader7 As OleDbDataReader

        myReader7 = myCommand7.ExecuteReader

        myReader7.Read()

        ' Column 10 holds a file path. Its existence picks the header layout: logo plus small text
        ' below it, or large bold text with no logo.
        FileImg = myReader7(10)

        If File.Exists(FileImg) Then

            ' Image.FromFile keeps the file open until the image is disposed, so disposing right
            ' after drawing releases it.
            Dim LogoImg As Image = Image.FromFile(FileImg)
            e.Graphics.DrawImage(LogoImg, 40, 10, 200, 100)
            LogoImg.Dispose()

            COMMAND = myReader7(1).ToString
            e.Graphics.DrawString(COMMAND, smallfont, Brushes.Black, 40, 111)
            COMMAND = myReader7(2).ToString & "   N° " & myReader7(3).ToString
            e.Graphics.DrawString(COMMAND, smallfont, Brushes.Black, 40, 121)
            COMMAND = "CAP " & myReader7(4).ToString & " - " & myReader7(5).ToString & " - " & myReader7(6).ToString
            e.Graphics.DrawString(COMMAND, smallfont, Brushes.Black, 40, 131)
            COMMAND = "Piva " & myReader7(7).ToString & " - CF " & myReader7(8).ToString
            e.Graphics.DrawString(COMMAND, smallfont, Brushes.Black, 40, 141)
            ' The column 9 line is printed only when that column is non-empty; otherwise its slot
            ' stays blank.
            If myReader7(9).ToString <> "" Then
                COMMAND = "Reg. Sanità N° " & myReader7(9).ToString
                e.Graphics.DrawString(COMMAND, smallfont, Brushes.Black, 40, 151)
            End If

        Else

            COMMAND = myReader7(1).ToString
            e.Graphics.DrawString(COMMAND, Mfont, Brushes.Black, 40, 20)
            COMMAND = myReader7(2).ToString & "   N° " & myReader7(3).ToString
            e.Graphics.DrawString(COMMAND, Mfont, Brushes.Black, 40, 45)
            COMMAND = "CAP " & myReader7(4).ToString & " - " & myReader7(5).ToString & " - " & myReader7(6).ToString
            e.Graphics.DrawString(COMMAND, Mfont, Brushes.Black, 40, 70)
            COMMAND = "Piva " & myReader7(7).ToString & " - CF " & myReader7(8).ToString
            e.Graphics.DrawString(COMMAND, Mfont, Brushes.Black, 40, 95)
            If myReader7(9).ToString <> "" Then
                COMMAND = "Reg. Sanità N° " & myReader7(9).ToString
                e.Graphics.DrawString(COMMAND, Mfont, Brushes.Black, 40, 120)
            End If

        End If

        myReader7.Close()

        ' The customer block is drawn from the form's text boxes at x 450, 20 units apart.
        COMMAND = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 450, 40)
        COMMAND = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 450, 60)
        COMMAND = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 450, 80)

        COMMAND = TextBox8.Text
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 505, 175)
        COMMAND = TextBox9.Text
        e.Graphics.DrawString(COMMAND, Kfont, Brushes.Black, 640, 175)

        ' The date is built as day/month/year text from GIORNO and two combo boxes, then converted
        ' to Date. An invalid combination raises an error that jumps to Fine.
        DATAFATT = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        COMMAND = "Fattura"
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 40, 175)
        ' For years before 2013 the number is drawn as number/series at a fixed x. From 2013 the
        ' year is inserted and x moves left by 5 per character, roughly right-aligning it:
        ' "12/2015/A" has 9 characters and is drawn at 210 - 45 = 165.
        If Int(ComboBox1.Text) < 2013 Then
            ' A series of a single space counts as no series, so only the number (and year) is
            ' printed.
            If ComboBox10.Text <> " " Then
                COMMAND = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                COMMAND = ComboBox7.Text
            End If
            e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 210, 175)
        Else
            If ComboBox10.Text <> " " Then
                COMMAND = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                COMMAND = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 210 - (COMMAND.Length * 5), 175)
        End If


        COMMAND = DATAFATT
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 280, 175)

        ' Prints the page indicator as current page over total pages, using the form-level
        ' counters.
        COMMAND = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 375, 175)

        COMMAND = ComboBox4.Text
        e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
            COMMAND = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 40, 205)
        End If

        ' The exemption line appears only while ComboBox6 is visible.
        If ComboBox6.Visible = True Then
            COMMAND = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(COMMAND, Lfont, Brushes.Black, 40, 963)
        End If


        ' Every page but the last covers the next 20 rows (STARTC to ENDC - 1). The last page runs
        ' from the previous ENDC to NumeroRighe, so it may hold fewer rows.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + 20
        End If

        ' Rows are positioned at 280 + i*25, shifted up by 500 for each earlier page. For example,
        ' row 23 on page 2 lands at 280 + 575 - 500 = 355, the fourth line of that page.
        For i = STARTC To ENDC - 1

            ' RIGHEfatte counts rows already printed across pages; a row is drawn only while that
            ' count is below NumeroRighe.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' When column 1 is exactly "0", columns 0 and 1 are left off the line. Otherwise
                ' they are drawn together, shifted left by 5 per character of column 1.
                If DataGridView1.Rows(i).Cells(1).Value <> "0" Then

                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, Lfont, Brushes.Black, 460 - (Int(DataGridView1.Rows(i).Cells(1).Value.ToString.Length) * 5), 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                End If

                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, Lfont, Brushes.Black, 40, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, Lfont, Brushes.Black, 148, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))

                ' A value containing exactly one comma is drawn as it is, 20 units further right;
                ' any other value gets ",00" appended. So "12" prints as "12,00" and "12,5" prints
                ' as "12,5".
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString, ",")) = 1 Then
                    SPAZIO = 20
                    QI = ""
                Else
                    SPAZIO = 0
                    QI = ",00"
                End If

                ' Only the exact text "0,00" suppresses the amount; a plain "0" is still drawn as
                ' "0,00".
                If DataGridView1.Rows(i).Cells(4).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & QI, Lfont, Brushes.Black, 580 - (Int(DataGridView1.Rows(i).Cells(4).Value.ToString.Length) * 5) + (SPAZIO), 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If


                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString, ",")) = 1 Then
                    SPAZIO = 20
                    QI = ""
                Else
                    SPAZIO = 0
                    QI = ",00"
                End If

                If DataGridView1.Rows(i).Cells(5).Value <> "0,00" Then
                    e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & QI, Lfont, Brushes.Black, 700 - (Int(DataGridView1.Rows(i).Cells(5).Value.ToString.Length) * 5) + SPAZIO, 280 + (i * 25) - ((NumPagParziale - 1) * 20 * 25))
                End If

                ' Records how many rows have been printed so the guard above stops once every row
                ' is out.
                RIGHEfatte = i + 1

            End If

        Next

        'RIEPILOGO IVA E TOTALI FATTURA

        If NumPagParziale = NumPagine Then

            ' The summary accumulators start from zero on each last-page pass, so reprinting does
            ' not double them.
            ALIQ1 = 0
            ALIQ2 = 0
            ALIQ3 = 0
            ALIQ4 = 0
            TOT1 = 0
            TOTImp2 = 0
            TOTIVA3 = 0
            TOTIVA4 = 0
            TOTImp = 0
            TOTImp4 = 0
            TOTMERCE = 0
            TOTImp5 = 0
            TOTImp3 = 0
            SUBARR = ""
            RIT = ""

            ' Each row's column 6 is matched against the four rate fields FIVA1 to FIVA4. Select
            ' Case takes the first match, so if two rates are equal only the earlier bucket
            ' receives the row. Column 5 goes into ALIQn and column 7 into its paired total.
            For I = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(I).Cells(6).Value.ToString

                    Case FIVA1

                        ALIQ1 = ALIQ1 + DataGridView1.Rows(I).Cells(5).Value
                        TOTImp4 = TOTImp4 + DataGridView1.Rows(I).Cells(7).Value

                    Case FIVA2

                        ALIQ2 = ALIQ2 + DataGridView1.Rows(I).Cells(5).Value
                        TOTMERCE = TOTMERCE + DataGridView1.Rows(I).Cells(7).Value

                    Case FIVA3

                        ALIQ3 = ALIQ3 + DataGridView1.Rows(I).Cells(5).Value
                        TOTImp5 = TOTImp5 + DataGridView1.Rows(I).Cells(7).Value

                    Case FIVA4

                        ALIQ4 = ALIQ4 + DataGridView1.Rows(I).Cells(5).Value
                        TOTImp3 = TOTImp3 + DataGridView1.Rows(I).Cells(7).Value

                End Select

                TOTImp = TOTImp + DataGridView1.Rows(I).Cells(7).Value

                If I = ENDC - 1 Then

                    ' The value is truncated to at most one decimal digit to decide the padding.
                    ' For 12.5 ("12,5") the comma sits second from the end and the lengths match,
                    ' so "0" is appended and "12,50" prints, shifted 10 right. For 12.75 the
                    ' truncated text "12,7" is shorter than "12,75", so nothing is appended. For
                    ' 12 (no comma) ",00" is appended with no shift.
                    IVARIT1 = If(ALIQ1.ToString.IndexOf(",") < 0, ALIQ1.ToString, ALIQ1.ToString.Substring(0, ALIQ1.ToString.IndexOf(",") + 2))

                    If UBound(Split(ALIQ1, ",")) = 1 Then

                        If IVARIT1.LastIndexOf(",") = IVARIT1.Length - 2 Then
                            SPAZIO = 10
                            QI = If(ALIQ1.ToString.Length = IVARIT1.Length, "0", "")
                        ElseIf IVARIT1.LastIndexOf(",") = IVARIT1.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"
                    End If

                    ' The first rate's label is drawn together with ComboBox6's text.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Lfont, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(ALIQ1 & QI, Lfont, Brushes.Black, 210 - Int((IVARIT1.ToString.Length) * 5) + SPAZIO, 873)

                    SPAZIO = 0
                    ' The first rate's tax column is drawn as a zero amount, and TOT1 then
                    ' contributes nothing to TOTIVA.
                    TOT1 = "0,00"
                    e.Graphics.DrawString(TOT1 & ",00", Lfont, Brushes.Black, 300 - Int((TOT1.ToString.Length) * 5) + SPAZIO, 873)


                    IVARIT2 = If(ALIQ2.ToString.IndexOf(",") < 0, ALIQ2.ToString, ALIQ2.ToString.Substring(0, ALIQ2.ToString.IndexOf(",") + 2))

                    If UBound(Split(ALIQ2, ",")) = 1 Then

                        If IVARIT2.LastIndexOf(",") = IVARIT2.Length - 2 Then
                            SPAZIO = 10
                            QI = If(ALIQ2.ToString.Length = IVARIT2.Length, "0", "")
                        ElseIf IVARIT2.LastIndexOf(",") = IVARIT2.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"

                    End If

                    e.Graphics.DrawString(FIVA2 & "%", Lfont, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(ALIQ2 & QI, Lfont, Brushes.Black, 210 - Int((IVARIT2.ToString.Length) * 5) + SPAZIO, 895)

                    ' Tax equals the rate's column 5 sum minus its column 7 sum, times the rate
                    ' over 100, rounded to two decimals away from zero. For example, 100 with
                    ' nothing to subtract at rate 22 gives 22, printed as "22,00".
                    TOTImp2 = (ALIQ2 - TOTMERCE) / 100 * FIVA2
                    TOTImp2 = Math.Round(TOTImp2, 2, MidpointRounding.AwayFromZero)
                    TOTARR = If(TOTImp2.ToString.IndexOf(",") < 0, TOTImp2.ToString, TOTImp2.ToString.Substring(0, TOTImp2.ToString.IndexOf(",") + 2))

                    If UBound(Split(TOTImp2, ",")) = 1 Then

                        If TOTARR.LastIndexOf(",") = TOTARR.Length - 2 Then
                            SPAZIO = 10
                            QI = If(TOTImp2.ToString.Length = TOTARR.Length, "0", "")
                        ElseIf TOTARR.LastIndexOf(",") = TOTARR.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"
                    End If

                    e.Graphics.DrawString(TOTImp2 & QI, Lfont, Brushes.Black, 300 - Int((TOTARR.ToString.Length) * 5) + SPAZIO, 895)

                    IVARIT3 = If(ALIQ3.ToString.IndexOf(",") < 0, ALIQ3.ToString, ALIQ3.ToString.Substring(0, ALIQ3.ToString.IndexOf(",") + 2))

                    If UBound(Split(ALIQ3, ",")) = 1 Then

                        If IVARIT3.LastIndexOf(",") = IVARIT3.Length - 2 Then
                            SPAZIO = 10
                            QI = If(ALIQ3.ToString.Length = IVARIT3.Length, "0", "")
                        ElseIf IVARIT3.LastIndexOf(",") = IVARIT3.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"
                    End If

                    e.Graphics.DrawString(FIVA3 & "%", Lfont, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(ALIQ3 & QI, Lfont, Brushes.Black, 210 - Int((IVARIT3.ToString.Length) * 5) + SPAZIO, 917)

                    ' Uses the same tax formula for the third rate, with TOTImp5 as the amount
                    ' subtracted.
                    TOTIVA3 = (ALIQ3 - TOTImp5) / 100 * FIVA3
                    TOTIVA3 = Math.Round(TOTIVA3, 2, MidpointRounding.AwayFromZero)
                    TOTARR2 = If(TOTIVA3.ToString.IndexOf(",") < 0, TOTIVA3.ToString, TOTIVA3.ToString.Substring(0, TOTIVA3.ToString.IndexOf(",") + 2))

                    If UBound(Split(TOTIVA3, ",")) = 1 Then

                        If TOTARR2.LastIndexOf(",") = TOTARR2.Length - 2 Then
                            SPAZIO = 10
                            QI = If(TOTIVA3.ToString.Length = TOTARR2.Length, "0", "")
                        ElseIf TOTARR2.LastIndexOf(",") = TOTARR2.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"
                    End If

                    e.Graphics.DrawString(TOTIVA3 & QI, Lfont, Brushes.Black, 300 - Int((TOTARR2.ToString.Length) * 5) + SPAZIO, 917)

                    IVARIT4 = If(ALIQ4.ToString.IndexOf(",") < 0, ALIQ4.ToString, ALIQ4.ToString.Substring(0, ALIQ4.ToString.IndexOf(",") + 2))

                    If UBound(Split(IVARIT4, ",")) = 1 Then

                        If IVARIT4.LastIndexOf(",") = IVARIT4.Length - 2 Then
                            SPAZIO = 10
                            QI = If(ALIQ4.ToString.Length = IVARIT4.Length, "0", "")
                        ElseIf IVARIT4.LastIndexOf(",") = IVARIT4.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", Lfont, Brushes.Black, 90, 939)

                    e.Graphics.DrawString(ALIQ4 & QI, Lfont, Brushes.Black, 210 - Int((IVARIT4.ToString.Length) * 5) + SPAZIO, 939)

                    ' Uses the same tax formula for the fourth rate, with TOTImp3 as the amount
                    ' subtracted.
                    TOTIVA4 = (ALIQ4 - TOTImp3) / 100 * FIVA4
                    TOTIVA4 = Math.Round(TOTIVA4, 2, MidpointRounding.AwayFromZero)

                    TOTARR3 = If(TOTIVA4.ToString.IndexOf(",") < 0, TOTIVA4.ToString, TOTIVA4.ToString.Substring(0, TOTIVA4.ToString.IndexOf(",") + 2))

                    If UBound(Split(TOTIVA4, ",")) = 1 Then

                        If TOTARR3.LastIndexOf(",") = TOTARR3.Length - 2 Then
                            SPAZIO = 10
                            QI = If(TOTIVA4.ToString.Length = TOTARR3.Length, "0", "")
                        ElseIf TOTARR3.LastIndexOf(",") = TOTARR3.Length - 1 Then
                            SPAZIO = 20
                            QI = "00"
                        Else
                            QI = ""
                        End If

                    Else
                        SPAZIO = 0
                        QI = ",00"
                    End If

                    e.Graphics.DrawString(TOTIVA4 & QI, Lfont, Brushes.Black, 300 - Int((TOTARR3.ToString.Length) * 5) + SPAZIO, 939)

                End If


            Next I

            ' TOTImp is rebuilt from the four rate buckets, which replaces the running total from
            ' the loop. Rows whose column 6 matched no rate therefore do not count here.
            TOTImp = TOTImp4 + TOTMERCE + TOTImp5 + TOTImp3

            IMPARR = If(TOTImp.ToString.IndexOf(",") < 0, TOTImp.ToString, TOTImp.ToString.Substring(0, TOTImp.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTImp, ",")) = 1 Then

                If IMPARR.LastIndexOf(",") = IMPARR.Length - 2 Then
                    SPAZIO = 10
                    QI = If(TOTImp.ToString.Length = IMPARR.Length, "0", "")
                ElseIf IMPARR.LastIndexOf(",") = IMPARR.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(TOTImp & QI, Lfont, Brushes.Black, 250 - Int((IMPARR.ToString.Length) * 5) + SPAZIO, 807)


            ' SUBTOTALE is the sum of the four rate buckets of column 5, drawn at x 90 on the same
            ' line as TOTImp.
            SUBTOTALE = ALIQ1 + ALIQ2 + ALIQ3 + ALIQ4

            SUBARR = If(SUBTOTALE.ToString.IndexOf(",") < 0, SUBTOTALE.ToString, SUBTOTALE.ToString.Substring(0, SUBTOTALE.ToString.IndexOf(",") + 2))

            If UBound(Split(SUBTOTALE, ",")) = 1 Then

                If SUBARR.LastIndexOf(",") = SUBARR.Length - 2 Then
                    SPAZIO = 10
                    QI = If(SUBTOTALE.ToString.Length = SUBARR.Length, "0", "")
                ElseIf SUBARR.LastIndexOf(",") = SUBARR.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(SUBTOTALE & QI, Lfont, Brushes.Black, 90 - Int((SUBARR.ToString.Length) * 5) + SPAZIO, 807)


            ' CDbl raises an error on a non-numeric payment box. That error jumps to
            ' Fine, so the rest of the totals are not drawn.
            RITENUTE = SUBTOTALE - TOTImp + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))

            RIT = If(RITENUTE.ToString.IndexOf(",") < 0, RITENUTE.ToString, RITENUTE.ToString.Substring(0, RITENUTE.ToString.IndexOf(",") + 2))

            If UBound(Split(RITENUTE, ",")) = 1 Then

                If RIT.LastIndexOf(",") = RIT.Length - 2 Then
                    SPAZIO = 10
                    QI = If(RITENUTE.ToString.Length = RIT.Length, "0", "")
                ElseIf RIT.LastIndexOf(",") = RIT.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If


            e.Graphics.DrawString(RITENUTE & QI, Lfont, Brushes.Black, 700 - Int((RITENUTE.ToString.Length) * 5) + SPAZIO, 807)

            ' The VAT total adds the four per-rate tax amounts computed above and is drawn on the
            ' 840 line.
            TOTIVA = TOT1 + TOTImp2 + TOTIVA3 + TOTIVA4

            RITENVIS = If(TOTIVA.ToString.IndexOf(",") < 0, TOTIVA.ToString, TOTIVA.ToString.Substring(0, TOTIVA.ToString.IndexOf(",") + 2))

            If UBound(Split(TOTIVA, ",")) = 1 Then

                If RITENVIS.LastIndexOf(",") = RITENVIS.Length - 2 Then
                    SPAZIO = 10
                    QI = If(TOTIVA.ToString.Length = RITENVIS.Length, "0", "")
                ElseIf RITENVIS.LastIndexOf(",") = RITENVIS.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(TOTIVA & QI, Lfont, Brushes.Black, 595 - Int((RITENVIS.ToString.Length) * 5) + SPAZIO, 840)

            TOTALEFATTURA = RITENUTE + TOTIVA
            ' The printed grand total is read from the first row, column 1, of DataGridView3,
            ' replacing the sum computed on the line above.
            TOTALEFATTURA = DataGridView3.Item(1, 0).Value

            ' Uses the simpler padding rule: one comma means draw as is, shifted 20; otherwise
            ' append ",00".
            If UBound(Split(TOTALEFATTURA, ",")) = 1 Then
                SPAZIO = 20
                QI = ""
            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(TOTALEFATTURA & QI, Lfont, Brushes.Black, 700 - Int((TOTALEFATTURA.ToString.Length) * 5) + SPAZIO, 840)

            ' Each of the three payment boxes is drawn as typed, padded to two decimals: "12,5"
            ' becomes "12,50", "12," becomes "12,00" and "12" becomes "12,00". They are drawn
            ' left-aligned at fixed x positions.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    SPAZIO = 10
                    QI = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & QI, Lfont, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then

                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    SPAZIO = 10
                    QI = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & QI, Lfont, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then

                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    SPAZIO = 10
                    QI = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    SPAZIO = 20
                    QI = "00"
                Else
                    QI = ""
                End If

            Else
                SPAZIO = 0
                QI = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & QI, Lfont, Brushes.Black, 430, 840)

            ' Ends the job and resets the paging counters. NumeroRighe and NumPagine are
            ' recomputed from the grid so the next print starts at page 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1

            NumeroRighe = DataGridView1.Rows.Count
            ' Twenty rows per page, rounded up. 20 rows give Int(1.99) = 1 page, 21 rows give
            ' Int(2.04) = 2 pages, and 0 rows give 0 pages.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0

        Else
            ' Asks for another page. The next call continues from the ENDC left by this one.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If


        ' Closing the connection here is needed because the next page event, or the next job,
        ' reopens it at the top.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Fine is reached both after a normal page and after any error raised since the On Error GoTo, so
' the cleanup below runs on both paths.
Fine:

        ' Each reader is closed only if it was created and is still open, which depends on how far
        ' the page got before an error.
        If myReader4 IsNot Nothing AndAlso Not myReader4.IsClosed Then myReader4.Close()
        If myReader7 IsNot Nothing AndAlso Not myReader7.IsClosed Then myReader7.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' The message and the log entry appear only when an error was raised; a normal page skips
        ' this block.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the application's startup folder, with
            ' the date, hour and minute, error number and description.
            File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Resetting the counters after an error means the next print starts again from the
            ' first page and the first row.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0

        End If
        Kfont.Dispose()
        Lfont.Dispose()
        Mfont.Dispose()
        Nfont.Dispose()
        Ofont.Dispose()
        smallfont.Dispose()

    End Sub

End Class
