' Handles two controls: picking an item in ComboBox10 reruns riempicombofatture, and each edit of
' TextBox21 decides from three text boxes whether PictureBox3, Label28 and both radio buttons are
' shown, then sets a default choice and calls controlloradiobutton.
Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        ' Swallowing every typed character keeps the value to list items only.
        e.Handled = True
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        riempicombofatture()
    End Sub

    Private Sub TextBox21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        ' All three boxes must be non-empty to reveal the choice, and the user's current selection
        ' is then left as it is.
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
        Else : PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If

        ' Called after the checked state is set, so it sees the new default.
        controlloradiobutton()
    End Sub
End Class
