Public Class InsRappresentante

End Class
