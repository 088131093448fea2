' Creates the PromozioneBonus instance and sets up its components through InitializeComponent.
Imports System.Data.SqlClient
Imports System.Drawing.Image
Partial Public Class PromozioneBonus
    Public Sub New()
        InitializeComponent()

    End Sub

End Class
