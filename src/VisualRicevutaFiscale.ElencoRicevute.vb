' Lets the user pick a receipt from the grid and load its data into the form. A left click on a
' row copies its cells into ComboBox1, ComboBox9 and ComboBox7, then runs caricadatifattura. A
' change to ComboBox7's text also runs caricadatifattura, and a change in ComboBox10 rebuilds the
' grid through riempiGRIGLIAfatture.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient

Partial Public Class VisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView4_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView4.MouseClick
        On Error GoTo Gestione_Errore
        ' The row count check protects the CurrentRow lookup, which needs at least one row; cell 2
        ' is skipped.
        If e.Button = Windows.Forms.MouseButtons.Left And Me.DataGridView4.Rows.Count > 0 Then
            ComboBox1.Text = DataGridView4.Rows(Me.DataGridView4.CurrentRow.Index).Cells(0).Value
            ComboBox9.Text = DataGridView4.Rows(Me.DataGridView4.CurrentRow.Index).Cells(1).Value
            ' Assigning a different value here raises ComboBox7_TextChanged, which runs
            ' caricadatifattura before the call below does.
            ComboBox7.Text = DataGridView4.Rows(Me.DataGridView4.CurrentRow.Index).Cells(3).Value
            caricadatifattura()
        End If
        Exit Sub
        Gestione_Errore:
        If Err.Number = 0 Then

        Else

            ' Any runtime error is shown, then appended to Error.log in the application folder
            ' with its day/month/year, hour and minute.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description.ToString & vbCrLf)

        End If
    End Sub
    Private Sub ComboBox7_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox7.TextChanged
        caricadatifattura()
    End Sub
    Private Sub DataGridView4_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub
    Private Sub ComboBox10_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        DataGridView4.Rows.Clear()
        riempiGRIGLIAfatture()
    End Sub
End Class
