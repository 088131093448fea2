Public Class InsFornitore

End Class
