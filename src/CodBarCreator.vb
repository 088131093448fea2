''' <summary>
''' Declares CodBarCreator as a public class with no members or behavior of its own.
''' </summary>
Public Class CodBarCreator

End Class
