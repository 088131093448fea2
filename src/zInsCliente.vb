''' <summary>
''' Declares the public class; nothing is defined inside its body.
''' </summary>
Public Class zInsCliente

End Class
