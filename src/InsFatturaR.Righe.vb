' Manages the invoice's line items. The input controls are copied into a new row of DataGridView1,
' which stores the line amount and the VAT-inclusive total, and those figures are added into
' per-rate totals in DataGridView2 and overall totals in DataGridView3. The four rows of
' DataGridView2 match, in order, the rates shown in Principale.IVA1 to IVA4, and a rate matching
' none of them is booked to row 0. Clicking a row loads it back into the inputs. Right-clicking
' removes the current row and subtracts its figures, so every addition to the summary grids needs
' a matching subtraction to keep the totals consistent.
Imports MySql.Data.MySqlClient

Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text is stored in column 2 of each line, which the deletion prompt shows as the
    ''' description.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Adds the last row of DataGridView1 into the summary grids, so it must run after
    ''' inserisciriga has filled that row.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo errore

        Dim aliquoter As Integer
        Dim riferimentotabella As Integer = 0
        Dim gg As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

        ' The comparison is between plain strings, so "22" and "22,00" do not match. If nothing
        ' matches, row 0 receives the amounts.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                riferimentotabella = 0
            Case Principale.IVA2.Text
                riferimentotabella = 1
            Case Principale.IVA3.Text
                riferimentotabella = 2
            Case Principale.IVA4.Text
                riferimentotabella = 3
        End Select


        ' Per-rate row: column 0 accumulates the line amount (cell 5), column 2 the discount (cell
        ' 7) and column 3 the VAT-inclusive total (cell 8). Multiplying the grid cell by 1 forces
        ' a numeric value, so + adds instead of joining text.
        DataGridView2.Rows(riferimentotabella).Cells(0).Value = (DataGridView2.Rows(riferimentotabella).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(riferimentotabella).Cells(2).Value = DataGridView2.Rows(riferimentotabella).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(riferimentotabella).Cells(3).Value = (DataGridView2.Rows(riferimentotabella).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' The overall totals keep only the discount and VAT-inclusive sums, with no per-rate
        ' split.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

        Exit Sub
' Any runtime error jumps here. Updates already made to the grids stay in place.
errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line holds day/month/year and hour:minute without zero padding, for example
            ' "5/3/2024 Ora:9:7".
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same accumulation as aggiornatotali, but it reads the selected row (CurrentRow) instead of
    ''' the last one, so it suits a row that was edited rather than appended.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo errore
        Dim aliquoter As Integer
        Dim riferimentotabella As Integer = 0

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                riferimentotabella = 0
                aliquoter = Principale.IVA1.Text
            Case Principale.IVA2.Text
                riferimentotabella = 1
                aliquoter = Principale.IVA2.Text
            Case Principale.IVA3.Text
                riferimentotabella = 2
                aliquoter = Principale.IVA3.Text
            Case Principale.IVA4.Text
                riferimentotabella = 3
                aliquoter = Principale.IVA4.Text
        End Select

        ' CurrentRow must not be Nothing, or the error handler runs before any total changes.
        DataGridView2.Rows(riferimentotabella).Cells(0).Value = (DataGridView2.Rows(riferimentotabella).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(riferimentotabella).Cells(2).Value = DataGridView2.Rows(riferimentotabella).Cells(2).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView2.Rows(riferimentotabella).Cells(3).Value = (DataGridView2.Rows(riferimentotabella).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1
        Exit Sub
errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds a new last row from the input controls and computes its amount (cell 5) and its
    ''' VAT-inclusive total (cell 8). Any conversion error jumps to the handler, and the already
    ''' added row stays in the grid.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errore
        Dim comp As Object
        Dim impframm As Double
        Dim impstamp As Double
        Dim impscont As Double
        DataGridView1.Rows.Add(1)

        ' Exactly one comma gives a UBound of 1 and no suffix. Otherwise ",00" is appended, so
        ' "12" is shown as "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            comp = ""
        Else
            comp = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim valorer As Double
        ' A failed parse leaves valorer at 0, so an empty price becomes "0,00".
        Double.TryParse(TextBox12.Text, valorer)
        ' Column 4 keeps the price at 2 decimals for display and the line amount. Column 9 keeps 3
        ' decimals for the VAT calculation and for reloading into TextBox12.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(valorer, 2, MidpointRounding.AwayFromZero).ToString & comp
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(valorer, 3, MidpointRounding.AwayFromZero).ToString & comp
        ' A rate of "0" stores the number 0 and disables ComboBox6. Other rates are stored as the
        ' combo text.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            comp = ""
        Else
            comp = ",00"
        End If
        ' * binds before &, so the discount text is converted to a number and back to text before
        ' the suffix is added. Non-numeric or empty text raises an error here.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & comp

        ' Line amount = quantity × 2-decimal price. Both cells hold text and are converted
        ' implicitly for the multiplication.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim totimpo As Double
        totimpo = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' With a discount, the total is (price × qty − discount) × (1 + rate/100), rounded once at
        ' the end.
        If CDbl(TextBox14.Text) <> 0 Then
            impstamp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            impframm = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            impscont = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            Dim AliquotaIVA As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            Dim Sottoscont As Double
            Dim SC As Double
            Sottoscont = Math.Round(impstamp * impscont - impframm, 2, MidpointRounding.AwayFromZero)

            SC = Math.Round((Sottoscont * AliquotaIVA / 100), 2, MidpointRounding.AwayFromZero)
            ' Example: price 10, qty 2, discount 4, rate 22. Then 10 − 4/2 = 8, 8 × 0,22 = 1,76,
            ' (10 + 1,76) × 2 − 4 = 19,52, which is the net 16 plus its VAT 3,52.
            Dim IIVA As Object = Math.Round((impstamp + ((impstamp - (impframm / impscont))) * AliquotaIVA / 100) * impscont - impframm, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = IIVA
        Else
            ' Without a discount, the unit price including VAT is rounded to 2 decimals before it
            ' is multiplied by the quantity. For example, 10 at 22% gives 12,20, and 12,20 × 3 =
            ' 36,60. The discount term here is zero.
            Double.TryParse(TextBox12.Text, valorer)
            valorer = Math.Round(valorer, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(valorer + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * (1 + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100), 2, MidpointRounding.AwayFromZero)
        End If
        Exit Sub
errore:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Clears the line inputs. ComboBox5 is left as it is.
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
    ''' A RowCount of zero counts as False. A Nothing in any cell read with .ToString throws, and
    ''' this handler has no error trap.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount Then
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            ' The 3-decimal price from column 9 is reloaded, not the 2-decimal one from column 4.
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            ' Convert.ToString turns a Nothing discount into an empty string instead of throwing.
            TextBox14.Text = Convert.ToString(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value)
            Button10.Visible = True
        End If
    End Sub



    ''' <summary>
    ''' Works on CurrentRow, not on the row under the pointer, because e.Location is never read.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown

        On Error GoTo errore
        ' The bitwise And evaluates both sides. Deletion needs a right click and at least one row.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim riferimentotabella As Integer = 0
                Dim aliquoter As Integer
                ' The rate comes from the row's own column 6, not from ComboBox3, so the
                ' subtraction hits the same per-rate row that the line was added to.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        riferimentotabella = 0
                        aliquoter = Principale.IVA1.Text
                    Case Principale.IVA2.Text
                        riferimentotabella = 1
                        aliquoter = Principale.IVA2.Text
                    Case Principale.IVA3.Text
                        riferimentotabella = 2
                        aliquoter = Principale.IVA3.Text
                    Case Principale.IVA4.Text
                        riferimentotabella = 3
                        aliquoter = Principale.IVA4.Text
                End Select
                'riferimenti  tabella art iva
                'sottrai dalla tabella
                DataGridView2.Rows(riferimentotabella).Cells(0).Value = Math.Round(DataGridView2.Rows(riferimentotabella).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(riferimentotabella).Cells(2).Value = Math.Round(DataGridView2.Rows(riferimentotabella).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(riferimentotabella).Cells(3).Value = Math.Round(DataGridView2.Rows(riferimentotabella).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                ' Unlike the additions, each subtraction is rounded to 2 decimals.
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                ' The totals are reduced before the row is removed, because CurrentRow changes
                ' once the row is gone.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' When the last line is removed, every total is reset to the text "0,00" and
                ' Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    Dim i As Integer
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
            ' Button10, shown by a row click, is hidden again after any right click, whether or
            ' not the deletion was confirmed.
            Button10.Visible = False
        End If
        ' These calls run on every mouse press over the grid, whatever the button.
        ' sistemadecimaliMOD is skipped when the grid is empty.
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If
        Exit Sub


errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

End Class
