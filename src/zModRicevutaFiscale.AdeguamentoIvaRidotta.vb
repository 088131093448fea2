' Switches each line in DataGridView1 whose percentage rate is strictly between 9 and 20 to the
' rate held in FIVA3. It then recomputes that line's gross amount and keeps the totals in
' DataGridView2 row 2 and DataGridView3 row 0 in step. For each matching line, the old amounts are
' first taken out of those totals, the gross is recalculated, and the amounts are added back, so
' the totals move only by the change in gross. The line's amounts and all totals are then
' rewritten as text with a comma and two decimals. Any runtime error ends the pass, is shown to
' the user and is appended to Error.log.
Imports System.IO

Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private Sub MODrighe2()
        ' Any failure jumps to errore. Rows already handled keep their new rate and amounts, and
        ' the remaining rows are not visited.
        On Error GoTo errore

        If DataGridView1.RowCount > 0 Then
            For idx As Integer = 0 To DataGridView1.RowCount - 1
                ' Cell 6 holds the rate, and comparing it with numbers converts it, so only rates
                ' above 9 and below 20 are changed: 10 qualifies, while 9 and 20 do not.
                If DataGridView1.Rows(idx).Cells(6).Value.ToString > 9 And DataGridView1.Rows(idx).Cells(6).Value.ToString < 20 Then
                    Dim Sp As Object
                    Dim FIVA As Integer
                    Dim TOTivaI As Double
                    Dim Mposizione As Integer = 0
                    Dim TOTLOR As Object
                    Dim prezzonettor As Double
                    Dim totriga1l As Double
                    Dim totriga1n As Double
                    Dim TXTOT As String
                    Dim Mvar2 As String

                    ' Index 2 of DataGridView2 is the totals row this method adjusts, whatever
                    ' rate the line had before.
                    Mposizione = 2
                    FIVA = FIVA3
                    ' Cells 5, 7 and 8 of the line are removed from the totals before the rate
                    ' changes and added back once the gross is recomputed. Cells 5 and 7 are not
                    ' changed in between, so only the change in cell 8 reaches the totals.
                    DataGridView2.Rows(Mposizione).Cells(0).Value = Math.Round(DataGridView2.Rows(Mposizione).Cells(0).Value - DataGridView1.Rows(idx).Cells(5).Value, 2, System.MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(Mposizione).Cells(2).Value = Math.Round(DataGridView2.Rows(Mposizione).Cells(2).Value - DataGridView1.Rows(idx).Cells(7).Value, 2, System.MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(Mposizione).Cells(3).Value = Math.Round(DataGridView2.Rows(Mposizione).Cells(3).Value - DataGridView1.Rows(idx).Cells(8).Value, 2, System.MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(idx).Cells(7).Value, 2, System.MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(idx).Cells(8).Value, 2, System.MidpointRounding.AwayFromZero)

                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        Sp = ""
                    Else
                        Sp = ",00"
                    End If

                    ' The new rate must be stored before the gross is recomputed, because the
                    ' branch without a discount reads it from cell 6.
                    DataGridView1.Rows(idx).Cells(6).Value = FIVA3

                    Dim fiv1 As Integer
                    Dim totriga11S As Double
                    '@@AZZERAMENTO SCONTI
                    If DataGridView1.Rows(idx).Cells(7).Value <> 0 Then
                        ' With a discount in cell 7, the tax is charged on the unit price less the
                        ' discount spread over the quantity in cell 1: ((net + (net -
                        ' discount/qty) * rate/100) * qty) - discount. Example at rate 10 with net
                        ' 10, qty 2 and discount 4: (10 + 8 * 0.1) * 2 - 4 = 17.6, which is the
                        ' discounted net of 16 plus 1.6 tax.
                        prezzonettor = DataGridView1.Rows(idx).Cells(4).Value
                        totriga1n = DataGridView1.Rows(idx).Cells(7).Value
                        totriga1l = DataGridView1.Rows(idx).Cells(1).Value
                        fiv1 = FIVA3
                        totriga11S = Math.Round(prezzonettor * totriga1l - totriga1n, 2, System.MidpointRounding.AwayFromZero)
                        TOTivaI = Math.Round(((totriga11S * fiv1) / 100), 2, System.MidpointRounding.AwayFromZero)
                        TOTLOR = Math.Round(((prezzonettor + (prezzonettor - (totriga1n / totriga1l)) * fiv1 / 100) * totriga1l) - totriga1n, 2, System.MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(idx).Cells(8).Value = TOTLOR
                    Else
                        ' Without a discount, the unit gross is rounded to cents before it is
                        ' multiplied by the quantity, and the product is rounded to cents again.
                        ' Example at a 20 rate: net 10 and qty 3 give 12.00 * 3 = 36.
                        DataGridView1.Rows(idx).Cells(8).Value = Math.Round(Math.Round((DataGridView1.Rows(idx).Cells(4).Value + (DataGridView1.Rows(idx).Cells(4).Value * (DataGridView1.Rows(idx).Cells(6).Value / 100))) - DataGridView1.Rows(idx).Cells(7).Value, 2, System.MidpointRounding.AwayFromZero) * DataGridView1.Rows(idx).Cells(1).Value, 2, System.MidpointRounding.AwayFromZero)
                    End If

                    ' The recomputed values go back into the same totals, so after both steps each
                    ' total differs from before only by the new gross minus the old.
                    DataGridView2.Rows(Mposizione).Cells(0).Value = (DataGridView2.Rows(Mposizione).Cells(0).Value + DataGridView1.Rows(idx).Cells(5).Value) * 1
                    DataGridView2.Rows(Mposizione).Cells(2).Value = DataGridView2.Rows(Mposizione).Cells(2).Value + (DataGridView1.Rows(idx).Cells(7).Value * 1)
                    DataGridView2.Rows(Mposizione).Cells(3).Value = (DataGridView2.Rows(Mposizione).Cells(3).Value + DataGridView1.Rows(idx).Cells(8).Value) * 1
                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(idx).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(idx).Cells(8).Value * 1)
                    Sp = ""
                    ' Each amount is turned into text and padded to two decimals after the comma:
                    ' "12" becomes "12,00", "12,5" becomes "12,50", "12," becomes "12,00", and
                    ' "12,34" stays as it is. The test relies on the conversion to text writing a
                    ' comma as the decimal separator.
                    Mvar2 = DataGridView1.Rows(idx).Cells(4).Value

                    ' Split gives exactly two parts only when there is a single comma; a value
                    ' with no comma gets ",00" appended.
                    If UBound(Split(Mvar2, ",")) = 1 Then
                        If Mvar2.LastIndexOf(",") = Mvar2.Length - 2 Then
                            Sp = "0"
                        ElseIf Mvar2.LastIndexOf(",") = Mvar2.Length - 1 Then
                            Sp = "00"
                        Else
                            Sp = ""
                        End If
                    Else
                        Sp = ",00"
                    End If

                    ' The cell now holds text, so any later arithmetic on it converts the string
                    ' back to a number.
                    DataGridView1.Rows(idx).Cells(4).Value = Mvar2 & Sp
                    Mvar2 = DataGridView1.Rows(idx).Cells(5).Value
                    Sp = ""

                    If UBound(Split(Mvar2, ",")) = 1 Then
                        If Mvar2.LastIndexOf(",") = Mvar2.Length - 2 Then
                            Sp = "0"
                        ElseIf Mvar2.LastIndexOf(",") = Mvar2.Length - 1 Then
                            Sp = "00"
                        Else
                            Sp = ""
                        End If
                    Else
                        Sp = ",00"
                    End If

                    DataGridView1.Rows(idx).Cells(5).Value = Mvar2 & Sp
                    Mvar2 = DataGridView1.Rows(idx).Cells(7).Value
                    Sp = ""

                    If UBound(Split(Mvar2, ",")) = 1 Then
                        If Mvar2.LastIndexOf(",") = Mvar2.Length - 2 Then
                            Sp = "0"
                        ElseIf Mvar2.LastIndexOf(",") = Mvar2.Length - 1 Then
                            Sp = "00"
                        Else
                            Sp = ""
                        End If
                    Else
                        Sp = ",00"
                    End If

                    DataGridView1.Rows(idx).Cells(7).Value = Mvar2 & Sp
                    Mvar2 = DataGridView1.Rows(idx).Cells(8).Value
                    Sp = ""

                    If UBound(Split(Mvar2, ",")) = 1 Then
                        If Mvar2.LastIndexOf(",") = Mvar2.Length - 2 Then
                            Sp = "0"
                        ElseIf Mvar2.LastIndexOf(",") = Mvar2.Length - 1 Then
                            Sp = "00"
                        Else
                            Sp = ""
                        End If
                    Else
                        Sp = ",00"
                    End If

                    DataGridView1.Rows(idx).Cells(8).Value = Mvar2 & Sp

                    ' All totals in DataGridView2 rows 0 to 3 are padded the same way, except
                    ' column 1. This runs again after every matching line, but a value that
                    ' already has two decimals gains nothing on later passes.
                    TXTOT = ""
                    For r As Integer = 0 To 3
                        For cl As Integer = 0 To 3
                            If cl <> 1 Then
                                TXTOT = DataGridView2.Rows(r).Cells(cl).Value
                                Sp = ""
                                If UBound(Split(TXTOT, ",")) = 1 Then
                                    If TXTOT.LastIndexOf(",") = TXTOT.Length - 2 Then
                                        Sp = "0"
                                    ElseIf TXTOT.LastIndexOf(",") = TXTOT.Length - 1 Then
                                        Sp = "00"
                                    Else
                                        Sp = ""
                                    End If
                                Else
                                    Sp = ",00"
                                End If
                                DataGridView2.Rows(r).Cells(cl).Value = TXTOT & Sp
                            End If

                        Next
                    Next

                    TXTOT = ""
                    ' The two grand totals in row 0 of DataGridView3 get the same padding.
                    For h As Integer = 0 To 1
                        TXTOT = DataGridView3.Rows(0).Cells(h).Value
                        Sp = ""

                        If UBound(Split(TXTOT, ",")) = 1 Then
                            If TXTOT.LastIndexOf(",") = TXTOT.Length - 2 Then
                                Sp = "0"
                            ElseIf TXTOT.LastIndexOf(",") = TXTOT.Length - 1 Then
                                Sp = "00"
                            Else
                                Sp = ""
                            End If
                        Else
                            Sp = ",00"
                        End If

                        DataGridView3.Rows(0).Cells(h).Value = TXTOT & Sp
                    Next
                End If
            Next
        End If

' The normal path also falls through to this label; Err.Number is 0 then, and the method simply
' exits.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log is kept in the application's startup folder. Each error appends one line
            ' with day/month/year, hour:minute, the error number, Err.Erl, the form name and the
            ' description.
            Dim LogFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(LogFile, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + _
                           "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + _
                           CStr(DateTime.Now.Minute) + " - " + "Error Number: " + CStr(Err.Number) + " " + "Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub

End Class
