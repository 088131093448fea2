' Clicking the empty grid shows an information box explaining that rows are added through the
' fields below and the insert-row button.
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        ' A click on a grid that has rows does nothing here.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub

End Class
