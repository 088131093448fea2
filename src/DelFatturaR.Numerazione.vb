' Reacts to two controls on this form. ComboBox10 takes no typed input, and each change of its
' selection calls riempicombofatture. Each edit of TextBox21 shows or hides the group of
' PictureBox3, Label28 and both radio buttons, based on which of TextBox19, TextBox20 and
' TextBox21 hold text, then calls controlloradiobutton.
Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        ' Every key press is marked handled, so the value can change only by picking an item.
        e.Handled = True
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        Call riempicombofatture()
    End Sub

    Private Sub TextBox21_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True
        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If


        ' This runs after visibility and the checked radio button are set, so controlloradiobutton
        ' sees the updated choice.
        Call controlloradiobutton()
    End Sub
End Class
