''' <summary>
''' Declares the ModPreventivo class with an empty body: no fields, methods or handlers.
''' </summary>
Public Class ModPreventivo

End Class
