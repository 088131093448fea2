''' <summary>
''' Declares a class whose body, as written, holds no fields, methods or events.
''' </summary>
Public Class GestAbbonamenti

End Class
