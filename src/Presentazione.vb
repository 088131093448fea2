''' <summary>
''' Finestra di avvio: Principale_Load la mostra prima dei controlli di partenza e
''' Principale_Shown la chiude (anche dopo un errore).
''' </summary>
Public Class Presentazione

End Class
