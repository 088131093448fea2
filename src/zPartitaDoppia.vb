''' <summary>
''' Declares a public class whose body holds no fields, methods or other members.
''' </summary>
Public Class zPartitaDoppia

End Class
