''' <summary>
''' Declares a public class; its body is empty, so it adds no behaviour.
''' </summary>
Public Class RevOrdinazione

End Class
