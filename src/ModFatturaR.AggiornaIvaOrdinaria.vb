' Handlers for the ModFatturaR form that move grid rows to the rate FIVA4 and keep the form's
' totals and buttons consistent with the text boxes. MODrighe walks the rows of DataGridView1 and
' picks those whose column 6 rate is above FIVA3. For each one it takes the row's old amounts out
' of the totals (row 3 of DataGridView2 and row 0 of DataGridView3), recomputes column 8 at the
' new rate and adds the new amounts back. It then rewrites the changed cells as text with two
' decimals after a comma. The other handlers check TextBox10, TextBox12 and TextBox14 against each
' other to enable or disable Button5 and Button2, and Button9 writes its result back into
' TextBox14.
Imports System.IO
Imports Microsoft.Office.Interop
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors go to the Errore label. Changes already made to the grids stay in place and are not
    ''' rolled back.
    ''' </summary>
    Private Sub MODrighe()
        On Error GoTo Errore

        If DataGridView1.RowCount > 0 Then
            For H = 0 To DataGridView1.RowCount - 1
                ' The column 6 value is compared as text with FIVA3, so rows whose value is not
                ' greater are left unchanged.
                If DataGridView1.Rows(H).Cells(6).Value.ToString > FIVA3 Then
                    Dim K = 0
                    Dim V = FIVA4
                    ' Row 3 of DataGridView2 holds the totals updated below. K is never read as 0.
                    K = 3
                    ' Price and quantity are read first, so a bad value stops the pass before the
                    ' totals change.
                    Dim prezzoVerifica = CDbl(DataGridView1.Rows(H).Cells(4).Value)
                    Dim quantaVerifica = CDbl(DataGridView1.Rows(H).Cells(1).Value)
                    ' The row's current amounts are subtracted from both totals before the row
                    ' changes, and the new amounts are added back at 44–48, so the totals follow
                    ' the recomputed row. Column 5 is subtracted and re-added unchanged.
                    DataGridView2.Rows(K).Cells(0).Value = Math.Round(DataGridView2.Rows(K).Cells(0).Value - DataGridView1.Rows(H).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(K).Cells(2).Value = Math.Round(DataGridView2.Rows(K).Cells(2).Value - DataGridView1.Rows(H).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(K).Cells(3).Value = Math.Round(DataGridView2.Rows(K).Cells(3).Value - DataGridView1.Rows(H).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(H).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(H).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    Dim svuota As Object
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        svuota = ""
                    Else
                        svuota = ",00"
                    End If
                    ' The rate is written before the recompute, so the branch at 42 already reads
                    ' the new rate from column 6.
                    DataGridView1.Rows(H).Cells(6).Value = FIVA4
                    If DataGridView1.Rows(H).Cells(7).Value <> 0 Then
                        Dim prezzofinale = CDbl(DataGridView1.Rows(H).Cells(4).Value)
                        Dim spesafinaleprovvigione = CDbl(DataGridView1.Rows(H).Cells(7).Value)
                        Dim quanta = CDbl(DataGridView1.Rows(H).Cells(1).Value)
                        Dim cosa As Integer = FIVA4
                        ' With a column 7 value of 4, price 10, quantity 2 and rate 22: anlimp =
                        ' 20 − 4 = 16, and imp = (10 + (10 − 4/2)·0,22)·2 − 4 = 19,52. That equals
                        ' 20 + 16·0,22 − 4, so the rate is applied only to the net amount.
                        Dim anlimp = Math.Round(prezzofinale * quanta - spesafinaleprovvigione, 2, MidpointRounding.AwayFromZero)
                        Dim isp = Math.Round(anlimp * cosa / 100, 2, MidpointRounding.AwayFromZero)
                        Dim imp = Math.Round((prezzofinale + ((prezzofinale - spesafinaleprovvigione / quanta) * cosa / 100)) * quanta - spesafinaleprovvigione, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(H).Cells(8).Value = imp
                    Else
                        ' With column 7 at zero the unit price plus rate is rounded first and then
                        ' multiplied by the quantity: price 10, rate 22, quantity 3 gives 12,2 · 3
                        ' = 36,6.
                        DataGridView1.Rows(H).Cells(8).Value = (Math.Round((DataGridView1.Rows(H).Cells(4).Value + ((DataGridView1.Rows(H).Cells(4).Value * (DataGridView1.Rows(H).Cells(6).Value / 100))) - DataGridView1.Rows(H).Cells(7).Value), 2, MidpointRounding.AwayFromZero)) * DataGridView1.Rows(H).Cells(1).Value
                    End If
                    DataGridView2.Rows(K).Cells(0).Value = Math.Round((DataGridView2.Rows(K).Cells(0).Value + DataGridView1.Rows(H).Cells(5).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(K).Cells(2).Value = Math.Round(DataGridView2.Rows(K).Cells(2).Value + (DataGridView1.Rows(H).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(K).Cells(3).Value = Math.Round((DataGridView2.Rows(K).Cells(3).Value + DataGridView1.Rows(H).Cells(8).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(H).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(H).Cells(8).Value * 1), 2, MidpointRounding.AwayFromZero)
                    svuota = ""

                    ' Text with exactly one comma is padded to two decimals: "12,5" becomes
                    ' "12,50" and "12," becomes "12,00". Text with no comma, or with more than
                    ' one, gets ",00" appended, so "12" becomes "12,00".
                    Dim primo As String = DataGridView1.Rows(H).Cells(4).Value

                    If UBound(Split(primo, ",")) = 1 Then
                        If primo.LastIndexOf(",") = primo.Length - 2 Then
                            svuota = "0"
                        ElseIf primo.LastIndexOf(",") = primo.Length - 1 Then
                            svuota = "00"
                        Else
                            svuota = ""
                        End If
                    Else
                        svuota = ",00"
                    End If
                    DataGridView1.Rows(H).Cells(4).Value = primo & svuota

                    ' The same padding rule is applied to column 5, and then to columns 7 and 8.
                    Dim primos As String = DataGridView1.Rows(H).Cells(5).Value
                    svuota = ""
                    If UBound(Split(primos, ",")) = 1 Then
                        If primos.LastIndexOf(",") = primos.Length - 2 Then
                            svuota = "0"
                        ElseIf primos.LastIndexOf(",") = primos.Length - 1 Then
                            svuota = "00"
                        Else
                            svuota = ""
                        End If
                    Else
                        svuota = ",00"
                    End If
                    DataGridView1.Rows(H).Cells(5).Value = primos & svuota


                    Dim primost As String = DataGridView1.Rows(H).Cells(7).Value
                    svuota = ""
                    If UBound(Split(primost, ",")) = 1 Then
                        If primost.LastIndexOf(",") = primost.Length - 2 Then
                            svuota = "0"
                        ElseIf primost.LastIndexOf(",") = primost.Length - 1 Then
                            svuota = "00"
                        Else
                            svuota = ""
                        End If
                    Else
                        svuota = ",00"
                    End If
                    DataGridView1.Rows(H).Cells(7).Value = primost & svuota


                    Dim primoss As String = DataGridView1.Rows(H).Cells(8).Value
                    svuota = ""
                    If UBound(Split(primoss, ",")) = 1 Then
                        If primoss.LastIndexOf(",") = primoss.Length - 2 Then
                            svuota = "0"
                        ElseIf primoss.LastIndexOf(",") = primoss.Length - 1 Then
                            svuota = "00"
                        Else
                            svuota = ""
                        End If
                    Else
                        svuota = ",00"
                    End If
                    DataGridView1.Rows(H).Cells(8).Value = primoss & svuota

                    Dim sopra As String = ""
                    ' Every row 0–3 of DataGridView2 is padded, not only the totals row. Column 1
                    ' is skipped. Already padded text such as "12,50" has its comma three places
                    ' from the end and gets nothing appended, so repeating the pass does not
                    ' change it.
                    For K2 = 0 To 3
                        For K3 = 0 To 3
                            If K3 <> 1 Then
                                sopra = DataGridView2.Rows(K2).Cells(K3).Value
                                svuota = ""
                                If UBound(Split(sopra, ",")) = 1 Then
                                    If sopra.LastIndexOf(",") = sopra.Length - 2 Then
                                        svuota = "0"
                                    ElseIf sopra.LastIndexOf(",") = sopra.Length - 1 Then
                                        svuota = "00"
                                    Else
                                        svuota = ""
                                    End If
                                Else
                                    svuota = ",00"
                                End If
                                DataGridView2.Rows(K2).Cells(K3).Value = sopra & svuota
                            End If
                        Next
                    Next

                    sopra = ""
                    ' Columns 0 and 1 of the single DataGridView3 row hold the totals changed
                    ' above, and they get the same padding.
                    For K3 = 0 To 1
                        sopra = DataGridView3.Rows(0).Cells(K3).Value
                        svuota = ""
                        If UBound(Split(sopra, ",")) = 1 Then
                            If sopra.LastIndexOf(",") = sopra.Length - 2 Then
                                svuota = "0"
                            ElseIf sopra.LastIndexOf(",") = sopra.Length - 1 Then
                                svuota = "00"
                            Else
                                svuota = ""
                            End If
                        Else
                            svuota = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(K3).Value = sopra & svuota
                    Next
                End If
            Next
        End If
Errore:
        ' A normal finish also falls through to this label. Err.Number is then zero and nothing is
        ' shown.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & _
                   " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' One line is added to Error.log in the application's startup folder for each error,
            ' with the day, time, error number, form name and description.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub TextBox24_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox24.KeyPress
    End Sub

    Private Sub TextBox24_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox24.Leave
        ' TrimEnd removes only trailing spaces, so a box holding only spaces counts as empty and
        ' takes TextBox1's text.
        If TextBox24.Text.TrimEnd(" ") = "" Then
            TextBox24.Text = TextBox1.Text
        End If
    End Sub

    Private Sub TextBox24_TextChanged(sender As Object, e As EventArgs) Handles TextBox24.TextChanged

    End Sub

    Private Sub ComboBox2_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Every typed character is discarded, so ComboBox2 changes only through its list.
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' If a conversion below fails, execution continues with the variable left at 0. For
        ' example, an empty TextBox14 gives spesatot = 0.
        On Error Resume Next
        Dim spesatot As Double = CDbl(TextBox14.Text)
        Dim importotot As Double = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And IsNumeric(TextBox14.Text) And ComboBox2.Text <> "" And ComboBox3.Text <> "" Then
            ' importotot is TextBox12 times TextBox10. With 10 and 3 it is 30, so a TextBox14
            ' value of 25 enables Button5 and 40 disables it. A negative importotot always enables
            ' it.
            If spesatot <= importotot Or importotot < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' CDbl raises an error on empty or non-numeric text; the handler then returns and nothing changes.
        Dim spesatot As Double
        Dim prov As Double
        Dim importotot As Double
        Try
            spesatot = CDbl(TextBox14.Text)
            prov = CDbl(TextBox10.Text)
            importotot = CDbl(TextBox12.Text)
        Catch ex As InvalidCastException
            Exit Sub
        End Try
        ' Example: TextBox12 = 50, TextBox10 = 2 and TextBox14 = 10 give 50·2/100·10 = 10.
        Dim provvigione As Double = Math.Round(((importotot * prov) / 100) * spesatot, 2, MidpointRounding.AwayFromZero)
        ' TextBox14 now holds the result, and the checks below read it back from the box.
        TextBox14.Text = provvigione
        Dim IVA As Integer
        ' IVA becomes the rate whose text on Principale matches ComboBox6. With no match it stays
        ' 0, and the total below is the plain TextBox14 value.
        Select Case ComboBox6.Text
            Case Principale.IVA1.Text : IVA = Principale.IVA1.Text
            Case Principale.IVA2.Text : IVA = Principale.IVA2.Text
            Case Principale.IVA3.Text : IVA = Principale.IVA3.Text
            Case Principale.IVA4.Text : IVA = Principale.IVA4.Text
            Case Else
        End Select
        ' The TextBox14 value plus IVA percent: 10 at 22 gives 12,2. Compared with
        ' TextBox12·TextBox10 (100 in the example above), it enables both buttons.
        Dim totportatchiama As Double = (CDbl(TextBox14.Text) * 1) + (((CDbl(TextBox14.Text) * 1) / 100) * IVA)
        Dim totlimponib As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If (totportatchiama <= totlimponib) Or totportatchiama = totlimponib Then
            Button5.Enabled = True
            Button2.Enabled = True
        Else
            Button5.Enabled = False
            Button2.Enabled = False
        End If
        ' Button9 is disabled after one use, so its formula is not applied again to the value it
        ' already wrote into TextBox14.
        Button9.Enabled = False
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        ' DateTimePicker2 can be used only while CheckBox4 is checked.
        If CheckBox4.Checked = True Then
            DateTimePicker2.Enabled = True
        Else
            DateTimePicker2.Enabled = False
        End If
    End Sub
End Class
