' Draws one page of an invoice each time PrintDocument1 raises PrintPage, over a background image
' stretched across the page. The heading comes from the IntestazioneFatturaR row linked to the
' FattureR record that matches the invoice number and year. Customer details come from the form's
' text boxes. The body draws a slice of DataGridView1 rows and wraps long descriptions into
' 35-character lines. Form-level counters (STARTC, ENDC, RigaI, RIGHEfatte, NumPagParziale,
' NumPagine, NumeroRighe) carry the position from one call to the next, so NumeroRighe, NumPagine
' and RigheAssegnatePerPagina must be set before the first page. On the last page, totals per rate
' (FIVA1 to FIVA4) are computed over all rows and printed, the job ends and the counters are
' rebuilt for the next print; errors jump to a handler that logs them and resets paging.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler switches to GoTo L0, a failure while opening the connection or drawing
        ' the background is skipped, so the page can still print without its background image.
        On Error Resume Next


        Dim UnaData As Date
        Dim valore As Integer = 0
        Dim Cmd1 As New OleDbCommand
        Dim Cmd2 As OleDbCommand
        Dim rdr2 As OleDbDataReader


        ' The connection is closed at the end of every page, so each PrintPage call has to reopen
        ' it here.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Cmd1.Connection = objConnection


        Dim NumeroFatt As Integer
        Dim font1 As New Font("Arial", 8)
        Dim font2 As New Font("Arial", 10)
        Dim font3 As New Font("Arial", 11, FontStyle.Bold)
        Dim font4 As New Font("Arial", 10)
        Dim font5 As New Font("Arial", 16, FontStyle.Bold)
        Dim font6 As New Font("Arial", 7, FontStyle.Bold)

        Dim Soc As String


        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here on, any error jumps to L0, which logs it, closes the reader and connection,
        ' and resets the paging counters.
        On Error GoTo L0

        Dim QU1 As String
        Dim I As Integer
        Dim IMPONIBILE As Double
        Dim STANOVA As String
        Dim IMPORTOPRE As Double
        Dim STARIVAP1 As Double
        Dim IMPORTOPREDOPPIO As Double
        Dim STADOPPIO As String
        Dim STARIVAP2 As Double
        Dim STAIVA2 As String
        Dim IMPORTOPREDOPPIOP3 As Double
        Dim Q1 As String
        Dim STARIVAP3 As Double
        Dim STAIVA3 As String
        Dim IMPORTOPREDOPPIOP4 As Double
        Dim Q2 As String
        Dim STARIVAP4 As Double
        Dim Q3 As String
        Dim GROSSOP1 As Double
        Dim STAGROSSO As String
        Dim GROSSOP2 As Double
        Dim GROSSOP3 As Double
        Dim GROSSOP4 As Double
        Dim SOMMAIMPORTI As Object
        Dim STAIMPORTI As String
        Dim STAGROSSOP3 As Double
        Dim STATOTALE As String
        Dim STAGROSSOP4 As Double
        Dim STAIVATOT As String
        Dim SEGNO1 As Object
        Dim Port As String
        Dim X As Integer
        Dim A As Integer


        ' The query uses positional ? parameters, so the AddWithValue calls must stay in the order
        ' Numero then Anno. ComboBox7 and ComboBox1 must hold integers, or CInt throws and control
        ' goes to L0.
        QU1 = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione ='')"

        Cmd2 = New OleDbCommand(QU1, objConnection)
        Cmd2.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        Cmd2.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        rdr2 = Cmd2.ExecuteReader
        rdr2.Read()

        ' The first column of the matched FattureR row is the key for the heading row read next.
        ' If no row matches, reading it fails and the page goes to L0.
        NumeroFatt = rdr2(0)


        rdr2.Close()


        ' Columns are read by position, so any change in the IntestazioneFatturaR column order
        ' shifts every heading field drawn below.
        QU1 = "Select * FROM IntestazioneFatturaR Where Fattura=" & NumeroFatt


        Cmd2 = New OleDbCommand(QU1, objConnection)
        rdr2 = Cmd2.ExecuteReader
        rdr2.Read()

        Soc = rdr2(1).ToString

        e.Graphics.DrawString(Soc, font3, Brushes.Black, 450, 40)

        Soc = "Via " + rdr2(2).ToString + " N° " + rdr2(3).ToString

        e.Graphics.DrawString(Soc, font3, Brushes.Black, 450, 60)


        Soc = "CAP " + rdr2(4).ToString + " - " + rdr2(5).ToString + " - " + rdr2(6).ToString

        e.Graphics.DrawString(Soc, font3, Brushes.Black, 450, 80)

        Soc = rdr2(7).ToString


        e.Graphics.DrawString(Soc, font2, Brushes.Black, 505, 175)


        Soc = rdr2(8).ToString

        e.Graphics.DrawString(Soc, font1, Brushes.Black, 640, 175)

        ' The registration line is drawn only when column 9 has text; otherwise that space stays
        ' blank.
        If rdr2(9).ToString <> "" Then
            Soc = "Reg. Sanità" + " N° " + rdr2(9).ToString

            e.Graphics.DrawString(Soc, font3, Brushes.Black, 450, 100)
        End If
        rdr2.Close()


        ' The customer block at the top left is built from the form's text boxes, not from the
        ' database.
        Soc = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text

        e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 20)


        Soc = TextBox4.Text + "   N° " + TextBox5.Text

        e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 45)

        Soc = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 70)
        Soc = "Piva " + TextBox8.Text + " - CF " + TextBox9.Text
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 95)

        ' The text is assembled in day/month/year order and turned into a Date by VB string
        ' conversion, which follows the current culture. An invalid date throws and goes to L0.
        UnaData = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        Soc = "Fattura"
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 175)

        ' Only text equal to a single space leaves out the suffix. Any other value, empty
        ' included, is appended after a slash.
        If ComboBox10.Text <> " " Then

            Soc = TextBox24.Text + "/" + ComboBox10.Text

        Else

            Soc = TextBox24.Text
        End If

        ' Right alignment is approximated at 5 units per character of TextBox24 only. For example,
        ' a 3-character number starts at 210 - 15 = 195, and any suffix extends to the right.
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 210 - TextBox24.Text.Length * 5, 175)


        Soc = UnaData
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 280, 175)

        ' Shows the page as current/total, for example 2/3. Both counters are form-level and are
        ' advanced or reset at the end of this handler.
        Soc = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 375, 175)

        Soc = ComboBox4.Text
        e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then


            Soc = "N° sc: " + TextBox23.Text
            e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 205)

        End If


        ' The exemption note is printed only while ComboBox6 is visible on the form.
        If ComboBox6.Visible = True Then

            Soc = "Iva Esente per " + ComboBox6.Text + " : " + TextBox13.Text
            e.Graphics.DrawString(Soc, font2, Brushes.Black, 40, 963)

        End If


        ' STARTC and ENDC bound the print lines for this page, which are not the same as grid
        ' rows. With RigheAssegnatePerPagina 20 and NumeroRighe 45 over 3 pages, page 1 covers
        ' 0-19 and page 2 covers 20-39. The last page stops at NumeroRighe, covering 40-44.
        If NumPagParziale = NumPagine Then

            STARTC = ENDC
            ENDC = NumeroRighe


        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        For I = STARTC To ENDC - 1



            ' This is the same as RIGHEfatte < NumeroRighe. Once every counted line has been
            ' drawn, later passes draw nothing, though RigaI still advances.
            If (RIGHEfatte - 1 < NumeroRighe - 1) Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, font2, Brushes.Black, 40, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                ' Descriptions shorter than 35 characters take one line; those of 35 or more go to
                ' the wrapping branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, font2, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                    ' The amount text is tested for exactly one comma. "12,5" is printed as it is
                    ' at 580 - 20 + 20 = 580. "12" gets ",00" appended and starts at 580 - 10 =
                    ' 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        valore = 20
                        Port = ""
                    Else
                        valore = 0
                        Port = ",00"
                    End If


                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Port, font2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + valore, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)



                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        valore = 20
                        Port = ""
                    Else
                        valore = 0
                        Port = ",00"
                    End If


                    ' Same alignment as the previous column, anchored at 700 and applied to column
                    ' 5.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Port, font2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + valore, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                    ' A single-line row uses exactly one counted line.
                    RIGHEfatte = RIGHEfatte + 1

                Else
                    ' A is the number of chunks the description is split into. Each full chunk is
                    ' 35 characters wide. For example, a length of 50 gives Int(1.43)+1 = 2
                    ' chunks: 35 characters, then 15.
                    A = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1


                    X = 0
                    For j = 0 To A - 1

                        ' Full 35-character chunks take this branch; the remainder goes to the
                        ' Else.
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (j + 1) * 35 Then

                            X = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * j, X), font2, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            I = I + 1
                        Else
                            X = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - j * 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * j, X), font2, Brushes.Black, 148, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            If j < A - 1 Then I = I + 1
                        End If
                    Next

                    ' Adds the same A per row that the line count uses at the end of the last
                    ' page, so RIGHEfatte and NumeroRighe stay in step.
                    RIGHEfatte = RIGHEfatte + A

                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        valore = 20
                        Port = ""
                    Else
                        valore = 0
                        Port = ",00"
                    End If


                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Port, font2, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + valore, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)


                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        valore = 20
                        Port = ""
                    Else
                        valore = 0
                        Port = ",00"
                    End If

                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Port, font2, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + valore, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)

                End If

                ' Columns 0 and 1 are joined by a space and right-aligned against 460 using the
                ' length of column 1 only. After a wrap they also sit on the line of the last
                ' chunk.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, font2, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + I * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
            End If

            ' RigaI persists across PrintPage calls, so the next page resumes at the following
            ' grid row.
            RigaI = RigaI + 1
        Next

        ' Totals are printed only on the last page and are computed over every row of
        ' DataGridView1, not only this page's slice.
        If NumPagParziale = NumPagine Then

            IMPORTOPRE = 0
            IMPORTOPREDOPPIO = 0
            IMPORTOPREDOPPIOP3 = 0
            IMPORTOPREDOPPIOP4 = 0
            STARIVAP1 = 0
            STARIVAP2 = 0
            STARIVAP3 = 0
            STARIVAP4 = 0
            IMPONIBILE = 0
            GROSSOP3 = 0
            GROSSOP4 = 0
            GROSSOP1 = 0
            GROSSOP2 = 0
            STAIMPORTI = ""
            STATOTALE = ""

            For I = 0 To DataGridView1.RowCount - 1
                ' Column 6 is matched against the rates FIVA1 to FIVA4. Column 5 adds to the
                ' matching IMPORTO sum and column 7 to the GROSSO sum paired with it: FIVA1 with
                ' GROSSOP3, FIVA2 with GROSSOP4, FIVA3 with GROSSOP1 and FIVA4 with GROSSOP2. If
                ' two rates are equal, only the first case gets the row. A row matching no rate
                ' adds to neither.
                Select Case DataGridView1.Rows.Item(I).Cells(6).Value.ToString

                    Case Is = FIVA1
                        IMPORTOPRE = IMPORTOPRE + DataGridView1.Rows(I).Cells(5).Value
                        GROSSOP3 = GROSSOP3 + DataGridView1.Rows(I).Cells(7).Value

                    Case Is = FIVA2
                        IMPORTOPREDOPPIO = IMPORTOPREDOPPIO + DataGridView1.Rows(I).Cells(5).Value
                        GROSSOP4 = GROSSOP4 + DataGridView1.Rows(I).Cells(7).Value

                    Case Is = FIVA3
                        IMPORTOPREDOPPIOP3 = IMPORTOPREDOPPIOP3 + DataGridView1.Rows(I).Cells(5).Value
                        GROSSOP1 = GROSSOP1 + DataGridView1.Rows(I).Cells(7).Value


                    Case Is = FIVA4
                        IMPORTOPREDOPPIOP4 = IMPORTOPREDOPPIOP4 + DataGridView1.Rows(I).Cells(5).Value
                        GROSSOP2 = GROSSOP2 + DataGridView1.Rows(I).Cells(7).Value

                End Select

                ' Running total of column 7. It is replaced after the loop by the sum of the four
                ' rate groups.
                IMPONIBILE = IMPONIBILE + DataGridView1.Rows(I).Cells(7).Value

                ' The rate lines are drawn once, on the final row, when every sum is complete.
                If I = DataGridView1.RowCount - 1 Then

                    ' This keeps the integer part, the comma and one decimal, and the result is
                    ' used only to measure width. For example, "12,34" becomes "12,3". Without a
                    ' comma, the whole text is kept.
                    STANOVA = If(IMPORTOPRE.ToString.IndexOf(",") < 0, IMPORTOPRE.ToString, IMPORTOPRE.ToString.Substring(0, IMPORTOPRE.ToString.IndexOf(",") + 2))
                    ' Padding to two decimals works in three cases. "12,5" ends one place after
                    ' the comma, gets "0" and shifts right 10, giving "12,50" at 210 - 20 + 10 =
                    ' 200. A value with no comma gets ",00" and no shift. Two or more decimals are
                    ' kept unpadded with a shift of 10. The same cases repeat for every total
                    ' below.
                    If UBound(Split(IMPORTOPRE, ",")) = 1 Then
                        If IMPORTOPRE.ToString.LastIndexOf(",") = IMPORTOPRE.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf STANOVA.LastIndexOf(",") = STANOVA.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If
                    ' The first rate's line also carries the ComboBox6 text that appears in the
                    ' exemption note.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, font2, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(IMPORTOPRE & Port, font2, Brushes.Black, 210 - Int(STANOVA.ToString.Length) * 5 + valore, 873)

                    valore = 0
                    ' The first rate's tax is not computed; it is fixed at zero and printed as 0
                    ' with ",00" at 300 - 5 = 295.
                    STARIVAP1 = "0,00"

                    e.Graphics.DrawString(STARIVAP1 & ",00", font2, Brushes.Black, 300 - Int(STARIVAP1.ToString.Length) * 5 + valore, 873)


                    STADOPPIO = If(IMPORTOPREDOPPIO.ToString.IndexOf(",") < 0, IMPORTOPREDOPPIO.ToString, IMPORTOPREDOPPIO.ToString.Substring(0, IMPORTOPREDOPPIO.ToString.IndexOf(",") + 2))

                    If UBound(Split(IMPORTOPREDOPPIO, ",")) = 1 Then
                        If IMPORTOPREDOPPIO.ToString.LastIndexOf(",") = IMPORTOPREDOPPIO.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf STADOPPIO.LastIndexOf(",") = STADOPPIO.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", font2, Brushes.Black, 97, 895)

                    e.Graphics.DrawString(IMPORTOPREDOPPIO & Port, font2, Brushes.Black, 210 - Int(STADOPPIO.ToString.Length) * 5 + valore, 895)


                    ' Applies the rate as a percentage to the difference between the rate's
                    ' column-5 sum and its column-7 sum. For example, 150 and 50 at rate 10 give
                    ' 100 / 100 * 10 = 10. The result is rounded to 2 decimals with halves away
                    ' from zero, so 0.125 becomes 0.13.
                    STARIVAP2 = (IMPORTOPREDOPPIO - GROSSOP4) / 100 * FIVA2
                    STARIVAP2 = Math.Round(CType(STARIVAP2, Double), 2, MidpointRounding.AwayFromZero)

                    STAIVA2 = If(STARIVAP2.ToString.IndexOf(",") < 0, STARIVAP2.ToString, STARIVAP2.ToString.Substring(0, STARIVAP2.ToString.IndexOf(",") + 2))
                    If UBound(Split(STARIVAP2, ",")) = 1 Then
                        If STARIVAP2.ToString.LastIndexOf(",") = STARIVAP2.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf STAIVA2.LastIndexOf(",") = STAIVA2.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If

                    ' The tax column is anchored at 300, on the same row as its base amount.
                    e.Graphics.DrawString(STARIVAP2 & Port, font2, Brushes.Black, 300 - Int(STAIVA2.ToString.Length) * 5 + valore, 895)


                    Q1 = If(IMPORTOPREDOPPIOP3.ToString.IndexOf(",") < 0, IMPORTOPREDOPPIOP3.ToString, IMPORTOPREDOPPIOP3.ToString.Substring(0, IMPORTOPREDOPPIOP3.ToString.IndexOf(",") + 2))
                    If UBound(Split(IMPORTOPREDOPPIOP3, ",")) = 1 Then
                        If IMPORTOPREDOPPIOP3.ToString.LastIndexOf(",") = IMPORTOPREDOPPIOP3.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf Q1.LastIndexOf(",") = Q1.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", font2, Brushes.Black, 90, 917)

                    e.Graphics.DrawString(IMPORTOPREDOPPIOP3 & Port, font2, Brushes.Black, 210 - Int(Q1.ToString.Length) * 5 + valore, 917)


                    ' Same computation for the third rate, paired with GROSSOP1.
                    STARIVAP3 = (IMPORTOPREDOPPIOP3 - GROSSOP1) / 100 * FIVA3
                    STARIVAP3 = Math.Round(CType(STARIVAP3, Double), 2, MidpointRounding.AwayFromZero)


                    STAIVA3 = If(STARIVAP3.ToString.IndexOf(",") < 0, STARIVAP3.ToString, STARIVAP3.ToString.Substring(0, STARIVAP3.ToString.IndexOf(",") + 2))

                    If UBound(Split(STARIVAP3, ",")) = 1 Then
                        If STARIVAP3.ToString.LastIndexOf(",") = STARIVAP3.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf STAIVA3.LastIndexOf(",") = STAIVA3.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If

                    e.Graphics.DrawString(STARIVAP3 & Port, font2, Brushes.Black, 300 - Int(STAIVA3.ToString.Length) * 5 + valore, 917)

                    Q2 = If(IMPORTOPREDOPPIOP4.ToString.IndexOf(",") < 0, IMPORTOPREDOPPIOP4.ToString, IMPORTOPREDOPPIOP4.ToString.Substring(0, IMPORTOPREDOPPIOP4.ToString.IndexOf(",") + 2))
                    If UBound(Split(Q2, ",")) = 1 Then
                        If IMPORTOPREDOPPIOP4.ToString.LastIndexOf(",") = IMPORTOPREDOPPIOP4.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf Q2.LastIndexOf(",") = Q2.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If

                    e.Graphics.DrawString(FIVA4 & "%", font2, Brushes.Black, 90, 939)

                    ' The fourth rate's base amount goes on row 939, below the three earlier
                    ' rates, which are spaced 22 units apart.
                    e.Graphics.DrawString(IMPORTOPREDOPPIOP4 & Port, font2, Brushes.Black, 210 - Int(Q2.ToString.Length) * 5 + valore, 939)


                    ' The fourth rate's tax, paired with GROSSOP2.
                    STARIVAP4 = (IMPORTOPREDOPPIOP4 - GROSSOP2) / 100 * FIVA4
                    STARIVAP4 = Math.Round(CType(STARIVAP4, Double), 2, MidpointRounding.AwayFromZero)


                    Q3 = If(STARIVAP4.ToString.IndexOf(",") < 0, STARIVAP4.ToString, STARIVAP4.ToString.Substring(0, STARIVAP4.ToString.IndexOf(",") + 2))
                    If UBound(Split(STARIVAP4, ",")) = 1 Then
                        If STARIVAP4.ToString.LastIndexOf(",") = STARIVAP4.ToString.Length - 2 Then
                            valore = 10
                            Port = "0"
                        ElseIf Q3.LastIndexOf(",") = Q3.Length - 1 Then
                            valore = 20
                            Port = "00"
                        Else
                            valore = 10
                            Port = ""
                        End If

                    Else
                        valore = 0
                        Port = ",00"
                    End If

                    e.Graphics.DrawString(STARIVAP4 & Port, font2, Brushes.Black, 300 - Int(Q3.ToString.Length) * 5 + valore, 939)

                End If


            Next
            ' Only rows that matched a rate count here, since the running total from the loop is
            ' discarded.
            IMPONIBILE = GROSSOP3 + GROSSOP4 + GROSSOP1 + GROSSOP2

            STAGROSSO = If(IMPONIBILE.ToString.IndexOf(",") < 0, IMPONIBILE.ToString, IMPONIBILE.ToString.Substring(0, IMPONIBILE.ToString.IndexOf(",") + 2))
            If UBound(Split(IMPONIBILE, ",")) = 1 Then
                If IMPONIBILE.ToString.LastIndexOf(",") = IMPONIBILE.ToString.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf STAGROSSO.LastIndexOf(",") = STAGROSSO.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    valore = 10
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(IMPONIBILE & Port, font2, Brushes.Black, 250 - Int(STAGROSSO.ToString.Length) * 5 + valore, 807)

            ' SOMMAIMPORTI is an Object holding the Double sum, and the ToString and Split calls
            ' below work on that boxed value.
            SOMMAIMPORTI = IMPORTOPRE + IMPORTOPREDOPPIO + IMPORTOPREDOPPIOP3 + IMPORTOPREDOPPIOP4

            STAIMPORTI = If(SOMMAIMPORTI.ToString.IndexOf(",") < 0, SOMMAIMPORTI.ToString, SOMMAIMPORTI.ToString.Substring(0, SOMMAIMPORTI.ToString.IndexOf(",") + 2))
            If UBound(Split(SOMMAIMPORTI, ",")) = 1 Then
                If SOMMAIMPORTI.ToString.LastIndexOf(",") = SOMMAIMPORTI.ToString.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf STAIMPORTI.LastIndexOf(",") = STAIMPORTI.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    valore = 10
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(SOMMAIMPORTI & Port, font2, Brushes.Black, 90 - Int(STAIMPORTI.ToString.Length) * 5 + valore, 807)

            ' Example: 200 - 150 + 5 + blank + blank gives 55. Blank boxes count as zero, while
            ' non-numeric text fails conversion and goes to L0.
            STAGROSSOP3 = SOMMAIMPORTI - IMPONIBILE + If(TextBox15.Text.Trim = "", 0, CType(TextBox15.Text, Double)) + If(TextBox16.Text.Trim = "", 0, CType(TextBox16.Text, Double)) + If(TextBox17.Text.Trim = "", 0, CType(TextBox17.Text, Double))


            STATOTALE = If(STAGROSSOP3.ToString.IndexOf(",") < 0, STAGROSSOP3.ToString, STAGROSSOP3.ToString.Substring(0, STAGROSSOP3.ToString.IndexOf(",") + 2))

            If UBound(Split(STAGROSSOP3, ",")) = 1 Then
                If STAGROSSOP3.ToString.LastIndexOf(",") = STAGROSSOP3.ToString.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf STATOTALE.LastIndexOf(",") = STATOTALE.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    valore = 10
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(STAGROSSOP3 & Port, font2, Brushes.Black, 700 - Int(STAGROSSOP3.ToString.Length) * 5 + valore, 807)

            ' Sum of the four taxes, of which the first is always zero.
            STAGROSSOP4 = STARIVAP1 + STARIVAP2 + STARIVAP3 + STARIVAP4
            STAIVATOT = If(STAGROSSOP4.ToString.IndexOf(",") < 0, STAGROSSOP4.ToString, STAGROSSOP4.ToString.Substring(0, STAGROSSOP4.ToString.IndexOf(",") + 2))
            If UBound(Split(STAGROSSOP4, ",")) = 1 Then
                If STAGROSSOP4.ToString.LastIndexOf(",") = STAGROSSOP4.ToString.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf STAIVATOT.LastIndexOf(",") = STAIVATOT.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    valore = 10
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(STAGROSSOP4 & Port, font2, Brushes.Black, 595 - Int(STAIVATOT.ToString.Length) * 5 + valore, 840)


            SEGNO1 = STAGROSSOP3 + STAGROSSOP4
            ' The value printed at the right of the 840 row is taken from the first row, second
            ' column of DataGridView3. Its padding uses only the one-comma test.
            SEGNO1 = DataGridView3(1, 0).Value

            If UBound(Split(SEGNO1, ",")) = 1 Then
                valore = 20
                Port = ""
            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(SEGNO1 & Port, font2, Brushes.Black, 700 - Int(SEGNO1.ToString.Length) * 5 + valore, 840)

            ' The three boxes are printed as typed, with decimal padding only. Their x positions
            ' are fixed, so valore has no effect here.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then

                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(TextBox15.Text & Port, font2, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then

                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & Port, font2, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then

                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    valore = 10
                    Port = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                    valore = 20
                    Port = "00"
                Else
                    Port = ""
                End If

            Else
                valore = 0
                Port = ",00"
            End If

            e.Graphics.DrawString(TextBox17.Text & Port, font2, Brushes.Black, 430, 840)

            ' Ends the print job. The lines that follow rebuild the paging state so that the next
            ' print starts at page 1.
            e.HasMorePages = False


            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For I = 0 To DataGridView1.Rows.Count - 1
                ' Each grid row counts Int(length / 35) + 1 lines, the same figure the wrapping
                ' branch uses when drawing.
                NumeroRighe = NumeroRighe + Int(DataGridView1.Rows.Item(I).Cells(3).Value.ToString.Length / 35) + 1
            Next I
            ' Subtracting 0.01 keeps exact multiples from gaining an extra page. With 20 lines per
            ' page, 45 lines give Int(3.24) = 3, 40 give Int(2.99) = 2, and 0 give 0.
            NumPagine = Int(1 + NumeroRighe / (RigheAssegnatePerPagina) - 0.01)

            RIGHEfatte = 0
            RigaI = 0

        Else
            ' Requesting another page makes PrintDocument raise PrintPage again. STARTC, ENDC,
            ' RigaI and RIGHEfatte carry the position over to that call.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' The connection is closed after every page and reopened at the top of the next call.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' L0 is reached both after an error and by normal fall-through; Err.Number is nonzero only on the
' error path.
L0:     If Err.Number Then

            MsgBox("Unexpected error" & Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf +
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application folder with the date, time, error
            ' number and description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute &
                   " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If rdr2 IsNot Nothing AndAlso Not rdr2.IsClosed Then
                rdr2.Close()
            End If
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' The paging counters go back to page 1 so the next print starts fresh, while
            ' NumeroRighe and NumPagine are kept. e.HasMorePages is not set on this path, so it
            ' keeps its default of False and the job stops after this page.
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
        Else
        End If

        ' The fonts are created on every page, so they are disposed on both the normal and the
        ' error path.
        font1.Dispose()
        font2.Dispose()
        font3.Dispose()
        font4.Dispose()
        font5.Dispose()
        font6.Dispose()

    End Sub
End Class
