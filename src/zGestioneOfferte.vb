''' <summary>
''' Declares the public class; the body is empty, with no members.
''' </summary>
Public Class zGestioneOfferte

End Class
