''' <summary>
''' Declares the class with an empty body, holding no fields, methods or handlers.
''' </summary>
Public Class MerceOrdinata

End Class
