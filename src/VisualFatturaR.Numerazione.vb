' When the numbering combo box's selection changes, this resets the type, month and year fields,
' clears the current invoice, reapplies the year filter and refills the invoice grid, while typing
' into that combo box is blocked.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox11.KeyPress
        ' Marking every keypress as handled discards the typed character, so the value changes
        ' only by picking from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox11_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox11.SelectedIndexChanged
        'amso cDI i cambio anche tipo, mese e anno 
        ComboBox1.Text = "Selezionare" 'tipo
        ComboBox9.Text = "Selezionare" 'mese
        ComboBox7.Text = "" 'anno
        cancellafattura()
        filtroanno()
        riempiGRIGLIAfatture()
    End Sub

    Private Sub PrintPreviewDialog1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPreviewDialog1.Load
    End Sub

End Class
