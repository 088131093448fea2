''' <summary>
''' Declares the public class; its body defines no fields, methods or events.
''' </summary>
Public Class zEliminaMerce

End Class
