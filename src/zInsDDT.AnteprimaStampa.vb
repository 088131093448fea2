' Handles the print button by asking for confirmation when the grid is empty, storing the row and
' page counts, and previewing PrintDocument1, on the printer named in Principale.TextBox8 if one
' is given.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class zInsDDT
    Inherits System.Windows.Forms.Form

    Dim NumeroRighe As Integer
    Dim NumPagine As Integer
    Dim CLIENTE() As Integer
    Dim Immediata As Integer

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If DataGridView1.Rows.Count = 0 Then
            If MsgBox("Il Documento visualizzato è vuoto!" & Chr(13) & "Procedere ugualmente con la stampa?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        If DataGridView1.Rows.Count = 0 Then
            ' An empty document still gets one page.
            NumPagine = 1
            NumeroRighe = 0
        Else

            NumeroRighe = DataGridView1.Rows.Count
            ' Fits 20 rows per page, so 40 rows give Int(2.99) = 2 pages and 41 rows give
            ' Int(3.04) = 3.
            NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))

        End If

        PrintPreviewDialog1 = New PrintPreviewDialog
        PrintPreviewDialog1.Document = PrintDocument1


        ' With no name given, the printer already set on PrintDocument1 is used.
        If Principale.TextBox8.Text <> "" Then
            PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
        End If

        PrintPreviewDialog1.ShowDialog()
    End Sub

End Class
