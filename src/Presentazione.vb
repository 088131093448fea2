''' <summary>
''' Finestra di avvio: Principale_Load la mostra prima dei controlli di partenza e
''' Principale_Shown la chiude (anche dopo un errore).
''' </summary>
Public Class Presentazione

    ''' <summary>
    ''' Principale_Load tiene occupato il thread da Show fino a Close, quindi la finestra si
    ''' disegna subito invece di aspettare il ciclo dei messaggi.
    ''' </summary>
    Private Sub Presentazione_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Visible Then Refresh()
    End Sub

End Class
