''' <summary>
''' Declares a class that has no members and does nothing on its own.
''' </summary>
Public Class zVisualProOperazioni

End Class
