''' <summary>
''' Declares CercaROL as a public class with no members or behavior of its own.
''' </summary>
Public Class CercaROL

End Class
