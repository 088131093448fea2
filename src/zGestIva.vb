''' <summary>
''' Declares the public class with nothing inside: no state and no behavior.
''' </summary>
Public Class zGestIva

End Class
