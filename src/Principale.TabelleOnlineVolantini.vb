' Makes sure three MySQL tables for flyers exist, creating any that is missing. Each method builds
' its own connection from the four server text boxes, probes its table with a count query, and
' runs a create statement only when that probe throws. The methods share no state beyond those
' text boxes and can run in any order. Only DBVolantini is seeded with data after creation.
Imports MySql.Data.MySqlClient

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the flyer register table VolantiniTot if it is missing. The table counts as missing
    ''' when the count query reports that it does not exist.
    ''' </summary>
    Private Sub iTabVolantiniTot()
        Dim mysqlConn As MySqlConnection
        ' The connection string is rebuilt from the text boxes on every call, so edits to server,
        ' database, user or password apply the next time any of these methods runs. Connect
        ' Timeout is 30 seconds.
        mysqlConn = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim cmm As String
        Dim cmd As MySqlCommand
        Dim reader As MySqlDataReader
        Try
            If mysqlConn.State = ConnectionState.Closed Then
                mysqlConn.Open()
            End If
            ' The count itself is discarded; the query only tests whether the table exists. If it
            ' succeeds, the method closes the connection and does nothing else.
            cmm = "SELECT count(*) FROM VolantiniTot"
            cmd = New MySqlCommand(cmm, mysqlConn)
            reader = cmd.ExecuteReader()
            reader.Read()
            Dim xID = reader(0)
            reader.Close()
            If mysqlConn.State = ConnectionState.Open Then
                mysqlConn.Close()
            End If
        Catch ex As MySqlException When ex.Number = MySqlErrorCode.NoSuchTable
            ' The connection is normally still open here; it is reopened only if it has
            ' closed.
            If mysqlConn.State = ConnectionState.Closed Then
                mysqlConn.Open()
            End If
            ' AUTO_INCREMENT on ID lets inserts leave the ID out. Data1 and Validità are date
            ' columns, and noteO holds free text of any length.
            cmm = "create table VolantiniTot (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Protocollo VARCHAR(255),nome VARCHAR(255), codice VARCHAR(255), Titolo VARCHAR(255), Data1 date, Validità date ,noteO LONGTEXT)"
            cmd = New MySqlCommand(cmm, mysqlConn)
            Dim adapter As MySqlDataAdapter
            adapter = cmd.ExecuteScalar
            If mysqlConn.State = ConnectionState.Open Then
                mysqlConn.Close()
            End If
        Finally
            ' Disposal runs on every path, including when an error other than a missing table
            ' escapes the Catch and propagates to the caller.
            mysqlConn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same probe-then-create pattern for DBVolantini, but this Catch takes any Exception. A
    ''' failure of the probe for any reason, not only a missing table, leads to the create and
    ''' insert steps.
    ''' </summary>
    Private Sub iTabVolantini()
        Dim mysqlConn As MySqlConnection
        mysqlConn = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim cmm As String
        Dim cmd As MySqlCommand
        Dim reader As MySqlDataReader
        Try
            If mysqlConn.State = ConnectionState.Closed Then
                mysqlConn.Open()
            End If
            cmm = "SELECT count(*) FROM DBVolantini"
            cmd = New MySqlCommand(cmm, mysqlConn)
            reader = cmd.ExecuteReader()
            reader.Read()
            Dim xID = reader(0)
            reader.Close()
            If mysqlConn.State = ConnectionState.Open Then
                mysqlConn.Close()
            End If
        Catch ex As Exception
            If mysqlConn.State = ConnectionState.Closed Then
                mysqlConn.Open()
            End If
            cmm = "create table DBVolantini (ID int primary key, DBV LONGTEXT)"
            cmd = New MySqlCommand(cmm, mysqlConn)
            Dim adapter As MySqlDataAdapter
            adapter = cmd.ExecuteScalar
            ' The table has no AUTO_INCREMENT, so the single seed row gets an explicit ID of 1.
            ' Its DBV value is the current TextBox5 text, sent as a parameter rather than spliced
            ' into the SQL.
            cmm = "INSERT INTO DBVolantini (ID,DBV) VALUES (1,@DBV)"
            cmd = New MySqlCommand(cmm, mysqlConn)
            cmd.Parameters.AddWithValue("@DBV", TextBox5.Text)
            Dim adapter2 As MySqlDataAdapter
            adapter2 = cmd.ExecuteScalar
            If mysqlConn.State = ConnectionState.Open Then
                mysqlConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Checks for OfferteVolantini and creates it when the count probe throws any Exception.
    ''' </summary>
    Private Sub iTabOfferteVolantini()
        Dim mysqlConn As MySqlConnection
        mysqlConn = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim cmm As String
        Dim cmd As MySqlCommand
        Dim reader As MySqlDataReader
        Try
            If mysqlConn.State = ConnectionState.Closed Then
                mysqlConn.Open()
            End If
            cmm = "SELECT count(*) FROM OfferteVolantini"
            cmd = New MySqlCommand(cmm, mysqlConn)
            reader = cmd.ExecuteReader()
            reader.Read()
            ' If the probe succeeds, COUNT(*) always yields a number, so the CInt conversion holds
            ' for any existing table.
            Dim xID As Integer = CInt(reader(0))
            reader.Close()
            If mysqlConn.State = ConnectionState.Open Then
                mysqlConn.Close()
            End If
        Catch ex As Exception
            If mysqlConn.State = ConnectionState.Closed Then
                mysqlConn.Open()
            End If
            ' Each row holds one offer code and title, then three item slots numbered 1 to 3. Each
            ' slot has a title, a code, three text lines and a double price. The row ends with
            ' imgO and noteO as unbounded text.
            cmm = "create table OfferteVolantini (ID INTEGER NOT NULL AUTO_INCREMENT primary key,CodiceOfferta VARCHAR(255),Titolo VARCHAR(255),Titolo1 VARCHAR(255),Codice1 VARCHAR(255),riga11 VARCHAR(255),riga12 VARCHAR(255),riga13 VARCHAR(255),prezz1 double,Titolo2 VARCHAR(255),Codice2 VARCHAR(255),riga21 VARCHAR(255),riga22 VARCHAR(255),riga23 VARCHAR(255),prezz2 double,Titolo3 VARCHAR(255),Codice3 VARCHAR(255),riga31 VARCHAR(255),riga32 VARCHAR(255),riga33 VARCHAR(255),prezz3 double,imgO LONGTEXT,noteO LONGTEXT)"

            cmd = New MySqlCommand(cmm, mysqlConn)
            Dim adapter As MySqlDataAdapter
            adapter = cmd.ExecuteScalar
            If mysqlConn.State = ConnectionState.Open Then
                mysqlConn.Close()
            End If
        End Try
    End Sub
End Class
