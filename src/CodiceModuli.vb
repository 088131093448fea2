''' <summary>
''' Declares CodiceModuli as a public class with no members or behavior of its own.
''' </summary>
Public Class CodiceModuli

End Class
