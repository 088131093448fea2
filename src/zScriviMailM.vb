''' <summary>
''' Declares zScriviMailM as a public class; this declaration adds no members.
''' </summary>
Public Class zScriviMailM

End Class
