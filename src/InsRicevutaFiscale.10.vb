Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Sub richiedistampa()
        If MsgBox("Si desidera stampare 2 copie della Rivevuta Fiscale appena emessa?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'CALCOLA NUMERO RIGHE
            If DataGridView1.Rows.Count = 0 Then
                ' An empty grid still counts as one page.
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Rounds up to whole pages of 20 rows: 20 rows give Int(1,99) = 1, 21 rows give
                ' Int(2,04) = 2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If

            PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog

            PrintPreviewDialog1.Document = PrintDocument1
            ' Each Print call prints one copy, so the two calls give the two copies. The preview
            ' dialog is never shown and only holds the document.
            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()
        End If
    End Sub
    Private Sub sistemadecimaliMOD()
        Dim ST As Object
        Dim STRINGA As String
        ST = ""
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        ' Pads to two decimals after a comma. "12,5" becomes "12,50", "12," becomes "12,00" and
        ' "12" becomes "12,00". A value that already has two decimals is left unchanged.
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = STRINGA & ST

        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        ST = ""
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = STRINGA & ST
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        ST = ""
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = STRINGA & ST
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        ST = ""
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = STRINGA & ST
        Dim str As String
        str = ""
        '-------------------------------------------------------------------------------------------
        For I = 0 To 3
            For J = 0 To 3
                ' Rows 0 to 3 are the four tax rates. Column 1 is skipped, as modificariga never
                ' changes it.
                If J <> 1 Then
                    str = DataGridView2.Rows(I).Cells(J).Value
                    ST = ""
                    If UBound(Split(str, ",")) = 1 Then
                        If str.LastIndexOf(",") = str.Length - 2 Then
                            ST = "0"
                        ElseIf str.LastIndexOf(",") = str.Length - 1 Then
                            ST = "00"
                        Else
                            ST = ""
                        End If
                    Else
                        ST = ",00"
                    End If
                    DataGridView2.Rows(I).Cells(J).Value = str & ST
                End If
            Next
        Next
        str = ""
        For I = 0 To 1
            str = DataGridView3.Rows(0).Cells(I).Value
            ST = ""
            If UBound(Split(str, ",")) = 1 Then
                If str.LastIndexOf(",") = str.Length - 2 Then
                    ST = "0"
                ElseIf str.LastIndexOf(",") = str.Length - 1 Then
                    ST = "00"
                Else
                    ST = ""
                End If
            Else
                ST = ",00"
            End If
            DataGridView3.Rows(0).Cells(I).Value = str & ST
        Next
        '-------------------------------------------------------------------------------------------
    End Sub

End Class
