''' <summary>
''' Declares a public class with an empty body that declares no fields, methods or events.
''' </summary>
Public Class EliminaMerce

End Class
