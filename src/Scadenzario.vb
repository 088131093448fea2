''' <summary>
''' Declares a public class whose empty body holds no fields, events or methods.
''' </summary>
Public Class Scadenzario

End Class
