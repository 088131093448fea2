''' <summary>
''' Declares zMerceOrdinata with an empty body, adding no fields, methods or events here.
''' </summary>
Public Class zMerceOrdinata

End Class
