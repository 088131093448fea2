' Moves invoice lines in DataGridView1 onto the VAT rate typed in the IVA4 field of the Principale
' form, when the line's own rate is greater than that form's IVA3 field. MODrighe takes each such
' line out of row 3 of DataGridView2 and out of the totals row of DataGridView3. It then rewrites
' the line's rate, recomputes its cell 8 amount and adds the line back. Finally it rewrites the
' touched numbers as comma-decimal text padded to two decimals. Both rate fields must hold numeric
' text. The other handlers only adjust the UI.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in place on the three grids. For each matching row the order is: remove from totals,
    ''' change rate and amount, add to totals, then reformat. Each step reads the values left by the
    ''' step before it.
    ''' </summary>
    Private Sub MODrighe()
        ' Any runtime error, such as an empty or non-numeric cell, jumps to errore and skips every
        ' remaining row. Edits already made to the grids, even partway through the current row,
        ' stay as they are.
        On Error GoTo errore
        If DataGridView1.RowCount > 0 Then
            For i = 0 To DataGridView1.RowCount - 1
                ' The line's rate and IVA3.Text are compared as numbers. Only lines
                ' that pass move to the IVA4 rate.
                If CDbl(DataGridView1.Rows(i).Cells(6).Value.ToString) > CDbl(My.Forms.Principale.IVA3.Text) Then
                    Dim se3 As Integer
                    Dim k As Integer = 0
                    ' Row 3 of DataGridView2 is the only summary row touched, for both removal and
                    ' re-adding, whatever rate the line had before.
                    k = 3
                    Dim se4 As Integer = My.Forms.Principale.IVA4.Text
                    Dim sommatoria As Object
                    Dim sp5 As Double
                    Dim sp6 As Object
                    Dim prz1 As Double
                    Dim si5 As Double
                    Dim t11 As Double
                    Dim sp7 As Double
                    'NUOVO
                    DataGridView2.Rows(k).Cells(0).Value = Math.Round((DataGridView2.Rows(k).Cells(0).Value - DataGridView1.Rows(i).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(2).Value = Math.Round((DataGridView2.Rows(k).Cells(2).Value - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(3).Value = Math.Round((DataGridView2.Rows(k).Cells(3).Value - DataGridView1.Rows(i).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(i).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                    'FINE
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        sommatoria = ""
                    Else
                        sommatoria = ",00"
                    End If
                    ' The rate cell receives the IVA4 text as is. The Else branch below reads the
                    ' rate back from this cell, so this assignment must come before the
                    ' recalculation.
                    DataGridView1.Rows(i).Cells(6).Value = My.Forms.Principale.IVA4.Text
                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                        prz1 = DataGridView1.Rows(i).Cells(4).Value
                        sp7 = DataGridView1.Rows(i).Cells(7).Value
                        t11 = DataGridView1.Rows(i).Cells(1).Value
                        ' se3 is declared Integer, so the IVA4 text is converted to a whole number
                        ' before it enters the formula.
                        se3 = My.Forms.Principale.IVA4.Text
                        sp5 = (Math.Round(((prz1 * t11) - sp7), 2, MidpointRounding.AwayFromZero))
                        si5 = (Math.Round((((sp5) * se3) / 100), 2, MidpointRounding.AwayFromZero))
                        ' Cell 7 is spread over the quantity and taken off the unit price. The tax
                        ' is computed on that reduced price and added to the full unit price. The
                        ' result is multiplied by the quantity and cell 7 is subtracted once.
                        ' Example with cell 4 = 10, cell 7 = 2, cell 1 = 2 and rate 22: 2/2 = 1,
                        ' (10 - 1) × 22/100 = 1.98, 10 + 1.98 = 11.98, × 2 = 23.96, minus 2 =
                        ' 21.96.
                        sp6 = Math.Round((((prz1 + (prz1 - ((sp7 / t11))) * se3 / 100)) * t11) - sp7, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(i).Cells(8).Value = sp6
                    Else
                        ' When cell 7 is zero, the unit price plus tax at the new rate is rounded
                        ' to two decimals first and then multiplied by cell 1, so the product
                        ' itself is not rounded. Example with cell 4 = 10, rate 22 and cell 1 = 3:
                        ' 10 + 2.2 = 12.2, × 3 = 36.6.
                        DataGridView1.Rows(i).Cells(8).Value = Math.Round(((DataGridView1.Rows(i).Cells(4).Value + DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100)) - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                    End If
                    ' Re-adds the same three values that were subtracted above, now carrying the
                    ' recomputed cell 8. Unlike the subtraction, these sums are not rounded.
                    DataGridView2.Rows(k).Cells(0).Value = (DataGridView2.Rows(k).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
                    DataGridView2.Rows(k).Cells(2).Value = DataGridView2.Rows(k).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView2.Rows(k).Cells(3).Value = (DataGridView2.Rows(k).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1
                    'SOMMO TOTALE
                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)
                    'SOSTITUISCI , con ,00
                    'COD
                    sommatoria = ""
                    ' Each amount is padded as text to two decimals with a comma separator. One
                    ' comma with one digit after it turns "12,5" into "12,50". A trailing comma
                    ' turns "12," into "12,00". No comma, or more than one, appends ",00", so "12"
                    ' becomes "12,00". Two or more digits after a single comma are left unchanged.
                    Dim cod As String = DataGridView1.Rows(i).Cells(4).Value
                    If UBound(Split(cod, ",")) = 1 Then
                        If cod.LastIndexOf(",") = cod.Length - 2 Then
                            sommatoria = "0"
                        ElseIf cod.LastIndexOf(",") = cod.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(4).Value = cod & sommatoria
                    'QTA
                    Dim qta As String = DataGridView1.Rows(i).Cells(5).Value
                    sommatoria = ""
                    If UBound(Split(qta, ",")) = 1 Then
                        If qta.LastIndexOf(",") = qta.Length - 2 Then
                            sommatoria = "0"
                        ElseIf qta.LastIndexOf(",") = qta.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(5).Value = qta & sommatoria
                    'PREZZO IVATO
                    Dim prezzo As String = DataGridView1.Rows(i).Cells(7).Value
                    sommatoria = ""
                    If UBound(Split(prezzo, ",")) = 1 Then
                        If prezzo.LastIndexOf(",") = prezzo.Length - 2 Then
                            sommatoria = "0"
                        ElseIf prezzo.LastIndexOf(",") = prezzo.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(7).Value = prezzo & sommatoria
                    'SCONTO
                    Dim sconto As String = DataGridView1.Rows(i).Cells(8).Value
                    sommatoria = ""
                    If UBound(Split(sconto, ",")) = 1 Then
                        If sconto.LastIndexOf(",") = sconto.Length - 2 Then
                            sommatoria = "0"
                        ElseIf sconto.LastIndexOf(",") = sconto.Length - 1 Then
                            sommatoria = "00"
                        Else
                            sommatoria = ""
                        End If
                    Else
                        sommatoria = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(8).Value = sconto & sommatoria
                    Dim valore As String = ""
                    'SOMMATORIA
                    For e = 0 To 3
                        For f = 0 To 3
                            If f <> 1 Then
                                valore = DataGridView2.Rows(e).Cells(f).Value
                                sommatoria = ""
                                If UBound(Split(valore, ",")) = 1 Then
                                    If valore.LastIndexOf(",") = valore.Length - 2 Then
                                        sommatoria = "0"
                                    ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                                        sommatoria = "00"
                                    Else
                                        sommatoria = ""
                                    End If
                                Else
                                    sommatoria = ",00"
                                End If
                                DataGridView2.Rows(e).Cells(f).Value = valore & sommatoria
                            End If
                        Next
                    Next
                    valore = ""
                    'TOTALI
                    For con = 0 To 1
                        valore = DataGridView3.Rows(0).Cells(con).Value
                        sommatoria = ""
                        If UBound(Split(valore, ",")) = 1 Then
                            If valore.LastIndexOf(",") = valore.Length - 2 Then
                                sommatoria = "0"
                            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                                sommatoria = "00"
                            Else
                                sommatoria = ""
                            End If
                        Else
                            sommatoria = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(con).Value = valore & sommatoria
                    Next
                End If
            Next
        End If
errore:
        ' The label is also reached when the loop ends normally. In that case Err.Number is zero,
        ' and nothing is shown or logged.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the startup folder. The line holds
            ' day/month/year, hour:minute, the error number, Erl and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        ' Clicking an empty grid only shows a hint about adding rows through the input fields and
        ' the "inserisci riga" button. Clicks on a filled grid do nothing here.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub


    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ' DateTimePicker2 is usable only while CheckBox3 is ticked.
        If CheckBox3.Checked = True Then
            DateTimePicker2.Enabled = True
        Else
            DateTimePicker2.Enabled = False
        End If
    End Sub

    Private Sub TextBox24_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox24.TextChanged

    End Sub
End Class
