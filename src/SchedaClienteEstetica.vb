''' <summary>
''' Declares a public class whose body here defines no members or behaviour.
''' </summary>
Public Class SchedaClienteEstetica

End Class
