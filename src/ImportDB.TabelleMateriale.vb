' Brings an existing MySQL database schema up to date by probing for each table or column it needs
' and creating it when the probe fails. Each private routine opens its own connection from the
' connection fields on the Principale form and runs a SELECT count against the table or column it
' needs. Any exception from that SELECT is taken as a sign that the object is missing. The Catch
' block then creates the table or adds the column, and in two routines first deletes or drops
' data, while the Finally block closes the connection. A routine's probe passes on later calls
' only once its Catch block has completed.
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Web
Imports System.Math
Imports MySql.Data.MySqlClient
Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Probes TabCodaStampaCodBar with count(*). When the probe throws, creates both barcode queue
    ''' tables with CODBAR, Modello, Colore, Prezzo and Linea columns, and the print queue adds
    ''' Pagina, Riga and Colonna.
    ''' </summary>
    Private Sub i2TabCodaStampaCodBar()
        ' Every routine builds its connection from the address, database, user and password text
        ' boxes on Principale, so those fields must be filled in before any of them runs.
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Dim command As MySqlCommand
        Dim Numero As Object

        ' Any exception in this block sends control to the Catch, not only a missing table, and
        ' that includes a failed Open.
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            ' The count is never used; the query serves only as an existence probe that throws
            ' when the table is absent.
            sql = "SELECT count(*) FROM TabCodaStampaCodBar"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Numero = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            ' The connection is usually still open here, because the failing SELECT ran after Open
            ' succeeded, so it is opened only when it is found closed.
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' The load queue is created only through the print queue's probe. This CREATE runs
            ' first and does nothing if the table already exists, so the print queue below is
            ' still created.
            sql = "create table if not exists TabCodaCaricoCodBar (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODBAR VARCHAR(255), Modello VARCHAR(255), Colore VARCHAR(255), Prezzo double(19,2), Linea VARCHAR(255))"
            Dim read1 As MySqlDataAdapter
            Dim command1 As New MySqlCommand(sql, connection)
            read1 = command1.ExecuteScalar()
            ' This CREATE has no IF NOT EXISTS, so it relies on the probe having failed because
            ' the table is absent; an error here leaves the method after Finally runs.
            sql = "create table TabCodaStampaCodBar (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODBAR VARCHAR(255), Modello VARCHAR(255), Colore VARCHAR(255), Prezzo double(19,2), Linea VARCHAR(255),Pagina int, Riga int, Colonna int)"
            Dim command2 As New MySqlCommand(sql, connection)
            Dim read2 As MySqlDataAdapter
            read2 = command2.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            ' Closing an already closed connection has no effect. This Close makes the connection
            ' end closed on every path, including when the Catch block itself throws.
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Removes duplicate Merce rows from Materiale once and then adds the MerceDistinct column,
    ''' which marks that the cleanup has run.
    ''' </summary>
    Private Sub i2TabMaterialeDistinct()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' Counting MerceDistinct throws while the column does not exist, and that failure is
            ' what triggers the one-time cleanup in the Catch.
            sql = "SELECT count(MerceDistinct) FROM Materiale"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim Numero = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            ' There is no Open check here: the connection is still open from the Try, since the
            ' probe failed after Open. count(Merce) skips NULLs, so a table with only NULL Merce
            ' values skips the cleanup.
            sql = "SELECT count(Merce) FROM Materiale"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim Numero0 = read(0)
            read.Close()
            If Numero0 > 0 Then
                ' Example: rows with ID 3, 7 and 9 all holding Merce A give the single group row
                ' (A, 9), and the DELETE below then removes IDs 3 and 7. NULL Merce rows form
                ' their own group, but Merce=@Merce never matches NULL, so those rows are kept.
                sql = "SELECT Merce,MAX(ID) FROM Materiale GROUP BY Merce ORDER BY MAX(ID) DESC"
                command = New MySqlCommand(sql, connection)
                read = command.ExecuteReader()
                ' The groups are loaded fully into a DataTable and the reader is closed before any
                ' DELETE runs, because the connection cannot execute other commands while a reader
                ' is open on it.
                Dim tabMerce As New DataTable()
                tabMerce.Load(read)
                read.Close()
                For Each rowMerce As DataRow In tabMerce.Rows
                    ' For each Merce, every other row with the same Merce is deleted and
                    ' only its highest ID stays.
                    sql = "DELETE FROM Materiale WHERE Merce=@Merce AND ID<>@ID"
                    Dim command0 As New MySqlCommand(sql, connection)
                    ' Both values are bound as strings; MySQL converts the ID string when
                    ' comparing it with the numeric ID column.
                    command0.Parameters.AddWithValue("@Merce", rowMerce(0).ToString)
                    command0.Parameters.AddWithValue("@ID", rowMerce(1).ToString)
                    Dim read0 As MySqlDataAdapter
                    read0 = command0.ExecuteScalar()

                Next
            End If
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' The column is added only after every DELETE has succeeded. The probe then passes on
            ' later calls and the deletions are not repeated, while a failure before this point
            ' leaves the column missing so the cleanup runs again next time.
            sql = "alter table Materiale add column MerceDistinct int"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Gives Table03RF the Mod1 column by dropping and recreating the table, which happens only
    ''' while the table has no rows.
    ''' </summary>
    Private Sub i2TabTab03RF2()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' Counting Mod1 throws while the column is missing, which sends control to the rebuild
            ' in the Catch.
            sql = "SELECT count(Mod1) FROM Table03RF"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' If Table03RF does not exist at all, this count also throws and the exception leaves
            ' the method through Finally; i2TabTab03RF creates the table with Mod1 already in
            ' place.
            sql = "SELECT count(*) FROM Table03RF"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            ' A table that holds rows keeps its old layout. Its Mod1 probe therefore keeps
            ' failing, and this branch is reached again on every call until the table is empty.
            If w = 0 Then
                sql = "DROP TABLE Table03RF"
                Dim command5 As New MySqlCommand(sql, connection)
                Dim read5 As MySqlDataAdapter
                read5 = command5.ExecuteScalar()
                ' Same column layout as the CREATE in i2TabTab03RF, so both routines produce an
                ' identical table.
                sql = "create table Table03RF (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODICE VARCHAR(255), CampoA1 VARCHAR(255), Note1 VARCHAR(255),Mod1 int)"
                Dim command6 As New MySqlCommand(sql, connection)
                Dim read6 As MySqlDataAdapter
                read6 = command6.ExecuteScalar()
            End If
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates TORVALIOOpzioni when its count probe fails. The table starts empty, with generic
    ''' text, integer, decimal, date and note columns.
    ''' </summary>
    Private Sub i2TORVALIOOpzioni()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "SELECT count(*) FROM TORVALIOOpzioni"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' Valore3 and Valore4 keep four decimal places, while the barcode queue prices keep
            ' two.
            sql = "create table TORVALIOOpzioni (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Descrizione VARCHAR(255), Stato1 VARCHAR(255), Stato2 VARCHAR(255), Stato3 VARCHAR(255), Valore1 int, Valore2 int, Valore3 double(19,4), Valore4 double(19,4), Data1 Date , Data2 Date , Data3 Date , Note1 TEXT)"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Adds a Clan TEXT column to Table19 when counting that column fails. Existing rows get NULL
    ''' in the new column.
    ''' </summary>
    Private Sub i2Tab19Client()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' If Table19 itself is missing, the ALTER in the Catch also fails and the exception
            ' leaves the method after Finally.
            sql = "SELECT count(Clan) FROM Table19"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "alter table Table19 add column Clan TEXT"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates Table03RF with its Mod1 column already present when counting the table fails, so
    ''' i2TabTab03RF2 finds Mod1 and does nothing.
    ''' </summary>
    Private Sub i2TabTab03RF()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "SELECT count(*) FROM Table03RF"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "create table Table03RF (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODICE VARCHAR(255), CampoA1 VARCHAR(255), Note1 VARCHAR(255),Mod1 int)"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates the TabPrivacy table when its probe fails, after first reading through the Utente
    ''' records.
    ''' </summary>
    Private Sub i2TabPrivacy()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "SELECT count(*) FROM TabPrivacy"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Dim Numero As Object
            sql = "SELECT count(*) FROM Utente"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Numero = read(0)
            read.Close()
            ' Utente is read only when it has rows. The loop below advances the reader exactly as
            ' many times as this count reported.
            If Numero > 0 Then
                sql = "SELECT ID,password FROM Utente"
                command = New MySqlCommand(sql, connection)
                read = command.ExecuteReader()
                ' Each Read moves to the next user row; column 0 is the integer user ID and column
                ' 1 is the stored password taken as text.
                For I1 As Integer = 0 To Numero - 1
                    read.Read()
                    Dim IDx As Integer
                    Dim K1 As String
                    Dim K0 As String
                    Dim ValASCII0
                    Dim Valore As Integer
                    Dim ValASCII0S As String
                    Dim I As Integer
                    IDx = read(0)
                    ValASCII0S = read(1).ToString
                    K0 = ""
                    For I = 0 To (ValASCII0S.Length) - 1
                        ValASCII0 = Asc(ValASCII0S.Substring(I, 1)).ToString
                        K1 = ""
                        Valore = 4
                        If ValASCII0 + Valore > 255 Then ValASCII0 = ValASCII0 - 255
                        K1 = Chr(ValASCII0 + Valore).ToString
                        K0 = K0 + K1
                    Next

                Next
                read.Close()
            End If

            ' TabPrivacy has a plain int key with no AUTO_INCREMENT, so every insert must supply
            ' the ID. The table is created empty here.
            sql = "create table TabPrivacy (ID int primary key, DPS text)"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates TABNumeroV when counting it fails. It is a two-column table holding an ID and a
    ''' NumeroV integer.
    ''' </summary>
    Private Sub i2TabNumeroV()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "SELECT count(*) FROM TABNumeroV"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' ID has no AUTO_INCREMENT, so rows have to be written with an explicit ID.
            sql = "create table TABNumeroV (ID int primary key, NumeroV int)"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates the Allarme table when counting it fails. Each row holds a date, an hour and minute,
    ''' a description and an OK flag.
    ''' </summary>
    Private Sub i2TabAllarme()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "SELECT count(*) FROM Allarme"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' Ora1, Min1 and OK default to 0, so a row inserted without them stores 0 rather than
            ' NULL.
            sql = "create table Allarme (ID int primary key,Data1 Date ,Ora1 int default 0,Min1 int default 0,Descrizione TEXT, OK int default 0)"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()

            Dim G0 As String
            Dim MESE0 As String
            Dim ANN0 As String
            Dim DataSt As String

            G0 = System.DateTime.Today.Day
            If Int(G0) < 10 Then G0 = "0" + G0
            MESE0 = System.DateTime.Today.Month
            If Int(MESE0) < 10 Then MESE0 = "0" + MESE0
            ANN0 = System.DateTime.Today.Year

            DataSt = G0 + "/" + MESE0 + "/" + ANN0
            'DATA OGGI

            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates TABAGG when counting it fails. Each row holds an ID, a URL stored as TEXT and a
    ''' Nome.
    ''' </summary>
    Private Sub i2TabAGG()

        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            sql = "SELECT count(*) FROM TABAGG"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' URL is TEXT rather than VARCHAR(255), so stored addresses are not limited to 255
            ' characters.
            sql = "create table TABAGG (ID int primary key ,URL TEXT, Nome VARCHAR(255))"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates the ReteOnLine table when counting it fails, following the same probe-then-create
    ''' pattern as the routines above.
    ''' </summary>
    Private Sub i2TabReteOnLine()
        Dim command As MySqlCommand
        Dim connection As MySqlConnection = New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";" +
        "Database=" + Principale.TextBoxiDatabase.Text + ";" +
        "User=" + Principale.TextBoxiUser.Text + ";" +
        "Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")


        Dim sql As String
        Dim read As MySqlDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            sql = "SELECT count(*) FROM ReteOnLine"
            command = New MySqlCommand(sql, connection)
            read = command.ExecuteReader()
            read.Read()
            Dim w = read(0)
            read.Close()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Catch ex As Exception
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' ID and CODICE are separate int columns, and ID has no AUTO_INCREMENT, so each row
            ' needs both supplied explicitly.
            sql = "create table ReteOnLine (ID int primary key ,CODICE int ,Nome VARCHAR(255), PasswordX VARCHAR(255), NomeLocale VARCHAR(255))"
            Dim command1 As New MySqlCommand(sql, connection)
            Dim read1 As MySqlDataAdapter
            read1 = command1.ExecuteScalar()
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        Finally
            connection.Close()
        End Try

    End Sub

End Class
