Public Class ModDipendente

End Class
