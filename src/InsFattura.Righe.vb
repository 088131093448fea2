' Manages the line items of an invoice form. inserisciriga turns the input boxes into a new
' DataGridView1 row holding quantity, price, VAT rate, a TextBox14 amount and a computed total.
' The aggiornatotali routines add one row's figures into the per-rate summary in DataGridView2 and
' the grand totals in DataGridView3, which are running sums. A right-click subtracts the current
' row's figures from those summaries and then deletes it, while a left click loads a row back into
' the inputs. Errors are shown in a message box and appended to Error.log in the application
' folder.
Imports MySql.Data.MySqlClient

Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text becomes cell 2 of a new row, which the delete prompt shows as the description.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Adds the last DataGridView1 row into the summaries, so it only reflects a row that
    ''' inserisciriga has just appended; running it twice for the same row counts that row twice.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo Gestione_Errore
        '''aggiorno tabelle riepilogo

        'AGGIORNO ORGANIZZAZIONE IVA

        Dim IVAART As Integer
        Dim riga As Integer = 0

        IVAART = CInt(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value)


        ' ComboBox3 is matched against the four rate texts on Principale to pick summary row 0 to
        ' 3; a rate that matches none of them leaves riga at 0, so its figures go into the first
        ' rate's row.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                riga = 0
            Case Principale.IVA2.Text
                riga = 1
            Case Principale.IVA3.Text
                riga = 2
            Case Principale.IVA4.Text
                riga = 3
        End Select

        ' Cell 0 of the rate row gathers quantity times price (cell 5), cell 2 the TextBox14
        ' amounts (cell 7) and cell 3 the line totals (cell 8); DataGridView3 sums cells 7 and 8
        ' across all rates.
        DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(riga).Cells(2).Value = (DataGridView2.Rows(riga).Cells(2).Value) + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(riga).Cells(3).Value = ((DataGridView2.Rows(riga).Cells(3).Value) + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)


' The code falls through to this label when nothing failed; Err.Number is then 0 and nothing
' happens. Each log line holds day/month/year, hour:minute, the error number, Err.Erl and the
' description.
Gestione_Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(percorso, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        Else
        End If
    End Sub
    ''' <summary>
    ''' Same accumulation as aggiornatotali, but from DataGridView1's current row instead of the
    ''' last one; if that row's earlier figures are still in the summaries, they end up counted
    ''' twice.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo Gestione_Errore
        '''aggiorno tabelle riepilogo

        'AGGIORNO ORGANIZZAZIONE IVA
        Dim IVAART As Integer
        Dim riga As Integer = 0

        ' The summary row comes from ComboBox3, not from the row's cell 6, so the box must show
        ' the same rate as the row being added.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                riga = 0
                IVAART = Principale.IVA1.Text
            Case Principale.IVA2.Text
                riga = 1
                IVAART = Principale.IVA2.Text
            Case Principale.IVA3.Text
                riga = 2
                IVAART = Principale.IVA3.Text
            Case Principale.IVA4.Text
                riga = 3
                IVAART = Principale.IVA4.Text
        End Select

        DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(riga).Cells(2).Value = (DataGridView2.Rows(riga).Cells(2).Value) + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView2.Rows(riga).Cells(3).Value = ((DataGridView2.Rows(riga).Cells(3).Value) + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)


Gestione_Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(percorso, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        Else
        End If
    End Sub

    ''' <summary>
    ''' Appends one row from the input boxes and leaves the summary grids untouched; aggiornatotali
    ''' later finds this row as the last one.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo Gestione_Errore
        Dim testodecimali As Object
        ' The row is added before any cell is filled, so an error in a later step takes it out
        ' again at Gestione_Errore.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        ' Splitting on commas gives UBound 1 only for exactly one comma, so "12,5" is kept as
        ' typed, while "12" gets ",00" appended and becomes "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then testodecimali = "" Else testodecimali = ",00"

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim stringtodouble As Double
        Double.TryParse(TextBox12.Text, stringtodouble)
        ' Cell 4 holds the price rounded to 2 decimals, used for the line amount, and cell 9 the
        ' price rounded to 3 decimals, used for the total and reloaded into TextBox12 by
        ' CellClick.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = (Math.Round(stringtodouble, 2, MidpointRounding.AwayFromZero).ToString) & testodecimali
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = (Math.Round(stringtodouble, 3, MidpointRounding.AwayFromZero).ToString) & testodecimali
        ' A rate of "0" or non-numeric text stores 0 in cell 6, sets ARTIVA to 1 and disables
        ' ComboBox6.
        If ComboBox3.Text = "0" Or IsNumeric(ComboBox3.Text) = False Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        ' testodecimali is recomputed here for TextBox14.
        If UBound(Split(TextBox14.Text, ",")) = 1 Then testodecimali = "" Else testodecimali = ",00"
        ' Multiplying by 1.0 converts the text to a number, so an empty or non-numeric TextBox14
        ' raises an error here and the new row is removed by the handler.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1.0 * TextBox14.Text) & testodecimali

        ' Cell 5 is quantity (cell 1) times the 2-decimal price (cell 4), for example 3 × 10,00 =
        ' 30.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim COSTOART As Double
        COSTOART = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value


        ' Any nonzero discount, including one below 1 such as "0,50", takes this branch; the else
        ' branch handles a zero discount.
        If (CDbl(TextBox14.Text) <> 0) Then
            ' The per-unit price is read from the 3-decimal cell 9.
            Dim PUNART As Double = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value)
            Dim IMPFORNITORE As Double = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
            Dim QUANT As Double = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value)

            Dim IVAART As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            Dim MOLTIPLICATORE As Double = Math.Round(((PUNART * QUANT) - IMPFORNITORE), 2, MidpointRounding.AwayFromZero)
            Dim IVATOTALE As Double = Math.Round((((MOLTIPLICATORE) * IVAART) / 100), 2, MidpointRounding.AwayFromZero)
            ' This equals (PUNART − IMPFORNITORE/QUANT) × (1 + IVAART/100) × QUANT, the reduced
            ' net amount plus VAT on it: price 10, quantity 2, amount 4 and rate 22 give (10 − 2)
            ' × 1,22 × 2 = 19,52.
            Dim TOTALE = Math.Round(((PUNART + ((PUNART - (IMPFORNITORE / QUANT)) * IVAART) / 100) * QUANT) - IMPFORNITORE, 2, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = TOTALE
        Else
            Dim PUNART As Double
            Double.TryParse(TextBox12.Text, PUNART)
            PUNART = Math.Round(PUNART, 3, MidpointRounding.AwayFromZero)
            ' The per-unit gross is rounded to 2 decimals before it is multiplied by the quantity,
            ' and the product is rounded again: price 10, rate 22 and quantity 3 give 12,20 × 3 =
            ' 36,60.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round((PUNART + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

Gestione_Errore:
        If Err.Number <> 0 Then
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(percorso, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        Else
        End If
    End Sub
    ''' <summary>
    ''' Clears the line inputs for the next entry; ComboBox5 keeps its text.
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
    ''' Copies the clicked row back into the inputs and shows Button10; TextBox12 receives the
    ''' 3-decimal price from cell 9, not the 2-decimal cell 4.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        'esempio carica nelle textbox
        If DataGridView1.RowCount = 0 Then
        Else
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
            Button10.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Runs for every mouse button. A right-click with rows present offers to delete the current
    ''' row, and after any press controlloartiva runs, followed by sistemadecimaliMOD while rows
    ''' remain.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo Gestione_Errore
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Dim RISPOSTA As Integer = MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, vbYesNo)
            If RISPOSTA = vbYes Then
                Dim ARTIVA As Integer
                Dim riga As Integer = 0

                ' The summary row is picked from the rate stored in the row's cell 6, and no match
                ' leaves riga at 0, as on the insert side. This local ARTIVA hides the ARTIVA that
                ' inserisciriga sets, so that one is not changed here.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        riga = 0
                        ARTIVA = Principale.IVA1.Text
                    Case Principale.IVA2.Text
                        riga = 1
                        ARTIVA = Principale.IVA2.Text
                    Case Principale.IVA3.Text
                        riga = 2
                        ARTIVA = Principale.IVA3.Text
                    Case Principale.IVA4.Text
                        riga = 3
                        ARTIVA = Principale.IVA4.Text
                End Select

                ' Undoes what aggiornatotali added for this row, rounding each result to 2
                ' decimals so that small binary remainders do not build up.
                DataGridView2.Rows(riga).Cells(0).Value = Math.Round(DataGridView2.Rows(riga).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(riga).Cells(2).Value = Math.Round(DataGridView2.Rows(riga).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(riga).Cells(3).Value = Math.Round(DataGridView2.Rows(riga).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                ' The figures are subtracted before RemoveAt because afterwards CurrentRow refers
                ' to another row or to none.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' With no rows left, all four rate rows and DataGridView3 are reset to the string
                ' "0,00" and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For g = 0 To 3 Step 1
                        DataGridView2.Rows(g).Cells(0).Value = "0,00"
                        DataGridView2.Rows(g).Cells(2).Value = "0,00"
                        DataGridView2.Rows(g).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled() = False
                End If
            End If
            ' Button10 is hidden after any right-click on a non-empty grid, whether or not the
            ' deletion was confirmed.
            Button10.Visible = False

        End If
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then sistemadecimaliMOD()

Gestione_Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(percorso, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf))
        Else
        End If
    End Sub

End Class
