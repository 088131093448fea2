''' <summary>
''' Declares a public class whose body is empty, so it holds no state or logic.
''' </summary>
Public Class InsolutiCliente

End Class
