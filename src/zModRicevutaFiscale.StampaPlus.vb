' Draws each page of a printed receipt in the form's PrintPage handler. Each page gets a
' background image, the issuer block read from the first row of the DatiFatture table, the
' customer and header fields taken from the form's text boxes and combo boxes, and item lines from
' DataGridView1. Paging depends on fields kept outside the handler between calls (STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe, RigheAssegnatePerPagina, RIGHEfatte, RigaI), and the
' print system calls the handler again while HasMorePages is True. Only the last page adds the
' per-rate VAT summary and the totals, then resets those fields and recounts line slots for the
' next print run. Any error after the issuer query jumps to L0, which disposes the fonts, closes
' the reader and connection, shows a message and appends to Error.log.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing

Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per page and draws exactly one page, so whatever must carry over to the next page
    ''' lives in fields. The order within a call is fixed: pick the slot range STARTC to ENDC, draw
    ''' those slots, then either advance NumPagParziale or, on the last page, print totals and
    ''' reset.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Resume Next covers the setup steps, so a failing Open or a missing background image is
        ' skipped and drawing goes on.
        On Error Resume Next
        Dim SaveDate As DateTime
        Dim SpazioInt As Integer
        Dim SpazioStr As String
        Dim strSQL As String
        Dim cmdCustomers As MySqlCommand
        Dim drCustomers As MySqlDataReader
        Dim Font8 As System.Drawing.Font
        Dim Font10 As System.Drawing.Font
        Dim Font11Bold As System.Drawing.Font
        Dim Font10Bold As System.Drawing.Font
        Dim Font16Bold As System.Drawing.Font
        Dim Font7Bold As System.Drawing.Font
        Dim NomeImg As String

        Dim mycommand1 As MySqlCommand = New MySqlCommand
        ' The connection is reopened on each page because the normal end of every page closes it
        ' again.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        mycommand1.Connection = objConnection

        SpazioInt = 0

        'define the required fonts
        Font8 = New System.Drawing.Font("Arial", 8)
        Font10 = New System.Drawing.Font("Arial", 10)
        Font11Bold = New System.Drawing.Font("Arial", 11, FontStyle.Bold)
        Font10Bold = New System.Drawing.Font("Arial", 10)
        Font16Bold = New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        Font7Bold = New System.Drawing.Font("Arial", 7, FontStyle.Bold)

        'to draw image on the printer 
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        'print the heading
        ' ''''''''''''''''''''DATI AZIENDA'''''''''''''''''''''
        On Error GoTo L0
        strSQL = "Select * FROM DatiFatture"
        cmdCustomers = New MySqlCommand(strSQL, objConnection)
        drCustomers = cmdCustomers.ExecuteReader()
        ' TO GET THE NEXT RECORD OF TABLE  

        drCustomers.Read()
        ' Column 10 holds a logo path, and whether that file exists selects one of two header
        ' layouts.
        NomeImg = drCustomers.Item(10)
        Dim Testo As String
        ' With a logo, the logo fills the top-left 200 by 100 box and the five issuer lines follow
        ' under it in 7-point bold, 10 units apart from y 111. Without one, the same lines use
        ' 11-point bold from y 20, 25 units apart.
        If File.Exists(NomeImg) = True Then
            Dim ImgLogo As System.Drawing.Image = System.Drawing.Bitmap.FromFile(NomeImg)
            e.Graphics.DrawImage(ImgLogo, 40, 10, 200, 100)
            ' Disposing right after drawing releases the logo file, which Bitmap.FromFile keeps
            ' open for the image's lifetime.
            ImgLogo.Dispose()
            Testo = drCustomers.Item(1).ToString  'NOME ASS
            e.Graphics.DrawString(Testo, Font7Bold, Brushes.Black, 40, 111)
            Testo = drCustomers.Item(2).ToString & "   N° " & drCustomers.Item(3).ToString 'INDIRIZZO - N°
            e.Graphics.DrawString(Testo, Font7Bold, Brushes.Black, 40, 121)
            Testo = "CAP " & drCustomers.Item(4).ToString & " - " & drCustomers.Item(5).ToString & " - " & drCustomers.Item(6).ToString ' - CAP - PROV- NAZ
            e.Graphics.DrawString(Testo, Font7Bold, Brushes.Black, 40, 131)
            Testo = "Piva " & drCustomers.Item(7).ToString & " - CF " & drCustomers.Item(8).ToString ' - PIVA - CF
            e.Graphics.DrawString(Testo, Font7Bold, Brushes.Black, 40, 141)
            Testo = drCustomers.Item(9).ToString   ' - TEL E MAIL
            e.Graphics.DrawString(Testo, Font7Bold, Brushes.Black, 40, 151)
        Else
            Testo = drCustomers.Item(1).ToString  'NOME ASS
            e.Graphics.DrawString(Testo, Font11Bold, Brushes.Black, 40, 20)
            Testo = drCustomers.Item(2).ToString & "   N° " & drCustomers.Item(3).ToString 'INDIRIZZO - N°
            e.Graphics.DrawString(Testo, Font11Bold, Brushes.Black, 40, 45)
            Testo = "CAP " & drCustomers.Item(4).ToString & " - " & drCustomers.Item(5).ToString & " - " & drCustomers.Item(6).ToString ' - CAP - PROV- NAZ
            e.Graphics.DrawString(Testo, Font11Bold, Brushes.Black, 40, 70)
            Testo = "Piva " & drCustomers.Item(7).ToString & " - CF " & drCustomers.Item(8).ToString ' - PIVA - CF
            e.Graphics.DrawString(Testo, Font11Bold, Brushes.Black, 40, 95)
            Testo = drCustomers.Item(9).ToString   ' - TEL E MAIL
            e.Graphics.DrawString(Testo, Font11Bold, Brushes.Black, 40, 120)
        End If
        ' Closed here on the normal path; if a jump to L0 happens while it is still open, the
        ' error branch closes it.
        drCustomers.Close()

        ''''''''''''''''''''DATI CLIENTE'''''''''''''''''''''
        Testo = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 450, 40)
        Testo = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 450, 60)
        Testo = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 450, 80)

        '''''''''''''''''''''PARTE 2'''''''''''''''''''''''''''''
        Testo = TextBox8.Text 'piva
        ' The VAT number at x 505 in 10-point and the tax code at x 640 in 8-point share y 175
        ' with the title, bank, date and page counter.
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 505, 175)
        Testo = TextBox9.Text 'cf
        e.Graphics.DrawString(Testo, Font8, Brushes.Black, 640, 175)

        On Error Resume Next
        ' The date is built day/month/year from GIORNO and two combo boxes. If CDate fails under
        ' Resume Next, SaveDate keeps its default value, and that value is printed.
        SaveDate = CDate(GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text)
        On Error GoTo L0
        Testo = "Ricevuta Fiscale"
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 40, 175)
        Testo = ComboBox7.Text 'banca
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 210, 175)
        Testo = SaveDate
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 280, 175)
        ' Page counter as current/total, for example 2/3.
        Testo = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 375, 175)
        Testo = ComboBox4.Text
        e.Graphics.DrawString(Testo, Font10, Brushes.Black, 40, 240)
        ' The N° sc line is drawn only when TextBox23 has text.
        If TextBox23.Text <> "" Then
            Testo = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Testo, Font10, Brushes.Black, 40, 205)
        End If

        ' The exemption line at y 963 sits below the VAT summary rows, which use y 873 to 939.
        If ComboBox6.Visible = True Then 'RIGA CON DICITURA PER COMUNITARI
            Testo = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Testo, Font10, Brushes.Black, 40, 963)
        End If

        ' STARTC and ENDC count printed line slots, not grid rows, because NumeroRighe counts one
        ' slot per 35-character chunk of each description. Each page starts where the previous one
        ' ended, and the last page ends at NumeroRighe. Example: 45 slots with 20 per page and 3
        ' pages gives slots 0-19, 20-39 and 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If
        ' i is the line slot and RigaI the grid row. RigaI advances once per pass, while a wrapped
        ' description bumps i inside the pass so its extra lines take the next slots. The y
        ' position removes the slots of earlier pages: with 20 per page, slot 23 on page 2 lands
        ' at 280 + 575 - 500 = 355, the fourth line.
        For i As Integer = STARTC To ENDC - 1
            ' RIGHEfatte counts slots already drawn across pages. Once it reaches NumeroRighe, the
            ' remaining passes draw nothing but still move RigaI on.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, Font10, Brushes.Black, 40, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                ' A description under 35 characters fits one slot and is drawn whole at x 148,
                ' beside cell 2 at x 40.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, Font10, Brushes.Black, 148, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    ' Amounts are right-aligned by moving 5 units left per character from an
                    ' anchor: 580 for cell 4 and 700 for cell 5. A value with exactly one comma
                    ' prints as is, shifted 20 right; any other value gets ,00 appended with no
                    ' shift. Example: 12,5 lands at 580 - 20 + 20 = 580; 12 prints as 12,00 at
                    ' 570.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        SpazioInt = 20
                        SpazioStr = ""
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & SpazioStr, Font10, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + SpazioInt, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        SpazioInt = 20
                        SpazioStr = ""
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & SpazioStr, Font10, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + SpazioInt, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    Dim RigheD As Integer
                    Dim qt As Integer
                    ' The description is cut into 35-character chunks. For example, a length of 80
                    ' gives Int(80/35)+1 = 3 chunks: 0-34, 35-69, and 70-79 with qt = 10.
                    RigheD = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    qt = 0
                    ' Each full 35-character chunk moves i to the next slot, but the final partial
                    ' chunk does not, so the amounts below share the slot of the last chunk. A
                    ' length of exactly 70 gives three passes whose last chunk is empty, so the
                    ' amounts sit on a third slot.
                    For k As Integer = 0 To RigheD - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length >= (k + 1) * 35 Then
                            qt = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * k, qt), Font10, Brushes.Black, 148, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            i = i + 1
                        Else
                            qt = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - k * 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * k, qt), Font10, Brushes.Black, 148, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                        End If
                    Next
                    ' Grows by the chunk count, the same per-row count used when NumeroRighe is
                    ' rebuilt on the last page.
                    RIGHEfatte = RIGHEfatte + RigheD
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        SpazioInt = 20
                        SpazioStr = ""
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & SpazioStr, Font10, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + SpazioInt, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        SpazioInt = 20
                        SpazioStr = ""
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & SpazioStr, Font10, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + SpazioInt, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                End If
                ' Cells 0 and 1 are joined and aligned against x 460 by the length of cell 1 only.
                ' For a wrapped row, i already points at the last chunk's slot.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, Font10, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + i * 25 - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
            End If
            RigaI = RigaI + 1
        Next

        ' Only the last page gets the VAT summary and totals, and only it resets the paging
        ' fields.
        If NumPagParziale = NumPagine Then

            Dim TOT2 As Double
            Dim CALCij2 As Double
            Dim CALCij23 As Double
            Dim CALCij24 As Double

            Dim CSTR2 As String
            Dim CSTRK2 As String
            Dim CSTRK23 As String
            Dim CSTRk24 As String

            Dim TOTFIVA1 As Double
            Dim TOTFIVA2 As Double
            Dim TOTFIVA3 As Double
            Dim TOTFIVA4 As Double

            Dim STRGTADDFIVA1 As Object
            Dim STRTOTADDFIVA1 As String = ""

            Dim TotImponibileComunitario2 As Double

            Dim STRTOTIMPFIVA1 As String

            Dim STRA As String = ""

            Dim TEST1 As Double
            Dim TEST2 As Double
            Dim TEST3 As Double
            Dim TEST4 As Double

            Dim LL As Integer
            ' Sums are kept per rate. A row whose cell 6 text matches FIVA1..FIVA4 adds cell 5 to
            ' that rate's TOTFIVA and cell 7 to its TEST. A row matching none of the four adds to
            ' neither, and because TotImponibileComunitario2 is later replaced by the four TEST
            ' sums, it reaches no printed total.
            For ir As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(ir).Cells(6).Value.ToString
                    Case FIVA1
                        TOTFIVA1 = TOTFIVA1 + DataGridView1.Rows(ir).Cells(5).Value
                        TEST1 = TEST1 + DataGridView1.Rows(ir).Cells(7).Value
                    Case FIVA2
                        TOTFIVA2 = TOTFIVA2 + DataGridView1.Rows(ir).Cells(5).Value
                        TEST2 = TEST2 + DataGridView1.Rows(ir).Cells(7).Value
                    Case FIVA3
                        TOTFIVA3 = TOTFIVA3 + DataGridView1.Rows(ir).Cells(5).Value
                        TEST3 = TEST3 + DataGridView1.Rows(ir).Cells(7).Value
                    Case FIVA4
                        TOTFIVA4 = TOTFIVA4 + DataGridView1.Rows(ir).Cells(5).Value
                        TEST4 = TEST4 + DataGridView1.Rows(ir).Cells(7).Value
                End Select
                TotImponibileComunitario2 = TotImponibileComunitario2 + DataGridView1.Rows(ir).Cells(7).Value
                ' The summary is drawn inside the loop but only on the last row, once every sum is
                ' complete. With no rows, none of it is drawn.
                If ir = DataGridView1.RowCount - 1 Then
                    ' CSTR2 is the total cut one digit after the comma. It only sets the width
                    ' used for alignment; the one-decimal test reads the whole total, so 12,5 gets
                    ' "0" and 12,50 is printed, while 12,34 is printed as it is.
                    CSTR2 = If(TOTFIVA1.ToString.IndexOf(",") < 0, TOTFIVA1.ToString, TOTFIVA1.ToString.Substring(0, TOTFIVA1.ToString.IndexOf(",") + 2))
                    ' One decimal gets "0" (+10 px), two get nothing (+10 px), a trailing comma
                    ' gets "00" (+20 px), and no comma gets ",00". The same padding rule repeats
                    ' for every amount below.
                    If UBound(Split(TOTFIVA1, ",")) = 1 Then
                        ' Double.ToString follows the current culture, so these comma tests find a
                        ' decimal part only where that culture writes a comma.
                        LL = CSTR2.LastIndexOf(",")
                        If LL = TOTFIVA1.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTR2.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If

                    ' Rate 1 is printed with the ComboBox6 text beside it, and its tax column
                    ' always shows 0,00.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Font10, Brushes.Black, 54, 873) '
                    e.Graphics.DrawString(TOTFIVA1 & SpazioStr, Font10, Brushes.Black, 210 - Int(CSTR2.ToString.Length) * 5 + SpazioInt, 873)
                    SpazioInt = 0
                    ' TOT2 holds zero and later enters the tax total, where it adds nothing.
                    TOT2 = "0,00"
                    e.Graphics.DrawString(TOT2 & ",00", Font10, Brushes.Black, 300 - Int(TOT2.ToString.Length) * 5 + SpazioInt, 873)
                    '''FIVA2'''
                    CSTRK2 = If(TOTFIVA2.ToString.IndexOf(",") < 0, TOTFIVA2.ToString, TOTFIVA2.ToString.Substring(0, TOTFIVA2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTFIVA2, ",")) = 1 Then
                        LL = CSTRK2.LastIndexOf(",")
                        If LL = TOTFIVA2.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTRK2.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", Font10, Brushes.Black, 97, 895) '
                    e.Graphics.DrawString(TOTFIVA2 & SpazioStr, Font10, Brushes.Black, 210 - Int(CSTRK2.ToString.Length) * 5 + SpazioInt, 895)
                    ' Tax for rate 2 is (TOTFIVA2 - TEST2) / 100 × FIVA2, rounded to cents with
                    ' halves away from zero. Example: 150 and 50 at rate 10 give 10, printed as
                    ' 10,00.
                    CALCij2 = (TOTFIVA2 - TEST2) / 100 * FIVA2
                    CALCij2 = Math.Round(CALCij2, 2, MidpointRounding.AwayFromZero)
                    CSTRK2 = If(CALCij2.ToString.IndexOf(",") < 0, CALCij2.ToString, CALCij2.ToString.Substring(0, CALCij2.ToString.IndexOf(",") + 2))
                    If UBound(Split(CALCij2, ",")) = 1 Then
                        LL = CSTRK2.LastIndexOf(",")
                        If LL = CALCij2.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTRK2.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(CALCij2 & SpazioStr, Font10, Brushes.Black, 300 - Int(CSTRK2.ToString.Length) * 5 + SpazioInt, 895)
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    CSTRK2 = If(TOTFIVA3.ToString.IndexOf(",") < 0, TOTFIVA3.ToString, TOTFIVA3.ToString.Substring(0, TOTFIVA3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TOTFIVA3, ",")) = 1 Then
                        LL = CSTRK2.LastIndexOf(",")
                        If LL = TOTFIVA3.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTRK2.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", Font10, Brushes.Black, 90, 917) '
                    e.Graphics.DrawString(TOTFIVA3 & SpazioStr, Font10, Brushes.Black, 210 - Int(CSTRK2.ToString.Length) * 5 + SpazioInt, 917)
                    ' Rates 3 and 4 repeat the rate-2 rule and layout, 22 units lower each time,
                    ' at y 917 and 939.
                    CALCij23 = (TOTFIVA3 - TEST3) / 100 * FIVA3
                    CALCij23 = Math.Round(CALCij23, 2, MidpointRounding.AwayFromZero)
                    CSTRK23 = If(CALCij23.ToString.IndexOf(",") < 0, CALCij23.ToString, CALCij23.ToString.Substring(0, CALCij23.ToString.IndexOf(",") + 2))
                    If UBound(Split(CALCij23, ",")) = 1 Then
                        LL = CSTRK23.LastIndexOf(",")
                        If LL = CALCij23.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTRK23.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(CALCij23 & SpazioStr, Font10, Brushes.Black, 300 - Int(CSTRK23.ToString.Length) * 5 + SpazioInt, 917)
                    ''''''''''''''''''''''''''''''''''''''''''
                    CSTRK2 = If(TOTFIVA4.ToString.IndexOf(",") < 0, TOTFIVA4.ToString, TOTFIVA4.ToString.Substring(0, TOTFIVA4.ToString.IndexOf(",") + 2))
                    If UBound(Split(CSTRK2, ",")) = 1 Then
                        LL = CSTRK2.LastIndexOf(",")
                        If LL = TOTFIVA4.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTRK2.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", Font10, Brushes.Black, 90, 939) '
                    e.Graphics.DrawString(TOTFIVA4 & SpazioStr, Font10, Brushes.Black, 210 - Int(CSTRK2.ToString.Length) * 5 + SpazioInt, 939)
                    CALCij24 = (TOTFIVA4 - TEST4) / 100 * FIVA4
                    CALCij24 = Math.Round(CALCij24, 2, MidpointRounding.AwayFromZero)
                    CSTRk24 = If(CALCij24.ToString.IndexOf(",") < 0, CALCij24.ToString, CALCij24.ToString.Substring(0, CALCij24.ToString.IndexOf(",") + 2))
                    If UBound(Split(CALCij24, ",")) = 1 Then
                        LL = CSTRk24.LastIndexOf(",")
                        If LL = CALCij24.ToString.Length - 2 Then
                            SpazioInt = 10
                            SpazioStr = "0"
                        Else
                            If LL = CSTRk24.Length - 1 Then
                                SpazioInt = 20
                                SpazioStr = "00"
                            Else
                                SpazioInt = 10
                                SpazioStr = ""
                            End If
                        End If
                    Else
                        SpazioInt = 0
                        SpazioStr = ",00"
                    End If
                    e.Graphics.DrawString(CALCij24 & SpazioStr, Font10, Brushes.Black, 300 - Int(CSTRk24.ToString.Length) * 5 + SpazioInt, 939)

                End If
            Next
            '''tot imponibile in valuta 
            TotImponibileComunitario2 = TEST1 + TEST2 + TEST3 + TEST4 'EURO
            ' The taxable total is the sum of the four TEST sums, drawn at (250, 807) and aligned
            ' by its cut copy.
            STRTOTIMPFIVA1 = If(TotImponibileComunitario2.ToString.IndexOf(",") < 0, TotImponibileComunitario2.ToString, TotImponibileComunitario2.ToString.Substring(0, TotImponibileComunitario2.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImponibileComunitario2, ",")) = 1 Then
                LL = STRTOTIMPFIVA1.LastIndexOf(",")
                If LL = TotImponibileComunitario2.ToString.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If LL = STRTOTIMPFIVA1.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioInt = 10
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(TotImponibileComunitario2 & SpazioStr, Font10, Brushes.Black, 250 - Int(STRTOTIMPFIVA1.ToString.Length) * 5 + SpazioInt, 807) '''''' TOT IMPONIBILE CALCOLATO

            ' Holds the sum of the four TOTFIVA values as an Object and is drawn at x 90 on the
            ' same line.
            STRGTADDFIVA1 = TOTFIVA1 + TOTFIVA2 + TOTFIVA3 + TOTFIVA4
            STRTOTADDFIVA1 = If(STRGTADDFIVA1.ToString.IndexOf(",") < 0, STRGTADDFIVA1.ToString, STRGTADDFIVA1.ToString.Substring(0, STRGTADDFIVA1.ToString.IndexOf(",") + 2))
            If UBound(Split(STRGTADDFIVA1, ",")) = 1 Then
                LL = STRTOTADDFIVA1.LastIndexOf(",")
                If LL = STRGTADDFIVA1.ToString.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If LL = STRTOTADDFIVA1.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioInt = 10
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(STRGTADDFIVA1 & SpazioStr, Font10, Brushes.Black, 90 - Int(STRTOTADDFIVA1.ToString.Length) * 5 + SpazioInt, 807) '''''' TOT IVA 

            Dim TOTPA As Double
            ' Multiplying by 1 forces the textbox text to a number. A non-numeric
            ' expenses, discount or stamp duty field raises an error and goes to L0. All three are
            ' added to the total.
            TOTPA = STRGTADDFIVA1 - TotImponibileComunitario2 + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            STRA = If(TOTPA.ToString.IndexOf(",") < 0, TOTPA.ToString, TOTPA.ToString.Substring(0, TOTPA.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTPA, ",")) = 1 Then
                LL = STRA.LastIndexOf(",")
                If LL = TOTPA.ToString.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If LL = STRA.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioInt = 10
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            ' Aligned by the full TOTPA string length; the cut copy in STRA only feeds the comma
            ' position test.
            e.Graphics.DrawString(TOTPA & SpazioStr, Font10, Brushes.Black, 700 - Int(TOTPA.ToString.Length) * 5 + SpazioInt, 807) '''''' AL NETTO DELLA FT
            Dim TOTCALCOL2 As Double
            Dim STRGTCALCOL2 As String
            ' The tax total adds rate 1's zero to the three rounded rate taxes and is drawn at
            ' (595, 840).
            TOTCALCOL2 = TOT2 + CALCij2 + CALCij23 + CALCij24
            STRGTCALCOL2 = If(TOTCALCOL2.ToString.IndexOf(",") < 0, TOTCALCOL2.ToString, TOTCALCOL2.ToString.Substring(0, TOTCALCOL2.ToString.IndexOf(",") + 2))
            If UBound(Split(TOTCALCOL2, ",")) = 1 Then
                LL = STRGTCALCOL2.LastIndexOf(",")
                If LL = TOTCALCOL2.ToString.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If LL = STRGTCALCOL2.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioInt = 10
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(TOTCALCOL2 & SpazioStr, Font10, Brushes.Black, 595 - Int(STRGTCALCOL2.ToString.Length) * 5 + SpazioInt, 840) '''''' TOT IMPOSTA
            Dim TotNettoPA As Object
            TotNettoPA = TOTPA + TOTCALCOL2 '' TOTALE NETTO A PAGARE
            ' The printed net comes from the first row, second column of DataGridView3, replacing
            ' the sum assigned on the line before.
            TotNettoPA = DataGridView3.Item(1, 0).Value
            ' Its padding uses the simple one-comma rule of the item rows, not the one-decimal
            ' rule.
            If UBound(Split(TotNettoPA, ",")) = 1 Then
                SpazioInt = 20
                SpazioStr = ""
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(TotNettoPA & SpazioStr, Font10, Brushes.Black, 700 - Int(TotNettoPA.ToString.Length) * 5 + SpazioInt, 840) '''''' NETTO A PAGARE
            ' Expenses, discount and stamp duty are printed as typed at fixed x positions 100, 250
            ' and 430. Only the suffix matters here, since SpazioInt is not used in these draws.
            ' Example: 5 prints 5,00; 5,5 prints 5,50; 5, prints 5,00; 5,55 prints as is.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then 'rimb spese
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & SpazioStr, Font10, Brushes.Black, 100, 840) '''''' RIMB SPESE
            If UBound(Split(TextBox16.Text, ",")) = 1 Then 'RIGHE SCONTO
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & SpazioStr, Font10, Brushes.Black, 250, 840) '''''' RIGA SCONTO
            If UBound(Split(TextBox17.Text, ",")) = 1 Then 'bollo virtuale
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    SpazioInt = 10
                    SpazioStr = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                        SpazioInt = 20
                        SpazioStr = "00"
                    Else
                        SpazioStr = ""
                    End If
                End If
            Else
                SpazioInt = 0
                SpazioStr = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & SpazioStr, Font10, Brushes.Black, 430, 840) '''''' BOLLO VIRTUALE
            ' Stops paging and resets the fields so the next print run starts at slot 0 and page
            ' 1.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            ' Rebuilds NumeroRighe in slots, each row counting Int(length / 35) + 1. A
            ' 34-character description counts 1, 35 counts 2 and 80 counts 3.
            For u As Integer = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + Int(DataGridView1.Rows(u).Cells(3).Value.ToString.Length / 35) + 1
            Next
            ' Rounds slots over RigheAssegnatePerPagina up to pages. With 20 per page, 45 slots
            ' give Int(1 + 2.24) = 3, 40 give Int(1 + 1.99) = 2, and 0 give 0.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
        Else
            ' Not the last page: ask for another call and move to the next page number, while
            ' STARTC and ENDC carry over.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' A page that ends by jumping to L0 skips this close; it is closed after L0 instead.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        ' Both the normal path, which falls through the label, and the error jump reach these
        ' disposals.
        Font8.Dispose()
        Font10.Dispose()
        Font11Bold.Dispose()
        Font10Bold.Dispose()
        Font16Bold.Dispose()
        Font7Bold.Dispose()
        If Err.Number <> 0 Then
            ' The reader is closed only if it exists and is still open, because the jump may come
            ' before ExecuteReader or after the reader was closed. Paging fields stay as they were
            ' when the error occurred.
            If drCustomers IsNot Nothing AndAlso Not drCustomers.IsClosed Then drCustomers.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
        "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends a line with date, time, error number, Erl() and description to Error.log in
            ' the program's startup folder.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour() & ":" & DateTime.Now.Minute() & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        End If
    End Sub

End Class
