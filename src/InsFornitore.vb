Public Class InsFornitore

    ' The tax-code calculator writes the code it made into this window's TextBox4 when it closes.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        CaclocaCodFisc.MdiParent = Principale
        CaclocaCodFisc.Show()
    End Sub

End Class
