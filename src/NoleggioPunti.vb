''' <summary>
''' An empty public class that declares no fields, methods or event handlers.
''' </summary>
Public Class NoleggioPunti

End Class
