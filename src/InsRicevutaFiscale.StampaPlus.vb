' Prints one page of a fiscal receipt on each PrintPage call, drawing over a stretched background
' image. The issuer block comes from the first row of DatiFatture, with a logo when the path in
' column 10 exists. The customer header comes from the form's text boxes, and the detail lines
' come from DataGridView1 for the current page's slot range, with descriptions wrapped at 35
' characters. Form-level counters (STARTC, ENDC, NumPagParziale, NumPagine, NumeroRighe,
' RIGHEfatte, RigaI) carry the position from one call to the next, and this method restores them
' after the last page or an error. The last page also prints per-rate VAT totals and grand totals
' and sets HasMorePages to False; other pages set it to True and advance the page number.
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    'Stampe Documenti

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler is changed below, errors are skipped, so a failure opening the
        ' connection or drawing the background image does not stop the page.
        On Error Resume Next

        Dim comm As New OleDb.OleDbCommand

        ' The connection is opened here if needed and is closed only at the end of the page or on
        ' an error, so it stays open for the reader and for the rest of the drawing.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comm.Connection = objConnection

        Dim varprg1 As Integer = 0
        Dim varprg2 As String

        Dim myFont1 As New Font("Arial", 8)
        Dim myFont2 As New Font("Arial", 10)
        Dim myFont3 As New Font("Arial", 11, FontStyle.Bold)
        Dim myFont4 As New Font("Arial", 10)
        Dim myFont5 As New Font("Arial", 16, FontStyle.Bold)
        Dim myFont6 As New Font("Arial", 7, FontStyle.Bold)

        ' The background is drawn first, stretched to 800 by 1200 page units, so everything after
        ' it is drawn on top.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to L0, which closes the reader and connection and resets the
        ' page counters. HasMorePages stays False, so printing ends after this page.
        On Error GoTo L0
        Dim VETT_STR1_7 As String

        Dim varStrCM As String = "Select * FROM DatiFatture"
        Dim varcmd As OleDbCommand = New OleDbCommand(varStrCM, objConnection)
        Dim dr As OleDbDataReader

        ' Only the first row of DatiFatture is read; with an empty table the Item calls below
        ' raise an error, which ends the page through L0.
        dr = varcmd.ExecuteReader()

        dr.Read()

        ' Columns are read by position: 10 holds the logo file path and 1 to 9 fill the issuer
        ' lines, so the column order of DatiFatture matters.
        Dim NomeLogo As String = dr.Item(10)
        ' With a logo, the issuer lines are drawn in 7 pt bold under it from y 111 in steps of 10;
        ' without one, they are drawn in 11 pt bold from y 20 in steps of 25.
        If File.Exists(NomeLogo) Then

            Dim logoImg As Image = Image.FromFile(NomeLogo)
            e.Graphics.DrawImage(logoImg, 40, 10, 200, 100)
            ' Disposing right after drawing releases the file that Image.FromFile keeps open.
            logoImg.Dispose()

            VETT_STR1_7 = dr.Item(1).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont6, Brushes.Black, 40, 111)

            VETT_STR1_7 = dr.Item(2).ToString & "   N° " & dr.Item(3).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont6, Brushes.Black, 40, 121)

            VETT_STR1_7 = "CAP " & dr.Item(4).ToString & " - " & dr.Item(5).ToString & " - " & dr.Item(6).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont6, Brushes.Black, 40, 131)

            VETT_STR1_7 = "Piva " & dr.Item(7).ToString & " - " & "CF " & dr.Item(8).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont6, Brushes.Black, 40, 141)

            VETT_STR1_7 = dr.Item(9).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont6, Brushes.Black, 40, 151)

        Else

            VETT_STR1_7 = dr.Item(1).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont3, Brushes.Black, 40, 20)

            VETT_STR1_7 = dr.Item(2).ToString & "   N° " & dr.Item(3).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont3, Brushes.Black, 40, 45)

            VETT_STR1_7 = "CAP " & dr.Item(4).ToString & " - " & dr.Item(5).ToString & " - " & dr.Item(6).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont3, Brushes.Black, 40, 70)

            VETT_STR1_7 = "Piva " & dr.Item(7).ToString & " - " & "CF " & dr.Item(8).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont3, Brushes.Black, 40, 95)

            VETT_STR1_7 = dr.Item(9).ToString
            e.Graphics.DrawString(VETT_STR1_7, myFont3, Brushes.Black, 40, 120)

        End If
        ' The reader is closed before the form fields are drawn; the connection stays open.
        dr.Close()

        'intestazione pagina
        VETT_STR1_7 = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 450, 40)

        VETT_STR1_7 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 450, 60)

        VETT_STR1_7 = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 450, 80)

        VETT_STR1_7 = TextBox8.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 505, 175)

        VETT_STR1_7 = TextBox9.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont1, Brushes.Black, 640, 175)

        VETT_STR1_7 = "Ricevuta Fiscale"
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 40, 175)

        VETT_STR1_7 = TextBox1.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 210, 175)

        VETT_STR1_7 = TextBox2.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 280, 175)

        ' Page counter as current/total, for example 2/3.
        VETT_STR1_7 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 375, 175)

        'riga di cambio spedizione
        VETT_STR1_7 = ComboBox4.Text
        e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 40, 240)

        ' The line at y 205 is drawn only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            VETT_STR1_7 = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 40, 205)
        End If

        'scrittura detaglio
        If ComboBox6.Visible = True Then
            ' This line is outside the last-page check, so it is printed on every page while
            ' ComboBox6 is visible.
            VETT_STR1_7 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(VETT_STR1_7, myFont2, Brushes.Black, 40, 963)
        End If

        ' Each call prints slots STARTC to ENDC-1, starting where the previous page ended and
        ' spanning RigheAssegnatePerPagina slots; the last page runs to NumeroRighe instead. With
        ' 20 slots per page and 45 in all, page 1 prints 0 to 19, page 2 prints 20 to 39 and page
        ' 3 prints 40 to 44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe

        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If


        ' vint1 is a slot, not a grid row. A wrapped description advances vint1 inside the loop,
        ' so the loop makes fewer passes than it has slots, and RigaI picks the grid row for each
        ' pass.
        For vint1 = STARTC To ENDC - 1

            ' Equivalent to RIGHEfatte < NumeroRighe. Once the counted slots are used up, later
            ' passes draw nothing but still advance RigaI.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' y is 280 plus 25 per slot, shifted back by the slots of earlier pages so that
                ' every page starts at 280. With 20 slots per page, slot 21 on page 2 gives 280 +
                ' 525 - 500 = 305.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, myFont2, Brushes.Black, 40, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                ' Descriptions under 35 characters take one slot; those of 35 or more go to the
                ' wrapping branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, myFont2, Brushes.Black, 148, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' Amounts are right-aligned by assuming 5 units per character back from x 580.
                    ' A value with one comma is drawn as is and shifted 20 right; a value without
                    ' one gets ',00' appended. For example, '12' prints '12,00' at 570, and
                    ' '12,50' prints unchanged at 575. Double.ToString follows the current
                    ' culture, so a comma appears only where it is the decimal separator.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        varprg1 = 20
                        varprg2 = ""
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & varprg2, myFont2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + varprg1, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    ' Same alignment for cell 5, with its right edge near x 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        varprg1 = 20
                        varprg2 = ""
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & varprg2, myFont2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + varprg1, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' A one-slot row counts as one printed line toward NumeroRighe.
                    RIGHEfatte = RIGHEfatte + 1
                Else

                    ' This branch handles descriptions longer than one line. For example, 40
                    ' characters gives Int(40/35)+1 = 2 lines: 35 characters, then 5.
                    Dim NumLines As Integer = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1


                    ' Each full 35-character piece is drawn and moves vint1 to the next slot. The
                    ' final piece is drawn without moving, so the amounts and cells 0 and 1 below
                    ' land on the row of the last piece. A length that is an exact multiple of 35,
                    ' such as 70, gives 3 lines, the last one an empty substring.
                    Dim RemainingChars As Integer = 0
                    For vint3 = 0 To NumLines - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= ((vint3 + 1) * 35) Then
                            RemainingChars = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * vint3, RemainingChars), myFont2, Brushes.Black, 148, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            vint1 = vint1 + 1
                        Else
                            RemainingChars = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (vint3 * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * vint3, RemainingChars), myFont2, Brushes.Black, 148, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next

                    ' Adds the same Int(length/35)+1 count that the reset below uses to build
                    ' NumeroRighe, so both agree on how many slots a row takes.
                    RIGHEfatte = RIGHEfatte + NumLines

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        varprg1 = 20
                        varprg2 = ""
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & varprg2, myFont2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + varprg1, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        varprg1 = 20
                        varprg2 = ""
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & varprg2, myFont2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + varprg1, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                End If

                ' Cells 0 and 1 are joined and right-aligned near x 460, using the length of cell
                ' 1 only.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, myFont2, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + ((vint1) * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
            End If

            ' RigaI lives on the form, so the next page continues from the next grid row.
            RigaI = RigaI + 1
        Next

        'Totali
        If NumPagParziale = NumPagine Then
            Dim varramo1 As Double = 0
            Dim varramo2 As Double = 0
            Dim varramo3 As Double = 0
            Dim varramo4 As Double = 0
            Dim varramo5 As Double = 0
            Dim varramo6 As Double = 0
            Dim varramo7 As Double = 0
            Dim varramo8 As Double = 0
            Dim varramo9 As Double = 0
            Dim varramo10 As Double = 0
            Dim varramo11 As Double = 0
            Dim varramo12 As Double = 0
            Dim varramo13 As Double = 0


            Dim VETT_STR2_1 As String = ""
            Dim VETT_STR2_2 As String = ""

            ' Runs over every grid row, not just this page's, to total the whole receipt. The
            ' per-rate lines are drawn only on the pass for the last row, once all sums are
            ' complete; with no rows the loop does not run and no per-rate lines appear.
            For i As Integer = 0 To (DataGridView1.RowCount - 1)
                ' Cell 6 is matched as text against the four rate fields of Principale. A row
                ' matching none of them adds only to varramo9, and if two fields hold the same
                ' text, only the first case receives the row.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        varramo1 = varramo1 + DataGridView1.Rows(i).Cells(5).Value
                        varramo10 = varramo10 + DataGridView1.Rows(i).Cells(7).Value
                    Case Principale.IVA2.Text
                        varramo2 = varramo2 + DataGridView1.Rows(i).Cells(5).Value
                        varramo11 = varramo11 + DataGridView1.Rows(i).Cells(7).Value
                    Case Principale.IVA3.Text
                        varramo3 = varramo3 + DataGridView1.Rows(i).Cells(5).Value
                        varramo12 = varramo12 + DataGridView1.Rows(i).Cells(7).Value
                    Case Principale.IVA4.Text
                        varramo4 = varramo4 + DataGridView1.Rows(i).Cells(5).Value
                        varramo13 = varramo13 + DataGridView1.Rows(i).Cells(7).Value
                End Select
                varramo9 = varramo9 + DataGridView1.Rows(i).Cells(7).Value
                If i = (DataGridView1.RowCount - 1) Then

                    ' This formatting block recurs for every total. The truncated copy keeps at
                    ' most one digit after the comma and sets the width used for alignment; one
                    ' decimal gets '0' appended, two or more are drawn as is, and none gets ',00'.
                    ' For example, 12,5 gives 210-20+10 and 12 gives 210-10+0, so both land at x
                    ' 200.
                    Dim VETT_STR2_3 As String = If(varramo1.ToString.IndexOf(",") < 0, varramo1.ToString, varramo1.ToString.Substring(0, varramo1.ToString.IndexOf(",") + 2))
                    If UBound(Split(varramo1, ",")) = 1 Then
                        If varramo1.ToString.LastIndexOf(",") = varramo1.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf VETT_STR2_3.LastIndexOf(",") = VETT_STR2_3.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    ' The first rate's label also carries ComboBox6.Text, and its tax is not
                    ' computed: varramo5 is set to zero and printed as '0,00'.
                    e.Graphics.DrawString(Principale.IVA1.Text & "% " & ComboBox6.Text, myFont2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(varramo1 & varprg2, myFont2, Brushes.Black, 210 - Int(VETT_STR2_3.ToString.Length) * 5 + varprg1, 873)
                    varprg1 = 0
                    varramo5 = "0,00"
                    e.Graphics.DrawString(varramo5 & ",00", myFont2, Brushes.Black, 300 - Int(varramo5.ToString.Length) * 5 + varprg1, 873)

                    Dim VETT_STR2_4 As String = If(varramo2.ToString.IndexOf(",") < 0, varramo2.ToString, varramo2.ToString.Substring(0, varramo2.ToString.IndexOf(",") + 2))
                    If UBound(Split(varramo2, ",")) = 1 Then
                        If varramo2.ToString.LastIndexOf(",") = varramo2.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf VETT_STR2_4.LastIndexOf(",") = VETT_STR2_4.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA2.Text & "%", myFont2, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(varramo2 & varprg2, myFont2, Brushes.Black, 210 - Int(VETT_STR2_4.ToString.Length) * 5 + varprg1, 895)

                    ' Tax for rates 2 to 4 is (cell 5 sum minus cell 7 sum) / 100 times the rate
                    ' text, rounded to two decimals with halves away from zero. For example, sums
                    ' of 122 and 22 at rate 22 give 100 / 100 * 22 = 22.
                    varramo6 = ((varramo2 - varramo11) / 100) * Principale.IVA2.Text
                    varramo6 = Math.Round(varramo6, 2, MidpointRounding.AwayFromZero)
                    Dim VETT_STR2_5 As String = If(varramo6.ToString.IndexOf(",") < 0, varramo6.ToString, varramo6.ToString.Substring(0, varramo6.ToString.IndexOf(",") + 2))
                    If UBound(Split(varramo6, ",")) = 1 Then
                        If varramo6.ToString.LastIndexOf(",") = varramo6.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf VETT_STR2_5.LastIndexOf(",") = VETT_STR2_5.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    e.Graphics.DrawString(varramo6 & varprg2, myFont2, Brushes.Black, 300 - Int(VETT_STR2_5.ToString.Length) * 5 + varprg1, 895)

                    Dim VETT_STR2_6 As String = If(varramo3.ToString.IndexOf(",") < 0, varramo3.ToString, varramo3.ToString.Substring(0, varramo3.ToString.IndexOf(",") + 2))
                    If UBound(Split(varramo3, ",")) = 1 Then
                        If varramo3.ToString.LastIndexOf(",") = varramo3.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf VETT_STR2_6.LastIndexOf(",") = VETT_STR2_6.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA3.Text & "%", myFont2, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(varramo3 & varprg2, myFont2, Brushes.Black, 210 - Int(VETT_STR2_6.ToString.Length) * 5 + varprg1, 917)

                    varramo7 = ((varramo3 - varramo12) / 100) * Principale.IVA3.Text
                    varramo7 = Math.Round(varramo7, 2, MidpointRounding.AwayFromZero)
                    Dim varstr2_1 As String = If(varramo7.ToString.IndexOf(",") < 0, varramo7.ToString, varramo7.ToString.Substring(0, varramo7.ToString.IndexOf(",") + 2))
                    If UBound(Split(varramo7, ",")) = 1 Then
                        If varramo7.ToString.LastIndexOf(",") = varramo7.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf varstr2_1.LastIndexOf(",") = varstr2_1.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If

                    e.Graphics.DrawString(varramo7 & varprg2, myFont2, Brushes.Black, 300 - Int(varstr2_1.ToString.Length) * 5 + varprg1, 917)

                    Dim VETT_STR2_7 As String = If(varramo4.ToString.IndexOf(",") < 0, varramo4.ToString, varramo4.ToString.Substring(0, varramo4.ToString.IndexOf(",") + 2))
                    If UBound(Split(VETT_STR2_7, ",")) = 1 Then
                        If varramo4.ToString.LastIndexOf(",") = varramo4.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf VETT_STR2_7.LastIndexOf(",") = VETT_STR2_7.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If

                    e.Graphics.DrawString(Principale.IVA4.Text & "%", myFont2, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(varramo4 & varprg2, myFont2, Brushes.Black, 210 - Int(VETT_STR2_7.ToString.Length) * 5 + varprg1, 939)

                    varramo8 = ((varramo4 - varramo13) / 100) * Principale.IVA4.Text
                    varramo8 = Math.Round(varramo8, 2, MidpointRounding.AwayFromZero)
                    Dim varstr2_2 As String = If(varramo8.ToString.IndexOf(",") < 0, varramo8.ToString, varramo8.ToString.Substring(0, varramo8.ToString.IndexOf(",") + 2))
                    If UBound(Split(varramo8, ",")) = 1 Then
                        If varramo8.ToString.LastIndexOf(",") = varramo8.ToString.Length - 2 Then
                            varprg1 = 10
                            varprg2 = "0"
                        ElseIf varstr2_2.LastIndexOf(",") = varstr2_2.Length - 1 Then
                            varprg1 = 20
                            varprg2 = "00"
                        Else
                            varprg1 = 10
                            varprg2 = ""
                        End If
                    Else
                        varprg1 = 0
                        varprg2 = ",00"
                    End If
                    e.Graphics.DrawString(varramo8 & varprg2, myFont2, Brushes.Black, 300 - Int(varstr2_2.ToString.Length) * 5 + varprg1, 939)
                End If
            Next

            ' Replaces the loop's running sum with the four per-rate cell 7 totals, so rows
            ' outside the four rates are left out of the figure drawn near x 250.
            varramo9 = varramo10 + varramo11 + varramo12 + varramo13
            Dim VETT_STR2_8 As String = If(varramo9.ToString.IndexOf(",") < 0, varramo9.ToString, varramo9.ToString.Substring(0, varramo9.ToString.IndexOf(",") + 2))
            If UBound(Split(varramo9, ",")) = 1 Then
                If varramo9.ToString.LastIndexOf(",") = varramo9.ToString.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf VETT_STR2_8.LastIndexOf(",") = VETT_STR2_8.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg1 = 10
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(varramo9 & varprg2, myFont2, Brushes.Black, 250 - Int(VETT_STR2_8.ToString.Length) * 5 + varprg1, 807)

            ' Sum of cell 5 over the four rates, drawn right-aligned near x 90.
            Dim varramo14 As Object = varramo1 + varramo2 + varramo3 + varramo4

            VETT_STR2_1 = If(varramo14.ToString.IndexOf(",") < 0, varramo14.ToString, varramo14.ToString.Substring(0, varramo14.ToString.IndexOf(",") + 2))
            If UBound(Split(varramo14, ",")) = 1 Then
                If varramo14.ToString.LastIndexOf(",") = varramo14.ToString.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf VETT_STR2_1.LastIndexOf(",") = VETT_STR2_1.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg1 = 10
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(varramo14 & varprg2, myFont2, Brushes.Black, 90 - Int(VETT_STR2_1.ToString.Length) * 5 + varprg1, 807)

            ' "* 1" turns the text boxes into numbers. Non-numeric text raises an error,
            ' which ends the page through L0.
            Dim varramo15 As Double = (varramo14 - varramo9) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            VETT_STR2_2 = If(varramo15.ToString.IndexOf(",") < 0, varramo15.ToString, varramo15.ToString.Substring(0, varramo15.ToString.IndexOf(",") + 2))
            If UBound(Split(varramo15, ",")) = 1 Then
                If varramo15.ToString.LastIndexOf(",") = varramo15.ToString.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf VETT_STR2_2.LastIndexOf(",") = VETT_STR2_2.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg1 = 10
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            ' Unlike the other totals, the x here uses the full string length rather than the
            ' truncated copy.
            e.Graphics.DrawString(varramo15 & varprg2, myFont2, Brushes.Black, 700 - Int(varramo15.ToString.Length) * 5 + varprg1, 807)

            ' Tax total: the fixed zero of the first rate plus the three computed taxes.
            Dim varramo16 As Double = (varramo5 + varramo6 + varramo7 + varramo8)
            Dim VETT_STR2_10 As String = If(varramo16.ToString.IndexOf(",") < 0, varramo16.ToString, varramo16.ToString.Substring(0, varramo16.ToString.IndexOf(",") + 2))
            If UBound(Split(varramo16, ",")) = 1 Then
                If varramo16.ToString.LastIndexOf(",") = varramo16.ToString.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf VETT_STR2_10.LastIndexOf(",") = VETT_STR2_10.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg1 = 10
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(varramo16 & varprg2, myFont2, Brushes.Black, 595 - Int(VETT_STR2_10.ToString.Length) * 5 + varprg1, 840)

            'verifica
            Dim varramo17 As Object = varramo15 + varramo16
            ' The figure drawn at x 700, y 840 is the value in column 1, row 0 of DataGridView3;
            ' the sum assigned on the previous line is replaced.
            varramo17 = DataGridView3(1, 0).Value


            If UBound(Split(varramo17, ",")) = 1 Then
                varprg1 = 20
                varprg2 = ""
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(varramo17 & varprg2, myFont2, Brushes.Black, 700 - Int(varramo17.ToString.Length) * 5 + varprg1, 840)


            ' The three text box amounts are drawn at fixed x, so only the suffix matters here; an
            ' empty box has no comma and prints as ',00'.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & varprg2, myFont2, Brushes.Black, 100, 840)


            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & varprg2, myFont2, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    varprg1 = 10
                    varprg2 = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    varprg1 = 20
                    varprg2 = "00"
                Else
                    varprg2 = ""
                End If
            Else
                varprg1 = 0
                varprg2 = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & varprg2, myFont2, Brushes.Black, 430, 840)

            ' Last page: printing stops, and the shared counters are reset for the next print from
            ' this form.
            e.HasMorePages = False

            'RIPRISTINA CONTATORE DI PAGINE E RIGHE
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            ' Recounts the slots of the whole grid with the same 35-character rule used while
            ' drawing.
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
            Next

            ' Subtracting 0.01 keeps exact multiples from adding a page. With 20 slots per page,
            ' 40 slots give Int(2.99) = 2 pages and 41 give Int(3.04) = 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0

        Else

            ' Not the last page, so another PrintPage call follows and prints the next slot range.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        ' Normal completion also reaches L0; Err.Number is then 0, so only the fonts are disposed.
        If Err.Number <> 0 Then
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then
                dr.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' Resets the page and slot counters so a later print starts from page 1; NumeroRighe
            ' and NumPagine keep their values.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            MsgBox("Unexpected error" + Err.Number.ToString() + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application folder: day/month/year and
            ' hour:minute without zero padding, then the error number, Erl and description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString() & "/" & System.DateTime.Now.Month.ToString() & "/" & System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        ' The fonts are disposed on both the normal path and the error path.
        myFont1.Dispose()
        myFont2.Dispose()
        myFont3.Dispose()
        myFont4.Dispose()
        myFont5.Dispose()
        myFont6.Dispose()
    End Sub
End Class
