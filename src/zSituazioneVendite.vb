''' <summary>
''' Declares zSituazioneVendite as a public class; this declaration adds no members.
''' </summary>
Public Class zSituazioneVendite

End Class
