''' <summary>
''' Declares this class with an empty body, defining no members here.
''' </summary>
Public Class ImpostazioniFidelity

End Class
