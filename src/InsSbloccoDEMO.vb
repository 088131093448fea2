''' <summary>
''' Declares an empty public class with no members and no behaviour of its own.
''' </summary>
Public Class InsSbloccoDEMO

End Class
