''' <summary>
''' Declares a public class with no members, state or behaviour.
''' </summary>
Public Class zListaCarrelli

End Class
