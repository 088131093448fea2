''' <summary>
''' Declares a public class whose body here adds no state or logic.
''' </summary>
Public Class zScaricoMerce

End Class
