' Shows a modal print preview of PrintDocument1 for the grid's rows, first storing the row count
' and a page count at 20 rows per page, and using the printer name from Principale.TextBox8 when
' it is filled in.
Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    Dim NumeroRighe As Integer
    Dim NumPagine As Integer

    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If DataGridView1.Rows.Count = 0 Then
            ' An empty grid still counts as one page.
            NumPagine = 1
            NumeroRighe = 0
        Else
            NumeroRighe = DataGridView1.Rows.Count
            ' Subtracting 0.01 before truncating keeps full pages exact: 40 rows gives Int(2.99) =
            ' 2, and 41 rows gives Int(3.04) = 3.
            NumPagine = Int(1 + ((DataGridView1.Rows.Count) / 20 - 0.01))
        End If

        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If

        PrintPreviewDialog1.ShowDialog()
        PrintPreviewDialog1.Dispose()
    End Sub

End Class
