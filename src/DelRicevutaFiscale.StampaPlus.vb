' Draws one page of a fiscal receipt each time PrintDocument1 raises PrintPage, on top of a
' background picture taken from ArcImg. The issuer header comes from the first row of the
' DatiFatture table read through objConnection. A logo is added when the path in that row's
' eleventh column names an existing file. The customer block and document fields come from the
' form's text and combo boxes, and the item lines come from DataGridView1. Paging relies on
' counters kept outside the method between calls (STARTC, ENDC, NumeroRighe,
' RigheAssegnatePerPagina, NumPagParziale, NumPagine, RIGHEfatte, RigaI): each call prints the
' next slice of printed lines and asks for another page until NumPagParziale reaches NumPagine.
' The last page adds the per-rate summary and totals, then resets the page counters and recounts
' NumeroRighe and NumPagine from the grid.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Positions are in the page's default units, with x growing to the right and y growing down.
    ''' Amounts are placed by subtracting five units per character from a fixed right edge, so
    ''' numbers of different lengths end near the same x.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Until the handler switches to jumping to label11 just before the header query, errors
        ' here are skipped and drawing carries on. That covers opening the connection and drawing
        ' the background.
        On Error Resume Next
        Dim MyCmd As OleDbCommand = New OleDbCommand
        ' The connection is opened on each page if needed and closed again at the end of the page
        ' or on the error path, so every page reopens it.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        MyCmd.Connection = objConnection
        ' Allineamento and PuntElim are reused by every amount below. The first is a right shift
        ' added to the x position, the second a suffix that pads the decimals.
        Dim Allineamento As Integer = 0
        Dim PuntElim As String
        ' All six fonts are disposed after label11, which both the normal path and the error path
        ' reach.
        Dim f8 As New Font("Arial", 8)
        Dim f10 As New Font("Arial", 10)
        Dim f11 As New Font("Arial", 11, FontStyle.Bold)
        Dim f12 As New Font("Arial", 10)
        Dim f16 As New Font("Arial", 16, FontStyle.Bold)
        Dim fitalic As New Font("Arial", 7, FontStyle.Bold)

        Dim Riga1 As String

        ' Drawn first so every later string lands on top of it; the image is stretched to 800 by
        ' 1200 units from the page origin.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        'test Logo e Scritta----------------------------------------------------------
        On Error GoTo label11

        ' Only the first row is read. If the table is empty, the column reads throw, which jumps
        ' to label11 before any header text is drawn.
        Dim cmdlogo As String = "Select * FROM DatiFatture"
        Dim cmdpervedere As New OleDb.OleDbCommand(cmdlogo, objConnection)
        Dim drpervedere As OleDb.OleDbDataReader = cmdpervedere.ExecuteReader
        drpervedere.Read()
        Dim DOVESONO As String
        ' Column 10 holds a file path. When the file exists, the header is compacted under a 200
        ' by 100 logo in the 7 point bold font; otherwise the same five lines from columns 1 to 9
        ' are printed larger at the top left.
        DOVESONO = drpervedere(10)
        If File.Exists(DOVESONO) Then

            'Carica Logo-----------------------------------------------------
            Dim logo As Image = Image.FromFile(DOVESONO)
            e.Graphics.DrawImage(logo, 40, 10, 200, 100)
            ' Disposing the image releases the file that Image.FromFile keeps open while the image
            ' lives.
            logo.Dispose()

            'Testata Nome e cognome------------------------------------------
            Riga1 = drpervedere(1).ToString
            ' With a logo, the five header lines are stacked 10 units apart, starting at y 111
            ' just below the picture.
            e.Graphics.DrawString(Riga1, fitalic, Brushes.Black, 40, 111)

            'Testata Indirizzo N° --------------------------------
            Riga1 = drpervedere(2).ToString & "   N° " & drpervedere(3).ToString
            e.Graphics.DrawString(Riga1, fitalic, Brushes.Black, 40, 121)

            'Testata Cap Citta Provincia -------------------------
            Riga1 = "CAP " & drpervedere(4).ToString & " - " & drpervedere(5).ToString & " - " & drpervedere(6).ToString
            e.Graphics.DrawString(Riga1, fitalic, Brushes.Black, 40, 131)

            'Testata Piva CF -------------------------------------
            Riga1 = "Piva " & drpervedere(7).ToString & " - CF " & drpervedere(8).ToString
            e.Graphics.DrawString(Riga1, fitalic, Brushes.Black, 40, 141)

            'Sito Web Email --------------------------------------
            Riga1 = drpervedere(9).ToString
            e.Graphics.DrawString(Riga1, fitalic, Brushes.Black, 40, 151)

        Else
            'Testata Nome e cognome------------------------------------------
            Riga1 = drpervedere(1).ToString
            ' Without a logo, the lines are 25 units apart starting at y 20, in the 11 point bold
            ' font.
            e.Graphics.DrawString(Riga1, f11, Brushes.Black, 40, 20)

            'Testata Indirizzo N° --------------------------------
            Riga1 = drpervedere(2).ToString & "   N° " & drpervedere(3).ToString
            e.Graphics.DrawString(Riga1, f11, Brushes.Black, 40, 45)

            'Testata Cap Citta Provincia -------------------------
            Riga1 = "CAP " & drpervedere(4).ToString & " - " & drpervedere(5).ToString & " - " & drpervedere(6).ToString
            e.Graphics.DrawString(Riga1, f11, Brushes.Black, 40, 70)

            'Testata Piva CF -------------------------------------
            Riga1 = "Piva " & drpervedere(7).ToString & " - CF " & drpervedere(8).ToString
            e.Graphics.DrawString(Riga1, f11, Brushes.Black, 40, 95)

            'Sito Web Email --------------------------------------
            Riga1 = drpervedere(9).ToString
            e.Graphics.DrawString(Riga1, f11, Brushes.Black, 40, 120)
        End If
        ' The reader is closed before the connection is used again. The error path also closes it
        ' if it is still open.
        drpervedere.Close()
        '------------------------------------------------------------------------------
        'Clienti generico----------------------------------------------
        Riga1 = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        ' Customer name, address and town block on the right of the page at x 450, built straight
        ' from the form's boxes.
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 450, 40)
        Riga1 = "Via " & TextBox4.Text & " N° " & TextBox5.Text
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 450, 60)
        Riga1 = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 450, 80)

        'intestazione ricevuta piva e cf
        Riga1 = TextBox8.Text
        ' TextBox8 and TextBox9 share the document header line at y 175, the second in the smaller
        ' 8 point font.
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 505, 175)
        Riga1 = TextBox9.Text
        e.Graphics.DrawString(Riga1, f8, Brushes.Black, 640, 175)

        ' The date is built as the text day/month/year from GIORNO and the two combo boxes, then
        ' converted to Date using the current culture. Text that cannot be parsed raises an error
        ' and jumps to label11. When assigned to Riga1 below, the value is printed back in the
        ' culture's date format.
        Dim Datadifattura As Date = GIORNO & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        'rid num 1/16----------------------------------------------------------------------------------------
        Riga1 = "Ricevuta Fiscale"
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 40, 175)
        'rid num 2/16----------------------------------------------------------------------------------------
        Riga1 = ComboBox7.Text
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 210, 175)
        'rid num 3/16---------------------------------------------------------------------------------------
        Riga1 = Datadifattura
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 280, 175)
        'rid num 4/16--------------------------------------------------------------------------------------
        Riga1 = NumPagParziale & "/" & NumPagine
        ' Page number as current/total, for example 2/3, taken from the counters kept between
        ' calls.
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 375, 175)
        'rid num 5/16-----------------------------------------------------------------------------------------
        Riga1 = ComboBox4.Text
        ' In a single-line If, the statement after the colon is conditional too. So the line at y
        ' 205 appears only when TextBox23 is filled, and the exemption line at y 963 only when
        ' ComboBox6 is visible.
        e.Graphics.DrawString(Riga1, f10, Brushes.Black, 40, 240)

        'rid num 7/16-------------------------------------------------------------------------------------
        If TextBox23.Text <> "" Then Riga1 = "N° sc: " & TextBox23.Text : e.Graphics.DrawString(Riga1, f10, Brushes.Black, 40, 205)

        'rid 13/16-----------------------------------------------------------------------------------
        If ComboBox6.Visible Then Riga1 = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text : e.Graphics.DrawString(Riga1, f10, Brushes.Black, 40, 963)

        '-----------------------------------------------------------------------------------------------------------------------------
        'Parte in comune di tutte le stampe


        If NumPagine = NumPagParziale Then
            ' STARTC and ENDC index printed lines, not grid rows. Each page starts where the
            ' previous one ended and takes RigheAssegnatePerPagina more lines; the last page runs
            ' to NumeroRighe. With 20 lines a page and 45 lines in all, starting from ENDC 0, the
            ' pages cover 0-19, 20-39 and 40-44.
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        For I As Integer = STARTC To ENDC - 1
            ' Equivalent to RIGHEfatte < NumeroRighe. Once every counted line has been printed,
            ' the remaining slots draw nothing, though RigaI still advances at the end of each
            ' pass.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, f10, Brushes.Black, 40, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                ' A description under 35 characters takes one line; a longer one is cut into
                ' 35-character pieces in the other branch.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then

                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, f10, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))


                    ' Split on the comma has upper bound 1 when the amount text holds exactly one
                    ' comma. Then it is printed as is and shifted 20 right; otherwise ",00" is
                    ' appended. For example, "12" prints as "12,00" at 580 - 10 = 570, and "12,5"
                    ' prints unchanged at 580 - 20 + 20 = 580.
                    If Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",").GetUpperBound(0) = 1 Then
                        Allineamento = 20
                        PuntElim = ""
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & PuntElim, f10, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + Allineamento, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' Same rule for the column 5 amount, measured from a right edge at x 700
                    ' instead of 580.
                    If Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",").GetUpperBound(0) = 1 Then
                        Allineamento = 20
                        PuntElim = ""
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & PuntElim, f10, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + Allineamento, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    ' One printed line used; RIGHEfatte counts printed lines, not grid rows, so it
                    ' can be compared with NumeroRighe.
                    RIGHEfatte = RIGHEfatte + 1

                Else

                    ' The description is cut into chunks of 35 characters. For a length of 80,
                    ' Int(79/35)+1 = 3 chunks: 0-34, 35-69 and 70-79.
                    Dim Divisione As Integer = Int((DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - 1) / 35) + 1
                    Dim Starto As Integer = 0
                    For I2 As Integer = 0 To Divisione - 1
                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (I2 + 1) * 35 Then
                            Starto = 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * I2, Starto), f10, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                            I = I + 1
                        Else
                            Starto = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - I2 * 35
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * I2, Starto), f10, Brushes.Black, 148, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))
                        End If
                    Next
                    ' Adds one per piece printed, matching the number of slots this description
                    ' took on the page.
                    RIGHEfatte = RIGHEfatte + Divisione

                    If Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",").GetUpperBound(0) = 1 Then
                        Allineamento = 20
                        PuntElim = ""
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    ' The amounts are drawn after the piece loop with the advanced I, so they sit
                    ' on the line of the description's last piece.
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & PuntElim, f10, Brushes.Black, 580 - (Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length) * 5) + Allineamento, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                    If Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",").GetUpperBound(0) = 1 Then
                        Allineamento = 20
                        PuntElim = ""
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & PuntElim, f10, Brushes.Black, 700 - (Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length) * 5) + Allineamento, 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

                End If
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, f10, Brushes.Black, 460 - (Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length) * 5), 280 + (I * 25) - ((NumPagParziale - 1) * RigheAssegnatePerPagina * 25))

            End If
            ' RigaI is kept between pages, so the next page continues with the grid row after the
            ' last one handled here.
            RigaI = RigaI + 1
        Next

        ' Only the last page reaches the summary and totals; every other page asks for one more
        ' page and moves the page counter.
        If NumPagParziale = NumPagine Then

            Dim PAssoCodice1 As Double = 0
            Dim PAssoCodice2 As Double = 0
            Dim PAssoCodice3 As Double = 0
            Dim PAssoCodice4 As Double = 0
            Dim IVA1 As Double = 0
            Dim IVA2 As Double = 0
            Dim IVA3 As Double = 0
            Dim IVA4 As Double = 0
            Dim TOTPC As Double
            Dim TOTIVA As Double = 0
            Dim IVARighe1 As Double = 0
            Dim IVARighe2 As Double = 0
            Dim IVARighe3 As Double = 0
            Dim IVARighe4 As Double = 0
            Dim PuntoElimI As String = ""
            Dim PuntoElimL As String = ""
            Dim PuntoElim As String
            Dim PuntoElimB As String
            ' Each row is grouped by its rate text in column 6, matched against FIVA1 to FIVA4.
            ' Column 5 is summed as the group amount and column 7 as the group's row tax. With no
            ' grid rows the body never runs, so none of the per-rate lines are drawn.
            For I As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(I).Cells(6).Value.ToString
                    Case Is = FIVA1
                        PAssoCodice1 = PAssoCodice1 + DataGridView1.Rows(I).Cells(5).Value
                        IVARighe1 = IVARighe1 + DataGridView1.Rows(I).Cells(7).Value
                    Case Is = FIVA2
                        PAssoCodice2 = PAssoCodice2 + DataGridView1.Rows(I).Cells(5).Value
                        IVARighe2 = IVARighe2 + DataGridView1.Rows(I).Cells(7).Value
                    Case Is = FIVA3
                        PAssoCodice3 = PAssoCodice3 + DataGridView1.Rows(I).Cells(5).Value
                        IVARighe3 = IVARighe3 + DataGridView1.Rows(I).Cells(7).Value
                    Case Is = FIVA4
                        PAssoCodice4 = PAssoCodice4 + DataGridView1.Rows(I).Cells(5).Value
                        IVARighe4 = IVARighe4 + DataGridView1.Rows(I).Cells(7).Value
                End Select
                ' This running sum is replaced after the loop by the sum of the four groups, so a
                ' row whose rate matches none of them is left out of the printed tax total.
                TOTIVA = TOTIVA + DataGridView1.Rows(I).Cells(7).Value

                ' The per-rate block is drawn once, on the final iteration, when all four groups
                ' hold their complete sums.
                If I = DataGridView1.RowCount - 1 Then

                    ' PuntoElim keeps the amount text up to one digit after the comma and drives
                    ' the x offset, while the suffix and shift make the printed digits end in the
                    ' same place. For example, 123 prints "123,00" at 210 - 15 = 195, and 123,5
                    ' prints "123,50" at 210 - 25 + 10 = 195. 123,45 prints unchanged, also at
                    ' 195. The tests look for a comma, so they depend on the culture writing
                    ' decimals with one.
                    PuntoElim = If(PAssoCodice1.ToString.IndexOf(",") < 0, PAssoCodice1.ToString, PAssoCodice1.ToString.Substring(0, PAssoCodice1.ToString.IndexOf(",") + 2))
                    If Split(PAssoCodice1, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If PAssoCodice1.ToString.LastIndexOf(",") = PAssoCodice1.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElim.LastIndexOf(",") = PuntoElim.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    ' The first rate's label also carries the exemption text from ComboBox6.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, f10, Brushes.Black, 54, 873)
                    e.Graphics.DrawString(PAssoCodice1 & PuntElim, f10, Brushes.Black, 210 - (Int(PuntoElim.ToString.Length) * 5) + Allineamento, 873)

                    Allineamento = 0

                    ' The first group's tax is not computed from its rows. It is set to zero,
                    ' printed as "0,00" at 300 - 5 = 295, and adds nothing to TOTPC.
                    IVA1 = "0,00"
                    e.Graphics.DrawString(IVA1 & ",00", f10, Brushes.Black, 300 - (Int(IVA1.ToString.Length) * 5) + Allineamento, 873)

                    ' Groups two to four repeat the same formatting for amount and tax at y 895,
                    ' 917 and 939.
                    PuntoElimB = If(PAssoCodice2.ToString.IndexOf(",") < 0, PAssoCodice2.ToString, PAssoCodice2.ToString.Substring(0, PAssoCodice2.ToString.IndexOf(",") + 2))
                    If Split(PAssoCodice2, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If PAssoCodice2.ToString.LastIndexOf(",") = PAssoCodice2.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElimB.LastIndexOf(",") = PuntoElimB.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", f10, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(PAssoCodice2 & PuntElim, f10, Brushes.Black, 210 - (Int(PuntoElimB.ToString.Length) * 5) + Allineamento, 895)

                    ' The tax is the rate applied to the group amount less its row tax, rounded to
                    ' cents with halves away from zero. For example, amount 122, row tax 22 and
                    ' rate 22 give (122 - 22) / 100 × 22 = 22, printed as "22,00".
                    IVA2 = (PAssoCodice2 - IVARighe2) / 100 * FIVA2
                    IVA2 = Math.Round(IVA2, 2, MidpointRounding.AwayFromZero)

                    Dim PuntoElimC As String = If(IVA2.ToString.IndexOf(",") < 0, IVA2.ToString, IVA2.ToString.Substring(0, IVA2.ToString.IndexOf(",") + 2))
                    If Split(IVA2, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If IVA2.ToString.LastIndexOf(",") = IVA2.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElimC.LastIndexOf(",") = PuntoElimC.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If

                    e.Graphics.DrawString(IVA2 & PuntElim, f10, Brushes.Black, 300 - (Int(PuntoElimC.ToString.Length) * 5) + Allineamento, 895)

                    Dim PuntoElimD As String = If(PAssoCodice3.ToString.IndexOf(",") < 0, PAssoCodice3.ToString, PAssoCodice3.ToString.Substring(0, PAssoCodice3.ToString.IndexOf(",") + 2))
                    If Split(PAssoCodice3, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If PAssoCodice3.ToString.LastIndexOf(",") = PAssoCodice3.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElimD.LastIndexOf(",") = PuntoElimD.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", f10, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(PAssoCodice3 & PuntElim, f10, Brushes.Black, 210 - (Int(PuntoElimD.ToString.Length) * 5) + Allineamento, 917)

                    IVA3 = (PAssoCodice3 - IVARighe3) / 100 * FIVA3
                    IVA3 = Math.Round(IVA3, 2, MidpointRounding.AwayFromZero)

                    Dim PuntoElimE As String = If(IVA3.ToString.IndexOf(",") < 0, IVA3.ToString, IVA3.ToString.Substring(0, IVA3.ToString.IndexOf(",") + 2))
                    If Split(IVA3, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If IVA3.ToString.LastIndexOf(",") = IVA3.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElimE.LastIndexOf(",") = PuntoElimE.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(IVA3 & PuntElim, f10, Brushes.Black, 300 - (Int(PuntoElimE.ToString.Length) * 5) + Allineamento, 917)

                    Dim PuntoElimF As String = If(PAssoCodice4.ToString.IndexOf(",") < 0, PAssoCodice4.ToString, PAssoCodice4.ToString.Substring(0, PAssoCodice4.ToString.IndexOf(",") + 2))
                    If Split(PuntoElimF, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If PAssoCodice4.ToString.LastIndexOf(",") = PAssoCodice4.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElimF.LastIndexOf(",") = PuntoElimF.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", f10, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(PAssoCodice4 & PuntElim, f10, Brushes.Black, 210 - (Int(PuntoElimF.ToString.Length) * 5) + Allineamento, 939)

                    IVA4 = (PAssoCodice4 - IVARighe4) / 100 * FIVA4
                    IVA4 = Math.Round(IVA4, 2, MidpointRounding.AwayFromZero)

                    Dim PuntoElimG As String = If(IVA4.ToString.IndexOf(",") < 0, IVA4.ToString, IVA4.ToString.Substring(0, IVA4.ToString.IndexOf(",") + 2))
                    If Split(IVA4, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                        If IVA4.ToString.LastIndexOf(",") = IVA4.ToString.Length - 2 Then 'verifica presenza 1 decimale
                            Allineamento = 10
                            PuntElim = "0"
                        ElseIf PuntoElimG.LastIndexOf(",") = PuntoElimG.Length - 1 Then 'verifica presenza 0 decimali
                            Allineamento = 20
                            PuntElim = "00"
                        Else
                            Allineamento = 10
                            PuntElim = ""
                        End If
                    Else
                        Allineamento = 0
                        PuntElim = ",00"
                    End If
                    e.Graphics.DrawString(IVA4 & PuntElim, f10, Brushes.Black, 300 - (Int(PuntoElimG.ToString.Length) * 5) + Allineamento, 939)
                End If
            Next
            ' Sum of the four groups' column 7 totals, printed at y 807 against an edge at x 250.
            TOTIVA = IVARighe1 + IVARighe2 + IVARighe3 + IVARighe4
            Dim PuntoElimH As String = If(TOTIVA.ToString.IndexOf(",") < 0, TOTIVA.ToString, TOTIVA.ToString.Substring(0, TOTIVA.ToString.IndexOf(",") + 2))
            If Split(TOTIVA, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If TOTIVA.ToString.LastIndexOf(",") = TOTIVA.ToString.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf PuntoElimH.LastIndexOf(",") = PuntoElimH.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    Allineamento = 10
                    PuntElim = ""
                End If
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(TOTIVA & PuntElim, f10, Brushes.Black, 250 - (Int(PuntoElimH.ToString.Length) * 5) + Allineamento, 807)

            ' TOTDOC holds the Double sum of the four group amounts in an Object; concatenation
            ' and Split turn it into text as for the other amounts.
            Dim TOTDOC As Object = PAssoCodice1 + PAssoCodice2 + PAssoCodice3 + PAssoCodice4
            PuntoElimI = If(TOTDOC.ToString.IndexOf(",") < 0, TOTDOC.ToString, TOTDOC.ToString.Substring(0, TOTDOC.ToString.IndexOf(",") + 2))
            If Split(TOTDOC, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If TOTDOC.ToString.LastIndexOf(",") = TOTDOC.ToString.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf PuntoElimI.LastIndexOf(",") = PuntoElimI.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    Allineamento = 10
                    PuntElim = ""
                End If
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(TOTDOC & PuntElim, f10, Brushes.Black, 90 - (Int(PuntoElimI.ToString.Length) * 5) + Allineamento, 807)

            ' The "* 1" turns each box's text into a number. A non-numeric box raises an
            ' error, which jumps to label11 and stops the last page at this point.
            Dim RESTO As Double = (TOTDOC - TOTIVA) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' RESTO is the document total less the row tax, plus the three boxes. For example, a
            ' total of 122 with row tax 22 and boxes blank, "5" and blank gives 105, printed as
            ' "105,00".
            PuntoElimL = If(RESTO.ToString.IndexOf(",") < 0, RESTO.ToString, RESTO.ToString.Substring(0, RESTO.ToString.IndexOf(",") + 2))
            If Split(RESTO, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If RESTO.ToString.LastIndexOf(",") = RESTO.ToString.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf PuntoElimL.LastIndexOf(",") = PuntoElimL.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    Allineamento = 10
                    PuntElim = ""
                End If
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(RESTO & PuntElim, f10, Brushes.Black, 700 - (Int(RESTO.ToString.Length) * 5) + Allineamento, 807)

            ' TOTPC adds the computed taxes of groups two to four, since the first group's tax is
            ' zero.
            TOTPC = IVA1 + IVA2 + IVA3 + IVA4
            Dim PuntoElimM As String = If(TOTPC.ToString.IndexOf(",") < 0, TOTPC.ToString, TOTPC.ToString.Substring(0, TOTPC.ToString.IndexOf(",") + 2))
            If Split(TOTPC, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If TOTPC.ToString.LastIndexOf(",") = TOTPC.ToString.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf PuntoElimM.LastIndexOf(",") = PuntoElimM.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    Allineamento = 10
                    PuntElim = ""
                End If
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(TOTPC & PuntElim, f10, Brushes.Black, 595 - (Int(PuntoElimM.ToString.Length) * 5) + Allineamento, 840)

            ' The computed sum is replaced at once: the printed total is the value in column 1,
            ' row 0 of DataGridView3, padded only by the one-comma test.
            Dim TOTALE As Object = RESTO + TOTPC
            TOTALE = DataGridView3(1, 0).Value
            If Split(TOTALE, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                Allineamento = 20
                PuntElim = ""
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(TOTALE & PuntElim, f10, Brushes.Black, 700 - (Int(TOTALE.ToString.Length) * 5) + Allineamento, 840)

            ' The three boxes are printed at fixed x positions with the same padding rule. For
            ' example, "5" becomes "5,00", "5," becomes "5,00", "5,5" becomes "5,50", and "5,55"
            ' stays as is.
            If Split(TextBox15.Text, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    PuntElim = ""
                End If
            Else

                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & PuntElim, f10, Brushes.Black, 100, 840)

            If Split(TextBox16.Text, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    PuntElim = ""
                End If
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If

            e.Graphics.DrawString(TextBox16.Text & PuntElim, f10, Brushes.Black, 250, 840)

            If Split(TextBox17.Text, ",").GetUpperBound(0) = 1 Then '1= presenza decimali
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then 'verifica presenza 1 decimale
                    Allineamento = 10
                    PuntElim = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then 'verifica presenza 0 decimali
                    Allineamento = 20
                    PuntElim = "00"
                Else
                    PuntElim = ""
                End If
            Else
                Allineamento = 0
                PuntElim = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & PuntElim, f10, Brushes.Black, 430, 840)
            ' Last page: stop the job and reset the counters. NumeroRighe is recounted from the
            ' grid at one line plus one more per whole 35 characters, so an 80-character
            ' description counts Int(80/35) + 1 = 3.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                NumeroRighe = NumeroRighe + ((Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35)) + 1)
            Next
            ' Rounds up without adding a page on an exact multiple. With 20 lines a page, 40 lines
            ' give Int(2.99) = 2 pages and 41 lines give Int(3.04) = 3.
            NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            RIGHEfatte = 0
        Else

            ' More lines remain: the event fires again, and the next call starts at the current
            ' ENDC.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1

        End If
        ' Closed on the normal path too, since each page reopens it at the start.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

label11:
        ' Both paths fall through here. On error, the reader and connection are closed if still
        ' open, a message is shown, and a line with date, time, error number and description is
        ' appended to Error.log in the application folder.
        If Err.Number = 0 Then

        Else
            If drpervedere IsNot Nothing AndAlso Not drpervedere.IsClosed Then drpervedere.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\" & "Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
        ' Reached on both the normal and the error path, so the fonts are released either way.
        f8.Dispose()
        f10.Dispose()
        f11.Dispose()
        f12.Dispose()
        f16.Dispose()
        fitalic.Dispose()
    End Sub


End Class
