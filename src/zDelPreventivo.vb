' Prints a quote ("Preventivo") one page per PrintPage call. Each page gets a background image, a
' company header from the first DatiPreventivi record, and customer and document fields read from
' the form's controls. Up to 20 rows of DataGridView1 go on each page. The last page adds per-rate
' and grand totals. Paging runs on shared counters (STARTC, ENDC, NumPagParziale, NumPagine,
' NumeroRighe, RIGHEfatte): each call reads them and advances them, and the last page sets them
' back to the state a fresh run expects. Number layout finds decimals by looking for a comma in
' the value's text, so it relies on a culture that writes decimals with a comma.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class zDelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PrintDocument1 raises this once per page and keeps raising it while HasMorePages is True.
    ''' All page position comes from the shared counters, not from the event arguments.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Until the next On Error statement, any failure is skipped and drawing carries on. This
        ' covers opening the connection and drawing the background image.
        On Error Resume Next
        Dim objCommand1 As New MySqlCommand
        ' Opens the shared connection only when it is closed. Both the normal path and the error
        ' path close it again before the handler returns.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand1.Connection = objConnection
        Dim datavalidità, today As Date
        Dim i, spazio As Integer
        Dim f As String
        Dim objCommand As MySqlCommand
        Dim objRead As MySqlDataReader
        Dim FontTesto As New System.Drawing.Font("Arial", 8)
        Dim Fonttesto1 As New System.Drawing.Font("Arial", 10)
        Dim Fonttestogr As New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
        Dim Fonttesto2 As New System.Drawing.Font("Arial", 10)
        Dim Fonttesto5gr As New System.Drawing.Font("Arial", 16, System.Drawing.FontStyle.Bold)
        Dim Fonttesto6 As New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Bold)
        Dim percorso, strsql As String
        spazio = 0
        ' The background form image is drawn first and stretched to 800x1200 page units, so all
        ' the text that follows lands on top of it.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)
        ' definizione ai diagrammi del logo a sx
        On Error GoTo errore

        ' From here on, any error jumps to the Errore label. That skips the rest of the page and
        ' shows and logs the error.
        strsql = "Select * FROM DatiPreventivi"
        objCommand = New MySqlCommand(strsql, objConnection)
        objRead = objCommand.ExecuteReader
        objRead.Read()
        ' Only the first record is read, and its columns are used by position: 1 to 9 hold the
        ' company data shown below, and 10 holds the logo file path. Changing the table's column
        ' order would move or break every header line.
        percorso = objRead.Item(10)
        ' With a logo file, the company lines are drawn small (7pt bold, 10 units apart) under the
        ' 200x100 logo. Without one, the same lines take the logo's place in 11pt bold, 25 units
        ' apart from y=20.
        If File.Exists(percorso) Then
            Dim imgLogo As Image = Image.FromFile(percorso)
            e.Graphics.DrawImage(imgLogo, 40, 10, 200, 100)
            ' Image.FromFile keeps the file locked until the image is disposed. Disposing right
            ' after drawing lets the logo file be replaced between prints.
            imgLogo.Dispose()
            strsql = objRead.Item(1).ToString                          'rag soc
            e.Graphics.DrawString(strsql, Fonttesto6, Brushes.Black, 40, 111)
            strsql = objRead.Item(2).ToString + "   N° " + objRead.Item(3).ToString    'sede legale
            e.Graphics.DrawString(strsql, Fonttesto6, Brushes.Black, 40, 121)
            strsql = "CAP " + objRead.Item(4).ToString + " - " + objRead.Item(5).ToString + " - " + objRead.Item(6).ToString     'cap città prov
            e.Graphics.DrawString(strsql, Fonttesto6, Brushes.Black, 40, 131)
            strsql = "Piva " + objRead.Item(7).ToString + " - CF " + objRead.Item(8).ToString      'piva
            e.Graphics.DrawString(strsql, Fonttesto6, Brushes.Black, 40, 141)
            strsql = objRead.Item(9).ToString                          'telefono
            e.Graphics.DrawString(strsql, Fonttesto6, Brushes.Black, 40, 151)

        Else
            strsql = objRead.Item(1).ToString                          'rag soc
            e.Graphics.DrawString(strsql, Fonttestogr, Brushes.Black, 40, 20)
            strsql = objRead.Item(2).ToString + "   N° " + objRead.Item(3).ToString    'sede legale
            e.Graphics.DrawString(strsql, Fonttestogr, Brushes.Black, 40, 45)
            strsql = "CAP " + objRead.Item(4).ToString + " - " + objRead.Item(5).ToString + " - " + objRead.Item(6).ToString     'cap città prov
            e.Graphics.DrawString(strsql, Fonttestogr, Brushes.Black, 40, 70)
            strsql = "Piva " + objRead.Item(7).ToString + " - CF " + objRead.Item(8).ToString      'piva
            e.Graphics.DrawString(strsql, Fonttestogr, Brushes.Black, 40, 95)
            strsql = objRead.Item(9).ToString                          'telefono
            e.Graphics.DrawString(strsql, Fonttestogr, Brushes.Black, 40, 120)

        End If
        ' A MySqlConnection can have only one open reader. This one must be closed before anything
        ' else uses the connection.
        objRead.Close()

        ' -------------------------------------------------------------------------------
        ' definizione ai diagrammi del logo a dx
        strsql = TextBox20.Text + " " + TextBox19.Text + " " + TextBox21.Text
        ' The customer block sits on the right at x=450. It has three lines at y=40, 60 and 80.
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 450, 40)
        strsql = "Via " + TextBox4.Text + " N° " + TextBox5.Text
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 450, 60)
        strsql = TextBox7.Text + " - " + TextBox3.Text + " (" + TextBox22.Text + ")"
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 450, 80)
        ' -------------------------------------------------------------------------------
        ' definizione ai diagrammi del logo cliente
        strsql = TextBox8.Text
        ' TextBox8 and TextBox9 share the y=175 header row with the document label, number, date
        ' and page counter drawn below.
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 505, 175)
        strsql = TextBox9.Text
        e.Graphics.DrawString(strsql, FontTesto, Brushes.Black, 640, 175)
        ' numero e data fattura -------------------------------------------------------------------------------
        today = GIORNO & "/" + ComboBox9.Text + "/" + ComboBox1.Text
        strsql = "Preventivo"
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 40, 175)
        strsql = ComboBox7.Text
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 210, 175)
        strsql = today
        ' Assigning the Date back to a String writes it in the culture's short date format, not as
        ' typed.
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 280, 175)
        strsql = NumPagParziale & "/" & NumPagine
        ' Prints the page counter as current/total, for example "2/3".
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 375, 175)
        strsql = ComboBox4.Text
        e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 40, 240)

        ' --------------------------------------------------------------------------------
        'se validità inserita
        If TextBox23.Text <> "" Then
            strsql = "Validità " + TextBox23.Text
            ' The validity line only appears when TextBox23 has text. It goes at y=205, between
            ' the header row and the ComboBox4 line.
            e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 40, 205)
        End If
        ' --------------------------------------------------------------------------------
        ' Disegno valori totali
        If ComboBox6.Visible = True Then
            strsql = "Iva Esente per " & ComboBox6.Text & " : " + TextBox13.Text
            ' The exemption note only appears while ComboBox6 is visible. ComboBox6's text is also
            ' added to the first rate label on the last page.
            e.Graphics.DrawString(strsql, Fonttesto1, Brushes.Black, 40, 963)
        End If
        ' --------------------------------------------------------------------------------
        'stampo le righe tabella
        If NumPagParziale <> NumPagine Then
            ' The previous page's end becomes this page's start; a middle page takes 20 more rows,
            ' and the last page runs to NumeroRighe. With 45 rows, page 1 prints rows 0-19, page 2
            ' prints 20-39 and page 3 prints 40-44.
            STARTC = ENDC
            ENDC = ENDC + 20
        Else
            STARTC = ENDC
            ENDC = NumeroRighe
        End If
        ' DISEGNO delle RIGHE
        For i = STARTC To ENDC - 1
            ' RIGHEfatte counts rows already printed, so this is RIGHEfatte < NumeroRighe. Once
            ' every row has been drawn, no further row is printed.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                ' Y restarts at 280 on each page: 280 + (i - (page-1)*20)*25. Row 25 on page 2
                ' gives 280 + 625 - 500 = 405. X moves left 5 units per character of cell 1 to
                ' roughly right-align the text.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(0).Value & " " & DataGridView1.Rows(i).Cells(1).Value, Fonttesto1, Brushes.Black, 460 - (Int(DataGridView1.Rows(i).Cells(1).Value.ToString().Length) * 5), 280 + (i * 25) - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(2).Value, Fonttesto1, Brushes.Black, 40, 280 + (i * 25) - (NumPagParziale - 1) * 20 * 25)
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(3).Value, Fonttesto1, Brushes.Black, 148, 280 + (i * 25) - (NumPagParziale - 1) * 20 * 25)
                ' se data senza decimali
                If UBound(Split(DataGridView1.Rows(i).Cells(4).Value.ToString(), ",")) = 1 Then
                    ' Exactly one comma means the value already shows decimals, so it is printed
                    ' as is and shifted 20 right. Otherwise ",00" is added. "12,5" prints at
                    ' 580-20+20=580; "12" prints as "12,00" at 580-10=570.
                    spazio = 20
                    f = ""
                Else
                    spazio = 0
                    f = ",00"
                End If
                ' The shift uses the length before the suffix is added, so the appended ",00" is
                ' not counted.
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(4).Value & f, Fonttesto1, Brushes.Black, 580 - (Int(DataGridView1.Rows(i).Cells(4).Value.ToString().Length) * 5) + spazio, 280 + (i * 25) - (NumPagParziale - 1) * 20 * 25)
                ' Cell 5 follows the same rule as cell 4, right-aligned near x=700.
                If UBound(Split(DataGridView1.Rows(i).Cells(5).Value.ToString(), ",")) = 1 Then
                    spazio = 20
                    f = ""
                Else
                    spazio = 0
                    f = ",00"
                End If
                e.Graphics.DrawString(DataGridView1.Rows(i).Cells(5).Value & f, Fonttesto1, Brushes.Black, 700 - (Int(DataGridView1.Rows(i).Cells(5).Value.ToString().Length) * 5) + spazio, 280 + (i * 25) - (NumPagParziale - 1) * 20 * 25)
                ' Records how many rows are done, so the test above stops at NumeroRighe.
                RIGHEfatte = i + 1
            End If

        Next
        ' stampo i totali in pagina conclusiva
        If NumPagParziale = NumPagine Then
            ' calcolo i vari totali
            Dim DTotI1, TotI1, DTotI1IVA, TotI1IVA As Double
            ' Each rate group keeps a gross sum from cell 5 (DTotI..IVA) and a net sum from cell 7
            ' (TotI..). Each group also has a computed tax amount (TvalI..).
            Dim DTotI2, TotI2, DTotI2IVA, TotI2IVA As Double
            Dim DTotI3, TotI3, DTotI3IVA, TotI3IVA As Double
            Dim DTotI4, TotI4, DTotI4IVA, TotI4IVA As Double
            Dim Tot, Sconto, TotNetto, ScI1, ScI2, ScI3, ScI4, TotIVA, TotIVA1 As Double
            Dim TotGen As Object
            Dim TvalI1, TvalI2, TvalI3, TvalI4, SC, TvalIVA, TVIVA1 As Double
            Dim DTotI1a, DTotI2a, DTotI3a, TTTotI4a As String
            Dim TotGeneraIVA, TTotGeneraIVA, TotGeneraIVA1, TTotGeneraIVA1 As String
            Dim TtvIX As String
            ' The group sums start at zero on every last page, because they are rebuilt from the
            ' whole grid each time.
            DTotI1IVA = 0
            DTotI2IVA = 0
            DTotI3IVA = 0
            DTotI4IVA = 0
            DTotI1 = 0
            TvalI2 = 0
            TvalI3 = 0
            TvalI4 = 0
            Tot = 0
            TotI1 = 0
            TotI2 = 0
            TotI3 = 0
            TotI4 = 0

            TotGeneraIVA = ""
            TTotGeneraIVA1 = ""

            ' totalizzo i singoli valori gruppi
            For i = 0 To DataGridView1.RowCount - 1

                ' Compares cell 6 as text against FIVA1 to FIVA4. The first match decides the
                ' group. A row whose cell 6 matches none of them adds to no group.
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString()
                    Case FIVA1
                        DTotI1IVA = DTotI1IVA + DataGridView1.Rows(i).Cells(5).Value 'totale riga con iva
                        TotI1 = TotI1 + DataGridView1.Rows(i).Cells(7).Value 'tot netto renga
                    Case FIVA2
                        DTotI2IVA = DTotI2IVA + DataGridView1.Rows(i).Cells(5).Value 'totale riga con iva
                        TotI2 = TotI2 + DataGridView1.Rows(i).Cells(7).Value 'tot netto renga
                    Case FIVA3
                        DTotI3IVA = DTotI3IVA + DataGridView1.Rows(i).Cells(5).Value 'totale riga con iva
                        TotI3 = TotI3 + DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        DTotI4IVA = DTotI4IVA + DataGridView1.Rows(i).Cells(5).Value 'totale riga con iva
                        TotI4 = TotI4 + DataGridView1.Rows(i).Cells(7).Value
                End Select
                ' Tot is replaced after the loop by the sum of the four group nets. Its value here
                ' only lasts until then.
                Tot = Tot + DataGridView1.Rows(i).Cells(7).Value 'danno totale senza Iva
                'quando sono all'ultima riga stampo i totali
                If i = ENDC - 1 Then
                    ' calcolo i decimali per iva 1 -----------------------------------------------------------------------------------
                    DTotI1a = DTotI1IVA.ToString().Substring(0, DTotI1IVA.ToString().IndexOf(",") + 2)
                    ' DTotI1a holds the integer part, the comma and one decimal digit; without a
                    ' comma, IndexOf gives -1 and it is just the first character. A comma second
                    ' from last adds "0" (10 right); two decimals add nothing (10 right); no comma
                    ' adds ",00" (no shift).
                    If UBound(Split(DTotI1IVA, ",")) = 1 Then
                        If DTotI1IVA.ToString().LastIndexOf(",") = DTotI1IVA.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf DTotI1a.LastIndexOf(",") = DTotI1a.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, Fonttesto1, Brushes.Black, 54, 873)
                    ' For gross 122,5: DTotI1a is "122,5", the comma is second from last, and
                    ' "122,50" is drawn at 210-25+10=195.
                    e.Graphics.DrawString(DTotI1IVA & f, Fonttesto1, Brushes.Black, 210 - (Int(DTotI1a.ToString().Length) * 5) + spazio, 873)
                    spazio = 0
                    ' Group 1's tax is fixed at zero rather than computed from its rate. It is
                    ' drawn as "0" followed by ",00" and later adds zero to TotIVA. The text
                    ' "0,00" converts to 0 under a comma-decimal culture.
                    DTotI1 = "0,00"
                    e.Graphics.DrawString(DTotI1 & ",00", Fonttesto1, Brushes.Black, 300 - (Int(DTotI1.ToString().Length) * 5) + spazio, 873)

                    ' calcolo i decimali per iva 2 -----------------------------------------------------------------------------------
                    DTotI2a = DTotI2IVA.ToString().Substring(0, DTotI2IVA.ToString().IndexOf(",") + 2)
                    If UBound(Split(DTotI2IVA, ",")) = 1 Then
                        If DTotI2IVA.ToString().LastIndexOf(",") = DTotI2IVA.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf DTotI2a.LastIndexOf(",") = DTotI2a.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", Fonttesto1, Brushes.Black, 97, 895)
                    e.Graphics.DrawString(DTotI2IVA & f, Fonttesto1, Brushes.Black, 210 - (Int(DTotI2a.ToString().Length) * 5) + spazio, 895)
                    ' Tax is the gross minus net difference divided by 100 and multiplied by the
                    ' rate, then rounded to 2 decimals away from zero. Gross 122, net 100 and rate
                    ' 22 give 22/100*22 = 4,84.
                    TvalI2 = ((DTotI2IVA) - (TotI2)) / 100 * (FIVA2)
                    TvalI2 = Math.Round(TvalI2, 2, MidpointRounding.AwayFromZero)
                    TtvIX = TvalI2.ToString().Substring(0, TvalI2.ToString().IndexOf(",") + 2)
                    If UBound(Split(TvalI2, ",")) = 1 Then
                        If TvalI2.ToString().LastIndexOf(",") = TvalI2.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf TtvIX.LastIndexOf(",") = TtvIX.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    ' Tax amounts are right-aligned in the column near x=300, on the same line as
                    ' their group's gross amount.
                    e.Graphics.DrawString(TvalI2 & f, Fonttesto1, Brushes.Black, 300 - (Int(TtvIX.ToString().Length) * 5) + spazio, 895)

                    ' calcolo i decimali per iva 3 -----------------------------------------------------------------------------------
                    DTotI3a = DTotI3IVA.ToString().Substring(0, DTotI3IVA.ToString().IndexOf(",") + 2)
                    If UBound(Split(DTotI3IVA, ",")) = 1 Then
                        If DTotI3IVA.ToString().LastIndexOf(",") = DTotI3IVA.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf DTotI3a.LastIndexOf(",") = DTotI3a.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", Fonttesto1, Brushes.Black, 90, 917)
                    e.Graphics.DrawString(DTotI3IVA & f, Fonttesto1, Brushes.Black, 210 - (Int(DTotI3a.ToString().Length) * 5) + spazio, 917)
                    ' Group 3 uses the same formula and rounding as group 2, one line lower at
                    ' y=917.
                    TvalI3 = ((DTotI3IVA) - (TotI3)) / 100 * (FIVA3)
                    TvalI3 = Math.Round(TvalI3, 2, MidpointRounding.AwayFromZero)
                    TtvIX = TvalI3.ToString().Substring(0, TvalI3.ToString().IndexOf(",") + 2)
                    If UBound(Split(TvalI3, ",")) = 1 Then
                        If TvalI3.ToString().LastIndexOf(",") = TvalI3.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf TtvIX.LastIndexOf(",") = TtvIX.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    e.Graphics.DrawString(TvalI3 & f, Fonttesto1, Brushes.Black, 300 - (Int(TtvIX.ToString().Length) * 5) + spazio, 917)

                    ' calcolo i decimali per iva 4-----------------------------------------------------------------------------------
                    TTTotI4a = DTotI4IVA.ToString().Substring(0, DTotI4IVA.ToString().IndexOf(",") + 2)
                    ' Group 4 tests the truncated text rather than the full value. The truncation
                    ' keeps the comma, so the branch chosen is the same.
                    If UBound(Split(TTTotI4a, ",")) = 1 Then
                        If DTotI4IVA.ToString().LastIndexOf(",") = DTotI4IVA.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf TTTotI4a.LastIndexOf(",") = TTTotI4a.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", Fonttesto1, Brushes.Black, 90, 939)
                    e.Graphics.DrawString(DTotI4IVA & f, Fonttesto1, Brushes.Black, 210 - (Int(TTTotI4a.ToString().Length) * 5) + spazio, 939)
                    TvalI4 = ((DTotI4IVA) - (TotI4)) / 100 * (FIVA4)
                    TvalI4 = Math.Round(TvalI4, 2, MidpointRounding.AwayFromZero)
                    TtvIX = TvalI4.ToString().Substring(0, TvalI4.ToString().IndexOf(",") + 2)
                    If UBound(Split(TvalI4, ",")) = 1 Then
                        If TvalI4.ToString().LastIndexOf(",") = TvalI4.ToString().Length() - 2 Then
                            spazio = 10
                            f = "0"
                        ElseIf TtvIX.LastIndexOf(",") = TtvIX.Length() - 1 Then
                            spazio = 20
                            f = "00"
                        Else
                            spazio = 10
                            f = ""
                        End If
                    Else
                        spazio = 0
                        f = ",00"
                    End If
                    e.Graphics.DrawString(TvalI4 & f, Fonttesto1, Brushes.Black, 300 - (Int(TtvIX.ToString().Length) * 5) + spazio, 939)

                    ' fine decimali ------------------------------------------------------------------------------------------

                End If


            Next

            ' -------------------------------------

            '-------------------------------------------------------------------------------------------
            Tot = TotI1 + TotI2 + TotI3 + TotI4
            ' The net total is the sum of the four group nets, drawn near x=250 on the y=807
            ' totals line, so rows that matched no rate do not count.
            TotGeneraIVA1 = Tot.ToString().Substring(0, Tot.ToString().IndexOf(",") + 2)
            If UBound(Split(Tot, ",")) = 1 Then
                If Tot.ToString().LastIndexOf(",") = Tot.ToString().Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TotGeneraIVA1.LastIndexOf(",") = TotGeneraIVA1.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    spazio = 10
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(Tot & f, Fonttesto1, Brushes.Black, 250 - (Int(TotGeneraIVA1.ToString().Length) * 5) + spazio, 807)

            '------------------------------------------------------------------------------------------------
            TotGen = DTotI1IVA + DTotI2IVA + DTotI3IVA + DTotI4IVA   ' totale generale iva inclusa
            ' TotGen is an Object holding the gross sum. Its text is cut and tested the same way
            ' as the Double totals, and it is drawn at the left end of the y=807 line.
            TotGeneraIVA = TotGen.ToString().Substring(0, TotGen.ToString().IndexOf(",") + 2)
            If UBound(Split(TotGen, ",")) = 1 Then
                If TotGen.ToString().LastIndexOf(",") = TotGen.ToString().Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TotGeneraIVA.LastIndexOf(",") = TotGeneraIVA.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    spazio = 10
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(TotGen & f, Fonttesto1, Brushes.Black, 90 - (Int(TotGeneraIVA.ToString().Length) * 5) + spazio, 807)    '(iva inclusa)


            ' Multiplying each text field by 1 forces a numeric conversion of its text. A
            ' non-numeric field raises an error, and the totals on this page are not finished.
            ScI1 = (TotGen - Tot) + If(TextBox15.Text.Trim = "", 0, TextBox15.Text * 1) + If(TextBox16.Text.Trim = "", 0, TextBox16.Text * 1) + If(TextBox17.Text.Trim = "", 0, TextBox17.Text * 1)
            ' ScI1 is gross minus net plus the three text fields, with blank fields counting as 0.
            ' Gross 122, net 100 and fields "5", "" and "3" give 22+5+3 = 30.
            TTotGeneraIVA1 = ScI1.ToString().Substring(0, ScI1.ToString().IndexOf(",") + 2)
            If UBound(Split(ScI1, ",")) = 1 Then
                If ScI1.ToString().LastIndexOf(",") = ScI1.ToString().Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TTotGeneraIVA1.LastIndexOf(",") = TTotGeneraIVA1.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    spazio = 10
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            ' Unlike the other totals, this shift uses the full text length of ScI1 rather than
            ' the truncated copy.
            e.Graphics.DrawString(ScI1 & f, Fonttesto1, Brushes.Black, 700 - (Int(ScI1.ToString().Length) * 5) + spazio, 807)

            ' riquadri finali pag. 2
            TotIVA = DTotI1 + TvalI2 + TvalI3 + TvalI4
            ' The tax total adds the computed group taxes; group 1 always contributes 0. It is
            ' drawn on the y=840 line near x=595.
            TTotGeneraIVA = TotIVA.ToString().Substring(0, TotIVA.ToString().IndexOf(",") + 2)
            If UBound(Split(TotIVA, ",")) = 1 Then
                If TotIVA.ToString().LastIndexOf(",") = TotIVA.ToString().Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TTotGeneraIVA.LastIndexOf(",") = TTotGeneraIVA.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    spazio = 10
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(TotIVA & f, Fonttesto1, Brushes.Black, 595 - (Int(TTotGeneraIVA.ToString().Length) * 5) + spazio, 840)
            ' calcolo la somma del file e stampa solo se esiste(pag. 1)
            Dim Sommafile2 As Object
            Sommafile2 = ScI1 + TotIVA
            ' The amount printed at the right of the y=840 line is the value in row 0, column 1 of
            ' DataGridView3. It gets only the one-comma check, with no single-digit padding.
            Sommafile2 = DataGridView3.Item(1, 0).Value
            If UBound(Split(Sommafile2, ",")) = 1 Then
                spazio = 20
                f = ""
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(Sommafile2 & f, Fonttesto1, Brushes.Black, 700 - (Int(Sommafile2.ToString().Length) * 5) + spazio, 840)

            ' --------------------------------------------------------------------------------------------------

            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & f, Fonttesto1, Brushes.Black, 100, 840)


            ' TextBox16 follows the same rules and is drawn at x=250.
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & f, Fonttesto1, Brushes.Black, 250, 840)

            ' TextBox17 follows the same rules and is drawn at x=430.
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length() - 2 Then
                    spazio = 10
                    f = "0"
                ElseIf TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length() - 1 Then
                    spazio = 20
                    f = "00"
                Else
                    f = ""
                End If
            Else
                spazio = 0
                f = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & f, Fonttesto1, Brushes.Black, 430, 840)

            ' This is the last page, so printing stops and the shared counters are set back for a
            ' new run. The run starts from page 1 with the grid's current row count.
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = DataGridView1.Rows.Count
            ' NumPagine is Int(1 + rows/20 - 0.01). For 20 rows that is Int(1.99)=1, for 21 rows
            ' Int(2.04)=2, for 40 rows Int(2.99)=2, and for 0 rows Int(0.99)=0.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            RIGHEfatte = 0
        Else
            ' Printing goes on with another PrintPage call. STARTC and ENDC keep their values, so
            ' the next call starts where this page stopped.
            e.HasMorePages = True   'Rimane nell'evento print
            NumPagParziale = NumPagParziale + 1
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Errore:
        ' The label is reached both by falling through and by an error jump. Err.Number is
        ' non-zero only in the second case.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sPath = System.Windows.Forms.Application.StartupPath() + "\Error.log"
            ' Appends one line to Error.log next to the executable. The line holds day/month/year,
            ' hour:minute, the error number, Erl, the form name and the description.
            IO.File.AppendAllText(sPath, "" + Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)

        Else
        End If
        ' The reader can still be open if an error struck before its Close call. That is why it is
        ' checked here on both paths.
        If objRead IsNot Nothing AndAlso Not objRead.IsClosed Then objRead.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' All six fonts are created anew for every page, so each call disposes of its own set.
        FontTesto.Dispose()
        Fonttesto1.Dispose()
        Fonttestogr.Dispose()
        Fonttesto2.Dispose()
        Fonttesto5gr.Dispose()
        Fonttesto6.Dispose()
    End Sub
End Class
