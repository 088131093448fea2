Public Class ModCliente

End Class
