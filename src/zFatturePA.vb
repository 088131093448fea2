''' <summary>
''' Declares the public class, whose body here holds no members or logic.
''' </summary>
Public Class zFatturePA

End Class
