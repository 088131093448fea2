''' <summary>
''' Declares the ModRicevutaFiscale class with an empty body: no fields, methods or handlers.
''' </summary>
Public Class ModRicevutaFiscale

End Class
