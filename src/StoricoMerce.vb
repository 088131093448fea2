''' <summary>
''' Declares a public class with an empty body and no members declared.
''' </summary>
Public Class StoricoMerce

End Class
