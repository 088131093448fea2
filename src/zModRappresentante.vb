''' <summary>
''' An empty public class with no members, so creating one does nothing.
''' </summary>
Public Class zModRappresentante

End Class
