' Makes sure a Jet (Access) database, whose file path is read from TextBox5, has a table and a
' column the rest of the form relies on. Each method first runs a probe query and treats any
' exception from it as a sign that the object is missing, then creates it in the Catch block. Each
' opens its own connection and disposes of it in Finally.
Imports System.Data
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO.Directory
Imports System.IO.File
Partial Public Class Principale
    Inherits System.Windows.Forms.Form


    Private Sub TabNumeroAssistenza()
        Dim cnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + TextBox5.Text + ";Persist Security Info=False"
        Dim cn As New OleDbConnection(cnString)
        Dim sql As String
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            ' Controllo se esiste la tabella 
            sql = "SELECT count(*) FROM TABNumeroAssistenza"
            ' If TABNumeroAssistenza does not exist, this query throws and control moves to the
            ' Catch block.
            Dim cmd As New OleDbCommand(sql, cn)
            Dim r As OleDbDataReader = cmd.ExecuteReader
            r.Read()
            Dim Test As Object = r.Item(0) 'count(*)
            r.Close()
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        Catch ex As Exception
            ' When the probe fails after the connection was opened, the connection is still open
            ' here, so it is opened again only if it is closed.
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            sql = "create table TABNumeroAssistenza (ID int primary key, NumeroAssistenza int)"
            Dim cma As OleDbCommand = New OleDbCommand(sql, cn)
            Dim myAdapter As OleDbDataAdapter = CType(cma.ExecuteScalar(), OleDbDataAdapter)

            ' Seeds the new table with one row: ID 0, holding the starting number 1000000.
            sql = "INSERT INTO TABNumeroAssistenza (ID,NumeroAssistenza) VALUES (0,1000000)"
            Dim cmd1 As OleDbCommand = New OleDbCommand(sql, cn)
            Dim myAdapter1 As OleDbDataAdapter = CType(cmd1.ExecuteScalar(), OleDbDataAdapter)

            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        Finally
            ' Runs on both paths, so the connection is released whether the table already existed
            ' or was just created.
            cn.Dispose()
        End Try
    End Sub

    Private Sub TabFattureMarchioCE()
        Dim cnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + TextBox5.Text + ";Persist Security Info=False"
        Dim cn As New OleDbConnection(cnString)
        Dim sql As String
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            ' Controllo se esiste il campo 
            sql = "SELECT count(MarchioCE) FROM Fatture"
            ' If the Fatture table has no MarchioCE column, this query throws and the Catch block
            ' adds it.
            Dim cmd As New OleDbCommand(sql, cn)
            Dim r As OleDbDataReader = cmd.ExecuteReader
            r.Read()
            Dim Test As Object = r.Item(0) ' count(MarchioCE)
            r.Close()
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        Catch ex As Exception
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            sql = "alter table Fatture add column MarchioCE text(255) DEFAULT 'NO'"
            Dim cma As OleDbCommand = New OleDbCommand(sql, cn)
            Dim myAdapter As OleDbDataAdapter = CType(cma.ExecuteScalar(), OleDbDataAdapter)

            ' Sets MarchioCE to 'NO' on every row, including rows that existed before the column
            ' was added.
            sql = "UPDATE Fatture SET MarchioCE='NO'"
            cma = New OleDbCommand(sql, cn)
            cma.ExecuteScalar()
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        Finally
            cn.Dispose()
        End Try
    End Sub

End Class
