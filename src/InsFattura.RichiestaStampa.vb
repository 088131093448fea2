' Builds invoice grid rows from a rental, issues the invoice and prints it, using this form's
' grids and text boxes plus values read from the Noleggio and Principale forms. Prices move
' between gross and net using a VAT rate taken from ComboBox3 or from the rental's ComboBox9. Each
' net amount is kept both as a two-decimal total and as a three-decimal unit price. Button2 runs
' the issue path: emettifattura, an optional online upload, the print prompt, and then either
' closing the form or clearing it for another invoice. Before each print job, line and page counts
' are stored in form-level fields such as NumPagine and NumeroRighe. After a row edit,
' comma-decimal cells are padded to two decimals.
Imports System.IO

Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Appends one invoice row for the current rental, with quantity 1 and the rental's gross
    ''' amount split into net and VAT. A runtime error jumps to the Errore label. A successful run
    ''' also falls through to that label and leaves by Exit Sub, because Err.Number is 0.
    ''' </summary>
    Private Sub inseriscirigaNoleggio()
        On Error GoTo errore
        DataGridView1.Rows.Add(1)
        ' TextBox19 holds the gross amount and ComboBox9 the VAT percentage, so dividing by 1 +
        ' rate/100 removes the VAT. Example: 122 at 22 gives 122 / 1.22 = 100.
        Dim TOTriga As Double = Noleggio.TextBox19.Text / (1 + Int(Noleggio.ComboBox9.Text) / 100)
        Dim TotaleNetto1 As Double = Math.Round(TOTriga, 2, MidpointRounding.AwayFromZero)
        ' Cell 4 keeps the net amount at 2 decimals for totals, while cell 9 keeps it at 3
        ' decimals as the unit price. Example: 100 / 1.22 = 81.967…, which gives 81.97 and 81.967.
        Dim TotaleNetto As Double = Math.Round(TOTriga, 2, MidpointRounding.AwayFromZero)
        Dim PrezzoNetto As Double = Math.Round(TOTriga, 3, MidpointRounding.AwayFromZero)
        Dim DatiNoleggio As String = ""
        DatiNoleggio = DatiNoleggio & Noleggio.TextBox5.Text & " (Pers." & Noleggio.NumericUpDown1.Value & ")"
        Dim Modalita As String = ""
        ' If none of the five buttons is checked, Modalita stays empty.
        If Noleggio.RadioButton5.Checked = True Then Modalita = "Minuto"
        If Noleggio.RadioButton1.Checked = True Then Modalita = "Ora"
        If Noleggio.RadioButton2.Checked = True Then Modalita = "Giorno"
        If Noleggio.RadioButton3.Checked = True Then Modalita = "Mese"
        If Noleggio.RadioButton4.Checked = True Then Modalita = "Anno"
        DatiNoleggio = DatiNoleggio & " (Modlità " & Modalita & ")"

        ' Every cell below is addressed through Rows.Count - 1, the last row of the grid.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = "n°"
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = "1"
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = "Nol. N°" & Noleggio.TextBox17.Text

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = DatiNoleggio
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TotaleNetto
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = PrezzoNetto
        ' The row's VAT rate is also copied to ComboBox3, the rate that Button4 and Button9 look
        ' up.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = Noleggio.ComboBox9.Text
        ComboBox3.Text = Noleggio.ComboBox9.Text
        ' Cell 7 is a deduction subtracted in the cell 8 formula, and a rental row starts with
        ' none.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = "0,00"

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value)
        ' Cell 8 is the gross line total: net plus net × rate / 100, minus the deduction, rounded
        ' to 2 decimals, then times the quantity. Example: net 81.97 at 22% gives 81.97 + 18.0334
        ' = 100.0034, which rounds to 100.00 and is multiplied by 1.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = (Math.Round((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value)

Errore:
        ' Both paths reach this point, so Err.Number is what tells a real error apart from normal
        ' completion.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error is appended as one line to Error.log in the startup folder. The line
            ' holds day/month/year, hour:minute, the error number, Err.Erl and the description.
            ' AppendAllText creates the file if it does not exist.
            Dim wrerr As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(wrerr, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Immediata is set to 1 before the call, so the check after emettifattura can tell whether
        ' that call completed.
        Immediata = 1
        ' And binds tighter than Or. This test therefore needs at least one row, a non-empty
        ' ComboBox4, and either TextBox20 filled or both TextBox19 and TextBox21 filled.
        If (DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "") Then
            emettifattura()
            ' emettifattura leaves Immediata at 1 when it stopped on an error.
            If Immediata = 1 Then Exit Sub
            ' A non-zero TextBoxFOL on the main form selects the online path: upload now, and
            ' after printing, unlock and close the form instead of clearing it.
            If Principale.TextBoxFOL.Text <> 0 Then
                UpFatturaOnLine()
            End If
            MsgBox("Fattura emessa")
            richiedistampa()
            If Principale.TextBoxFOL.Text <> 0 Then
                ' The unlock is skipped while ModFattura or DelFattura is visible.
                If ModFattura.Visible = False And DelFattura.Visible = False Then
                    SbloccaFattureOnline()
                End If
                Me.Close()
            Else
                ' In offline mode the form stays open, and these three calls run in turn.
                cancellatutto()
                riempicomboclienti()
                numerofattura()
            End If

        Else
            MsgBox("Dati insufficienti per emettere la Fattura!!!", MsgBoxStyle.Critical)
        End If
    End Sub


    ''' <summary>
    ''' Converts the gross price in TextBox12 to net. The VAT rate used is whichever of Principale's
    ''' four rates matches the text in ComboBox3. Example: 122 with 22 gives 100. If ComboBox3
    ''' matches none of them, PercIVA stays 0 and the value is unchanged. The button disables itself
    ''' so the same price cannot be divided twice.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim TOTriga As Double = TextBox12.Text
        Dim IMPONIBILE As Double
        Dim PercIVA As Integer
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                PercIVA = Principale.IVA1.Text
            Case Principale.IVA2.Text
                PercIVA = Principale.IVA2.Text
            Case Principale.IVA3.Text
                PercIVA = Principale.IVA3.Text
            Case Principale.IVA4.Text
                PercIVA = Principale.IVA4.Text
        End Select
        IMPONIBILE = TOTriga / (1 + (PercIVA / 100))
        Math.Round(IMPONIBILE, 2, MidpointRounding.AwayFromZero)
        ' The result is stored at 3 decimals, the same precision as the unit price in cell 9.
        TextBox12.Text = Math.Round(IMPONIBILE, 3, MidpointRounding.AwayFromZero)
        Button4.Enabled = False
    End Sub

    ''' <summary>
    ''' Turns the discount percentage in TextBox14 into an amount, then checks that amount against
    ''' the line's gross total. TextBox12 holds the net price.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim TotaleScontato As Double
        Dim IMPONIBILE As Double
        Dim PercIVA As Integer
        Dim PrezzoTotale As Double
        Dim TOTnoleggio As Double
        Dim PercentualeSconto As Double
        PercentualeSconto = TextBox14.Text
        TOTnoleggio = TextBox10.Text
        IMPONIBILE = TextBox12.Text
        ' Discount = net × TextBox10 / 100 × percentage, rounded to 2 decimals. Example: net 10,
        ' TextBox10 = 5 and 20% give 50 / 100 × 20 = 10.00.
        TotaleScontato = Math.Round((IMPONIBILE * TOTnoleggio / 100) * PercentualeSconto, 2, MidpointRounding.AwayFromZero)
        ' TextBox14 now holds the amount instead of the percentage. That is why Button9 is
        ' disabled at the end: a second click would read the amount as a percentage.
        TextBox14.Text = TotaleScontato
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                PercIVA = Principale.IVA1.Text
            Case Principale.IVA2.Text
                PercIVA = Principale.IVA2.Text
            Case Principale.IVA3.Text
                PercIVA = Principale.IVA3.Text
            Case Principale.IVA4.Text
                PercIVA = Principale.IVA4.Text
        End Select
        ' This is the discount amount plus its VAT. Example: 10.00 at 22% gives 12.20.
        PrezzoTotale = ((TextBox14.Text * 1) + ((TextBox14.Text * 1) / 100 * PercIVA))
        TOTnoleggio = ((TextBox12.Text * 1) * TextBox10.Text) + (((TextBox12.Text * 1) * TextBox10.Text) / 100 * PercIVA)
        ' This is simply PrezzoTotale <= TOTnoleggio, where both sides include VAT and the
        ' right side is net × TextBox10 plus VAT. Example: 20 at 22% is 24.40, against 244, so
        ' the buttons are enabled.
        If Not (PrezzoTotale > TOTnoleggio) Or PrezzoTotale = TOTnoleggio Then
            Button5.Enabled = True
            Button10.Enabled = True
        Else
            Button5.Enabled = False
            Button10.Enabled = False
        End If
        Button9.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks whether to print two copies. On Yes, it works out the page count and calls Print twice
    ''' on the chosen document, once per copy, so nothing is previewed.
    ''' </summary>
    Private Sub richiedistampa()
        Dim esito As Integer = MsgBox("Si desidera stampare 2 copie della fattura appena emessa?", MsgBoxStyle.YesNo)
        If esito = MsgBoxResult.Yes Then

            ' A TextBox11.MaxLength of 36 selects PrintDocument2, where each grid row counts as
            ' one printed line at 20 lines per page. Any other value selects PrintDocument1, where
            ' long descriptions wrap.
            If TextBox11.MaxLength = 36 Then
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Int(1 + rows / 20 − 0.01) rounds up to whole pages. Example: 20 rows give
                    ' Int(1.99) = 1 page, and 21 rows give Int(2.04) = 2.
                    NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                ' Principale.TextBox8 names the printer. When it is empty, the document keeps its
                ' current printer setting.
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
            Else

                ' These counters are zeroed before every PrintDocument1 job, while the
                ' PrintDocument2 branch leaves them unchanged.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0
                ' An empty grid still gets one page and leaves RigheAssegnatePerPagina unchanged.
                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    Dim c As Integer
                    For c = 0 To DataGridView1.Rows.Count - 1
                        ' Each description takes one printed line per started group of 35
                        ' characters, at least one. Example: 35 characters count as 1 line, and 36
                        ' count as 2.
                        NumeroRighe = NumeroRighe + (Fix((DataGridView1.Rows(c).Cells(3).Value.ToString.Length - 1) / 35) + 1)
                    Next
                    ' If no description wraps, the line total equals the row count and a page
                    ' holds 20 lines. If any description wraps, the page allowance drops to 14
                    ' lines. Example: 30 short rows give Int(1 + 1.5 − 0.01) = 2 pages, and 30
                    ' rows counting 40 lines give Int(1 + 2.857 − 0.01) = 3.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If
                    NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
            End If


        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' And binds tighter than Or. Button6 is enabled when Button3 is enabled and ComboBox4 is
        ' filled, or when TextBox20 is filled, or when both TextBox21 and TextBox19 are filled.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Totals are refreshed only when modificariga returns True, but decimals are padded in
        ' either case.
        If modificariga() Then aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button10.Visible = False
    End Sub

    ''' <summary>
    ''' Pads comma-decimal text to two decimals in the current row's cells 4, 5, 7 and 8, in
    ''' DataGridView2 rows 0–3, and in cells 0 and 1 of DataGridView3 row 0. It needs a current row
    ''' in DataGridView1, at least four rows in DataGridView2 and at least one row in DataGridView3.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim tot As Object = ""
        Dim CELLA As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        ' With exactly one comma: one digit after it gets "0", a trailing comma gets "00", and
        ' anything else is left alone. With no comma, or more than one, ",00" is appended.
        ' Examples: "12,5" becomes "12,50", "12," becomes "12,00", "12" becomes "12,00", and
        ' "12,345" is unchanged.
        If UBound(Split(CELLA, ",")) = 1 Then
            If CELLA.LastIndexOf(",") = CELLA.Length - 2 Then
                tot = "0"
            ElseIf CELLA.LastIndexOf(",") = CELLA.Length - 1 Then
                tot = "00"
            Else
                tot = ""
            End If
        Else
            tot = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = CELLA & tot

        ' Cells 5, 7 and 8 follow the same padding rule as cell 4.
        Dim CELLA5 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        tot = ""
        If UBound(Split(CELLA5, ",")) = 1 Then
            If CELLA5.LastIndexOf(",") = CELLA5.Length - 2 Then
                tot = "0"
            ElseIf CELLA5.LastIndexOf(",") = CELLA5.Length - 1 Then
                tot = "00"
            Else
                tot = ""
            End If
        Else
            tot = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = CELLA5 & tot

        Dim CELLA7 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        tot = ""
        If UBound(Split(CELLA7, ",")) = 1 Then
            If CELLA7.LastIndexOf(",") = CELLA7.Length - 2 Then
                tot = "0"
            ElseIf CELLA7.LastIndexOf(",") = CELLA7.Length - 1 Then
                tot = "00"
            Else
                tot = ""
            End If
        Else
            tot = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = CELLA7 & tot

        Dim CELLA8 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        tot = ""
        If UBound(Split(CELLA8, ",")) = 1 Then
            If CELLA8.LastIndexOf(",") = CELLA8.Length - 2 Then
                tot = "0"
            ElseIf CELLA8.LastIndexOf(",") = CELLA8.Length - 1 Then
                tot = "00"
            Else
                tot = ""
            End If
        Else
            tot = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = CELLA8 & tot

        Dim Scad1 As String = ""
        Dim C As Integer
        C = 0
        Do While C <= 3
            For C1 = 0 To 3
                ' Column 1 is skipped, so only columns 0, 2 and 3 are padded in each of the four
                ' rows.
                If C1 <> 1 Then
                    Scad1 = DataGridView2.Rows(C).Cells(C1).Value
                    tot = ""
                    If UBound(Split(Scad1, ",")) = 1 Then
                        If Scad1.LastIndexOf(",") = Scad1.Length - 2 Then
                            tot = "0"
                        ElseIf Scad1.LastIndexOf(",") = Scad1.Length - 1 Then
                            tot = "00"
                        Else
                            tot = ""
                        End If
                    Else
                        tot = ",00"
                    End If
                    DataGridView2.Rows(C).Cells(C1).Value = Scad1 & tot
                End If
            Next
            C = C + 1
        Loop

        Scad1 = ""
        For C2 = 0 To 1
            Scad1 = DataGridView3.Rows(0).Cells(C2).Value
            tot = ""
            If UBound(Split(Scad1, ",")) = 1 Then
                If Scad1.LastIndexOf(",") = Scad1.Length - 2 Then
                    tot = "0"
                ElseIf Scad1.LastIndexOf(",") = Scad1.Length - 1 Then
                    tot = "00"
                Else
                    tot = ""
                End If
            Else
                tot = ",00"
            End If
            DataGridView3.Rows(0).Cells(C2).Value = Scad1 & tot
        Next
    End Sub
End Class
