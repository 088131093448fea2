''' <summary>
''' Declares a public class whose body contains no fields, properties or methods.
''' </summary>
Public Class StoricoListaVendite

End Class
