' Loads and saves a single record, the row with ID 1 of Table04, through MySQL, showing its six
' values in TextBox1 to TextBox6. The connection strings are built from the main form's text
' boxes, and every method shares the MySQL connection field. Each step opens that connection only
' when it is closed and closes it again afterwards. CaricaDati fills the boxes when the form is
' shown. The button runs salva, which inserts or updates the row and then writes a log row to
' Operazioni.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Public Class zDatiMerce

    Private objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The string is assembled once, when this form instance is created, so later edits to
    ''' Principale's boxes only take effect in a new instance.
    ''' </summary>
    Dim objConnection As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub zDatiMerce_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Shown fires after the window is first displayed, so the query runs with the form already
    ''' visible.
    ''' </summary>
    Private Sub zDatiMerce_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CaricaDati()
    End Sub

    ''' <summary>
    ''' Counts the rows with ID 1 before reading any, so the data reader is only read when the row
    ''' exists; with a count of zero the text boxes keep their current contents.
    ''' </summary>
    Private Sub CaricaDati()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strQuery As String
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim Conta As Integer
        strQuery = "SELECT count(*) FROM Table04 WHERE ID=" & (1) & ""
        objCommand = New MySqlCommand(strQuery, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Conta = objReader(0)
        objReader.Close()
        If Conta > 0 Then
            strQuery = "SELECT * FROM Table04 WHERE ID=" & (1) & ""
            objCommand = New MySqlCommand(strQuery, objConnection)
            objReader = objCommand.ExecuteReader()
            objReader.Read()

            ' Fields are taken by position: ordinals 2 to 7 go to TextBox1 to TextBox6, and
            ' ordinals 0 and 1 are not shown, so the column order of Table04 decides which box
            ' gets which value. A DBNull value prints as an empty string.
            TextBox1.Text = objReader(2).ToString
            TextBox2.Text = objReader(3).ToString
            TextBox3.Text = objReader(4).ToString
            TextBox4.Text = objReader(5).ToString
            TextBox5.Text = objReader(6).ToString
            TextBox6.Text = objReader(7).ToString

            objReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        salva()
    End Sub

    ''' <summary>
    ''' Works as an upsert for ID 1: it counts the rows, closes the connection, reopens it for
    ''' either UPDATE or INSERT, then reopens it once more for the log entry.
    ''' </summary>
    Private Sub salva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strQuery As String
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim Conta As Integer
        Dim objDataAdapterLog As MySqlDataAdapter
        strQuery = "SELECT count(*) FROM Table04 WHERE ID=" & (1) & ""
        objCommand = New MySqlCommand(strQuery, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        Conta = objReader(0)
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' On an empty table the count is 0, so the INSERT branch runs; from then on the count is 1
        ' and saves take the UPDATE branch.
        If Conta > 0 Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            strQuery = "UPDATE Table04 SET CampoA1=@CampoA1,CampoA2=@CampoA2,CampoA3=@CampoA3,CampoA4=@CampoA4,CampoA5=@CampoA5,CampoA6=@CampoA6 WHERE ID=1"
            Dim DbCommand = New MySql.Data.MySqlClient.MySqlCommand(strQuery, objConnection)
            DbCommand.Parameters.AddWithValue("@CampoA1", TextBox1.Text)
            DbCommand.Parameters.AddWithValue("@CampoA2", TextBox2.Text)
            DbCommand.Parameters.AddWithValue("@CampoA3", TextBox3.Text)
            DbCommand.Parameters.AddWithValue("@CampoA4", TextBox4.Text)
            DbCommand.Parameters.AddWithValue("@CampoA5", TextBox5.Text)
            DbCommand.Parameters.AddWithValue("@CampoA6", TextBox6.Text)
            Dim objDataAdapter As MySqlDataAdapter
            ' The Finally block closes the connection even if the UPDATE throws, and the exception
            ' still propagates to the caller.
            Try
                objDataAdapter = DbCommand.ExecuteScalar
            Finally
                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If
            End Try
        Else
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' ID is written as the literal 1, so the inserted row is the same one that CaricaDati
            ' and the UPDATE branch select.
            strQuery = "INSERT INTO Table04 (ID,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6) VALUES (1,@CampoA1,@CampoA2,@CampoA3,@CampoA4,@CampoA5,@CampoA6)"
            Dim DbCommand = New MySql.Data.MySqlClient.MySqlCommand(strQuery, objConnection)
            DbCommand.Parameters.AddWithValue("@CampoA1", TextBox1.Text)
            DbCommand.Parameters.AddWithValue("@CampoA2", TextBox2.Text)
            DbCommand.Parameters.AddWithValue("@CampoA3", TextBox3.Text)
            DbCommand.Parameters.AddWithValue("@CampoA4", TextBox4.Text)
            DbCommand.Parameters.AddWithValue("@CampoA5", TextBox5.Text)
            DbCommand.Parameters.AddWithValue("@CampoA6", TextBox6.Text)
            Dim objDataAdapter As MySqlDataAdapter
            objDataAdapter = DbCommand.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim pc As String
        pc = Principale.TextBox6.Text

        ' The log text is fixed, and the user comes from Principale.TextBox6. The time is built
        ' without zero padding, so 9:05 reaches DataMySql as "9:5".
        strQuery = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,'Modificati dati merce',@Utente);"
        objCommand = New MySqlCommand(strQuery, objConnection)
        objCommand.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        objCommand.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Hour & ":" & Now.Minute, ""))
        objCommand.Parameters.AddWithValue("@Utente", pc)
        ' The log insert runs after both branches, so a save that throws never writes a log row.
        objDataAdapterLog = objCommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

End Class
