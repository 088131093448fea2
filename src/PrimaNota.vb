''' <summary>
''' A public class with no members: no fields, methods or event handlers.
''' </summary>
Public Class PrimaNota

End Class
