''' <summary>
''' Declares a public class whose body defines no members, neither state nor methods.
''' </summary>
Public Class RiattivaUtente

End Class
