''' <summary>
''' Declares a public class with nothing between its opening and End Class.
''' </summary>
Public Class RicercaMerce

End Class
