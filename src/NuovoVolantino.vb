''' <summary>
''' A public class with an empty body: no fields, methods or handlers.
''' </summary>
Public Class NuovoVolantino

End Class
