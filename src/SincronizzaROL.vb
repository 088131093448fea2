''' <summary>
''' Declares a public class whose body contains no fields, properties or methods.
''' </summary>
Public Class SincronizzaROL

End Class
