''' <summary>
''' Declares a class with no members in its body, so it defines no behaviour.
''' </summary>
Public Class GestioneOfferte

End Class
