Imports System.Data.OleDb

''' <summary>
''' Mostra i codici a barre in coda (tabella TabCodaCaricoCodBar, a cui il carico merce aggiunge
''' una riga per ogni prodotto caricato). CaricoMerce chiama caricaLISTA dopo ogni carico mentre
''' questa finestra è aperta.
''' </summary>
Public Class CodaStampaCodBar

    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    Private Sub CodaStampaCodBar_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        caricaLISTA()
    End Sub

    Public Sub caricaLISTA()
        DataGridView1.Rows.Clear()
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim objCommand As New OleDbCommand("SELECT ID,CODBAR,Modello,Colore,Prezzo,Linea FROM TabCodaCaricoCodBar ORDER BY ID", objConnection)
            Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
            While objReader.Read()
                DataGridView1.Rows.Add(objReader.Item(0), objReader.Item(1).ToString, objReader.Item(2).ToString, objReader.Item(3).ToString, objReader.Item(4).ToString, objReader.Item(5).ToString)
            End While
            objReader.Close()
        Catch ex As Exception
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        Finally
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub

End Class
