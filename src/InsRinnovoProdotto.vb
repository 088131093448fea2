''' <summary>
''' Declares an empty public class that has no fields, methods or behaviour.
''' </summary>
Public Class InsRinnovoProdotto

End Class
