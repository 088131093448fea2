''' <summary>
''' Declares the class; this declaration adds no members, fields or behaviour.
''' </summary>
Public Class zInsRappresentante

End Class
