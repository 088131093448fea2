''' <summary>
''' Declares the class with an empty body, so nothing is defined in this declaration.
''' </summary>
Public Class zAnagraficaFidelity

End Class
