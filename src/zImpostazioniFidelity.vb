''' <summary>
''' Declares the public class with an empty body and no members.
''' </summary>
Public Class zImpostazioniFidelity

End Class
