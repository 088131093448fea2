' Brings an Access database, whose path is read from TextBox5, up to the table and column layout
' the rest of the form works with. Each method builds its own Jet OLE DB connection, runs a probe
' query against one table or column, and closes the connection again when the probe succeeds. When
' the probe throws, the Catch branch reopens that connection and creates the missing table or adds
' the missing column, in some cases filling it from existing rows. The three Iva tables get one
' row per source record, with the IVA4 value chosen by comparing the record's date to 17/09/2011.
' An exception raised inside a Catch branch reaches the caller.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes sure IvaRicFisc exists, holding one row per record of RicevuteFiscali. Only whether
    ''' the count(*) probe throws matters here. When it does, the table is created and filled, with
    ''' each receipt's ID stored in IDFattura.
    ''' </summary>
    Private Sub TabIvaRicFisc()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        ' The connection is opened only inside the Try, so the Finally block checks State before
        ' closing it on every path.
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' Any exception from this probe sends control to the Catch branch, whether the table
            ' is missing or the database cannot be read.
            sqlCreate = "SELECT count(*) FROM IvaRicFisc"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            ' On the success path the table already exists, so nothing is created, and the Finally
            ' block later finds the connection closed.
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            ' The Catch block has no handler of its own. If the create, select or insert fails
            ' here, the exception goes to the caller and the Finally block closes the connection.
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' ID is an AutoNumber (Counter), so inserts leave it out. IDFattura holds the source
            ' record's ID, and IVA1 to IVA4 hold four integer values per record.
            sqlCreate = "create table IvaRicFisc (ID Counter primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim mycommand2 As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter2 As OleDbDataAdapter = mycommand2.ExecuteScalar
            ' A fill that does not complete removes the table, so the next run builds it again.
            Try
            ' The row count is read first and sets the number of Read() calls in the loop below,
            ' so the later SELECT must return that many rows.
            sqlCreate = "SELECT count(*) FROM RicevuteFiscali"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            ' numera is an Object holding the count and is compared late-bound. With zero
            ' receipts, the table is left created but empty.
            If numera > 0 Then
                sqlCreate = "SELECT ID,Giorno,Mese,Anno FROM RicevuteFiscali"
                Dim comm As New OleDbCommand(sqlCreate, sourceConnection)
                Dim myreader2 As OleDbDataReader
                myreader2 = comm.ExecuteReader
                ' For example, 3 receipts give i = 0, 1 and 2 and three inserts, one per receipt,
                ' in the order the reader returns them.
                For i As Integer = 0 To (numera - 1)
                    myreader2.Read()
                    ' Giorno, Mese and Anno are taken as day, month and year to build a Date,
                    ' independent of the current culture.
                    Dim data1 As Date = New Date(CInt(myreader2(3)), CInt(myreader2(2)), CInt(myreader2(1)))
                    Dim data2 As Object = New Date(2011, 9, 17)
                    ' The cutoff is also a Date, built the same way for the comparison. A
                    ' date of 16/9/2011 is earlier and gets 20 in IVA4, while 17/9/2011 is not
                    ' earlier and gets 21. IVA1 to IVA3 are always 0, 4 and 10.
                    If data1 < data2 Then
                        sqlCreate = "INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,20)"
                    Else
                        sqlCreate = "INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,21)"
                    End If
                    Dim mycommand3 As New OleDbCommand(sqlCreate, sourceConnection)
                    ' OLE DB placeholders are positional, so the parameter name does not matter.
                    ' The ? takes the receipt ID from column 0 of the reader.
                    mycommand3.Parameters.AddWithValue("@IDFattura", myreader2(0))
                    ' Each insert runs on the same connection while myreader2 is still open, one
                    ' row written before the next Read().
                    Dim mydataadapter3 As OleDbDataAdapter = mycommand3.ExecuteScalar
                Next
                myreader2.Close()
            End If
            Catch
                Dim dropCommand As New OleDbCommand("DROP TABLE IvaRicFisc", sourceConnection)
                dropCommand.ExecuteScalar()
                ' Throw rethrows the original exception after the drop, so the caller still sees
                ' the failure. If the drop itself fails, that error is raised instead.
                Throw
            End Try
            ' This line is reached only when the fill completes. The Finally block then finds the
            ' connection closed and does nothing.
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        Finally
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same check, create and fill sequence as TabIvaRicFisc, for IvaFattureR filled from
    ''' FattureR. There is no inner Try here. A failure partway through the fill leaves IvaFattureR
    ''' in place with the rows inserted so far, and a later call then finds the table and skips the
    ''' fill.
    ''' </summary>
    Private Sub TabIvaFattureR()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' If this probe succeeds, IvaFattureR already exists and nothing else is done.
            sqlCreate = "SELECT count(*) FROM IvaFattureR"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "create table IvaFattureR (ID Counter primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim mycommand2 As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter2 As OleDbDataAdapter = mycommand2.ExecuteScalar
            ' This count of FattureR rows is the exact number of Read() calls made in the loop
            ' below.
            sqlCreate = "SELECT count(*) FROM FattureR"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If numera > 0 Then
                sqlCreate = "SELECT ID,Giorno,Mese,Anno FROM FattureR"
                Dim comm As New OleDbCommand(sqlCreate, sourceConnection)
                Dim myreader2 As OleDbDataReader
                myreader2 = comm.ExecuteReader
                ' For example, an invoice with Giorno 30, Mese 9 and Anno 2011 gives 30/09/2011.
                ' That is not earlier than the cutoff, so IVA4 gets 21.
                For i As Integer = 0 To (numera - 1)
                    myreader2.Read()
                    ' Builds the date and the 17/09/2011 cutoff the same way as for receipts.
                    Dim data1 As Date = New Date(CInt(myreader2(3)), CInt(myreader2(2)), CInt(myreader2(1)))
                    Dim data2 As Object = New Date(2011, 9, 17)
                    If data1 < data2 Then
                        sqlCreate = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,20)"
                    Else
                        sqlCreate = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,21)"
                    End If
                    Dim mycommand3 As New OleDbCommand(sqlCreate, sourceConnection)
                    ' Column 0 of the reader is the FattureR ID, and it fills the positional ? as
                    ' IDFattura.
                    mycommand3.Parameters.AddWithValue("@IDFattura", myreader2(0))
                    Dim mydataadapter3 As OleDbDataAdapter = mycommand3.ExecuteScalar
                Next
                myreader2.Close()
            End If
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure IvaFatture exists. On the same path it also creates OpzioniIva with a single row.
    ''' OpzioniIva is created only when the IvaFatture probe fails, so the two tables are added
    ''' together.
    ''' </summary>
    Private Sub TabIvaFatture()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "SELECT count(*) FROM IvaFatture"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' ID is a plain int key, not a Counter, so the row below sets ID 0 itself. If
            ' OpzioniIva already exists, this CREATE fails, and neither IvaFatture nor its rows
            ' get created.
            sqlCreate = "create table OpzioniIva (ID int primary key,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim comm As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myread2 As OleDbDataAdapter = comm.ExecuteScalar
            ' The single options row holds 0, 4, 10 and 22. The rows written to IvaFatture below
            ' use 20 or 21 in IVA4, depending on the date.
            sqlCreate = "INSERT INTO OpzioniIva (ID,IVA1,IVA2,IVA3,IVA4) VALUES (0,0,4,10,22)"
            Dim comm2 As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myread3 As OleDbDataAdapter = comm2.ExecuteScalar
            ' This uses the same layout as IvaRicFisc and IvaFattureR: a Counter ID, IDFattura,
            ' and four int columns.
            sqlCreate = "create table IvaFatture (ID Counter primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim mycommand2 As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter2 As OleDbDataAdapter = mycommand2.ExecuteScalar
            sqlCreate = "SELECT count(*) FROM Fatture"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            ' With no invoices, IvaFatture stays empty while OpzioniIva still gets its row.
            If numera > 0 Then
                sqlCreate = "SELECT ID,Giorno,Mese,Anno FROM Fatture"
                Dim comm3 As New OleDbCommand(sqlCreate, sourceConnection)
                Dim myreader2 As OleDbDataReader
                myreader2 = comm3.ExecuteReader
                For i As Integer = 0 To (numera - 1)
                    myreader2.Read()
                    ' For example, Giorno 5, Mese 3 and Anno 2010 give 5/3/2010. That is earlier
                    ' than the cutoff on the next line, so the INSERT with 20 is chosen.
                    Dim data1 As Date = New Date(CInt(myreader2(3)), CInt(myreader2(2)), CInt(myreader2(1)))
                    Dim data2 As Object = New Date(2011, 9, 17)
                    If data1 < data2 Then
                        sqlCreate = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,20)"
                    Else
                        sqlCreate = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,21)"
                    End If
                    Dim comm4 As New OleDbCommand(sqlCreate, sourceConnection)
                    ' The positional ? takes the Fatture ID from column 0 of the reader.
                    comm4.Parameters.AddWithValue("@IDFattura", myreader2(0))
                    Dim myread4 As OleDbDataAdapter = comm4.ExecuteScalar
                Next
                myreader2.Close()
            End If
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Checks Table03RF for the Mod1 column. When the column is missing, the table is rebuilt with
    ''' it, but only if the table is empty. A table that already holds rows is left without Mod1, so
    ''' the probe fails again on every later call.
    ''' </summary>
    Private Sub TabTab03RF2()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' count(Mod1) fails when Mod1 does not exist, and that failure is what sends control
            ' to the Catch branch.
            sqlCreate = "SELECT count(Mod1) FROM Table03RF"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' If Table03RF itself is missing, this second count also throws, and the exception
            ' reaches the caller because there is no handler inside the Catch.
            sqlCreate = "SELECT count(*) FROM Table03RF"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            ' For example, 0 rows leads to the drop and recreate, while 4 rows skips both, so
            ' existing rows are never dropped.
            If numera = 0 Then
                sqlCreate = "DROP TABLE Table03RF"
                Dim comm As New OleDbCommand(sqlCreate, sourceConnection)
                Dim myread2 As OleDbDataAdapter = comm.ExecuteScalar
                ' The rebuilt table uses a Counter ID, unlike the int ID that TabTab03RF creates,
                ' and adds Mod1 as an int.
                sqlCreate = "create table Table03RF (ID Counter primary key, CODICE text(255), CampoA1 text(255), Note1 text(255),Mod1 int)"
                Dim mycommand2 As New OleDbCommand(sqlCreate, sourceConnection)
                Dim mydataadapter2 As OleDbDataAdapter = mycommand2.ExecuteScalar
            End If
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates TABNumeroV when it cannot be queried. The table is created empty, and because ID is
    ''' a plain int key, whatever writes to the table must supply ID.
    ''' </summary>
    Private Sub TabNumeroV()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "SELECT count(*) FROM TABNumeroV"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "create table TABNumeroV (ID int primary key, NumeroV int)"
            Dim mycomand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydata As OleDbDataAdapter = mycomand.ExecuteScalar
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds a Prez3 double column to five line-item tables and seeds it from each row's PrezzoUni.
    ''' Each table has its own Try block on the shared connection, so a table that already has Prez3
    ''' is skipped and the next one is still checked. The blocks run in a fixed order, and an error
    ''' inside any Catch stops the ones after it.
    ''' </summary>
    Private Sub TabFattPrez3()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        'ContenutoFattura
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' count(Prez3) fails when the column is missing. Only whether it throws matters.
            sqlCreate = "SELECT count(Prez3) FROM ContenutoFattura"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "alter table ContenutoFattura add column Prez3 double"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter As OleDbDataAdapter = mycommand.ExecuteScalar()
            ' PrezzoUni is copied only right after the column is added, so existing rows start
            ' with Prez3 equal to PrezzoUni. Rows added later are not touched here.
            sqlCreate = "UPDATE ContenutoFattura SET Prez3=PrezzoUni"
            mycommand = New OleDbCommand(sqlCreate, sourceConnection)
            mycommand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
        'ContenutoFatturaR
        Try
            ' The connection is opened again because the previous block closes it on both of its
            ' normal paths.
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "SELECT count(Prez3) FROM ContenutoFatturaR"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "alter table ContenutoFatturaR add column Prez3 double"
            Dim comand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim dataaapter As OleDbDataAdapter = comand.ExecuteScalar()
            sqlCreate = "UPDATE ContenutoFatturaR SET Prez3=PrezzoUni"
            comand = New OleDbCommand(sqlCreate, sourceConnection)
            comand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
        'ContenutoRicevutaFiscale 
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' This runs the same probe for ContenutoRicevutaFiscale, independent of whether the
            ' two earlier tables needed the column.
            sqlCreate = "SELECT count(Prez3) FROM ContenutoRicevutaFiscale"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "alter table ContenutoRicevutaFiscale add column Prez3 double"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter As OleDbDataAdapter = mycommand.ExecuteScalar()
            ' The seeding is the same as for the other tables: an existing row with PrezzoUni 12.5
            ' gets Prez3 12.5.
            sqlCreate = "UPDATE ContenutoRicevutaFiscale SET Prez3=PrezzoUni"
            mycommand = New OleDbCommand(sqlCreate, sourceConnection)
            mycommand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
        'ContenutoOrdinazione 
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' ContenutoOrdinazione is checked the same way. If its probe succeeds, the column
            ' already exists and the block only closes the connection.
            sqlCreate = "SELECT count(Prez3) FROM ContenutoOrdinazione"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "alter table ContenutoOrdinazione add column Prez3 double"
            Dim comand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim dataaapter As OleDbDataAdapter = comand.ExecuteScalar()
            sqlCreate = "UPDATE ContenutoOrdinazione SET Prez3=PrezzoUni"
            comand = New OleDbCommand(sqlCreate, sourceConnection)
            comand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
        'ContenutoPreventivo
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "SELECT count(Prez3) FROM ContenutoPreventivo"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' This is the last of the five tables. If this block throws, the four earlier tables
            ' keep their changes, because each ALTER and UPDATE runs on its own, with no
            ' transaction around them.
            sqlCreate = "alter table ContenutoPreventivo add column Prez3 double"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter As OleDbDataAdapter = mycommand.ExecuteScalar()
            sqlCreate = "UPDATE ContenutoPreventivo SET Prez3=PrezzoUni"
            mycommand = New OleDbCommand(sqlCreate, sourceConnection)
            mycommand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates Table03RF with an int ID key and three text(255) columns when the table cannot be
    ''' queried. The table has no Mod1, which is the column TabTab03RF2 probes for, and that method
    ''' replaces the table only while it has no rows.
    ''' </summary>
    Private Sub TabTab03RF()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "SELECT count(*) FROM Table03RF"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' ID is a plain int here, so inserts into this layout must supply ID themselves.
            sqlCreate = "create table Table03RF (ID int primary key, CODICE text(255), CampoA1 text(255), Note1 text(255))"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter As OleDbDataAdapter = mycommand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds NomeMerce to Fornitori when the column is missing and fills it from RagioneSociale, so
    ''' each existing row starts with NomeMerce equal to its RagioneSociale.
    ''' </summary>
    Private Sub TabFornitori()
        Dim sourceConString As String
        Dim sourceConnection As OleDbConnection
        'percorso del file di origine database
        sourceConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False"
        sourceConnection = New OleDbConnection(sourceConString)
        Dim sqlCreate As String
        Try
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            ' This probe fails when NomeMerce is missing. It also fails when Fornitori itself is
            ' missing, in which case the ALTER below throws to the caller.
            sqlCreate = "SELECT count(NomeMerce) FROM Fornitori"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim myreader As OleDbDataReader
            myreader = mycommand.ExecuteReader
            myreader.Read()
            Dim numera As Object
            numera = myreader(0)
            myreader.Close()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If

        Catch ex As Exception
            If sourceConnection.State = ConnectionState.Closed Then
                sourceConnection.Open()
            End If
            sqlCreate = "alter table Fornitori add column NomeMerce text(255)"
            Dim mycommand As New OleDbCommand(sqlCreate, sourceConnection)
            Dim mydataadapter As OleDbDataAdapter = mycommand.ExecuteScalar
            ' For example, a row whose RagioneSociale is 'ABC' gets NomeMerce 'ABC'. Empty
            ' RagioneSociale values are copied as they are.
            sqlCreate = "UPDATE Fornitori SET NomeMerce=RagioneSociale"
            mycommand = New OleDbCommand(sqlCreate, sourceConnection)
            mycommand.ExecuteScalar()
            If sourceConnection.State = ConnectionState.Open Then
                sourceConnection.Close()
            End If
        End Try
    End Sub
End Class
