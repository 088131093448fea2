''' <summary>
''' Declares zSchedaFornitore as a public class; this declaration adds no members.
''' </summary>
Public Class zSchedaFornitore

End Class
