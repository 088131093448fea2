' Prints one invoice page each time PrintDocument1 raises PrintPage. The header comes from the
' database, the customer and invoice fields from the form's controls, and the line items from
' DataGridView1. Paging lives in form-level state shared across calls (STARTC, ENDC,
' NumPagParziale, NumPagine, NumeroRighe, RigheAssegnatePerPagina, RIGHEfatte, RigaI). The handler
' reads these values on entry, so they must already hold valid counts, and each call advances them
' and sets HasMorePages. Only the last page adds up and prints the per-rate amounts, tax and
' totals. It then resets the state and recounts the lines so the next print run starts from the
' first row.
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Data.Odbc
Imports Microsoft.Office.Interop


Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The printing framework calls this once per page for as long as the previous call set
    ''' HasMorePages to True. Each call opens the connection if it is closed and closes it again
    ''' before returning.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Until the handler is switched further down, errors are ignored and execution continues,
        ' so a failure to open the connection or to draw the background template image does not
        ' stop the page.
        On Error Resume Next
        Dim commandRighe As New OleDbCommand

        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        commandRighe.Connection = objConnection

        ''Setting text to be printed

        Dim Campo2 As Integer = 0
        Dim cap As DateTime
        Dim printFont As New Font("Arial", 8)
        Dim printFontNote As New Font("Arial", 10)
        Dim printFontBanca As New Font("Arial", 11, FontStyle.Bold)
        Dim printFontConsegna As New Font("Arial", 10)
        Dim PrintFontRagSoc As New Font("Arial", 16, FontStyle.Bold)
        Dim PrintFontIndirizzo As New Font("Arial", 7, FontStyle.Bold)

        'Disegna immagine Testata Fattura
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' From here on, any error jumps to the exiting block, which logs it and resets the paging
        ' state instead of carrying on with partial data.
        On Error GoTo exiting

        Dim SQL As String
        Dim risultQ1 As Integer = 0
        Dim Immagine As String
        Dim Str4 As String
        Dim Campo3 As String

        ' OleDb binds ? placeholders by position, not by name, so the three AddWithValue calls
        ' must stay in the order Numero, Anno, Numerazione; the @ names play no part in binding.
        SQL = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione =?)"
        Dim commandFatt As New OleDbCommand(SQL, objConnection)
        ' CInt throws when ComboBox7 or ComboBox1 holds non-numeric text, which sends control to
        ' the error block before anything else is drawn.
        commandFatt.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        commandFatt.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        commandFatt.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim readerFatt As OleDbDataReader = commandFatt.ExecuteReader
        ' The result of Read is not checked. When no invoice matches, reading column 0 raises an
        ' error. When several match, only the first row's ID is used.
        readerFatt.Read()
        risultQ1 = CInt(readerFatt(0))
        readerFatt.Close()

        ' The header row is found by the ID just read, and its columns are then read by position,
        ' so the column order of IntestazioneFattura decides what each index means.
        SQL = "Select * FROM IntestazioneFattura Where Fattura=" & risultQ1
        Dim commandIntestZienda As New OleDbCommand(SQL, objConnection)
        Dim readerInt As OleDbDataReader = commandIntestZienda.ExecuteReader
        readerInt.Read()

        ' Column 10 holds an image path. When that file exists, the logo is drawn top-left and the
        ' header text goes under it in 7-point lines, 10 units apart from y 111 to 151. Otherwise
        ' the same text is drawn in 11-point bold from y 20, in steps of 25.
        Immagine = readerInt(10)
        If File.Exists(Immagine) = True Then
            Dim logo As Image = Image.FromFile(Immagine)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' The image is disposed right after drawing, so the file is not held open between
            ' pages.
            logo.Dispose()

            Str4 = readerInt(1).ToString
            e.Graphics.DrawString(Str4, PrintFontIndirizzo, Brushes.Black, 40, 111)

            Str4 = readerInt(2).ToString & "   N° " & readerInt(3).ToString
            e.Graphics.DrawString(Str4, PrintFontIndirizzo, Brushes.Black, 40, 121)

            Str4 = "CAP " & readerInt(4).ToString & " - " & readerInt(5).ToString & " - " & readerInt(6).ToString
            e.Graphics.DrawString(Str4, PrintFontIndirizzo, Brushes.Black, 40, 131)

            Str4 = "Piva " & readerInt(7).ToString & " - CF " & readerInt(8).ToString
            e.Graphics.DrawString(Str4, PrintFontIndirizzo, Brushes.Black, 40, 141)

            ' The registration line is drawn only when column 9 is non-empty; otherwise its slot
            ' stays blank.
            If (readerInt(9).ToString <> "") Then
                Str4 = "Reg. Sanità N° " & readerInt(9).ToString
                e.Graphics.DrawString(Str4, PrintFontIndirizzo, Brushes.Black, 40, 151)
            End If
        Else
            Str4 = readerInt(1).ToString
            e.Graphics.DrawString(Str4, printFontBanca, Brushes.Black, 40, 20)

            Str4 = readerInt(2).ToString & "   N° " & readerInt(3).ToString
            e.Graphics.DrawString(Str4, printFontBanca, Brushes.Black, 40, 45)

            Str4 = "CAP " & readerInt(4).ToString & " - " & readerInt(5).ToString & " - " & readerInt(6).ToString
            e.Graphics.DrawString(Str4, printFontBanca, Brushes.Black, 40, 70)

            Str4 = "Piva " & readerInt(7).ToString & " - CF " & readerInt(8).ToString
            e.Graphics.DrawString(Str4, printFontBanca, Brushes.Black, 40, 95)

            If (readerInt(9).ToString <> "") Then
                Str4 = "Reg. Sanità N° " & readerInt(9).ToString
                e.Graphics.DrawString(Str4, printFontBanca, Brushes.Black, 40, 120)
            End If
        End If
        readerInt.Close()

        ' The customer block at x 450 is built from the form's text boxes, not from the database,
        ' so it prints whatever the form currently shows.
        Str4 = TextBox20.Text & " " & TextBox19.Text & " " & TextBox21.Text
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 450, 40)

        Str4 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 450, 60)

        Str4 = TextBox7.Text & " - " & TextBox3.Text & " (" & TextBox22.Text & ")"
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 450, 80)

        'RtichiamoCliente------------------


        Str4 = TextBox8.Text
        ' TextBox8 and TextBox9 share the y 175 row with the invoice number, date and page
        ' counter; TextBox9 uses the smaller 8-point font.
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 505, 175)

        Str4 = TextBox9.Text
        e.Graphics.DrawString(Str4, printFont, Brushes.Black, 640, 175)

        'stampa valuta

        cap = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text

        '---------------------
        Str4 = "Fattura"
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 40, 175)

        ' Years before 2013 print number or number/series starting at x 210. Later years add the
        ' year and move left 5 units per character to roughly right-align. Example: number 15,
        ' year 2014, series A gives 15/2014/A, 9 characters, drawn at 210 - 45 = 165. A series
        ' combo holding a single space counts as no series.
        If Int(ComboBox1.Text) < 2013 Then
            If ComboBox10.Text <> " " Then
                Str4 = ComboBox7.Text & "/" & ComboBox10.Text
            Else
                Str4 = ComboBox7.Text
            End If
            e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 210, 175)
        Else
            If ComboBox10.Text <> " " Then
                Str4 = ComboBox7.Text & "/" & ComboBox1.Text & "/" & ComboBox10.Text
            Else
                Str4 = ComboBox7.Text & "/" & ComboBox1.Text
            End If
            e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 210 - Str4.Length * 5, 175)
        End If

        ' cap was built earlier as day/month/year text from GIORNO, ComboBox9 and ComboBox1 and
        ' implicitly converted to DateTime, so parsing follows the current culture. Here it is
        ' turned back into text by the implicit Date-to-String conversion.
        Str4 = cap
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 280, 175)

        ' The page counter prints as current/total, for example 2/3, using the shared
        ' NumPagParziale and NumPagine.
        Str4 = NumPagParziale & "/" & NumPagine
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 375, 175)

        ' ComboBox4's text goes at y 240, below the optional TextBox23 line at y 205.
        Str4 = ComboBox4.Text
        e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 40, 240)

        If TextBox23.Text <> "" Then
            Str4 = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 40, 205)
        End If

        ' The exemption note at the bottom depends on ComboBox6's current visibility on the form,
        ' not on any stored flag.
        If ComboBox6.Visible = True Then
            Str4 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(Str4, printFontNote, Brushes.Black, 40, 963)
        End If

        Dim Velle As Integer

        ' STARTC and ENDC bound this page's line slots, and each page starts where the previous
        ' one ended. The last page ends at NumeroRighe, and any other page takes
        ' RigheAssegnatePerPagina more slots. Example with 20 slots per page and 45 lines: page 1
        ' covers 0-19, page 2 covers 20-39 and page 3 covers 40-44.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        ' Velle is a slot index counted across all pages. The y formula subtracts the slots of
        ' earlier pages so that each page starts at y 280 with a 25-unit pitch. Example: 20 slots
        ' per page, page 2, Velle 23 gives 280 + 575 - 500 = 355, the fourth row of that page.
        For Velle = STARTC To ENDC - 1
            ' This test is the same as RIGHEfatte < NumeroRighe. Once every counted line is
            ' printed, the remaining passes draw nothing, but RigaI still advances below.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then

                ' Cell 2 is drawn at x 40 and cell 3 at x 148; a description shorter than 35
                ' characters fits in a single slot.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, printFontNote, Brushes.Black, 40, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, printFontNote, Brushes.Black, 148, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    ' Amount alignment: text with exactly one comma is drawn as it is, shifted 20
                    ' right; anything else gets ",00" appended and no shift. The start is 580
                    ' minus 5 per character of the original text. Example: "12,5" gives 580 - 20 +
                    ' 20 = 580, while "12" draws "12,00" at 580 - 10 = 570.
                    If UBound(Split((DataGridView1.Rows(RigaI).Cells(4).Value.ToString), ",")) = 1 Then
                        Campo2 = 20
                        Campo3 = ""

                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    ' The test compares against the exact text "0,00". A zero written that way is
                    ' left blank, but "0" is still drawn, as "0,00".
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Campo3, printFontNote, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + Campo2, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If
                    ' Cell 5 follows the same alignment rule, anchored at x 700.
                    If UBound(Split((DataGridView1.Rows(RigaI).Cells(5).Value.ToString), ",")) = 1 Then
                        Campo2 = 20
                        Campo3 = ""

                    Else
                        Campo2 = 0
                        Campo3 = ",00"
                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Campo3, printFontNote, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + Campo2, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If

                    ' One slot has been used; RIGHEfatte counts printed slots, not grid rows.
                    RIGHEfatte = RIGHEfatte + 1

                Else

                    ' A long description is cut into 35-character pieces, one per line. For 80
                    ' characters: Int((80 - 1) / 35) + 1 = 3 passes, drawing characters 0-34, 35-69 and
                    ' the last 10.
                    Dim numeroCicliWhile As Integer = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / 35) + 1
                    ' Each piece is 35 characters, except the last, which takes whatever remains.
                    Dim LunghezzaInfinita As Integer = 0
                    Dim contaCicli As Integer

                    For contaCicli = 0 To numeroCicliWhile - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (contaCicli + 1) * 35 Then
                            LunghezzaInfinita = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * contaCicli, LunghezzaInfinita), printFontNote, Brushes.Black, 148, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                            ' Changing Velle here also moves the outer For counter. A wrapped
                            ' description therefore uses extra slots, and the outer loop makes
                            ' fewer passes on this page.
                            Velle = Velle + 1
                        Else
                            LunghezzaInfinita = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (contaCicli) * 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * contaCicli, LunghezzaInfinita), printFontNote, Brushes.Black, 148, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                        End If

                    Next
                    ' Every piece drawn is counted, matching the extra slots taken through Velle.
                    RIGHEfatte = RIGHEfatte + numeroCicliWhile
                    ' The amounts land on the slot of the description's last piece, because Velle
                    ' has already been advanced past the full pieces.
                    If UBound(Split((DataGridView1.Rows(RigaI).Cells(4).Value.ToString), ",")) = 1 Then
                        Campo2 = 20
                        Campo3 = ""
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    If DataGridView1.Rows(RigaI).Cells(4).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & Campo3, printFontNote, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5 + Campo2, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If
                    If UBound(Split((DataGridView1.Rows(RigaI).Cells(5).Value.ToString), ",")) = 1 Then
                        Campo2 = 20
                        Campo3 = ""

                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    If DataGridView1.Rows(RigaI).Cells(5).Value <> "0,00" Then
                        e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & Campo3, printFontNote, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5 + Campo2, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)
                    End If

                End If

                ' Cells 0 and 1 are drawn together, roughly right-aligned at x 460, unless cell 1
                ' is exactly "0". Because Velle may have moved, they sit on the last slot of a
                ' wrapped description.
                If DataGridView1.Rows(RigaI).Cells(1).Value <> "0" Then e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, printFontNote, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5, 280 + (Velle * 25) - (NumPagParziale - 1) * RigheAssegnatePerPagina * 25)


            End If
            ' RigaI advances once per outer pass, so each pass uses up one grid row whether or not
            ' anything was drawn.
            RigaI = RigaI + 1


        Next

        Dim SUNTOTALE As Double
        Dim Imp1 As Double
        Dim Imp2 As Double
        Dim Imp3 As Double
        Dim Imp4 As Double
        Dim Imp5 As Double
        Dim Imp6 As Double
        Dim Imp7 As Double
        Dim Imp8 As Double

        Dim SUNTOT1A As Double
        Dim SUNTOT2A As Double
        Dim SUNTOT3A As Double
        Dim SUNTOT4A As Double

        Dim STRINGA1 As String
        Dim STRINGA2 As String
        Dim STRINGA5 As String
        Dim STRINGA6 As String
        Dim STRINGA7 As String
        Dim STRINGA8 As String

        Dim SuTotLordo As Object
        Dim Totintero As Double
        Dim TotFatt As Double
        Dim TotScon As Object

        Dim Ciclo As Integer

        Dim STRINGAUp As String

        Dim Imp1new As String
        Dim Imp2new As String
        Dim Imp3new As String
        Dim Imp4new As String


        ' Totals are printed only on the last page; earlier pages show just their lines.
        If NumPagParziale = NumPagine Then

            Imp1 = 0
            Imp3 = 0
            Imp5 = 0
            Imp7 = 0
            Imp2 = 0
            Imp4 = 0
            Imp6 = 0
            Imp8 = 0
            SUNTOTALE = 0
            SUNTOT1A = 0
            SUNTOT2A = 0
            SUNTOT3A = 0
            SUNTOT4A = 0
            STRINGA7 = ""
            STRINGA8 = ""

            ' Every grid row is grouped by matching cell 6 against FIVA1 to FIVA4. Cell 5 adds to
            ' that rate's amount (Imp1, Imp3, Imp5, Imp7) and cell 7 to its cell-7 total (SUNTOT1A
            ' to SUNTOT4A). A row matching none of the four rates adds to no group.
            For Ciclo = 0 To DataGridView1.RowCount - 1

                Select Case DataGridView1.Rows(Ciclo).Cells(6).Value.ToString
                    Case FIVA1
                        Imp1 = Imp1 + DataGridView1.Rows(Ciclo).Cells(5).Value
                        SUNTOT1A = SUNTOT1A + DataGridView1.Rows(Ciclo).Cells(7).Value

                    Case FIVA2
                        Imp3 = Imp3 + DataGridView1.Rows(Ciclo).Cells(5).Value
                        SUNTOT2A = SUNTOT2A + DataGridView1.Rows(Ciclo).Cells(7).Value

                    Case FIVA3
                        Imp5 = Imp5 + DataGridView1.Rows(Ciclo).Cells(5).Value
                        SUNTOT3A = SUNTOT3A + DataGridView1.Rows(Ciclo).Cells(7).Value

                    Case FIVA4
                        Imp7 = Imp7 + DataGridView1.Rows(Ciclo).Cells(5).Value
                        SUNTOT4A = SUNTOT4A + DataGridView1.Rows(Ciclo).Cells(7).Value

                End Select
                SUNTOTALE = SUNTOTALE + DataGridView1.Rows(Ciclo).Cells(7).Value

                ' The rate rows are drawn inside the loop, only on its final pass, once all sums
                ' are complete; with an empty grid the loop never runs and none of them print.
                If Ciclo = DataGridView1.RowCount - 1 Then

                    ' For measuring width, the text is cut to one digit after the comma, so
                    ' "12,345" becomes "12,3". These checks look for a comma, so they match only
                    ' when Double.ToString uses a comma decimal separator.
                    Imp1new = If(Imp1.ToString.IndexOf(",") < 0, Imp1.ToString, Imp1.ToString.Substring(0, Imp1.ToString.IndexOf(",") + 2))

                    ' One decimal digit, as in "12,5", gets "0" appended and a shift of 10. Two or
                    ' more decimals get no suffix and a shift of 10. No comma gets ",00" and no
                    ' shift. With the cut width at 5 units per character, "12", "12,5" and "12,34"
                    ' all start at 200 against the 210 anchor.
                    If UBound(Split(Imp1, ",")) = 1 Then
                        If Imp1.ToString.LastIndexOf(",") = Imp1.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If Imp1new.LastIndexOf(",") = Imp1new.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"
                    End If

                    ' The first rate's label also carries ComboBox6's text.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, printFontNote, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(Imp1 & Campo3, printFontNote, Brushes.Black, 210 - Int(Imp1new.ToString.Length) * 5 + Campo2, 873)

                    ' The first rate's tax is not computed: Imp2 is set to zero and printed as
                    ' 0,00, and it adds nothing to TotFatt.
                    Campo2 = 0
                    Imp2 = "0,00"
                    e.Graphics.DrawString(Imp2 & ",00", printFontNote, Brushes.Black, 300 - Int(Imp2.ToString.Length) * 5 + Campo2, 873)

                    Imp2new = If(Imp3.ToString.IndexOf(",") < 0, Imp3.ToString, Imp3.ToString.Substring(0, Imp3.ToString.IndexOf(",") + 2))

                    If UBound(Split(Imp3, ",")) = 1 Then
                        If Imp3.ToString.LastIndexOf(",") = Imp3.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If Imp2new.LastIndexOf(",") = Imp2new.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    e.Graphics.DrawString(FIVA2 & "%", printFontNote, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(Imp3 & Campo3, printFontNote, Brushes.Black, 210 - Int(Imp2new.ToString.Length) * 5 + Campo2, 895)


                    ' Tax is (amount - cell-7 total) / 100 * rate, rounded to 2 decimals with
                    ' halves rounded away from zero. Example: amount 100, cell-7 total 10, rate 22
                    ' gives 90 / 100 * 22 = 19.8, printed as "19,80" after the suffix rule.
                    Imp4 = (Imp3 - SUNTOT2A) / 100 * FIVA2
                    Imp4 = Math.Round(Imp4, 2, MidpointRounding.AwayFromZero)
                    STRINGA2 = If(Imp4.ToString.IndexOf(",") < 0, Imp4.ToString, Imp4.ToString.Substring(0, Imp4.ToString.IndexOf(",") + 2))

                    If UBound(Split(Imp4, ",")) = 1 Then
                        If Imp4.ToString.LastIndexOf(",") = Imp4.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If STRINGA2.LastIndexOf(",") = STRINGA2.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    e.Graphics.DrawString(Imp4 & Campo3, printFontNote, Brushes.Black, 300 - Int(STRINGA2.ToString.Length) * 5 + Campo2, 895)

                    ' The third rate repeats the same amount, tax and alignment steps on row y
                    ' 917.
                    Imp3new = If(Imp5.ToString.IndexOf(",") < 0, Imp5.ToString, Imp5.ToString.Substring(0, Imp5.ToString.IndexOf(",") + 2))

                    If UBound(Split(Imp5, ",")) = 1 Then
                        If Imp5.ToString.LastIndexOf(",") = Imp5.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If Imp3new.LastIndexOf(",") = Imp3new.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    e.Graphics.DrawString(FIVA3 & "%", printFontNote, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(Imp5 & Campo3, printFontNote, Brushes.Black, 210 - Int(Imp3new.ToString.Length) * 5 + Campo2, 917)


                    Imp6 = (Imp5 - SUNTOT3A) / 100 * FIVA3
                    Imp6 = Math.Round(Imp6, 2, MidpointRounding.AwayFromZero)
                    Imp4new = If(Imp6.ToString.IndexOf(",") < 0, Imp6.ToString, Imp6.ToString.Substring(0, Imp6.ToString.IndexOf(",") + 2))

                    If UBound(Split(Imp6, ",")) = 1 Then
                        If Imp6.ToString.LastIndexOf(",") = Imp6.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If Imp4new.LastIndexOf(",") = Imp4new.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    e.Graphics.DrawString(Imp6 & Campo3, printFontNote, Brushes.Black, 300 - Int(Imp4new.ToString.Length) * 5 + Campo2, 917)

                    ' The fourth rate, on row y 939, checks the comma on the cut text STRINGA5,
                    ' which has the same number of commas as Imp7's full text.
                    STRINGA5 = If(Imp7.ToString.IndexOf(",") < 0, Imp7.ToString, Imp7.ToString.Substring(0, Imp7.ToString.IndexOf(",") + 2))

                    If UBound(Split(STRINGA5, ",")) = 1 Then
                        If Imp7.ToString.LastIndexOf(",") = Imp7.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If STRINGA5.LastIndexOf(",") = STRINGA5.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    e.Graphics.DrawString(FIVA4 & "%", printFontNote, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(Imp7 & Campo3, printFontNote, Brushes.Black, 210 - Int(STRINGA5.ToString.Length) * 5 + Campo2, 939)

                    Imp8 = (Imp7 - SUNTOT4A) / 100 * FIVA4
                    Imp8 = Math.Round(Imp8, 2, MidpointRounding.AwayFromZero)

                    STRINGA6 = If(Imp8.ToString.IndexOf(",") < 0, Imp8.ToString, Imp8.ToString.Substring(0, Imp8.ToString.IndexOf(",") + 2))

                    If UBound(Split(Imp8, ",")) = 1 Then
                        If Imp8.ToString.LastIndexOf(",") = Imp8.ToString.Length - 2 Then
                            Campo2 = 10
                            Campo3 = "0"
                        Else
                            If STRINGA6.LastIndexOf(",") = STRINGA6.Length - 1 Then
                                Campo2 = 20
                                Campo3 = "00"
                            Else
                                Campo2 = 10
                                Campo3 = ""
                            End If

                        End If
                    Else
                        Campo2 = 0
                        Campo3 = ",00"

                    End If
                    e.Graphics.DrawString(Imp8 & Campo3, printFontNote, Brushes.Black, 300 - Int(STRINGA6.ToString.Length) * 5 + Campo2, 939)



                End If


            Next

            'REVISIONE------------------------------------------------------------------
            SUNTOTALE = SUNTOT1A + SUNTOT2A + SUNTOT3A + SUNTOT4A

            ' SUNTOTALE was just replaced by the sum of the four per-rate cell-7 totals, dropping
            ' the all-rows running sum, so rows whose cell 6 matches no rate are not counted here.
            STRINGAUp = If(SUNTOTALE.ToString.IndexOf(",") < 0, SUNTOTALE.ToString, SUNTOTALE.ToString.Substring(0, SUNTOTALE.ToString.IndexOf(",") + 2))

            If UBound(Split(SUNTOTALE, ",")) = 1 Then
                If SUNTOTALE.ToString.LastIndexOf(",") = SUNTOTALE.ToString.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If STRINGAUp.LastIndexOf(",") = STRINGAUp.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo2 = 10
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            ' This is drawn at y 807, roughly right-aligned at x 250, between the gross sum at x
            ' 90 and the net figure at x 700.
            e.Graphics.DrawString(SUNTOTALE & Campo3, printFontNote, Brushes.Black, 250 - Int(STRINGAUp.ToString.Length) * 5 + Campo2, 807)


            ' SuTotLordo is an Object holding the Double sum of the four per-rate amounts, so the
            ' calls made on it are late-bound.
            SuTotLordo = Imp1 + Imp3 + Imp5 + Imp7
            STRINGA7 = If(SuTotLordo.ToString.IndexOf(",") < 0, SuTotLordo.ToString, SuTotLordo.ToString.Substring(0, SuTotLordo.ToString.IndexOf(",") + 2))

            If UBound(Split(SuTotLordo, ",")) = 1 Then
                If SuTotLordo.ToString.LastIndexOf(",") = SuTotLordo.ToString.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If STRINGA7.LastIndexOf(",") = STRINGA7.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo2 = 10
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            e.Graphics.DrawString(SuTotLordo & Campo3, printFontNote, Brushes.Black, 90 - Int(STRINGA7.ToString.Length) * 5 + Campo2, 807)

            ' Net figure: gross, minus the cell-7 totals, plus TextBox15, TextBox16 and TextBox17.
            ' A blank box counts as 0, and "* 1" turns any other text into a number, so
            ' non-numeric text raises an error. Example: 1000 - 50 + 10 + 0 + 0 = 960.
            Totintero = SuTotLordo - SUNTOTALE + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1) 'SCONTO - RIVALUTAZIONE


            STRINGA8 = If(Totintero.ToString.IndexOf(",") < 0, Totintero.ToString, Totintero.ToString.Substring(0, Totintero.ToString.IndexOf(",") + 2))

            If UBound(Split(Totintero, ",")) = 1 Then
                If Totintero.ToString.LastIndexOf(",") = Totintero.ToString.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If STRINGA8.LastIndexOf(",") = STRINGA8.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo2 = 10
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            ' Unlike the other totals, the x offset here uses Totintero's full text length rather
            ' than the one-decimal cut.
            e.Graphics.DrawString(Totintero & Campo3, printFontNote, Brushes.Black, 700 - Int(Totintero.ToString.Length) * 5 + Campo2, 807)

            ' TotFatt sums the tax of all four rates, with Imp2 fixed at zero.
            TotFatt = Imp2 + Imp4 + Imp6 + Imp8

            STRINGA1 = If(TotFatt.ToString.IndexOf(",") < 0, TotFatt.ToString, TotFatt.ToString.Substring(0, TotFatt.ToString.IndexOf(",") + 2))

            If UBound(Split(TotFatt, ",")) = 1 Then
                If TotFatt.ToString.LastIndexOf(",") = TotFatt.ToString.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If STRINGA1.LastIndexOf(",") = STRINGA1.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo2 = 10
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            e.Graphics.DrawString(TotFatt & Campo3, printFontNote, Brushes.Black, 595 - Int(STRINGA1.ToString.Length) * 5 + Campo2, 840)

            ' The sum is overwritten at once. The printed value is DataGridView3's cell at column
            ' 1, row 0, aligned with the one-comma rule used for the line amounts.
            TotScon = Totintero + TotFatt
            TotScon = DataGridView3.Item(1, 0).Value 'Imponibile Totalmente Scontato 

            If UBound(Split(TotScon, ",")) = 1 Then
                Campo2 = 20
                Campo3 = ""

            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            e.Graphics.DrawString(TotScon & Campo3, printFontNote, Brushes.Black, 700 - Int(TotScon.ToString.Length) * 5 + Campo2, 840) 'TotScontato
            ' TextBox15, 16 and 17 print at fixed x 100, 250 and 430. The suffix rule only pads
            ' their decimals, and Campo2 has no effect on their position.
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            e.Graphics.DrawString(TextBox15.Text & Campo3, printFontNote, Brushes.Black, 100, 840)

            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            e.Graphics.DrawString(TextBox16.Text & Campo3, printFontNote, Brushes.Black, 250, 840)

            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    Campo2 = 10
                    Campo3 = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                        Campo2 = 20
                        Campo3 = "00"
                    Else
                        Campo3 = ""
                    End If

                End If
            Else
                Campo2 = 0
                Campo3 = ",00"

            End If
            e.Graphics.DrawString(TextBox17.Text & Campo3, printFontNote, Brushes.Black, 430, 840)

            ' The last page is done: paging stops and the shared counters are reset, so the next
            ' print run starts at slot 0, page 1, grid row 0.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1

            Dim Cicli2 As Integer
            NumeroRighe = 0

            ' NumeroRighe and NumPagine are recomputed for the next run. Each row counts as
            ' Int(length / 35) + 1 slots, so 80 characters give Int(2.28) + 1 = 3.
            For Cicli2 = 0 To DataGridView1.Rows.Count - 1

                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(Cicli2).Cells(3).Value.ToString.Length / 35) + 1)


            Next

            ' Subtracting 0.01 keeps an exact multiple from adding a page: with 20 slots per page,
            ' 40 lines give Int(1 + 2 - 0.01) = 2 pages and 41 lines give Int(3.04) = 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))

            RIGHEfatte = 0
            RigaI = 0
        Else
            ' More pages remain, so the framework calls this handler again, and that call carries
            ' on from the ENDC and RigaI left by this one.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If

        ' The connection is closed after each page and reopened at the start of the next call.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
exiting:
        ' The error path shows a message and appends the date, time, error number, Err.Erl and
        ' description to Error.log in the startup folder. It then closes any open readers and the
        ' connection and resets the paging counters. HasMorePages is not set here.
        If (Err.Number <> 0) Then
            MsgBox("Unexpected error" + Err.Number.ToString() + " in Form " + Me.Name.ToString() + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String
            path = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If readerFatt IsNot Nothing Then readerFatt.Close()
            If readerInt IsNot Nothing Then readerInt.Close()
            If (objConnection.State = ConnectionState.Open) Then
                objConnection.Close()
            End If
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
        End If
        ' The fonts are disposed on both paths, because the error block falls through to here.
        printFont.Dispose()
        printFontNote.Dispose()
        printFontBanca.Dispose()
        printFontConsegna.Dispose()
        PrintFontRagSoc.Dispose()
        PrintFontIndirizzo.Dispose()
    End Sub


End Class
