' Brings an existing MySQL database up to the schema the program expects, one table or column per
' method. Each method builds its own connection from the server, database, user and password text
' boxes on the Principale form, then runs a cheap probe query against the object it checks. An
' exception from the probe is taken to mean the object is missing, and the Catch block creates the
' table or adds the column on the same connection. The methods keep no state between calls beyond
' the database itself, and errors raised while creating leave the method after Finally disposes
' the connection.
Imports MySql.Data.MySqlClient
Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds an integer IPC column to Fatture when it is missing. Rows already in Fatture get NULL
    ''' in the new column.
    ''' </summary>
    Private Sub i2TabFatturaIvaPerCassa()
        ' The connection string is rebuilt from the Principale text boxes on every call, with a 30
        ' second connect timeout; every method here repeats it, so a change to the connection
        ' settings must be made in each one.
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            ' A newly constructed connection is Closed, so this guard simply opens it; the same
            ' guard opens every method in this file.
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            ' Counting a named column makes MySQL resolve that name, so the query fails when IPC
            ' does not exist; on an empty Fatture it still returns one row holding 0, so an empty
            ' table does not trigger the ALTER.
            Dim qTabl As String = "SELECT count(IPC) FROM Fatture"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            ' Any exception from the Try block lands here, not only an unknown column. If the
            ' probe failed after Open, the connection is still Open and is reused; if Open itself
            ' failed, this second Open is tried and its exception leaves the method through
            ' Finally.
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qExecTabl As String = "alter table Fatture add column IPC int"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerExecTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            ' Runs on both paths, including when the Catch block throws, so the connection is
            ' disposed whatever the outcome.
            connectionMysql.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Counts the Table19 rows whose CODICE is 'MOD2'. Here the Catch block only closes the
    ''' connection, so a missing Table19 or any other failure is swallowed: nothing is created and
    ''' nothing reaches the caller.
    ''' </summary>
    Private Sub i2Tab19ModuloMOD2()
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM Table19 WHERE CODICE='MOD2'"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If tablCount = 0 Then

            End If
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            ' When Open itself threw, the state is still Closed and this Close is skipped.
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Creates IvaPreventivi when its probe fails, then reads back the day, month and year of every
    ''' row in Preventivi. When the probe succeeds, Preventivi is never read.
    ''' </summary>
    Private Sub i2TabIvaPreventivi()
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM IvaPreventivi"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            ' MySQL generates ID starting from 1. IDFattura and IVA1 to IVA4 are plain nullable
            ' ints with no foreign key or index.
            Dim qExecTabl As String = "create table IvaPreventivi (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            ' The count is read and its reader closed before the data reader opens, because a
            ' MySQL connection allows only one open reader at a time.
            Dim qTabl As String = "SELECT count(*) FROM Preventivi"
            Dim cmdTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readTabl As MySqlDataReader = cmdTabl.ExecuteReader
            readTabl.Read()
            Dim conteggio As Object = readTabl(0)
            readTabl.Close()
            ' conteggio is an Object holding MySQL's COUNT result, so this comparison and the loop
            ' bound below are resolved by late binding; with 0 rows no data reader is opened at
            ' all.
            If conteggio > 0 Then
                qTabl = "SELECT ID,Giorno,Mese,Anno FROM Preventivi"
                Dim cmdData As New MySqlCommand(qTabl, connectionMysql)
                Dim readDataCmd As MySqlDataReader = cmdData.ExecuteReader
                ' Runs exactly conteggio times: 3 rows give iD 0, 1 and 2, with one Read per pass.
                For iD As Integer = 0 To conteggio - 1
                    ' Index 0 is ID and indices 1 to 3 are Giorno, Mese and Anno, in the order of
                    ' the SELECT; the Date constructor below takes them reversed, as year, month,
                    ' day.
                    readDataCmd.Read()
                    ' Each date is built from its day, month and year parts regardless of the
                    ' current culture, so 5, 3, 2012 gives 5 March 2012. A combination that is not
                    ' a valid date throws out of this Catch block to the caller.
                    Dim dataScrittura As Date = New Date(CInt(readDataCmd(3)), CInt(readDataCmd(2)), CInt(readDataCmd(1)))
                    Dim dataLavorazione As Object = "17/09/2011"
                Next
                ' Closing the reader frees the connection so the Close below can run.
                readDataCmd.Close()

            End If
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            connectionMysql.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Follows the same steps as i2TabIvaPreventivi, with IvaOrdinazioni as the table created and
    ''' Ordinazioni as the source of the dates read after creation.
    ''' </summary>
    Private Sub i2TabIvaOrdinazioni()
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM IvaOrdinazioni"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qExecTabl As String = "create table IvaOrdinazioni (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            Dim qTabl As String = "SELECT count(*) FROM Ordinazioni"
            Dim cmdTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readTabl As MySqlDataReader = cmdTabl.ExecuteReader
            readTabl.Read()
            Dim conteggio As Object = readTabl(0)
            readTabl.Close()
            ' With 0 rows in Ordinazioni the new table is still created, and only the date read is
            ' skipped.
            If conteggio > 0 Then
                qTabl = "SELECT ID,Giorno,Mese,Anno FROM Ordinazioni"
                Dim cmdData As New MySqlCommand(qTabl, connectionMysql)
                Dim readDataCmd As MySqlDataReader = cmdData.ExecuteReader
                For iD As Integer = 0 To conteggio - 1
                    readDataCmd.Read()
                    ' A NULL in Giorno, Mese or Anno makes CInt throw on DBNull, and an
                    ' out-of-range part, such as month 13, makes the constructor throw; either
                    ' error ends the method.
                    Dim dataScrittura As Date = New Date(CInt(readDataCmd(3)), CInt(readDataCmd(2)), CInt(readDataCmd(1)))
                    Dim dataLavorazione As Object = "17/09/2011"
                Next
                readDataCmd.Close()

            End If
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            connectionMysql.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Creates IvaRicFisc when its probe fails and reads the date parts of RicevuteFiscali. The
    ''' created table and the source table have different names here, so both strings must change
    ''' together in any rename.
    ''' </summary>
    Private Sub i2TabIvaRicFisc()
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM IvaRicFisc"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            ' Same column layout as IvaPreventivi and IvaOrdinazioni, so code that reads one of
            ' these tables reads all of them the same way.
            Dim qExecTabl As String = "create table IvaRicFisc (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            Dim qTabl As String = "SELECT count(*) FROM RicevuteFiscali"
            Dim cmdTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readTabl As MySqlDataReader = cmdTabl.ExecuteReader
            readTabl.Read()
            Dim conteggio As Object = readTabl(0)
            readTabl.Close()
            If conteggio > 0 Then
                qTabl = "SELECT ID,Giorno,Mese,Anno FROM RicevuteFiscali"
                Dim cmdData As New MySqlCommand(qTabl, connectionMysql)
                Dim readDataCmd As MySqlDataReader = cmdData.ExecuteReader
                ' The bound comes from the earlier count, so the number of Read calls matches the
                ' rows that existed when RicevuteFiscali was counted.
                For iD As Integer = 0 To conteggio - 1
                    readDataCmd.Read()
                    Dim dataScrittura As Date = New Date(CInt(readDataCmd(3)), CInt(readDataCmd(2)), CInt(readDataCmd(1)))
                    Dim dataLavorazione As Object = "17/09/2011"
                Next
                readDataCmd.Close()

            End If
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            connectionMysql.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Creates IvaFattureR when its probe fails, then reads the Giorno, Mese and Anno of each
    ''' FattureR row, in the same steps as the other Iva tables.
    ''' </summary>
    Private Sub i2TabIvaFattureR()
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM IvaFattureR"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qExecTabl As String = "create table IvaFattureR (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            Dim qTabl As String = "SELECT count(*) FROM FattureR"
            Dim cmdTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readTabl As MySqlDataReader = cmdTabl.ExecuteReader
            readTabl.Read()
            Dim conteggio As Object = readTabl(0)
            readTabl.Close()
            ' FattureR with no rows still gets its IvaFattureR table; only the date read is
            ' skipped.
            If conteggio > 0 Then
                qTabl = "SELECT ID,Giorno,Mese,Anno FROM FattureR"
                Dim cmdData As New MySqlCommand(qTabl, connectionMysql)
                Dim readDataCmd As MySqlDataReader = cmdData.ExecuteReader
                For iD As Integer = 0 To conteggio - 1
                    readDataCmd.Read()
                    Dim dataScrittura As Date = New Date(CInt(readDataCmd(3)), CInt(readDataCmd(2)), CInt(readDataCmd(1)))
                    Dim dataLavorazione As Object = "17/09/2011"
                Next
                readDataCmd.Close()

            End If
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            connectionMysql.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Creates both OpzioniIva and IvaFatture when the IvaFatture probe fails, then reads the date
    ''' parts of every Fatture row.
    ''' </summary>
    Private Sub i2TabIvaFatture()
        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM IvaFatture"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            ' OpzioniIva is created first, and its ID is a plain primary key without
            ' AUTO_INCREMENT, so rows must supply their own ID. If OpzioniIva already exists, this
            ' statement throws and the IvaFatture creation below is never reached.
            Dim qTabl As String = "create table OpzioniIva (ID int primary key,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim commandExecTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar

            ' IvaFatture uses the same auto-increment layout as the other Iva tables.
            qTabl = "create table IvaFatture (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim cmdIvaFattureAdd As New MySqlCommand(qTabl, connectionMysql)
            Dim adpt As MySqlDataAdapter = cmdIvaFattureAdd.ExecuteScalar

            ' Fatture is the same table whose IPC column i2TabFatturaIvaPerCassa checks.
            qTabl = "SELECT count(*) FROM Fatture"
            Dim cmdTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readTabl As MySqlDataReader = cmdTabl.ExecuteReader
            readTabl.Read()
            Dim conteggio As Object = readTabl(0)
            readTabl.Close()
            If conteggio > 0 Then
                qTabl = "SELECT ID,Giorno,Mese,Anno FROM Fatture"
                Dim cmdData As New MySqlCommand(qTabl, connectionMysql)
                Dim readDataCmd As MySqlDataReader = cmdData.ExecuteReader
                ' Same count-bounded pass as in the other methods: a Fatture holding 2 rows gives
                ' two Read calls, for iD 0 and 1.
                For iD As Integer = 0 To conteggio - 1
                    readDataCmd.Read()
                    Dim dataScrittura As Date = New Date(CInt(readDataCmd(3)), CInt(readDataCmd(2)), CInt(readDataCmd(1)))
                    Dim dataLavorazione As Object = "17/09/2011"
                Next
                readDataCmd.Close()

            End If
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            connectionMysql.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Adds an IVAconsigliata column of type text to Materiale when count(IVAconsigliata) fails.
    ''' Because it is text rather than int, values there are kept as strings, and existing rows
    ''' start as NULL.
    ''' </summary>
    Private Sub i2TabMaterialeIVAconsigliata()

        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(IVAconsigliata) FROM Materiale"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            ' An exception from a failed Open also routes here, and this retry of Open then throws
            ' and leaves the method.
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qExecTabl As String = "alter table Materiale add column IVAconsigliata text"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            connectionMysql.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Creates the StatCli table when its probe fails. Nothing is read or copied into it here.
    ''' </summary>
    Private Sub i2TabStatCli()

        Dim connectionMysql As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

        Try
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            Dim qTabl As String = "SELECT count(*) FROM StatCli"
            Dim commandTabl As New MySqlCommand(qTabl, connectionMysql)
            Dim readerTabl As MySqlDataReader = commandTabl.ExecuteReader
            readerTabl.Read()
            Dim tablCount As Object = readerTabl(0)
            readerTabl.Close()
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If
        Catch ex As Exception
            If connectionMysql.State = ConnectionState.Closed Then
                connectionMysql.Open()
            End If
            ' Prezzo double(19,4) keeps four decimal places, so 12.5 is stored as 12.5000. Data
            ' and Ora hold the date and the time of day in separate DATE and TIME columns. NomeCli
            ' and NomeDip are their own VARCHAR(255) columns alongside IDCliente and IDDipendente.
            Dim qExecTabl As String = "create table StatCli (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDCliente int,CodBar VARCHAR(255), Descrizione VARCHAR(255), Prezzo double(19,4), Data Date, Ora Time, Qta int, CH text, PAG text, IDMerce int, NomeCli VARCHAR(255), IDDipendente int, NomeDip VARCHAR(255))"
            Dim commandExecTabl As New MySqlCommand(qExecTabl, connectionMysql)
            Dim readerQryCountTabl As MySqlDataAdapter = commandExecTabl.ExecuteScalar
            If connectionMysql.State = ConnectionState.Open Then
                connectionMysql.Close()
            End If

        Finally
            ' Disposes the connection on success and on failure alike, including when the CREATE
            ' TABLE throws.
            connectionMysql.Dispose()
        End Try
    End Sub
End Class
