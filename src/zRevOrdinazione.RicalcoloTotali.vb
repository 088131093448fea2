' Recomputes an order's per-rate bucket totals when line rows change. DataGridView1 holds the
' lines. DataGridView2 keeps one total row per rate bucket, rows 0 to 3, chosen by matching a rate
' against FIVA1 to FIVA4. DataGridView3 row 0 keeps two grand totals, fed from line columns 7 and
' 8. Button2_Click runs modificariga, then aggiornatotaliMOD to add the current line into its
' bucket and the grand totals, then sistemadecimaliMOD to pad the amounts it touches to two comma
' decimals; MODrighe instead sweeps every line, moving those whose rate exceeds 19 into bucket 3
' at rate FIVA4.
Imports System.IO

Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

#Region "Modifica VECCHIA modifiche"
    ''' <summary>
    ''' Each qualifying line is first subtracted from the bucket its current rate selects, then
    ''' rewritten with rate FIVA4 and a recomputed column 8, then added to bucket 3, so bucket
    ''' totals keep matching the lines. A rate matching none of FIVA2 to FIVA4 leaves vCod at 0, so
    ''' the subtraction falls on bucket row 0. A runtime error jumps to the handler and ends the
    ''' sweep, leaving lines already processed as moved.
    ''' </summary>
    Private Sub MODrighe()
        On Error GoTo MODrighe_Error
        If DataGridView1.RowCount > 0 Then
            For i = 0 To DataGridView1.RowCount - 1
                ' Lines failing this test keep their rate and stay counted in their current
                ' bucket.
                If DataGridView1.Rows(i).Cells(6).Value.ToString > 19 Then
                    Dim Codice, tposiz As Integer
                    Dim parim As String
                    Dim Decimali As Object
                    Dim vA1, vAsio, vMerce As String

                    Codice = 0
                    ' Codice fixes the destination bucket at row 3, and tposiz holds the rate used
                    ' to rebuild column 8.
                    Codice = 3

                    tposiz = FIVA4

                    Dim vCod As Integer = 0
                    Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                        Case FIVA2
                            vCod = 1
                        Case FIVA3
                            vCod = 2
                        Case FIVA4
                            vCod = 3
                    End Select

                    ' Line column 5 maps to bucket column 0, column 7 to bucket column 2 and
                    ' column 8 to bucket column 3; each difference is rounded to two decimals with
                    ' midpoints away from zero.
                    DataGridView2.Rows(vCod).Cells(0).Value = Math.Round(DataGridView2.Rows(vCod).Cells(0).Value - DataGridView1.Rows(i).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(vCod).Cells(2).Value = Math.Round(DataGridView2.Rows(vCod).Cells(2).Value - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(vCod).Cells(3).Value = Math.Round(DataGridView2.Rows(vCod).Cells(3).Value - DataGridView1.Rows(i).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                    ' The same line also leaves the grand totals: its column 7 from cell 0 and its
                    ' column 8 from cell 1.
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(i).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                    If UBound(Split(TextBox12.Text, ",")) = 1 Then Decimali = "" Else Decimali = ",00"

                    ' The rate is overwritten before column 8 is recomputed, so the Else branch
                    ' below reads FIVA4 from the cell.
                    DataGridView1.Rows(i).Cells(6).Value = FIVA4

                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                        Dim aPu, aSc, aQt, aIV, aNe, aTo As Double
                        aPu = DataGridView1.Rows(i).Cells(4).Value
                        aSc = DataGridView1.Rows(i).Cells(7).Value
                        aQt = DataGridView1.Rows(i).Cells(1).Value
                        aIV = tposiz
                        aNe = Math.Round(aPu * aQt - aSc, 2, MidpointRounding.AwayFromZero)
                        aTo = Math.Round(aNe * aIV / 100, 2, MidpointRounding.AwayFromZero)
                        ' The per-unit share of aSc is taken off the unit price before the rate
                        ' applies, the rate amount is added to the full unit price, and the result
                        ' is multiplied by quantity with the whole aSc deducted; with aPu 10, aSc
                        ' 2, aQt 4 and aIV 22: (10 + 9.5 × 0.22) × 4 − 2 = 12.09 × 4 − 2 = 46.36.
                        aTo = Math.Round((aPu + (aPu - (aSc / aQt)) * aIV / 100) * aQt - aSc, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(i).Cells(8).Value = aTo
                    Else
                        ' With column 7 at zero, the unit price plus its rate percentage is
                        ' rounded and only then multiplied by quantity, so the product itself is
                        ' not re-rounded; price 10, rate 22 and quantity 3 give 12.2 × 3 = 36.6.
                        DataGridView1.Rows(i).Cells(8).Value = Math.Round(DataGridView1.Rows(i).Cells(4).Value + (DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100)) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                    End If
                    ' The line's amounts, now computed at FIVA4, are added into bucket 3 and the
                    ' grand totals, mirroring the subtraction above.
                    DataGridView2.Rows(Codice).Cells(0).Value = DataGridView2.Rows(Codice).Cells(0).Value + (DataGridView1.Rows(i).Cells(5).Value * 1)
                    DataGridView2.Rows(Codice).Cells(2).Value = DataGridView2.Rows(Codice).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView2.Rows(Codice).Cells(3).Value = (DataGridView2.Rows(Codice).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1

                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)

                    Decimali = ""

                    ' Padding rule used for each amount below: with exactly one comma, one digit
                    ' after it gets "0" (12,5 becomes 12,50) and a trailing comma gets "00" (12,
                    ' becomes 12,00); with no comma, or more than one, ",00" is appended (12
                    ' becomes 12,00). A value already showing two decimals is left unchanged.
                    parim = DataGridView1.Rows(i).Cells(4).Value
                    If UBound(Split(parim, ",")) = 1 Then
                        If parim.LastIndexOf(",") = parim.Length - 2 Then
                            Decimali = "0"
                        ElseIf parim.LastIndexOf(",") = parim.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(4).Value = parim & Decimali

                    vA1 = DataGridView1.Rows(i).Cells(5).Value
                    Decimali = ""
                    If UBound(Split(vA1, ",")) = 1 Then
                        If vA1.LastIndexOf(",") = vA1.Length - 2 Then
                            Decimali = "0"
                        ElseIf vA1.LastIndexOf(",") = vA1.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(5).Value = vA1 & Decimali

                    vAsio = DataGridView1.Rows(i).Cells(7).Value
                    Decimali = ""
                    If UBound(Split(vAsio, ",")) = 1 Then
                        If vAsio.LastIndexOf(",") = vAsio.Length - 2 Then
                            Decimali = "0"
                        ElseIf vAsio.LastIndexOf(",") = vAsio.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(7).Value = vAsio & Decimali

                    vMerce = DataGridView1.Rows(i).Cells(8).Value
                    Decimali = ""
                    If UBound(Split(vMerce, ",")) = 1 Then
                        If vMerce.LastIndexOf(",") = vMerce.Length - 2 Then
                            Decimali = "0"
                        ElseIf vMerce.LastIndexOf(",") = vMerce.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If

                    DataGridView1.Rows(i).Cells(8).Value = vMerce & Decimali

                    Dim vi As String = ""
                    ' Column 1 of DataGridView2 is skipped; columns 0, 2 and 3 of all four bucket
                    ' rows are padded again for every qualifying line, which leaves already padded
                    ' values as they are.
                    For tc = 0 To 3
                        For td = 0 To 3
                            If td <> 1 Then
                                vi = DataGridView2.Rows(tc).Cells(td).Value
                                Decimali = ""
                                If UBound(Split(vi, ",")) = 1 Then
                                    If vi.LastIndexOf(",") = vi.Length - 2 Then
                                        Decimali = "0"
                                    ElseIf vi.LastIndexOf(",") = vi.Length - 1 Then
                                        Decimali = "00"
                                    Else
                                        Decimali = ""
                                    End If
                                Else
                                    Decimali = ",00"
                                End If

                                DataGridView2.Rows(tc).Cells(td).Value = vi & Decimali
                            End If

                        Next
                    Next

                    vi = ""
                    ' Both grand-total cells get the same padding.
                    For tc = 0 To 1
                        vi = DataGridView3.Rows(0).Cells(tc).Value
                        Decimali = ""
                        If UBound(Split(vi, ",")) = 1 Then
                            If vi.LastIndexOf(",") = vi.Length - 2 Then
                                Decimali = "0"
                            ElseIf vi.LastIndexOf(",") = vi.Length - 1 Then
                                Decimali = "00"
                            Else
                                Decimali = ""
                            End If
                        Else
                            Decimali = ",00"
                        End If

                        DataGridView3.Rows(0).Cells(tc).Value = vi & Decimali
                    Next

                End If
            Next i

        End If

        Exit Sub
' Shows the error number and form name, then appends a line with day, month, year, hour and
' minute, the error number, Erl and description to Error.log in the startup folder; the Sub then
' ends without resuming.
MODrighe_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - " & "Descrizione Tecnica: " & Err.Description + vbNewLine)
        Else
        End If
    End Sub
#End Region

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' And binds tighter than Or, so Button6 is enabled when Button3 is enabled with ComboBox4
        ' filled, or when TextBox19, TextBox20 and TextBox21 are all filled.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or TextBox20.Text <> "" And TextBox21.Text <> "" And TextBox19.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Order matters: totals are added from the current line as modificariga leaves it, and
        ' only afterwards are the line, buckets and grand totals padded to two decimals.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()

        Button2.Visible = False
        ' From here a failing statement is skipped instead of raised; if TextBox14 is not numeric,
        ' PrePio keeps its default 0 and the checks below still run.
        On Error Resume Next

        Dim PrePio As Double
        Dim PrePIVA, XIva As Double

        PrePio = TextBox14.Text * 1
        PrePIVA = 0
        ' Button5 is enabled only when all six fields are filled and TextBox14 exceeds TextBox12
        ' times TextBox10; with TextBox12 at 5 and TextBox10 at 3 the limit is 15, so 15 disables
        ' it and 16 enables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" Then
            XIva = TextBox12.Text * 1
            PrePIVA = XIva * TextBox10.Text
            If PrePio <= PrePIVA Then
                Button5.Enabled = False
            Else
                Button5.Enabled = True
            End If
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the current line of DataGridView1 into the bucket chosen by ComboBox3 and into the
    ''' grand totals. Unlike MODrighe, nothing is subtracted or rounded here, so calling it twice
    ''' for the same line counts that line twice.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo aggiornatotaliMOD_Error
        Dim Codice, tposiz As Integer
        Codice = 0
        ' A ComboBox3 text matching none of FIVA1 to FIVA4 keeps Codice at 0, so the line is added
        ' to the first bucket.
        Select Case ComboBox3.Text
            Case FIVA1
                Codice = 0
                tposiz = FIVA1
            Case FIVA2
                Codice = 1
                tposiz = FIVA2
            Case FIVA3
                Codice = 2
                tposiz = FIVA3
            Case FIVA4
                Codice = 3
                tposiz = FIVA4
        End Select

        ' With no current line, reading CurrentRow fails and the handler reports it; an error
        ' part-way leaves the cells before it already updated.
        DataGridView2.Rows(Codice).Cells(0).Value = DataGridView2.Rows(Codice).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value * 1)
        DataGridView2.Rows(Codice).Cells(2).Value = DataGridView2.Rows(Codice).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows(Codice).Cells(3).Value = (DataGridView2.Rows(Codice).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

        Exit Sub
aggiornatotaliMOD_Error:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath + "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - " & "Descrizione Tecnica: " & Err.Description + vbNewLine)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Applies the MODrighe padding rule to the current line's columns 4, 5, 7 and 8, to columns 0,
    ''' 2 and 3 of all four bucket rows and to both grand-total cells. It has no error handler, so
    ''' an exception here propagates to Button2_Click, whose Resume Next is not yet active when this
    ''' is called.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim Decimali As Object
        Decimali = ""
        Dim parim As String
        parim = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(parim, ",")) = 1 Then
            If parim.LastIndexOf(",") = parim.Length - 2 Then
                Decimali = "0"
            ElseIf parim.LastIndexOf(",") = parim.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = parim & Decimali

        Dim vA1 As String
        vA1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        Decimali = ""
        If UBound(Split(vA1, ",")) = 1 Then
            If vA1.LastIndexOf(",") = vA1.Length - 2 Then
                Decimali = "0"
            ElseIf vA1.LastIndexOf(",") = vA1.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = vA1 & Decimali

        Dim vAsio As String
        vAsio = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        Decimali = ""
        If UBound(Split(vAsio, ",")) = 1 Then
            If vAsio.LastIndexOf(",") = vAsio.Length - 2 Then
                Decimali = "0"
            ElseIf vAsio.LastIndexOf(",") = vAsio.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = vAsio & Decimali

        Dim vMerce As String
        vMerce = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        Decimali = ""
        If UBound(Split(vMerce, ",")) = 1 Then
            If vMerce.LastIndexOf(",") = vMerce.Length - 2 Then
                Decimali = "0"
            ElseIf vMerce.LastIndexOf(",") = vMerce.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = vMerce & Decimali

        Dim vi As String = ""
        ' Every bucket is padded, not only the one just changed; values already padded stay as
        ' they are.
        For tc = 0 To 3
            For td = 0 To 3
                If td <> 1 Then
                    vi = DataGridView2.Rows(tc).Cells(td).Value
                    Decimali = ""
                    If UBound(Split(vi, ",")) = 1 Then
                        If vi.LastIndexOf(",") = vi.Length - 2 Then
                            Decimali = "0"
                        ElseIf vi.LastIndexOf(",") = vi.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If

                    DataGridView2.Rows(tc).Cells(td).Value = vi & Decimali
                End If

            Next
        Next

        vi = ""
        For tc = 0 To 1
            vi = DataGridView3.Rows(0).Cells(tc).Value
            Decimali = ""
            If UBound(Split(vi, ",")) = 1 Then
                If vi.LastIndexOf(",") = vi.Length - 2 Then
                    Decimali = "0"
                ElseIf vi.LastIndexOf(",") = vi.Length - 1 Then
                    Decimali = "00"
                Else
                    Decimali = ""
                End If
            Else
                Decimali = ",00"
            End If

            DataGridView3.Rows(0).Cells(tc).Value = vi & Decimali
        Next

    End Sub

End Class
