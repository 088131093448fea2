''' <summary>
''' An empty public class: nothing is declared between its opening and End Class.
''' </summary>
Public Class PartitaDoppia

End Class
