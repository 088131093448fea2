''' <summary>
''' Declares zModCliente with an empty body, so it defines no state or behaviour here.
''' </summary>
Public Class zModCliente

End Class
