''' <summary>
''' Declares a public class; its body is empty, with no members declared.
''' </summary>
Public Class ServerRemoto

End Class
