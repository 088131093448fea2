''' <summary>
''' Declares a public class whose body is empty, so it defines no members.
''' </summary>
Public Class ElencoUtenti

End Class
