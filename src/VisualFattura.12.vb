Imports MySql.Data.MySqlClient
Partial Public Class VisualFattura
    Inherits Form

    Public Function ControlloDecimali(Cifra) As String
        Dim Variabile As String = Cifra.ToString.Replace(".", ",")

        If Variabile.Contains(",") Then
            ' A single decimal digit is padded, so 12,5 becomes 12,50; three or more decimals are
            ' left unchanged.
            If Variabile(Variabile.Length - 2) = "," Then
                Variabile = Variabile + "0"
            End If
        Else
            ' Whole numbers get two zero decimals: 12 becomes 12,00.
            Variabile = Variabile + ",00"
        End If

        Return Variabile

    End Function

    Private Sub TextBox172_TextChanged(sender As Object, e As EventArgs) Handles TextBox172.TextChanged

    End Sub
End Class
