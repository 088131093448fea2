' Handles two form events: clicking an empty grid shows a hint about adding rows with the fields
' below, and a checkbox enables or disables the date picker.
Imports MySql.Data.MySqlClient
Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

#Region "Ricerca"

    Private Sub DataGridView1_Click(sender As Object, e As EventArgs) Handles DataGridView1.Click
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        ' The picker's enabled state always mirrors the checkbox, so unchecking it locks the date.
        If CheckBox4.Checked = True Then
            DateTimePicker1.Enabled = True
        Else
            DateTimePicker1.Enabled = False
        End If
    End Sub


#End Region

End Class
