''' <summary>
''' Declares a public class with an empty body, so it holds no state or logic.
''' </summary>
Public Class FatturePA

End Class
