''' <summary>
''' Declares a public class with an empty body, adding no members or behaviour.
''' </summary>
Public Class ListaCarrelli

End Class
