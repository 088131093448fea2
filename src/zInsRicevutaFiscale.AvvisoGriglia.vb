' Clicking the grid while it has no rows shows a hint pointing to the entry fields below and the
' insert-row button.
Imports System.Drawing.Printing

Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_Click(sender As Object, e As System.EventArgs) Handles DataGridView1.Click
        ' Clicks on a grid that already has rows do nothing.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", vbInformation)
            Exit Sub
        End If
    End Sub

End Class
