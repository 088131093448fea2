''' <summary>
''' Declares a public class; the body between declaration and End Class is empty.
''' </summary>
Public Class RubricaTelefonica

End Class
