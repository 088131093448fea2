''' <summary>
''' Declares a public class whose body is empty, holding neither fields nor methods.
''' </summary>
Public Class RaccoltaPunti

End Class
