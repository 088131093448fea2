Partial Class VisualDDT
    Inherits System.Windows.Forms.Form

    'PROCEDURA che genera fattura da gruppo DDT già creato dalle righe modificate
    Private Sub DaDDTaFattura()
        ' MdiParent is set before Show so the invoice screen opens as a child window.
        InsFattura.MdiParent = Principale
        InsFattura.Show()

        '''''' Copio dati del fornitore verso il form della fatture
        InsFattura.TextBox20.Text = Me.TextBox20.Text
        InsFattura.TextBox19.Text = Me.TextBox19.Text
        InsFattura.TextBox21.Text = Me.TextBox21.Text
        InsFattura.TextBox3.Text = Me.TextBox3.Text
        InsFattura.TextBox4.Text = Me.TextBox4.Text
        InsFattura.TextBox5.Text = Me.TextBox5.Text
        InsFattura.TextBox7.Text = Me.TextBox7.Text
        InsFattura.TextBox18.Text = Me.TextBox18.Text
        InsFattura.TextBox8.Text = Me.TextBox8.Text
        InsFattura.TextBox9.Text = Me.TextBox9.Text
        InsFattura.TextBox22.Text = Me.TextBox22.Text


        '''' Copio la PRIMA GRIGLIA ovvero delle righe solo visibili
        Dim NumeroDiRighe As Integer
        NumeroDiRighe = Me.DataGridView1.RowCount
        ' These empty rows must exist before the loop writes into Rows(i) by index.
        ' The VAT rows and the totals row are the ones InsFattura's Load already added.
        InsFattura.DataGridView1.Rows.Add(NumeroDiRighe)                 ' PRIMA GRIGLIA

        For i As Integer = 0 To NumeroDiRighe - 1
            For y As Integer = 0 To 8
                InsFattura.DataGridView1.Rows(i).Cells(y).Value = Me.DataGridView1.Rows(i).Cells(y).Value
            Next
            ' Column 9 takes a copy of source column 4.
            InsFattura.DataGridView1.Rows(i).Cells(9).Value = Me.DataGridView1.Rows(i).Cells(4).Value

            Dim conta As Integer = 0
            Dim iva As Integer
            '''' sommo per seconda griglia totali
            ' The line's own rate picks the row, as riempirighefattura totals it (row 0 for any other).
            Select Case Me.DataGridView1.Rows(i).Cells(6).Value.ToString
                Case "Esente"
                    conta = 0
                    iva = 0

                Case "4"
                    conta = 1
                    iva = 4

                Case "10"
                    conta = 2
                    iva = 10

                Case "20"
                    conta = 3
                    iva = 20

            End Select
            ' Multiplying by 1 turns the summed cell values into numbers, so amounts add instead
            ' of joining as text.
            InsFattura.DataGridView2.Rows(conta).Cells(0).Value = (InsFattura.DataGridView2.Rows(conta).Cells(0).Value + InsFattura.DataGridView1.Rows(i).Cells(5).Value) * 1
            InsFattura.DataGridView2.Rows(conta).Cells(2).Value = InsFattura.DataGridView2.Rows(conta).Cells(2).Value + (InsFattura.DataGridView1.Rows(i).Cells(7).Value * 1)
            InsFattura.DataGridView2.Rows(conta).Cells(3).Value = (InsFattura.DataGridView2.Rows(conta).Cells(3).Value + InsFattura.DataGridView1.Rows(i).Cells(8).Value) * 1

            '''' sommo per terza griglia riepilogo
            InsFattura.DataGridView3.Rows(0).Cells(0).Value = InsFattura.DataGridView3.Rows(0).Cells(0).Value + (InsFattura.DataGridView1.Rows(i).Cells(7).Value * 1)
            InsFattura.DataGridView3.Rows(0).Cells(1).Value = InsFattura.DataGridView3.Rows(0).Cells(1).Value + (InsFattura.DataGridView1.Rows(i).Cells(8).Value * 1)

        Next
        MsgBox("Dati trasportati da DDT a FATTURA." & Chr(13) & "Modificare manualmente, se necessario, le singole righe" & Chr(13) & "ed inserire i dati relativi alla fatturazione.", vbInformation)
    End Sub

    Private Sub Label36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label36.Click

    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' Clearing first means the grid holds only what the reload adds.
        DataGridView4.Rows.Clear()
        riempiGRIGLIAfatture()
    End Sub

End Class
