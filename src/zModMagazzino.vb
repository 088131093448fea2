''' <summary>
''' An empty public class that holds no state and defines no behavior.
''' </summary>
Public Class zModMagazzino

End Class
