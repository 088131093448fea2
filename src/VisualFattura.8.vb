' Lets the user pick an invoice on the form and keeps the invoice list in step with the filters. A
' left click on a grid row, or a non-empty ComboBox7 text, fills the combo boxes and calls
' caricadatifattura to load the invoice. Changing ComboBox10 clears and refills the grid through
' riempiGRIGLIAfatture. Changing the series in ComboBox11 also resets the selection and calls
' filtroanno first.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Math
Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView4_MouseClick(sender As Object, e As MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo errore
        If e.Button = MouseButtons.Left And DataGridView4.Rows.Count > 0 Then
            ' Columns 0, 1 and 3 of the current row fill the combo boxes, and giving ComboBox7 a
            ' new non-empty value also fires its TextChanged handler.
            ComboBox1.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(1).Value
            ComboBox7.Text = DataGridView4.Rows.Item(DataGridView4.CurrentRow.Index).Cells(3).Value
            Call caricadatifattura()
        End If
        Exit Sub
errore:
        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' True opens Error.log for appending, and the time is written unpadded, so 9:05
            ' appears as 9:5.
            Dim sw As New StreamWriter(Application.StartupPath & "\Error.log", True)
            sw.WriteLine(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description)
            sw.Close()
        Else
        End If
    End Sub

    Private Sub ComboBox7_TextChanged(sender As Object, e As EventArgs) Handles ComboBox7.TextChanged
        If ComboBox7.Text <> "" Then
            Call caricadatifattura()
        End If
    End Sub

    Private Sub DataGridView4_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox10.SelectedIndexChanged
        DataGridView4.Rows.Clear()
        Call riempiGRIGLIAfatture()
    End Sub

    Private Sub ComboBox11_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox11.KeyPress
        ' Discarding every key leaves ComboBox11 changeable only by picking from its list.
        e.Handled = True
    End Sub

    Private Sub ComboBox11_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox11.SelectedIndexChanged
        ' A new series clears the shown invoice and reloads the years and the list for it.
        ComboBox1.Text = "Selezionare"
        ComboBox9.Text = "Selezionare"
        ' An empty text keeps ComboBox7_TextChanged from loading an invoice.
        ComboBox7.Text = ""
        cancellafattura()
        Call filtroanno()
        riempiGRIGLIAfatture()
    End Sub
End Class
