' Moves invoice rows from one tax rate to another and keeps the summary grids in step. MODrighe
' walks DataGridView1. For each row whose cell 6 compares greater than FIVA3, it removes that
' row's amounts from DataGridView2 row 3 and from the DataGridView3 totals, sets cell 6 to FIVA4
' and recomputes cell 8, then adds the amounts back. Afterwards it rewrites the amounts as text
' with two digits after a comma. Runtime errors show a message and are appended to Error.log in
' the startup folder, while the TextBox24 and ComboBox2 handlers fill a default value and decide
' whether Button5 is enabled.
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each row, the old cell 5, 7 and 8 values are subtracted before cell 6 and cell 8 change,
    ''' and the new values are added afterwards; dropping either half would count the row twice or
    ''' lose it from the totals.
    ''' </summary>
    Private Sub MODrighe()
        ' Any runtime error jumps straight to Flag1 and abandons the remaining rows. Rows already
        ' processed keep their changes.
        On Error GoTo Flag1
        Dim nfr As Integer = 0
        If DataGridView1.RowCount > 0 Then
            For nfr = 0 To DataGridView1.RowCount - 1
                ' Rows that fail this comparison are left untouched. If no row matches,
                ' DataGridView2 and DataGridView3 are not reformatted either.
                If DataGridView1.Rows(nfr).Cells(6).Value.ToString > FIVA3 Then
                    Dim nfIVA, i3IVA As Integer
                    Dim cst1, cst2, cstTot1, cstTot2 As String
                    Dim xy1, xy6 As String
                    Dim salvP, salvQ, salvIVA As Double
                    Dim a1, a2, A3 As Integer
                    Dim dol As Object
                    Dim newPrz As Object
                    Dim NewAA3 As Double
                    Dim NAKsco As Integer
                    Dim NAKscoV As Double

                    nfIVA = 0
                    ' The bucket index is fixed at 3, so both the removal and the re-addition
                    ' below use DataGridView2 row 3 whatever the row's old rate was.
                    nfIVA = 3
                    i3IVA = FIVA4
                    ' Price and quantity are read first, so a bad value stops the pass before the
                    ' totals change.
                    salvP = CDbl(DataGridView1.Rows(nfr).Cells(4).Value)
                    salvQ = CDbl(DataGridView1.Rows(nfr).Cells(1).Value)
                    ' Each total is rounded to 2 decimals, with halves going away from zero, as it
                    ' is reduced.
                    DataGridView2.Rows(nfIVA).Cells(0).Value = Math.Round((DataGridView2.Rows(nfIVA).Cells(0).Value - DataGridView1.Rows(nfr).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(nfIVA).Cells(2).Value = Math.Round((DataGridView2.Rows(nfIVA).Cells(2).Value - DataGridView1.Rows(nfr).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(nfIVA).Cells(3).Value = Math.Round((DataGridView2.Rows(nfIVA).Cells(3).Value - DataGridView1.Rows(nfr).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(nfr).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(nfr).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then dol = "" Else : dol = ",00"
                    ' The new rate is stored before the recalculation, so the zero-discount branch
                    ' below already multiplies by FIVA4.
                    DataGridView1.Rows(nfr).Cells(6).Value = FIVA4
                    If DataGridView1.Rows(nfr).Cells(7).Value <> 0 Then
                        salvP = DataGridView1.Rows(nfr).Cells(4).Value
                        salvIVA = DataGridView1.Rows(nfr).Cells(7).Value
                        salvQ = DataGridView1.Rows(nfr).Cells(1).Value
                        NAKsco = FIVA4
                        NewAA3 = Math.Round((salvP * salvQ) - salvIVA, 2, MidpointRounding.AwayFromZero)
                        NAKscoV = Math.Round((NewAA3 * NAKsco) / 100, 2, MidpointRounding.AwayFromZero)

                        ' This equals (price × quantity − cell 7) × (1 + rate/100). For example,
                        ' price 10, quantity 2, cell 7 = 4 and rate 22 give ((10 + (10 − 2) ×
                        ' 0,22) × 2) − 4 = 19,52, which is also NewAA3 16 plus NAKscoV 3,52.
                        newPrz = Math.Round((((salvP + ((salvP - ((salvIVA / salvQ)) * NAKsco / 100))) * salvQ) - salvIVA), 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(nfr).Cells(8).Value = newPrz
                    Else
                        ' With no cell 7 amount, the unit price with tax is rounded first and then
                        ' multiplied by quantity. For example, 9,99 at 22 gives 12,19 per unit,
                        ' and 3 units give 36,57.
                        DataGridView1.Rows(nfr).Cells(8).Value = Math.Round(DataGridView1.Rows(nfr).Cells(4).Value + ((DataGridView1.Rows(nfr).Cells(4).Value) * (DataGridView1.Rows(nfr).Cells(6).Value / 100)) - (DataGridView1.Rows(nfr).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(nfr).Cells(1).Value
                    End If

                    DataGridView2.Rows(nfIVA).Cells(0).Value = Math.Round((DataGridView2.Rows(nfIVA).Cells(0).Value + DataGridView1.Rows(nfr).Cells(5).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(nfIVA).Cells(2).Value = Math.Round(DataGridView2.Rows(nfIVA).Cells(2).Value + (DataGridView1.Rows(nfr).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(nfIVA).Cells(3).Value = Math.Round((DataGridView2.Rows(nfIVA).Cells(3).Value + DataGridView1.Rows(nfr).Cells(8).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(nfr).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(nfr).Cells(8).Value * 1), 2, MidpointRounding.AwayFromZero)
                    dol = ""
                    ' The padding rule works on text. With exactly one comma, "12,5" becomes
                    ' "12,50", "12," becomes "12,00" and "12,345" stays unchanged. With no comma,
                    ' or with more than one, ",00" is appended, so "12" becomes "12,00".
                    cst1 = DataGridView1.Rows(nfr).Cells(4).Value
                    If UBound(Split(cst1, ",")) = 1 Then
                        If cst1.LastIndexOf(",") = cst1.Length - 2 Then
                            dol = "0"
                        ElseIf cst1.LastIndexOf(",") = cst1.Length - 1 Then
                            dol = "00"
                        Else
                            dol = ""
                        End If
                    Else
                        dol = ",00"
                    End If
                    DataGridView1.Rows(nfr).Cells(4).Value = cst1 & dol

                    ' Cells 5, 7 and 8 get the same padding. After this they hold strings, and
                    ' later arithmetic on them relies on implicit conversion back to numbers.
                    cst2 = DataGridView1.Rows(nfr).Cells(5).Value
                    dol = ""
                    If UBound(Split(cst2, ",")) = 1 Then
                        If cst2.LastIndexOf(",") = cst2.Length - 2 Then
                            dol = "0"
                        ElseIf cst2.LastIndexOf(",") = cst2.Length - 1 Then
                            dol = "00"
                        Else
                            dol = ""
                        End If
                    Else
                        dol = ",00"
                    End If
                    DataGridView1.Rows(nfr).Cells(5).Value = cst2 & dol

                    cstTot1 = DataGridView1.Rows(nfr).Cells(7).Value
                    dol = ""
                    If UBound(Split(cstTot1, ",")) = 1 Then
                        If cstTot1.LastIndexOf(",") = cstTot1.Length - 2 Then
                            dol = "0"
                        ElseIf cstTot1.LastIndexOf(",") = cstTot1.Length - 1 Then
                            dol = "00"
                        Else
                            dol = ""
                        End If
                    Else
                        dol = ",00"
                    End If
                    DataGridView1.Rows(nfr).Cells(7).Value = cstTot1 & dol

                    cstTot2 = DataGridView1.Rows(nfr).Cells(8).Value
                    dol = ""
                    If UBound(Split(cstTot2, ",")) = 1 Then
                        If cstTot2.LastIndexOf(",") = cstTot2.Length - 2 Then
                            dol = "0"
                        ElseIf cstTot2.LastIndexOf(",") = cstTot2.Length - 1 Then
                            dol = "00"
                        Else
                            dol = ""
                        End If
                    Else
                        dol = ",00"
                    End If
                    DataGridView1.Rows(nfr).Cells(8).Value = cstTot2 & dol

                    'DataGridView2
                    xy1 = ""
                    ' All four DataGridView2 rows are padded, not only row 3. Column 1 is skipped.
                    For a1 = 0 To 3
                        For a2 = 0 To 3
                            If a2 <> 1 Then
                                xy1 = DataGridView2.Rows(a1).Cells(a2).Value

                                dol = ""
                                If UBound(Split(xy1, ",")) = 1 Then
                                    If xy1.LastIndexOf(",") = xy1.Length - 2 Then
                                        dol = "0"
                                    ElseIf xy1.LastIndexOf(",") = xy1.Length - 1 Then
                                        dol = "00"
                                    Else
                                        dol = ""
                                    End If
                                Else
                                    dol = ",00"
                                End If
                                DataGridView2.Rows(a1).Cells(a2).Value = xy1 & dol

                            End If
                        Next
                    Next

                    xy6 = ""
                    ' DataGridView3 has a single totals row, and only its columns 0 and 1 are
                    ' padded.
                    For A3 = 0 To 1
                        xy6 = DataGridView3.Rows(0).Cells(A3).Value

                        dol = ""
                        If UBound(Split(xy6, ",")) = 1 Then
                            If xy6.LastIndexOf(",") = xy6.Length - 2 Then
                                dol = "0"
                            ElseIf xy6.LastIndexOf(",") = xy6.Length - 1 Then
                                dol = "00"
                            Else
                                dol = ""
                            End If
                        Else
                            dol = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(A3).Value = xy6 & dol

                    Next
                End If
            Next
        End If

Flag1:
        ' A normal run also falls through to Flag1, but Err.Number is 0 then, so nothing is
        ' reported.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim NomeFileErrore As String = Application.StartupPath & "\Error.log"
            ' Each entry is appended as one line holding day/month/year, hour:minute, the error
            ' number, Err.Erl, the form name and the description.
            System.IO.File.AppendAllText(NomeFileErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub TextBox24_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox24.KeyPress

    End Sub

    Private Sub TextBox24_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox24.Leave
        ' TrimEnd removes only spaces, so a field holding only spaces counts as empty and takes
        ' TextBox1's text when focus leaves it.
        If TextBox24.Text.TrimEnd(" "c) = "" Then
            TextBox24.Text = TextBox1.Text
        End If
    End Sub

    Private Sub TextBox24_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox24.TextChanged

    End Sub

    Private Sub ComboBox2_KeyPress1(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Marking every key as handled blocks typing, so ComboBox2 changes only by choosing an
        ' item from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' If TextBox14, TextBox12 or TextBox10 does not convert to a number, the failing
        ' assignment is skipped and tAm or tIVA stays 0. The emptiness and IsNumeric checks below
        ' then decide the outcome.
        On Error Resume Next
        Dim tAm, tIVA As Double
        tAm = TextBox14.Text
        ' For example, TextBox12 "10" and TextBox10 "2" give a tIVA of 20, so a TextBox14 value of
        ' "25" leaves Button5 disabled.
        tIVA = TextBox12.Text * TextBox10.Text
        ' Button5 is enabled only when all six fields are non-empty, TextBox14 is numeric and not
        ' greater than TextBox12 times TextBox10, or that product is negative. This check runs only when ComboBox2's
        ' selection changes.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And IsNumeric(TextBox14.Text) And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (Not tAm > tIVA Or tIVA < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub


End Class
