''' <summary>
''' Declares a public class whose body holds no fields, methods or handlers.
''' </summary>
Public Class OpzioniAvvisi

End Class
