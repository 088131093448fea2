Public Class ModRappresentante

End Class
