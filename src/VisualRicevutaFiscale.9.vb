' Enables Button5 on a row-entry panel only when TextBox10, 11, 12 and 14 and both combos are
' filled and TextBox14 does not exceed TextBox12 times TextBox10. KeyPress handlers let through
' only digits, backspace and comma, and Leave handlers reject a second comma. Every TextChanged
' handler repeats the same check. Under On Error Resume Next, a conversion that fails is skipped
' and its variable keeps 0. Button3 opens ModCliente.
Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Asc 8 is backspace and 44 is the comma, the decimal separator these boxes use. Any other
        ' key that is not a digit is dropped before it reaches the box.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim prezzo() As String
        ' Splitting on the comma gives UBound 0 with no comma and 1 with one comma. Two or more
        ' commas, as in "1,2,3", clear the box. Unlike the price boxes, an empty quantity stays
        ' empty.
        prezzo = Split(TextBox10.Text, ",")
        Dim num As Integer
        num = UBound(prezzo)
        If num > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        Else
        End If
    End Sub
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        suma = CDbl(TextBox14.Text)
        ' Example: TextBox12 "5,00" and TextBox10 "2" give Totale 10, so TextBox14 may be at most
        ' 10 for Button5 to be enabled.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        suma = CDbl(TextBox14.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty amount becomes the placeholder "0,00", and MouseClick clears it again so typing
        ' starts from an empty box.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim prezzo() As String
        prezzo = Split(TextBox12.Text, ",")
        Dim num As Integer
        num = UBound(prezzo)
        If num > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        Else
        End If
    End Sub
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        ' When TextBox14 is empty, the CDbl above fails and Resume Next skips it, leaving suma at
        ' 0. This line then does not run, and the empty-text test keeps Button5 off.
        If TextBox14.Text <> "" Then suma = TextBox14.Text
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim prezzo() As String
        prezzo = Split(TextBox14.Text, ",")
        Dim num As Integer
        num = UBound(prezzo)
        If num > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        Else
        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

End Class
