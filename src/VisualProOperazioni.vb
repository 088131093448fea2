''' <summary>
''' Declares the class with an empty body, so it adds no members here.
''' </summary>
Public Class VisualProOperazioni

End Class
