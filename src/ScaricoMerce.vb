''' <summary>
''' Declares a public class with an empty body, adding no state or behaviour.
''' </summary>
Public Class ScaricoMerce

End Class
