' Shows a print preview of PrintDocument1 after storing the grid's row count and a page count at
' 20 rows per page.
Partial Public Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

    Private NumeroRighe As Integer
    Private NumPagine As Integer

#Region "Eventi"


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        ' An empty grid still counts as one page.
        If Me.DataGridView1.Rows.Count = 0 Then
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = Me.DataGridView1.Rows.Count
            ' This rounds up: 20 rows give Int(1.99) = 1 page, and 21 rows give Int(2.04) = 2.
            NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))
        End If

        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1

        ' An empty box leaves the document's current printer unchanged.
        If My.Forms.Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
        End If
        PrintPreviewDialog1.ShowDialog()
        PrintPreviewDialog1.Dispose()
    End Sub

#End Region

End Class
