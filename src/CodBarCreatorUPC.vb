''' <summary>
''' Declares CodBarCreatorUPC as a public class with no members or behavior of its own.
''' </summary>
Public Class CodBarCreatorUPC

End Class
