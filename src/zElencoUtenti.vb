''' <summary>
''' Declares the public class with an empty body: no fields, methods or events.
''' </summary>
Public Class zElencoUtenti

End Class
