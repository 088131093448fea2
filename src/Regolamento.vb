''' <summary>
''' Declares a public class with an empty body: no fields, properties or methods.
''' </summary>
Public Class Regolamento

End Class
