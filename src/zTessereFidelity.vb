''' <summary>
''' Declares zTessereFidelity as a public class; this declaration adds no members.
''' </summary>
Public Class zTessereFidelity

End Class
