' Brings a Jet database file and a MySQL database up to the schema the rest of the form expects by
' probing for each table or column and creating it when the probe fails. Each Jet step opens its
' own connection to the file path in TextBox5 and runs a SELECT count, using count(*) to test for
' a table or count(column) to test for a column. Any exception from that probe is treated as
' "missing", and the Catch then issues CREATE TABLE or ALTER TABLE, followed by seed or back-fill
' statements. The MySQL steps follow the same pattern against the server described by the TextBoxi
' fields, and AggiornaDBINTERNET runs a fixed list of them. Order matters where one step alters a
' table or reads a column that another step creates, as TabFattureR, TabFattureR2 and TabFattureR3
' do with FattureR.
Imports System.IO.File
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Web

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the received-invoice tables FattureR, ClienteFatturaR, ContenutoFatturaR and
    ''' IntestazioneFatturaR when FattureR cannot be counted. Only FattureR is probed, so the other
    ''' three are assumed missing whenever it is. If one of them already exists, its CREATE throws
    ''' out of the Catch, the remaining CREATEs are skipped and the exception reaches the caller.
    ''' </summary>
    Private Sub TabFattureR()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        ' The connection string is rebuilt from TextBox5 on every call, so the target file is
        ' whatever path the text box holds at that moment. A wrong path makes Open fail, which
        ' also lands in the Catch, where the second Open throws again and leaves the method.
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            ' count(*) fails when the table itself is absent. The count stored in MyScalar2 is
            ' never examined: the probe exists only to raise or not raise.
            SQLString2 = "SELECT count(*) FROM FattureR"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            ' On the success path the connection is closed here, so when FattureR already exists
            ' the method changes nothing.
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            ' The probe may have thrown after Open succeeded, so the state is checked before
            ' reopening instead of calling Open unconditionally.
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim sqlcreatetableA As String
            Dim cmdcreatetableA As OleDbCommand
            Dim daa As OleDbDataAdapter

            ' ID is a Jet COUNTER, so rows get their key automatically. The invoice date is kept
            ' as three int columns, Giorno, Mese and Anno, rather than one date column.
            sqlcreatetableA = "create table FattureR (ID COUNTER primary key ,Numero int, Giorno int,"
            sqlcreatetableA = sqlcreatetableA + " Mese int, Anno int, Pagamento text(255), ST int, SIN int,"
            sqlcreatetableA = sqlcreatetableA + " SIM int, ARTIVA text(50), Numerazione text(50))"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            ' ExecuteScalar is used only to run the DDL; whatever it returns lands in daa, which
            ' is not read afterward.
            daa = cmdcreatetableA.ExecuteScalar()

            Dim sqlcreatetableB As String
            Dim cmdcreatetableB As OleDbCommand
            Dim dba As OleDbDataAdapter

            ' ClienteFatturaR is keyed on Fattura, so it allows one customer row per invoice
            ' number. ContenutoFatturaR below has its own COUNTER key, so many line rows can share
            ' one Fattura value.
            sqlcreatetableB = "create table ClienteFatturaR (Fattura int primary key ,RagSociale text(255),Cognome text(255),"
            sqlcreatetableB = sqlcreatetableB + "Nome text(255),Città text(255),Via text(255),N text(255),"
            sqlcreatetableB = sqlcreatetableB + "CAP text(255),Piva text(255),CF text(255),Stato text(255),Provincia text(255),Intestazione text(255))"
            cmdcreatetableB = New OleDbCommand(sqlcreatetableB, MyConnection)
            dba = cmdcreatetableB.ExecuteScalar()

            Dim sqlcreatetableC As String
            Dim cmdcreatetableC As OleDbCommand
            Dim dbc As OleDbDataAdapter

            ' PrezzoUni and Sconto use Jet's Currency type and AliquotaIVA a double, so prices and
            ' discounts are stored with fixed decimals while the VAT rate is floating point.
            sqlcreatetableC = "create table ContenutoFatturaR (ID COUNTER primary key ,Fattura int,Descrizione text(255),"
            sqlcreatetableC = sqlcreatetableC + "Un text(255),Quantità int,PrezzoUni Currency,AliquotaIVA double,"
            sqlcreatetableC = sqlcreatetableC + "Sconto Currency,CODICE text(255))"
            cmdcreatetableC = New OleDbCommand(sqlcreatetableC, MyConnection)
            dbc = cmdcreatetableC.ExecuteScalar()

            Dim sqlcreatetableD As String
            Dim cmdcreatetableD As OleDbCommand
            Dim dbd As OleDbDataAdapter

            ' IntestazioneFatturaR has no primary key, so the database itself does not stop two
            ' header rows carrying the same Fattura.
            sqlcreatetableD = "create table IntestazioneFatturaR (Fattura int,Nome text(255),"
            sqlcreatetableD = sqlcreatetableD + "Via text(255),N text(255),CAP text(255),Citta text(255),"
            sqlcreatetableD = sqlcreatetableD + "Stato text(255),Piva text(255),CF text(255),Reg text(255),Logo text(255))"
            cmdcreatetableD = New OleDbCommand(sqlcreatetableD, MyConnection)
            dbd = cmdcreatetableD.ExecuteScalar()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Adds the text column NumeroRBis to FattureR and copies NumeroR into it. The probe counts
    ''' that column, so a missing column, not a missing table, is what triggers the change.
    ''' </summary>
    Private Sub TabFattureR3()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            ' count(NumeroRBis) throws while the column is absent. Once the ALTER has run, the
            ' probe succeeds and the method does nothing.
            SQLString2 = "SELECT count(NumeroRBis) FROM FattureR"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As OleDbCommand
            Dim dda1 As OleDbDataAdapter

            ssql1 = "alter table FattureR add column NumeroRBis text(255)"
            ccmd1 = New OleDbCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()

            Dim ssql1b As String
            Dim ccmd1b As OleDbCommand
            Dim ddacont1 As OleDbDataAdapter

            ' The copy reads NumeroR, which TabFattureR2 adds, so that step must have run first.
            ' Otherwise this UPDATE throws after the ALTER has already taken effect, and later
            ' runs find NumeroRBis present and do not repeat the copy.
            ssql1b = "UPDATE FattureR SET NumeroRBis=NumeroR"
            ccmd1b = New OleDbCommand(ssql1b, MyConnection)
            ddacont1 = ccmd1b.ExecuteScalar()

            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Adds the int column NumeroR, with default 0, to FattureR when counting that column fails. No
    ''' back-fill statement follows the ALTER.
    ''' </summary>
    Private Sub TabFattureR2()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(NumeroR) FROM FattureR"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As OleDbCommand
            Dim dda1 As OleDbDataAdapter

            ssql1 = "alter table FattureR add column NumeroR int default 0"
            ccmd1 = New OleDbCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Adds the Confermato column to Ordinazioni when count(Confermato) fails, and changes nothing
    ''' else.
    ''' </summary>
    Private Sub TabOrdinazioni()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(Confermato) FROM Ordinazioni"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As OleDbCommand
            Dim dda1 As OleDbDataAdapter

            ssql1 = "alter table Ordinazioni add column Confermato text(255) default NO"
            ccmd1 = New OleDbCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Creates the Allarme table when counting its rows fails, then seeds it with five rows whose
    ''' IDs run from 0 to 4.
    ''' </summary>
    Private Sub TabAllarme()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(*) FROM Allarme"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim sqlcreatetableA As String
            Dim cmdcreatetableA As OleDbCommand
            Dim daa As OleDbDataAdapter

            ' ID is a plain int key, not a COUNTER, so every row needs an explicit ID, as the
            ' INSERTs below supply. Ora1, Min1 and OK default to 0, so the seeded rows get those
            ' values without naming them.
            sqlcreatetableA = "create table Allarme (ID int primary key,Data1 Date ,Ora1 int default 0,Min1 int default 0,Descrizione MEMO, OK int default 0)"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()

            ' Data1 is a text literal built from day 01, month 01 and the current year, so each
            ' seed row is dated the first of January of the year the upgrade ran. Because day and
            ' month are both 01, the day/month order Jet assumes does not change the stored date.
            sqlcreatetableA = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (0,'01/01/" & Date.Today.Year & "','Nessuna Nota')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()
            ' The IDs must be distinct because ID is the primary key. Repeating these INSERTs on a
            ' table that already holds them would fail, and they only run when the count probe has
            ' thrown.
            sqlcreatetableA = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (1,'01/01/" & Date.Today.Year & "','Nessuna Nota')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()
            sqlcreatetableA = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (2,'01/01/" & Date.Today.Year & "','Nessuna Nota')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()
            sqlcreatetableA = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (3,'01/01/" & Date.Today.Year & "','Nessuna Nota')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()
            sqlcreatetableA = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (4,'01/01/" & Date.Today.Year & "','Nessuna Nota')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the stored download URL in TABAGG when the old address is found exactly once.
    ''' Unlike the other steps, its Catch only closes the connection, so a missing TABAGG or any
    ''' other error is swallowed. On a fresh file, TabAGG must create the table first or this step
    ''' quietly does nothing.
    ''' </summary>
    Private Sub TabAGGxyz()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(*) FROM TABAGG WHERE URL='http://www.shop-old.example/software/negozio/Negozio.exe'"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            ' The count comes back as a number and is converted to Integer for the comparison
            ' below.
            Dim valLOG As Integer = MyDataReader.Item(0)
            MyDataReader.Close()
            ' A count of 0 leaves the table alone, and so does a count of 2 or more; only exactly
            ' 1 triggers the rewrite.
            If valLOG = 1 Then
                ' This UPDATE has no WHERE clause, so every row of TABAGG receives the new URL,
                ' not only the row that matched.
                SQLString2 = "UPDATE TABAGG SET URL='http://www.shop-updates.example/public/Software/Negozio/Negozio.exe'"

                MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
                Dim daa As OleDbDataAdapter
                daa = MyCommand.ExecuteScalar()

            End If
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Creates TABAGG when counting its rows fails, then inserts one seed row with ID 0 that holds
    ''' the current download URL and a display name.
    ''' </summary>
    Private Sub TabAGG()
        Dim MyConnection2 As System.Data.OleDb.OleDbConnection
        Dim MyCommand2 As System.Data.OleDb.OleDbCommand
        Dim MyDataReader2 As System.Data.OleDb.OleDbDataReader
        Dim SQLString3 As String
        Dim MyScalar3
        MyConnection2 = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection2.State = ConnectionState.Closed Then
                MyConnection2.Open()
            End If

            SQLString3 = "SELECT count(*) FROM TABAGG"
            MyCommand2 = New System.Data.OleDb.OleDbCommand(SQLString3, MyConnection2)
            MyDataReader2 = MyCommand2.ExecuteReader()
            MyDataReader2.Read()
            MyScalar3 = MyDataReader2.Item(0)
            MyDataReader2.Close()
            If MyConnection2.State = ConnectionState.Open Then
                MyConnection2.Close()
            End If
        Catch ex As Exception
            If MyConnection2.State = ConnectionState.Closed Then
                MyConnection2.Open()
            End If

            Dim sqlcreatetableA As String
            Dim cmdcreatetableA As OleDbCommand
            Dim daa As OleDbDataAdapter

            ' URL is MEMO, so it is not bound by the 255-character limit of the text columns.
            sqlcreatetableA = "create table TABAGG (ID int primary key ,URL MEMO, Nome text(255))"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection2)
            daa = cmdcreatetableA.ExecuteScalar()

            sqlcreatetableA = "INSERT INTO TABAGG (ID,URL ,Nome) VALUES (0,'http://www.shop-updates.example/public/Software/Negozio/Negozio.exe','TORVALIO Negozio')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection2)
            daa = cmdcreatetableA.ExecuteScalar()


            If MyConnection2.State = ConnectionState.Open Then
                MyConnection2.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates ReteOnLine when counting its rows fails, then inserts one placeholder row with ID 0,
    ''' CODICE 0 and blank text fields.
    ''' </summary>
    Private Sub TabReteOnLine()
        Dim MyConnection2 As System.Data.OleDb.OleDbConnection
        Dim MyCommand2 As System.Data.OleDb.OleDbCommand
        Dim MyDataReader2 As System.Data.OleDb.OleDbDataReader
        Dim SQLString3 As String
        Dim MyScalar3
        MyConnection2 = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection2.State = ConnectionState.Closed Then
                MyConnection2.Open()
            End If

            SQLString3 = "SELECT count(*) FROM ReteOnLine"
            MyCommand2 = New System.Data.OleDb.OleDbCommand(SQLString3, MyConnection2)
            MyDataReader2 = MyCommand2.ExecuteReader()
            MyDataReader2.Read()
            MyScalar3 = MyDataReader2.Item(0)
            MyDataReader2.Close()
            If MyConnection2.State = ConnectionState.Open Then
                MyConnection2.Close()
            End If
        Catch ex As Exception
            If MyConnection2.State = ConnectionState.Closed Then
                MyConnection2.Open()
            End If

            Dim sqlcreatetableA As String
            Dim cmdcreatetableA As OleDbCommand
            Dim daa As OleDbDataAdapter

            ' ID is a plain int key, so the single seeded row must carry its ID explicitly, as the
            ' INSERT below does.
            sqlcreatetableA = "create table ReteOnLine (ID int primary key ,CODICE int ,Nome text(255), PasswordX text(255), NomeLocale text(255))"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection2)
            daa = cmdcreatetableA.ExecuteScalar()

            sqlcreatetableA = "INSERT INTO ReteOnLine (ID,CODICE ,Nome, PasswordX,NomeLocale) VALUES (0,0,'','','')"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection2)
            daa = cmdcreatetableA.ExecuteScalar()


            If MyConnection2.State = ConnectionState.Open Then
                MyConnection2.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds the Numerazione column to Fatture when counting that column fails.
    ''' </summary>
    Private Sub TabFatture()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(Numerazione) FROM Fatture"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As OleDbCommand
            Dim dda1 As OleDbDataAdapter

            ssql1 = "alter table Fatture add column Numerazione text(50) DEFAULT ' '"
            ccmd1 = New OleDbCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()

            ' The ALTER's DEFAULT is followed by an explicit UPDATE, so rows that existed before
            ' the column was added also hold the single-space value. The UPDATE touches every row,
            ' which only runs in the branch where the column was just added.
            ssql1 = "UPDATE Fatture SET Numerazione=' '"
            ccmd1 = New OleDbCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates TessereFidelity when counting its rows fails. The table has a COUNTER key, ten point
    ''' counters PuntiA1 to PuntiA10 defaulting to 0, and four note columns; no rows are seeded.
    ''' </summary>
    Private Sub TabFidelity()
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbCommand
        Dim MyDataReader As System.Data.OleDb.OleDbDataReader
        Dim SQLString2 As String
        Dim MyScalar2
        MyConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(*) FROM TessereFidelity"
            MyCommand = New System.Data.OleDb.OleDbCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If
            Dim sqlcreatetableA As String
            Dim cmdcreatetableA As OleDbCommand
            Dim daa As OleDbDataAdapter

            sqlcreatetableA = "create table TessereFidelity (ID COUNTER primary key ,Codice text(50), IDCliente text(50),"
            sqlcreatetableA = sqlcreatetableA + "DataIN date,PuntiA1 int DEFAULT 0,PuntiA2 int DEFAULT 0,PuntiA3 int DEFAULT 0,PuntiA4 int DEFAULT 0,PuntiA5 int DEFAULT 0,"
            sqlcreatetableA = sqlcreatetableA + "PuntiA6 int DEFAULT 0,PuntiA7 int DEFAULT 0,PuntiA8 int DEFAULT 0,PuntiA9 int DEFAULT 0,PuntiA10 int DEFAULT 0,"
            sqlcreatetableA = sqlcreatetableA + "Note1 text(255),Note2 text(255),Note3 text(255),Note4 text(255))"
            cmdcreatetableA = New OleDbCommand(sqlcreatetableA, MyConnection)
            daa = cmdcreatetableA.ExecuteScalar()

            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the MySQL upgrade steps in a fixed order with no error handling of its own. An
    ''' exception escaping any step ends the sequence, and the later steps do not run on that call.
    ''' The steps shown here probe before changing anything, so calling this again after a
    ''' successful run only re-probes those tables.
    ''' </summary>
    Public Sub AggiornaDBINTERNET()

        iTabFidelity()

        iTabFatture()
        iTabReteOnLine()

        iTabRicFisc()
        iTabAGG()
        iTabAllarme()

        iTabNumeroV()

        iTabOrdinazioni()
        iTabFornitori()
        iTabFattureR()
        iTabFattureR2()
        iTabFattureR3()
        iTabFattPrez3()

        iTabTab03RF()
        iTabTab03RF2()

        iTabIvaFatture()
        iTabIvaFattureR()
        iTabIvaRicFisc()

        iTabIvaOrdinazioni()
        iTabIvaPreventivi()

        iTab19ModuloMOD2()

        iTabRinnovo()

        iTabStatCli()
        iTabFatturaIvaPerCassa()
        iTabFornitori()

        iTabCodaStampaCodBar()
        iTabMaterialeDistinct()
        iTabMaterialeIVAconsigliata()


        iTabAGGxAGG()
        iTabFattureMarchioCE()
        iTabOrdinazioniconsegna()


        iTabMerceOrdinata()
        iTabContOrdinIDMerce()

        iTabMercePrenotata()
        iTabMercePrenotata2()


        iTabStoricoListaVendite()

        iTabModPointFidelity()
        iFixMerce()


        iTabMercePeso()

        iTabVolantini()
        iTabOfferteVolantini()

        iTabVolantiniTot()
        iTabContenutoVolantini()
        iTabProdottiImmagini()
        iTabAGGxyz()
        iTabNumeroAssistenza()
        iTabFtPa()

        iTabMerceMultiBarCode()
        iTabFatturePagata()
        iTabContiPD()
        iTabParitiaDoppia()
        iTabRagContiPD()
        iTabSottoRagContiPD()
        iTabStoricoListaVenditeModPag()

        iTabProtocollo()
        iTabCarrelli()

        iTabContratti()
        iTabNoleggio()

    End Sub

    ''' <summary>
    ''' Adds the ModPag column to StoricoListaVendite on the MySQL server and sets every existing
    ''' row to 'Contanti'.
    ''' </summary>
    Private Sub iTabStoricoListaVenditeModPag()
        Dim MyConnection As MySqlConnection
        Dim MyCommand As MySqlCommand
        Dim MyDataReader As MySqlDataReader
        Dim SQLString2 As String

        Dim MyScalar2
        ' The MySQL connection string is assembled from the four TextBoxi text boxes, with a
        ' 30-second connect timeout. A server that cannot be reached makes Open throw, and the
        ' second Open in the Catch throws to the caller.
        MyConnection = New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            ' count(ModPag) throws only when the column is missing. COUNT on a column counts its
            ' non-null values, but that number is not used.
            SQLString2 = "SELECT count(ModPag) FROM StoricoListaVendite"
            MyCommand = New MySqlCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If

        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As MySqlCommand
            Dim dda1 As MySqlDataAdapter

            ' This ALTER sets no default, so only the UPDATE below gives ModPag a value.
            ssql1 = "alter table StoricoListaVendite add column ModPag VARCHAR(255)"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()

            ' Rows present before the upgrade get 'Contanti' as their payment method. Rows
            ' inserted later receive no value from this step.
            ssql1 = "UPDATE StoricoListaVendite SET ModPag='Contanti'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()


            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Adds payment-status columns to three MySQL tables: Pagata and DataPag on Fatture and
    ''' RicevuteFiscali, and Pagata, Protocollo and DataPag on FattureR. Only the pagata column of
    ''' Fatture is probed, so the whole block runs or is skipped on that one column.
    ''' </summary>
    Private Sub iTabFatturePagata()
        Dim MyConnection As MySqlConnection
        Dim MyCommand As MySqlCommand
        Dim MyDataReader As MySqlDataReader
        Dim SQLString2 As String

        Dim MyScalar2
        MyConnection = New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            ' MySQL column names are not case-sensitive, so pagata here matches the Pagata column
            ' added below.
            SQLString2 = "SELECT count(pagata) FROM Fatture"
            MyCommand = New MySqlCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If

        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As MySqlCommand
            Dim dda1 As MySqlDataAdapter

            ' DEFAULT 'NO' marks new invoices as unpaid, while the following UPDATE sets every
            ' existing invoice to 'SI'. Everything issued before the upgrade is therefore treated
            ' as already paid.
            ssql1 = "alter table Fatture add column Pagata VARCHAR(255) DEFAULT 'NO'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()

            ssql1 = "UPDATE Fatture SET Pagata='SI'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()


            ssql1 = "alter table Fatture add column DataPag Date"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ' DataPag is rebuilt from the three int columns. For example, Giorno 5 and Mese 3
            ' concatenate to '5/3/' followed by Anno, and the format '%d/%m/%Y' reads that as day
            ' 5 of month 3; single-digit days and months parse without zero padding.
            ssql1 = "UPDATE Fatture SET DataPag=STR_TO_DATE(CONCAT(Giorno,'/',Mese,'/',Anno),'%d/%m/%Y')"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ssql1 = "alter table FattureR add column Pagata VARCHAR(255) DEFAULT 'NO'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ssql1 = "UPDATE FattureR SET Pagata='SI'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ' Protocollo is seeded from each row's own ID, so an existing row with ID 42 starts
            ' with Protocollo '42'.
            ssql1 = "alter table FattureR add column Protocollo VARCHAR(255) DEFAULT ''"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ssql1 = "UPDATE FattureR SET Protocollo=ID"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ' DataPag is filled the same way as on Fatture, from Giorno, Mese and Anno.
            ssql1 = "alter table FattureR add column DataPag Date"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ssql1 = "UPDATE FattureR SET DataPag=STR_TO_DATE(CONCAT(Giorno,'/',Mese,'/',Anno),'%d/%m/%Y')"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()


            ' RicevuteFiscali gets the same treatment as Fatture: existing rows are marked paid,
            ' and their DataPag is derived from Giorno, Mese and Anno.
            ssql1 = "alter table RicevuteFiscali add column Pagata VARCHAR(255) DEFAULT 'NO'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ssql1 = "UPDATE RicevuteFiscali SET Pagata='SI'"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()


            ssql1 = "alter table RicevuteFiscali add column DataPag Date"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()

            ssql1 = "UPDATE RicevuteFiscali SET DataPag=STR_TO_DATE(CONCAT(Giorno,'/',Mese,'/',Anno),'%d/%m/%Y')"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            ccmd1.ExecuteScalar()


            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        Finally
            ' Finally closes the connection on every path, including when a statement in the Catch
            ' throws and the exception moves on to the caller. If FattureR already has Pagata, for
            ' instance, that ALTER throws after Fatture has been upgraded, and the FattureR and
            ' RicevuteFiscali steps that follow are skipped.
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates SottoRagContiPD on the MySQL server when counting its rows fails; no rows are
    ''' seeded.
    ''' </summary>
    Private Sub iTabSottoRagContiPD()
        Dim MyConnection As MySqlConnection
        Dim MyCommand As MySqlCommand
        Dim MyDataReader As MySqlDataReader
        Dim SQLString2 As String

        Dim MyScalar2
        MyConnection = New MySql.Data.MySqlClient.MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try

            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            SQLString2 = "SELECT count(*) FROM SottoRagContiPD"
            MyCommand = New MySqlCommand(SQLString2, MyConnection)
            MyDataReader = MyCommand.ExecuteReader()
            MyDataReader.Read()
            MyScalar2 = MyDataReader.Item(0)
            MyDataReader.Close()
            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If

        Catch ex As Exception
            If MyConnection.State = ConnectionState.Closed Then
                MyConnection.Open()
            End If

            Dim ssql1 As String
            Dim ccmd1 As MySqlCommand
            Dim dda1 As MySqlDataAdapter

            ' AUTO_INCREMENT makes MySQL assign ID values, the counterpart of the Jet COUNTER
            ' columns above, so inserts can omit the key.
            ssql1 = "create table SottoRagContiPD (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Descrizione VARCHAR(255))"
            ccmd1 = New MySqlCommand(ssql1, MyConnection)
            dda1 = ccmd1.ExecuteScalar()

            If MyConnection.State = ConnectionState.Open Then
                MyConnection.Close()
            End If
        End Try
    End Sub
End Class
