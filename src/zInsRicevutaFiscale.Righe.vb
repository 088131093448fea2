' Keeps the receipt's item lines in DataGridView1 and running totals in DataGridView2 (four rows,
' one per VAT rate label Principale.IVA1 to IVA4) and in row 0 of DataGridView3. inserisciriga
' appends a line built from the entry fields, computing its net total in cell 5 and its
' VAT-inclusive total in cell 8. aggiornatotali adds the last line to the totals, and
' aggiornatotaliMOD adds the current line. A right-click removes the current line and subtracts
' its amounts first. Each of the four procedures that use On Error GoTo shows a message box and
' appends a line to Error.log in the startup folder on failure.
Imports System.IO

Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the amounts of the last line in DataGridView1 to the totals, so ComboBox3 must still
    ''' show that line's rate when this runs.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo errore

        Dim i As Integer = 0
        Dim IVA As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value


        ' Picks the DataGridView2 row by matching the ComboBox3 text to the four rate labels; for
        ' example, if IVA2 shows the chosen rate, row 1 is updated. A rate matching none of the
        ' labels leaves i at 0, so the amounts go to the first row.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                i = 0
            Case Principale.IVA2.Text
                i = 1
            Case Principale.IVA3.Text
                i = 2
            Case Principale.IVA4.Text
                i = 3
        End Select

        DataGridView2.Rows(i).Cells(0).Value = (DataGridView2.Rows(i).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying cell 7 by 1 turns its text, such as "3,00", into a number before the
        ' addition, so + adds values instead of joining strings.
        DataGridView2.Rows(i).Cells(2).Value = DataGridView2.Rows(i).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(i).Cells(3).Value = (DataGridView2.Rows(i).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 keeps two grand totals across all rates: cell 0 sums line cell 7 and cell
        ' 1 sums line cell 8.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

' The label is also reached by normal fall-through; Err.Number is 0 then, so nothing is shown or
' logged.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same sums as aggiornatotali, but taken from the selected line in DataGridView1 rather than
    ''' the last one; with no current row, the access fails and the handler below reports it.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo errore

        Dim i As Integer = 0
        Dim IVA As Integer

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                i = 0
                IVA = Principale.IVA1.Text
            Case Principale.IVA2.Text
                i = 1
                IVA = Principale.IVA2.Text
            Case Principale.IVA3.Text
                i = 2
                IVA = Principale.IVA3.Text
            Case Principale.IVA4.Text
                i = 3
                IVA = Principale.IVA4.Text
        End Select

        DataGridView2.Rows(i).Cells(0).Value = (DataGridView2.Rows(i).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(i).Cells(2).Value = DataGridView2.Rows(i).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows(i).Cells(3).Value = (DataGridView2.Rows(i).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Adds a row and fills it from the entry fields. The row is added before any parsing and is
    ''' removed again if a later step fails.
    ''' </summary>
    Private Sub inserisciriga()
        ' Any failure from here on, including non-numeric text in TextBox14, jumps to the handler,
        ' which takes the new row back out.
        On Error GoTo errore

        ' The flag is set only after Rows.Add succeeds, so the handler never removes a row that
        ' this call did not add.
        Dim rigaaggiunta As Boolean = False
        DataGridView1.Rows.Add(1)
        rigaaggiunta = True

        Dim a As Object
        ' Text with exactly one comma is kept as typed; otherwise ",00" is appended to the rounded
        ' value. For example, "12" is stored as "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            a = ""
        Else
            a = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text 'Tipo
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text 'QUANTITA
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text 'UM
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text 'Descrizione
        Dim PREZZOINSERITO As Double
        Double.TryParse(TextBox12.Text, PREZZOINSERITO)
        ' Cell 4 keeps the price rounded to 2 decimals, and cell 9 keeps it rounded to 3, both
        ' away from zero. For example, 2,125 gives 2,13 in cell 4 and 2,125 in cell 9.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(PREZZOINSERITO, 2, MidpointRounding.AwayFromZero).ToString & a 'Prezzo

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(PREZZOINSERITO, 3, MidpointRounding.AwayFromZero).ToString & a 'Prezzo MODULARE

        ' A rate of "0" stores a numeric 0 in cell 6, sets ARTIVA to 1 and disables ComboBox6. Any
        ' other rate is stored as the ComboBox3 text.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1

            ComboBox6.Enabled = False
        Else : DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text 'Iva
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            a = ""
        Else
            a = ",00"
        End If

        ' 1 * TextBox14.Text converts the text to a number, which throws on empty text; the same
        ' suffix rule then applies, so "3" becomes "3,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & a 'Quantita Netta

        'aggiornamento di Totale Articolo
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim PREZZONETTO As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' The branch depends on whether the cell 7 amount is nonzero, and the two branches handle
        ' that amount differently.
        If CDbl(TextBox14.Text) <> 0 Then

            Dim Prezzo As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value 'lordo
            Dim QuantitaNetta As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'netta
            Dim Quantita As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value 'lorda
            Dim IVA As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

            Dim TOTALIVA As Double = Math.Round((Prezzo * Quantita) - QuantitaNetta, 2, MidpointRounding.AwayFromZero) 'TOTALE al netto di doppio sconto
            Dim TOTALEtassato As Double = Math.Round(TOTALIVA * IVA / 100, 2, MidpointRounding.AwayFromZero) 'IVA del Netto

            ' VAT is charged on each unit price less its share of cell 7, then the whole cell 7
            ' amount is taken off the total once. Example: price 10, quantity 2, cell 7 = 4, VAT
            ' 22 gives (10 + 8 × 0,22) × 2 − 4 = 19,52.
            Dim NUMPREZ As Object = Math.Round(((Prezzo + ((Prezzo - (QuantitaNetta / Quantita)) * IVA) / 100) * Quantita) - QuantitaNetta, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = NUMPREZ 'Totale Articolo

        Else
            Double.TryParse(TextBox12.Text, PREZZOINSERITO)
            PREZZOINSERITO = Math.Round(PREZZOINSERITO, 3, MidpointRounding.AwayFromZero)
            ' Here cell 7 is taken off each unit after VAT is added to the full price, and the
            ' result is multiplied by the quantity. Example: price 10, VAT 22, cell 7 = 0,
            ' quantity 2 gives round(10 + 2,2 - 0) * 2 = 24,40.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(PREZZOINSERITO + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero) 'Totale Articolo


        End If
errore:
        If Err.Number <> 0 Then
            ' Rows are only appended, so the last row is the one added at the start of this call.
            If rigaaggiunta Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
        End If
    End Sub


    ''' <summary>
    ''' Empties the entry fields for the next line; the unit combo ComboBox5 keeps its value.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = "" 'Quantita
        TextBox11.Text = "" 'Descrizione
        TextBox12.Text = "" 'Prezzo
        TextBox14.Text = "" 'Quantita Netta
        ComboBox2.Text = "" 'Tipo
        ComboBox3.Text = "" 'Iva
    End Sub

    ''' <summary>
    ''' Copies the clicked line back into the entry fields and shows Button10. The price comes from
    ''' cell 9, the 3-decimal copy, not the rounded cell 4.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount = 0 Then Exit Sub

        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString 'Tipo (Sconto, Maggiorazione)
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString 'Quantita
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString 'U.M.
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString 'Descrizione
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString 'Prezzo MODULARE
        ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString 'Iva
        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString 'Quantita Netta

        Button10.Visible = True
    End Sub

    ''' <summary>
    ''' A right-click on a non-empty grid deletes the current line after confirmation. The line's
    ''' amounts are subtracted from the totals before the row is removed, because those subtractions
    ''' read the row.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errore

        'Se clicco con il Tasto DESTRO (fanne richiesta) del Mouse cancello la voce
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then

            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(3).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                Dim i As Integer = 0
                Dim IVA As Integer
                ' The total row is chosen from the line's own stored rate in cell 6, not from
                ' ComboBox3, so it matches the row that received the amounts. An unmatched rate
                ' falls to row 0.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        i = 0
                        IVA = Principale.IVA1.Text
                    Case Principale.IVA2.Text
                        i = 1
                        IVA = Principale.IVA2.Text
                    Case Principale.IVA3.Text
                        i = 2
                        IVA = Principale.IVA3.Text
                    Case Principale.IVA4.Text
                        i = 3
                        IVA = Principale.IVA4.Text
                End Select
                ' Each subtraction is rounded to 2 decimals, so repeated deletions do not leave
                ' floating-point residue in the totals.
                DataGridView2.Rows(i).Cells(0).Value = Math.Round(DataGridView2.Rows(i).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(i).Cells(2).Value = Math.Round(DataGridView2.Rows(i).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(i).Cells(3).Value = Math.Round(DataGridView2.Rows(i).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' Once the last line is gone, all totals are reset to the text "0,00" instead of
                ' the subtracted values, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For i = 0 To 3
                        DataGridView2.Rows(i).Cells(0).Value = "0,00"
                        DataGridView2.Rows(i).Cells(2).Value = "0,00"
                        DataGridView2.Rows(i).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If

            ' Button10 is hidden on any right-click, even when the deletion is declined.
            Button10.Visible = False
        End If

        ' This runs on every mouse down, whatever the button, while sistemadecimaliMOD runs only
        ' when lines remain.
        controlloartiva()

        If DataGridView1.Rows.Count > 0 Then sistemadecimaliMOD()
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        Else
        End If
    End Sub

End Class
