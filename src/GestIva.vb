''' <summary>
''' Declares a class with an empty body: it defines no members or behaviour here.
''' </summary>
Public Class GestIva

End Class
