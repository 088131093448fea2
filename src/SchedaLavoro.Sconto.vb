' Recomputes the taxed total in TextBox10 whenever TextBox12 changes, subtracting it from
' TextBox11, then calls Resto.
Imports MySql.Data.MySqlClient
Partial Public Class SchedaLavoro
    Inherits System.Windows.Forms.Form

    Private Sub TextBox12_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Enter
        ' Clears the zero placeholder on entry so typing replaces it.
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        ' Skipped when empty, since CDbl would throw on blank text.
        If TextBox12.Text.Trim() = "" Then
            Exit Sub
        End If
        ' IVA is a percentage of the remainder: 100 minus 10 with IVA 22 gives 19.8, so TextBox10
        ' shows 109.8.
        Dim va As Object = ((CDbl(TextBox11.Text) - CDbl(TextBox12.Text)) / 100) * IVA
        TextBox10.Text = (CDbl(TextBox11.Text) - CDbl(TextBox12.Text)) + va
        SCONTO = CInt(TextBox12.Text)

        Resto()
    End Sub
End Class
