' Draws one page of the invoice printout each time PrintDocument1 raises PrintPage: a background
' image, the customer header read from MySQL, the company data and invoice heading from form
' controls, a slice of the DataGridView1 detail rows, and, on the last page only, the VAT
' breakdown and totals. Paging state lives in class-level counters (STARTC, ENDC, NumPagParziale,
' NumPagine, NumeroRighe, RigaI, RIGHEfatte) that persist between calls. Each call advances them
' and sets HasMorePages, and the last page or an error resets them so the next run starts from the
' first row. The shared objConnection is opened when closed and closed again after each page.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per printed page. While On Error Resume Next is active, a failure in the setup
    ''' lines, such as opening the connection or drawing the background, is skipped and drawing goes
    ''' on.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        On Error Resume Next

        Dim cmd As New MySqlCommand
        ' Opened only when the state is Closed. The end of this handler closes it again, so every
        ' page reopens it here.
        If objConnection.State = System.Data.ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        ' test is an x shift in pixels and scale is a text suffix that pads decimals. Every amount
        ' drawn below reuses both, so each block must set them before drawing.
        Dim test As Integer = 0
        Dim scale As String
        ' All six fonts are disposed at the end of the handler, on both the normal and the error
        ' path.
        Dim FontSmall As New Font("Arial", 8)
        Dim FontMedium As New Font("Arial", 10)
        Dim FontMediumBold As New Font("Arial", 11, FontStyle.Bold)
        Dim FontSubTotali As New Font("Arial", 10)
        Dim FontTitle As New Font("Arial", 16, FontStyle.Bold)
        Dim FontScritta As New Font("Arial", 7, FontStyle.Bold)
        Dim idFatt As Integer
        ' Drawn first so every string after it lands on top of the form image, stretched to
        ' 800x1200 page units.
        e.Graphics.DrawImage(ArcImg.PictureBox1.Image, 0, 0, 800, 1200)

        ' From here any error jumps straight to PrintError. The rest of the page is not drawn and
        ' PrintError closes what is still open.
        On Error GoTo PrintError

        'Seleziono la Fattura corretto
        Dim SQLFattura As String
        Dim rsFattura As MySqlCommand
        Dim rdrfattura As MySqlDataReader

        ' Looks up the invoice ID by number (ComboBox7) and year (ComboBox1), only among rows
        ' whose Numerazione is empty. If nothing matches, Read returns False and Item(0) throws,
        ' which jumps to PrintError.
        SQLFattura = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione ='')"
        rsFattura = New MySqlCommand(SQLFattura, objConnection)
        rsFattura.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        rsFattura.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        rdrfattura = rsFattura.ExecuteReader
        rdrfattura.Read()
        ' Only the first matching row is used, even if several invoices share number and year.
        idFatt = CInt(rdrfattura.Item(0))
        rdrfattura.Close()

        Dim SQL As String
        ' idFatt is an Integer from the previous query, concatenated straight into the SQL text.
        SQL = "Select * FROM IntestazioneFatturaR Where Fattura=" & idFatt
        Dim rst As MySqlCommand = New MySqlCommand(SQL, objConnection)
        Dim rdr As MySqlDataReader = rst.ExecuteReader

        Dim valore As String


        ' One header row per invoice is expected. Columns are read by ordinal position 1 to 9, so
        ' the column order of IntestazioneFatturaR decides what lands where on the page.
        rdr.Read() 'Leggo il Record

        valore = rdr.Item(1).ToString() 'Nominativo
        e.Graphics.DrawString(valore, FontMediumBold, Brushes.Black, 450, 40)
        valore = "Via " & rdr.Item(2).ToString() & " N° " & rdr.Item(3).ToString() 'Indirizzo
        e.Graphics.DrawString(valore, FontMediumBold, Brushes.Black, 450, 60)
        valore = "CAP " & rdr.Item(4).ToString() & " - " & rdr.Item(5).ToString() & " - " & rdr.Item(6).ToString() 'Provincia
        e.Graphics.DrawString(valore, FontMediumBold, Brushes.Black, 450, 80)
        valore = rdr.Item(7).ToString()
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 505, 175)
        valore = rdr.Item(8).ToString()
        e.Graphics.DrawString(valore, FontSmall, Brushes.Black, 640, 175)
        ' The registration line is printed only when column 9 holds text, in the slot under the
        ' address.
        If rdr.Item(9).ToString() <> "" Then
            valore = "Reg. Sanità N° " & rdr.Item(9).ToString()
            e.Graphics.DrawString(valore, FontMediumBold, Brushes.Black, 450, 100)
        End If

        ' A MySQL connection allows only one open reader at a time, so the header reader is closed
        ' as soon as its values are drawn.
        rdr.Close()


        'Dati Ditta
        valore = Me.TextBox20.Text & " " & Me.TextBox19.Text & " " & Me.TextBox21.Text
        ' Company block in the top-left corner, built from form text boxes and spaced 25 units
        ' apart vertically.
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 20)
        valore = Me.TextBox4.Text & "   N° " & Me.TextBox5.Text

        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 45)
        valore = Me.TextBox7.Text & " - " & Me.TextBox3.Text & " (" & Me.TextBox22.Text & ")"
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 70)
        valore = "Piva " & Me.TextBox8.Text & " - CF " & Me.TextBox9.Text
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 95)

        'Testata
        Dim d As Date = CStr(GIORNO) & "/" & ComboBox9.Text & "/" & ComboBox1.Text
        valore = "Fattura"
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 175)
        ' The suffix is added unless ComboBox10 holds exactly one space, so an empty ComboBox10
        ' still produces "number/".
        If ComboBox10.Text <> " " Then
            valore = TextBox24.Text & "/" & ComboBox10.Text
        Else
            valore = TextBox24.Text
        End If
        ' Right-aligns the number by moving left 5 units per character of TextBox24, e.g. "123"
        ' starts at 210 - 15 = 195.
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 210 - (TextBox24.Text.Length * 5), 175)
        valore = CStr(d)

        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 280, 175)
        ' Page counter "current/total", taken from the shared paging fields.
        valore = CStr(NumPagParziale) & "/" & CStr(NumPagine)
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 375, 175)
        'definizione importo testo e posizione
        valore = ComboBox4.Text
        e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 240)
        If TextBox23.Text <> "" Then
            valore = "N° sc: " & TextBox23.Text
            e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 205)
        End If
        ' The exemption line appears only while ComboBox6 is visible on the form.
        If ComboBox6.Visible = True Then
            valore = "Iva Esente per " & ComboBox6.Text & " : " & TextBox13.Text
            e.Graphics.DrawString(valore, FontMedium, Brushes.Black, 40, 963)
        End If


        ' Picks this page's window of printed lines. STARTC takes the previous ENDC; the last page
        ' runs to NumeroRighe, others add RigheAssegnatePerPagina. With 25 lines and 10 per page
        ' the windows are 0-10, 10-20 and 20-25. NumeroRighe counts wrapped lines, not grid rows.
        If NumPagParziale = NumPagine Then
            STARTC = ENDC
            ENDC = NumeroRighe
        Else
            STARTC = ENDC
            ENDC = ENDC + RigheAssegnatePerPagina
        End If

        'Stampa Dettaglio Fattura'
        For i As Integer = STARTC To ENDC - 1
            ' Guard that stops drawing once RIGHEfatte reaches NumeroRighe, which happens when
            ' wrapped rows used up the remaining line slots. RigaI still advances each pass.
            If RIGHEfatte - 1 < NumeroRighe - 1 Then
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(2).Value, FontMedium, Brushes.Black, 40, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)

                ' Descriptions shorter than 35 characters fit on one line; longer ones take the
                ' wrapping branch below.
                If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length < 35 Then
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value, FontMedium, Brushes.Black, 148, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                    ' An amount containing exactly one comma is drawn as is, shifted right by 20.
                    ' Otherwise ",00" is appended at the base x. Subtracting 5 per character
                    ' right-aligns column 4 near 580 and column 5 near 700.
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        test = 20
                        scale = ""
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & scale, FontMedium, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length * 5) + test, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        test = 20
                        scale = ""
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & scale, FontMedium, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length * 5) + test, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                    ' A single-line row uses one printed line of the page count.
                    RIGHEfatte = RIGHEfatte + 1
                Else
                    Dim RI As Integer
                    Dim RigaDe As Integer
                    ' Number of wrapped lines. For a 50-character description: Int(50/35)+1 = 2
                    ' lines, 35 characters then 15.
                    RI = Int(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length / 35) + 1
                    RigaDe = 0
                    ' Each chunk holds up to 35 characters at x 148. Because i is the For counter,
                    ' each increment both moves the next chunk down 25 and skips that slot in the
                    ' outer loop. The last chunk does not advance i, so the amounts share its y.
                    ' At an exact multiple of 35, e.g. 70 characters, RI is 3 and the third chunk
                    ' is empty, so the amounts land one line below the text.
                    For J As Integer = 0 To RI - 1

                        If DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length > (J + 1) * 35 Then
                            RigaDe = 35

                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * J, RigaDe), FontMedium, Brushes.Black, 148, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                            i = i + 1
                        Else
                            RigaDe = DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Length - (J * 35)
                            e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(3).Value.ToString.Substring(35 * J, RigaDe), FontMedium, Brushes.Black, 148, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                            If J < RI - 1 Then i = i + 1
                        End If
                    Next
                    RIGHEfatte = RIGHEfatte + RI
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(4).Value.ToString, ",")) = 1 Then
                        test = 20
                        scale = ""
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(4).Value & scale, FontMedium, Brushes.Black, 580 - Int(DataGridView1.Rows(RigaI).Cells(4).Value.ToString.Length * 5) + test, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                    If UBound(Split(DataGridView1.Rows(RigaI).Cells(5).Value.ToString, ",")) = 1 Then
                        test = 20
                        scale = ""
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(5).Value & scale, FontMedium, Brushes.Black, 700 - Int(DataGridView1.Rows(RigaI).Cells(5).Value.ToString.Length * 5) + test, 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
                End If

                ' Columns 0 and 1 are drawn together, right-aligned near 460 by the length of
                ' column 1. For a wrapped row they go on the line of its last chunk.
                e.Graphics.DrawString(DataGridView1.Rows(RigaI).Cells(0).Value & " " & DataGridView1.Rows(RigaI).Cells(1).Value, FontMedium, Brushes.Black, 460 - Int(DataGridView1.Rows(RigaI).Cells(1).Value.ToString.Length * 5), 280 + i * 25 - ((NumPagParziale - 1) * RigheAssegnatePerPagina) * 25)
            End If
            ' Advances once per loop pass, so a wrapped row still moves to the next grid row only
            ' once even though it used several line slots.
            RigaI = RigaI + 1
        Next

        ' Totals are drawn only on the last page. Earlier pages skip straight to the HasMorePages
        ' branch.
        If NumPagParziale = NumPagine Then
            'stampo i totali
            'inizializzo le variabili cumulo #.CC
            Dim TotImpon1 As Double = 0
            Dim TotImpon2 As Double = 0
            Dim TotImpon3 As Double = 0
            Dim TotImpon4 As Double = 0
            Dim TotImpos1 As Double = 0
            Dim TotImpos2 As Double = 0
            Dim TotImpos3 As Double = 0
            Dim TotImpos4 As Double = 0
            Dim TotImposta As Double = 0
            Dim TotImpos1N As Double = 0
            Dim TotImpos2N As Double = 0
            Dim TotImpos3N As Double = 0
            Dim TotImpos4N As Double = 0


            Dim TotImpostaNorm As Double


            Dim Sgn1 As String = ""
            Dim Sgn2 As String


            Dim TTImpon As Object
            Dim TTimpbil As Double

            ' Rows are grouped by the VAT rate text in column 6 against FIVA1 to FIVA4, summing
            ' column 5 as taxable and column 7 as tax per rate. A rate matching none of them only
            ' feeds TotImposta, which is recomputed after the loop anyway.
            For i As Integer = 0 To DataGridView1.RowCount - 1
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString


                    Case FIVA1
                        'Imponibile
                        TotImpon1 += DataGridView1.Rows(i).Cells(5).Value
                        'Iva
                        TotImpos1N += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA2
                        'Imponibile
                        TotImpon2 += DataGridView1.Rows(i).Cells(5).Value
                        'Iva
                        TotImpos2N += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA3
                        'Imponibile
                        TotImpon3 += DataGridView1.Rows(i).Cells(5).Value
                        'Iva
                        TotImpos3N += DataGridView1.Rows(i).Cells(7).Value
                    Case FIVA4
                        'Imponibile
                        TotImpon4 += DataGridView1.Rows(i).Cells(5).Value
                        'Iva
                        TotImpos4N += DataGridView1.Rows(i).Cells(7).Value
                End Select
                TotImposta += DataGridView1.Rows(i).Cells(7).Value
                ' The breakdown is drawn once, on the last grid row, so the per-rate sums are
                ' complete. With an empty grid the loop body never runs and the breakdown is not
                ' drawn.
                If i = DataGridView1.RowCount - 1 Then
                    'Stampo Imponibile 1
                    Sgn1 = If(TotImpon1.ToString.IndexOf(",") < 0, TotImpon1.ToString, TotImpon1.ToString.Substring(0, TotImpon1.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpon1, ",")) = 1 Then
                        If TotImpon1.ToString.LastIndexOf(",") = TotImpon1.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn1.LastIndexOf(",") = Sgn1.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    ' The first rate's label also carries the ComboBox6 text, printed next to the
                    ' percentage.
                    e.Graphics.DrawString(FIVA1 & "% " & ComboBox6.Text, FontMedium, Brushes.Black, 40 + 14, 873)
                    e.Graphics.DrawString(TotImpon1 & scale, FontMedium, Brushes.Black, 210 - Int(Sgn1.ToString.Length * 5) + test, 873)
                    'Stampo Imposta 1
                    test = 0
                    ' The tax for the first rate is always printed as zero, and TotImpos1 stays 0
                    ' in TotImpostaNorm.
                    TotImpos1 = "0,00"
                    e.Graphics.DrawString(TotImpos1 & ",00", FontMedium, Brushes.Black, 300 - Int(TotImpos1.ToString.Length * 5) + test, 873)
                    'Stampo Imponibile 2
                    Sgn1 = If(TotImpon2.ToString.IndexOf(",") < 0, TotImpon2.ToString, TotImpon2.ToString.Substring(0, TotImpon2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpon2, ",")) = 1 Then
                        If TotImpon2.ToString.LastIndexOf(",") = TotImpon2.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn1.LastIndexOf(",") = Sgn1.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(FIVA2 & "%", FontMedium, Brushes.Black, 40 + 57, 895)
                    e.Graphics.DrawString(TotImpon2 & scale, FontMedium, Brushes.Black, 210 - Int(Sgn1.ToString.Length * 5) + test, 895)
                    'Stampo Imposta 2
                    TotImpos2 = (TotImpon2 - TotImpos2N) / 100 * FIVA2
                    TotImpos2 = Math.Round(TotImpos2, 2, MidpointRounding.AwayFromZero)
                    Sgn2 = If(TotImpos2.ToString.IndexOf(",") < 0, TotImpos2.ToString, TotImpos2.ToString.Substring(0, TotImpos2.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpos2, ",")) = 1 Then
                        If TotImpos2.ToString.LastIndexOf(",") = TotImpos2.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn2.LastIndexOf(",") = Sgn2.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    ' Tax amounts are right-aligned near 300, taxables near 210, with the same
                    ' width rule from the truncated Sgn string.
                    e.Graphics.DrawString(TotImpos2 & scale, FontMedium, Brushes.Black, 300 - Int(Sgn2.ToString.Length * 5) + test, 895)
                    'Stampo Imponibile 3
                    Sgn1 = If(TotImpon3.ToString.IndexOf(",") < 0, TotImpon3.ToString, TotImpon3.ToString.Substring(0, TotImpon3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpon3, ",")) = 1 Then
                        If TotImpon3.ToString.LastIndexOf(",") = TotImpon3.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn1.LastIndexOf(",") = Sgn1.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(FIVA3 & "%", FontMedium, Brushes.Black, 40 + 50, 917)
                    e.Graphics.DrawString(TotImpon3 & scale, FontMedium, Brushes.Black, 210 - Int(Sgn1.ToString.Length * 5) + test, 917)
                    'Stampo Imposta 3
                    TotImpos3 = (TotImpon3 - TotImpos3N) / 100 * FIVA3
                    TotImpos3 = Math.Round(TotImpos3, 2, MidpointRounding.AwayFromZero)
                    Sgn2 = If(TotImpos3.ToString.IndexOf(",") < 0, TotImpos3.ToString, TotImpos3.ToString.Substring(0, TotImpos3.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpos3, ",")) = 1 Then
                        If TotImpos3.ToString.LastIndexOf(",") = TotImpos3.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn2.LastIndexOf(",") = Sgn2.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(TotImpos3 & scale, FontMedium, Brushes.Black, 300 - Int(Sgn2.ToString.Length * 5) + test, 917)
                    'Stampo Imponibile 4
                    Sgn1 = If(TotImpon4.ToString.IndexOf(",") < 0, TotImpon4.ToString, TotImpon4.ToString.Substring(0, TotImpon4.ToString.IndexOf(",") + 2))
                    ' Splits Sgn1 rather than the total. Since Sgn1 keeps the comma whenever the
                    ' total has one, the branch taken is the same.
                    If UBound(Split(Sgn1, ",")) = 1 Then
                        If TotImpon4.ToString.LastIndexOf(",") = TotImpon4.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn1.LastIndexOf(",") = Sgn1.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(FIVA4 & "%", FontMedium, Brushes.Black, 40 + 50, 939)
                    e.Graphics.DrawString(TotImpon4 & scale, FontMedium, Brushes.Black, 210 - Int(Sgn1.ToString.Length * 5) + test, 939)
                    'Stampo Imposta 4
                    TotImpos4 = (TotImpon4 - TotImpos4N) / 100 * FIVA4
                    TotImpos4 = Math.Round(TotImpos4, 2, MidpointRounding.AwayFromZero)

                    Sgn2 = If(TotImpos4.ToString.IndexOf(",") < 0, TotImpos4.ToString, TotImpos4.ToString.Substring(0, TotImpos4.ToString.IndexOf(",") + 2))
                    If UBound(Split(TotImpos4, ",")) = 1 Then
                        If TotImpos4.ToString.LastIndexOf(",") = TotImpos4.ToString.Length - 2 Then
                            test = 10
                            scale = "0"
                        Else
                            If Sgn2.LastIndexOf(",") = Sgn2.Length - 1 Then
                                test = 20
                                scale = "00"
                            Else
                                test = 10
                                scale = ""
                            End If
                        End If
                    Else
                        test = 0
                        scale = ",00"
                    End If
                    e.Graphics.DrawString(TotImpos4 & scale, FontMedium, Brushes.Black, 300 - Int(Sgn2.ToString.Length * 5) + test, 939)
                End If
            Next

            'Stampa totale Iva
            TotImposta = TotImpos1N + TotImpos2N + TotImpos3N + TotImpos4N
            Sgn1 = If(TotImposta.ToString.IndexOf(",") < 0, TotImposta.ToString, TotImposta.ToString.Substring(0, TotImposta.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImposta, ",")) = 1 Then
                If TotImposta.ToString.LastIndexOf(",") = TotImposta.ToString.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If Sgn1.LastIndexOf(",") = Sgn1.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        test = 10
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If
            e.Graphics.DrawString(TotImposta & scale, FontMedium, Brushes.Black, 250 - Int(Sgn1.ToString.Length * 5) + test, 807)
            Dim TTimpono As Object
            ' Held in an Object holding the Double sum. The & concatenation and Split below
            ' convert it back to text.
            TTimpono = TotImpon1 + TotImpon2 + TotImpon3 + TotImpon4
            Sgn2 = If(TTimpono.ToString.IndexOf(",") < 0, TTimpono.ToString, TTimpono.ToString.Substring(0, TTimpono.ToString.IndexOf(",") + 2))
            If UBound(Split(TTimpono, ",")) = 1 Then
                If TTimpono.ToString.LastIndexOf(",") = TTimpono.ToString.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If Sgn2.LastIndexOf(",") = Sgn2.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        test = 10
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If

            'Totale Imponibile
            e.Graphics.DrawString(TTimpono & scale, FontMedium, Brushes.Black, 90 - Int(Sgn2.ToString.Length * 5) + test, 807)

            'Totale fattura'
            TTimpbil = TTimpono - TotImposta + If(TextBox15.Text.Trim = "", 0, CDbl(TextBox15.Text)) + If(TextBox16.Text.Trim = "", 0, CDbl(TextBox16.Text)) + If(TextBox17.Text.Trim = "", 0, CDbl(TextBox17.Text))
            Sgn2 = ""
            Sgn2 = If(TTimpbil.ToString.IndexOf(",") < 0, TTimpbil.ToString, TTimpbil.ToString.Substring(0, TTimpbil.ToString.IndexOf(",") + 2))
            If UBound(Split(TTimpbil, ",")) = 1 Then
                If TTimpbil.ToString.LastIndexOf(",") = TTimpbil.ToString.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If Sgn2.LastIndexOf(",") = Sgn2.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        test = 10
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If
            ' Width here uses the full TTimpbil string instead of the truncated Sgn2, so an amount
            ' with more decimals starts further left.
            e.Graphics.DrawString(TTimpbil & scale, FontMedium, Brushes.Black, 700 - Int(TTimpbil.ToString.Length * 5) + test, 807)

            'stampa totale Imposta'
            TotImpostaNorm = TotImpos1 + TotImpos2 + TotImpos3 + TotImpos4
            Sgn2 = If(TotImpostaNorm.ToString.IndexOf(",") < 0, TotImpostaNorm.ToString, TotImpostaNorm.ToString.Substring(0, TotImpostaNorm.ToString.IndexOf(",") + 2))
            If UBound(Split(TotImpostaNorm, ",")) = 1 Then
                If TotImpostaNorm.ToString.LastIndexOf(",") = TotImpostaNorm.ToString.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If Sgn2.LastIndexOf(",") = Sgn2.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        test = 10
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If
            e.Graphics.DrawString(TotImpostaNorm & scale, FontMedium, Brushes.Black, 595 - Int(Sgn2.ToString.Length * 5) + test, 840)

            'PREZZI NG.
            TTImpon = TTimpbil + TotImpostaNorm
            ' The value drawn at 700,840 comes from row 0, column 1 of DataGridView3, replacing
            ' the sum assigned on the line above. If that grid has no rows the access throws and
            ' goes to PrintError.
            TTImpon = DataGridView3.Item(1, 0).Value

            If UBound(Split(TTImpon, ",")) = 1 Then

                test = 20
                scale = ""
            Else
                test = 0
                scale = ",00"
            End If

            e.Graphics.DrawString(TTImpon & scale, FontMedium, Brushes.Black, 700 - Int(TTImpon.ToString.Length * 5) + test, 840)

            'Spese Trasporto
            If UBound(Split(TextBox15.Text, ",")) = 1 Then
                If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If TextBox15.Text.LastIndexOf(",") = TextBox15.Text.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If
            e.Graphics.DrawString(TextBox15.Text & scale, FontMedium, Brushes.Black, 100, 840)

            'Carico
            If UBound(Split(TextBox16.Text, ",")) = 1 Then
                If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If TextBox16.Text.LastIndexOf(",") = TextBox16.Text.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If
            e.Graphics.DrawString(TextBox16.Text & scale, FontMedium, Brushes.Black, 250, 840)

            'Assicurazione'
            If UBound(Split(TextBox17.Text, ",")) = 1 Then
                If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 2 Then
                    test = 10
                    scale = "0"
                Else
                    If TextBox17.Text.LastIndexOf(",") = TextBox17.Text.Length - 1 Then
                        test = 20
                        scale = "00"
                    Else
                        scale = ""
                    End If
                End If
            Else
                test = 0
                scale = ",00"
            End If
            e.Graphics.DrawString(TextBox17.Text & scale, FontMedium, Brushes.Black, 430, 840)




            'Verifica se ci sono altre pagine da stampare'
            e.HasMorePages = False
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            NumeroRighe = 0
            'calcolo il numero di righe fattura
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                ' NumeroRighe is recomputed from the grid with the wrap rule: a row uses
                ' Int(length/35)+1 lines, so any later print gets a matching page count.
                NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
            Next
            ' Pages = Int(1 + lines/perPage - 0.01). With 10 per page, 25 lines give Int(3.49) =
            ' 3, 20 lines give Int(2.99) = 2, and 0 lines give 0.
            NumPagine = CInt(Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01)))


            RIGHEfatte = 0
            RigaI = 0
        Else
            ' Keeping ENDC and RigaI makes the next PrintPage call continue where this page
            ' stopped. Setting HasMorePages True is what makes PrintDocument raise the event
            ' again.
            e.HasMorePages = True
            NumPagParziale = NumPagParziale + 1
        End If

        ' Closed after every page. The next page reopens it at the top of the handler.
        If objConnection.State = System.Data.ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached both on an error and by falling through after a normal page. Err.Number tells the two
' apart, since it is 0 when nothing failed.
PrintError:
        If Err.Number <> 0 Then
            ' The user sees a message box, and one line is appended to Error.log in the
            ' application's startup folder with the time, error number, Erl and description.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim NomeFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(NomeFile,
            Now.Day.ToString() & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - " & _
            "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & _
            Err.Description & vbCrLf)
            ' Readers are closed only if they were created and are still open. The paging counters
            ' go back to page 1 so a new print starts from the first row. HasMorePages is normally
            ' still False here, which ends the job.
            If rdrfattura IsNot Nothing AndAlso Not rdrfattura.IsClosed Then rdrfattura.Close()
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            If objConnection.State = System.Data.ConnectionState.Open Then objConnection.Close()
            STARTC = 0
            ENDC = 0
            NumPagParziale = 1
            RIGHEfatte = 0
            RigaI = 0
        Else

        End If

        ' Both paths reach here, so the fonts are released after every page, whether it finished
        ' or failed.
        FontSmall.Dispose()
        FontMedium.Dispose()
        FontMediumBold.Dispose()
        FontSubTotali.Dispose()
        FontTitle.Dispose()
        FontScritta.Dispose()

    End Sub

End Class
