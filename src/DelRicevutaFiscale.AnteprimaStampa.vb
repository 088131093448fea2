' Counts how many pages the grid rows need and opens a print preview of one of two print
' documents, chosen by the MaxLength of TextBox11. The counters computed here are form fields, set
' before the preview opens.
Imports MySql.Data.MySqlClient


Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox

    Dim NumeroRighe As Integer
    Dim STARTC As Integer
    Dim ENDC As Integer

    Dim NumPagine As Integer
    Dim RIGHEfatte As Integer
    Dim RigaI As Integer

    Dim RigheAssegnatePerPagina As Integer

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If TextBox11.MaxLength = 36 Then
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Twenty rows per page: 40 rows gives Int(1 + 1.99) = 2 pages, and 41 rows gives
                ' Int(1 + 2.04) = 3. The 0.01 keeps exact multiples from adding a page.
                NumPagine = CInt(Int(1 + (DataGridView1.Rows.Count / 20 - 0.01)))
            End If

            ' Each click disposes the previous dialog and builds a new one.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2
            If My.Forms.Principale.TextBox8.Text <> "" Then
                ' Uses the printer named in Principale's TextBox8, unless that box is empty.
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()

        Else

            ' Resets the paging counters before each preview.
            STARTC = 0
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                'Prima passata x radar quante pagine di stampa sono necessarie
                NumeroRighe = 0
                For riga As Integer = 0 To DataGridView1.Rows.Count - 1
                    ' Each row counts as its column-3 text length divided by 35, truncated, plus
                    ' one. For example, 70 characters gives 2 + 1 = 3 lines.
                    NumeroRighe = CInt(NumeroRighe + (Int(DataGridView1.Rows(riga).Cells(3).Value.ToString.Length / 35) + 1))
                Next

                If NumeroRighe = DataGridView1.Rows.Count Then
                    'TUTTE CON UNA RIGA
                    RigheAssegnatePerPagina = 20
                Else
                    ' If any row wraps, the page holds 14 lines instead of 20.
                    RigheAssegnatePerPagina = 14
                End If
                NumPagine = CInt(Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01)))
            End If

            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            If My.Forms.Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = My.Forms.Principale.TextBox8.Text
            End If
            PrintPreviewDialog1.ShowDialog()
        End If

    End Sub

End Class
