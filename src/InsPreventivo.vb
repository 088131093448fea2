''' <summary>
''' Declares the InsPreventivo class, whose body adds no fields or methods.
''' </summary>
Public Class InsPreventivo

End Class
