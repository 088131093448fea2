Public Class InsCliente

End Class
