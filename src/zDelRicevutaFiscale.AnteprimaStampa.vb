' On a button click, works out how many printed pages the grid's rows need and opens a fresh print
' preview. The form's MaxLength of 36 picks the route: 20 grid rows per page on PrintDocument2, or
' else PrintDocument1 with wrapped description lines counted. The counters are stored in the class
' fields before the preview is shown.
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbConnection
Imports MySql.Data.MySqlClient

Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private NumeroRighe As Integer
    Private STARTC As Integer
    Private ENDC As Integer
    Private NumPagine As Integer
    Private RIGHEfatte As Integer
    Private RigaI As Integer
    Private RigheAssegnatePerPagina As Integer

    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click


        If TextBox11.MaxLength = 36 Then


            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else

                NumeroRighe = DataGridView1.Rows.Count()
                ' Int floors, and subtracting 0.01 stops exact multiples adding a page: 20 rows
                ' gives Int(1.99)=1, 21 rows gives Int(2.04)=2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If

            ' A new dialog is built for each preview, and any earlier one is disposed first.
            If Me.PrintPreviewDialog1 IsNot Nothing Then Me.PrintPreviewDialog1.Dispose()
            Me.PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument2

            ' A non-empty Principale.TextBox8 overrides the printer name.
            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If

            PrintPreviewDialog1.ShowDialog()

        Else
            'LA VECCHIA PROCEDURA
            STARTC = 0
            ' The counters are cleared so that each preview starts from the first row.
            ENDC = 0
            RIGHEfatte = 0
            RigaI = 0

            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = 0
                For i As Integer = 0 To DataGridView1.Rows.Count - 1
                    ' Each row counts as one line per 35 characters of column 3, plus one, so a
                    ' 70-character text counts as 3 lines.
                    NumeroRighe = NumeroRighe + (Int(DataGridView1.Rows(i).Cells(3).Value.ToString.Length / 35) + 1)
                Next


                ' If no row wraps, 20 lines fit a page; any wrapping lowers this to 14.
                If NumeroRighe = DataGridView1.Rows.Count Then
                    RigheAssegnatePerPagina = 20
                Else
                    RigheAssegnatePerPagina = 14
                End If

                NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))
            End If

            If Me.PrintPreviewDialog1 IsNot Nothing Then Me.PrintPreviewDialog1.Dispose()
            Me.PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1

            If Principale.TextBox8.Text <> "" Then
                PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
            End If

            PrintPreviewDialog1.ShowDialog()


        End If

    End Sub

End Class
