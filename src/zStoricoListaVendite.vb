''' <summary>
''' Declares zStoricoListaVendite as a public class; this declaration adds no members.
''' </summary>
Public Class zStoricoListaVendite

End Class
