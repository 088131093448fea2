' Keeps the order form's line grid (DataGridView1) and its totals grids in step. inserisciriga
' builds a line from the entry controls, computing the amount in cell 5 and the VAT-inclusive
' total in cell 8; aggiornatotali adds the last row into its VAT-bracket row of DataGridView2 and
' into the grand totals of DataGridView3, so it must run after a row has been appended, and
' aggiornatotaliMOD does the same from the current row. Clicking a line copies it back into the
' entry controls, while right-clicking deletes it after confirmation, subtracts the same cells and
' zeroes every total once the grid is empty. A bracket is found by matching VAT text against
' Principale's IVA1..IVA4 fields, so adding and removing agree only while those texts stay the
' same. controlloartiva derives ARTIVA and the exempt-line controls from the VAT cells.
Imports System.IO
Imports MySql.Data.MySqlClient


Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These two labels and TextBox13 are shown, with ComboBox6, only while some line has VAT "0";
    ''' controlloartiva switches them.
    ''' </summary>
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label


    ''' <summary>
    ''' Accumulates the newest row: cell 5 into column 0, cell 7 into column 2 and cell 8 into
    ''' column 3 of the bracket row, and cells 7 and 8 into DataGridView3's single row. The bracket
    ''' comes from ComboBox3's current text, not the row's stored cell 6, so ComboBox3 must still
    ''' hold the rate the line was inserted with. A text matching none of IVA1..IVA4 leaves
    ''' PosizioneIVA at 0, and if two fields share a text the first Case wins.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo ERRORE
        Dim NumeroIVA As Integer
        Dim PosizioneIVA As Integer = 0
        NumeroIVA = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
        Select Case ComboBox3.Text
            Case My.Forms.Principale.IVA1.Text
                PosizioneIVA = 0
            Case My.Forms.Principale.IVA2.Text
                PosizioneIVA = 1
            Case My.Forms.Principale.IVA3.Text
                PosizioneIVA = 2
            Case My.Forms.Principale.IVA4.Text
                PosizioneIVA = 3
        End Select
        DataGridView2.Rows(PosizioneIVA).Cells(0).Value = (DataGridView2.Rows(PosizioneIVA).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying by 1 converts the cell value to a number before the addition.
        DataGridView2.Rows(PosizioneIVA).Cells(2).Value += (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(PosizioneIVA).Cells(3).Value = (DataGridView2.Rows(PosizioneIVA).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value += (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value += (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
' Reached by fall-through as well, so Err.Number decides: zero means every update finished and
' nothing is shown. An error jumps here straight from the failing statement, so updates made
' before it stay in the grids.
ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the startup folder, creating the file if
            ' absent; day, month, hour and minute are not zero-padded.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Same accumulation as aggiornatotali, but it reads DataGridView1's current row instead of the
    ''' last one. NumeroIVA takes the matched field's text as an Integer, so a non-numeric IVA text
    ''' raises an error and reaches ERRORE before any total changes.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo ERRORE
        Dim NumeroIVA As Integer
        Dim PosizioneIVA As Integer = 0
        Select Case ComboBox3.Text
            Case My.Forms.Principale.IVA1.Text
                PosizioneIVA = 0
                NumeroIVA = My.Forms.Principale.IVA1.Text
            Case My.Forms.Principale.IVA2.Text
                PosizioneIVA = 1
                NumeroIVA = My.Forms.Principale.IVA2.Text
            Case My.Forms.Principale.IVA3.Text
                PosizioneIVA = 2
                NumeroIVA = My.Forms.Principale.IVA3.Text
            Case My.Forms.Principale.IVA4.Text
                PosizioneIVA = 3
                NumeroIVA = My.Forms.Principale.IVA4.Text
        End Select
        DataGridView2.Rows(PosizioneIVA).Cells(0).Value = (DataGridView2.Rows(PosizioneIVA).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(PosizioneIVA).Cells(2).Value = DataGridView2.Rows(PosizioneIVA).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows(PosizioneIVA).Cells(3).Value = (DataGridView2.Rows(PosizioneIVA).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value += (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value += (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)
ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Appends one row from the entry controls: 0 ComboBox2, 1 TextBox10, 2 ComboBox5, 3 TextBox11,
    ''' 4 and 9 the TextBox12 price at two and three decimals, 6 the ComboBox3 rate, 7 TextBox14, 5
    ''' cell 1 times cell 4, 8 the VAT-inclusive line total. The totals grids are not touched here.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ERRORE
        Dim MARGINE As Boolean
        Dim VAAPP As Double
        Dim APPOGGIO As Double
        Dim PREZZOORI As Double
        Dim VAAPP1 As Double
        Dim SCONTOPERC As Integer
        Dim SCONTO As Double
        Dim RICARICO As Double
        Dim APPO As Double
        Dim APPO2 As Double
        Dim IVA As Double
        Dim scarotto As Double
        Dim decimali
        ' Every later Rows.Count - 1 is taken to be the row just added.
        DataGridView1.Rows.Add(1)
        ' Split gives two parts (UBound 1) when the text has exactly one comma, e.g. "12,5", and
        ' then no suffix is added; otherwise ",00" is appended, so "12" becomes "12,00". The comma
        ' is assumed to be the decimal separator.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim totale As Double
        ' If the text is not a number, TryParse leaves totale at 0, so an unreadable price becomes
        ' 0 without raising an error.
        Double.TryParse(TextBox12.Text, totale)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value() = Math.Round(totale, 2, MidpointRounding.AwayFromZero).ToString & decimali
        ' The calculations below and CellClick read the price from this three-decimal cell, not
        ' from cell 4.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value() = Math.Round(totale, 3, MidpointRounding.AwayFromZero).ToString & decimali
        ' Rate "0" stores the number 0 and sets ARTIVA to 1, disabling ComboBox6; showing
        ' TextBox13 and the labels is left to controlloartiva.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        ' & binds looser than *, so the text is converted first and then suffixed: "3" gives
        ' "3,00". An empty or non-numeric TextBox14 raises an error here and leaves the
        ' half-filled row in the grid.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & decimali
        ' The multiplication is late-bound and converts both texts: "2" and "12,50" give 25.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value() = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        VAAPP = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Any nonzero discount, including one below 1 such as 0,5, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            VAAPP1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            APPO2 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            APPO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            ' Receives the VAT cell; storing it in an Integer rounds a fractional rate to a whole
            ' number.
            SCONTOPERC = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            APPOGGIO = Math.Round(VAAPP1 * APPO - APPO2, 2, MidpointRounding.AwayFromZero)
            scarotto = Math.Round(APPOGGIO * SCONTOPERC / 100, 2, MidpointRounding.AwayFromZero)
            ' With price p, quantity q, cell 7 value d and rate r, this equals (p·q − d)·(1 +
            ' r/100): p=10, q=2, d=1, r=22 gives (20 − 1)·1,22 = 23,18. A quantity of 0 makes d/q
            ' infinite and the result NaN, without raising an error.
            PREZZOORI = Math.Round((VAAPP1 + (VAAPP1 - (APPO2 / APPO)) * SCONTOPERC / 100) * APPO - APPO2, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = PREZZOORI
        Else
            ' With a zero cell 7, the unit price plus VAT is rounded to cents before multiplying
            ' by quantity: p=10, r=22, q=2 gives 12,20 × 2 = 24,40. The branch above rounds only
            ' the line total, so for p=0,125 and q=3 this gives 0,45 where that formula gives
            ' 0,46.
            Double.TryParse(TextBox12.Text, totale)
            totale = Math.Round(totale, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value() = Math.Round(Math.Round((totale + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Empties the entry controls for the next line; ComboBox5 keeps its text.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the current row into the entry controls, taking the price from cell 9. There is no
    ''' error handler, so a cell holding Nothing throws at ToString.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount = 0 Then Exit Sub
        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
        ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
        Button10.Visible = True
    End Sub

    ''' <summary>
    ''' On a right click answered Yes, subtracts the current row's cells 5, 7 and 8 from its bracket
    ''' and cells 7 and 8 from the grand totals, mirroring the additions, then removes the row. The
    ''' row removed is CurrentRow, whose description the prompt shows.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo ERRORE
        Dim NumeroIVA As Integer
        Dim PosizioneIVA As Integer = 0
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, vbYesNo) = vbYes Then
                ' Maps the row's VAT text to a bracket row in DataGridView2 through the IVA1..IVA4
                ' fields, as when totals were added. Any other value falls to row 0.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        PosizioneIVA = 0
                        NumeroIVA = 0
                    Case Principale.IVA2.Text
                        PosizioneIVA = 1
                        NumeroIVA = 4
                    Case Principale.IVA3.Text
                        PosizioneIVA = 2
                        NumeroIVA = 10
                    Case Principale.IVA4.Text
                        PosizioneIVA = 3
                        NumeroIVA = 20
                End Select
                ' Each difference is rounded to cents, which keeps floating-point residue out of
                ' the totals.
                DataGridView2.Rows(PosizioneIVA).Cells(0).Value = Math.Round(DataGridView2.Rows(PosizioneIVA).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(PosizioneIVA).Cells(2).Value = Math.Round(DataGridView2.Rows(PosizioneIVA).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(PosizioneIVA).Cells(3).Value = Math.Round(DataGridView2.Rows(PosizioneIVA).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' With the last line gone, all four bracket rows and both grand totals are reset
                ' to the text "0,00" rather than left at computed remainders.
                If DataGridView1.Rows.Count = 0 Then
                    For x As Integer = 0 To 3
                        DataGridView2.Rows(x).Cells(0).Value = "0,00"
                        DataGridView2.Rows(x).Cells(2).Value = "0,00"
                        DataGridView2.Rows(x).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Hidden on any right click with rows, whether or not the deletion was confirmed.
            Button10.Visible = False
        End If
        ' Outside the right-button test, so these run on every mouse-down, left clicks included;
        ' sistemadecimaliMOD is skipped once the grid is empty.
        Call controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            Call sistemadecimaliMOD()
        End If
ERRORE:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' ARTIVA ends as 1, with ComboBox6 disabled and the exempt controls shown, when any row's VAT
    ''' cell equals "0", and as 0 with them hidden otherwise. The comparison is late-bound, so both
    ''' the number 0 stored by inserisciriga and the text "0" match.
    ''' </summary>
    Private Sub controlloartiva()
        Dim c As Integer = 0
        If DataGridView1.RowCount = 0 Then
            ARTIVA = 0
            ComboBox6.Enabled = True
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        For c = 0 To DataGridView1.RowCount - 1
            ' The first exempt line shows the exempt controls and stops the scan. If there are no
            ' rows, the loop does not run and the check above has cleared the state.
            If DataGridView1.Rows(c).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' On Yes, numerofattura is called before cancellatutto; on No nothing changes.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe dell'ordinazione?", vbYesNo) = vbYes Then
            Call numerofattura()
            Call cancellatutto()
        End If
    End Sub
End Class
