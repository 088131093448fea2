''' <summary>
''' Declares a class whose body is empty, so it adds no fields or methods.
''' </summary>
Public Class GestTipologiaMerce

End Class
