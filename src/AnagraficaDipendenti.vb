' Fills the grid with every Dipendenti row, sorted by surname and then by name, each time the form
' loads. Double-clicking a data row opens the employee card as an MDI child of Principale. The
' connection is opened only for the read and is closed again in Finally.
Imports System.Data.OleDb

''' <summary>
''' Elenco degli operatori (tabella Dipendenti). La colonna 0 della griglia tiene l'ID: un doppio
''' clic su una riga apre SchedaDipendente, che legge l'ID dalla riga corrente e chiude l'elenco.
''' </summary>
Public Class AnagraficaDipendenti

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form instance is created.
    ''' A later change to that box is not seen by this instance.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    Private Sub AnagraficaDipendenti_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        riempilista()
    End Sub

    Private Sub riempilista()
        ' Clearing first keeps a repeated load from appending duplicate rows.
        DataGridView1.Rows.Clear()
        Try
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim objCommand As New OleDbCommand("SELECT ID,Cognome,Nome FROM Dipendenti ORDER BY Cognome,Nome", objConnection)
            Dim objReader As OleDbDataReader = objCommand.ExecuteReader()
            While objReader.Read()
                DataGridView1.Rows.Add(objReader.Item(0), objReader.Item(1).ToString, objReader.Item(2).ToString)
            End While
            objReader.Close()
        Catch ex As Exception
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        Finally
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' A double-click on the column header gives RowIndex -1, which opens nothing.
        If e.RowIndex < 0 Then Exit Sub
        SchedaDipendente.MdiParent = Principale
        SchedaDipendente.Show()
    End Sub

End Class
