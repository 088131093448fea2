' Brings an existing MySQL database up to the table and column layout the rest of the program
' reads, one table or column at a time. Each method opens its own connection from the server,
' database, user and password text boxes on Principale and runs a SELECT that names the table or
' column it needs. Any exception from that probe is taken to mean the object is missing, and the
' Catch runs either an ALTER TABLE ... ADD COLUMN or a group of CREATE TABLE IF NOT EXISTS
' statements on the same connection. The count the probe returns is discarded, so only success or
' failure matters. The methods share no state, but the ALTERs on FattureR need the table that
' i2TabFattureR creates.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the NumeroRBis column to FattureR when selecting it fails. The column has no default,
    ''' so rows that already exist get NULL there.
    ''' </summary>
    Private Sub i2TabFattureR3()


        ' Connect Timeout=30 limits the wait for the server to 30 seconds. The connection lives
        ' only for this call and is disposed in Finally.
        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            ' count(column) succeeds on an empty table and returns 0, so a table with no rows is
            ' still treated as already having the column. The query fails only when MySQL cannot
            ' resolve the table or column.
            sql = "SELECT count(NumeroRBis) FROM FattureR"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ' The count is stored and never read again. Reaching this line without an exception is
            ' the whole test.
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            ' The Catch takes every exception, not only an unknown column. If the probe failed
            ' after Open, the connection is still open and this Open is skipped. If Open itself
            ' failed, it is retried here, and a second failure leaves the method after Finally has
            ' run.
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' This ALTER has no Try of its own. If it fails, for example because the table is
            ' missing or the column already exists and the probe failed for some other reason, the
            ' exception propagates to the caller.
            sql = "alter table FattureR add column NumeroRBis VARCHAR(255)"
            Command = New MySqlCommand(sql, con)
            ' ALTER TABLE returns no result set, so ExecuteScalar yields Nothing here. The call is
            ' used only to run the statement.
            Da = Command.ExecuteScalar

            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            ' Dispose runs on every path, including when the ALTER in the Catch throws, so the
            ' connection is released whether or not the column was added.
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the integer NumeroR column to FattureR when selecting it fails. With default 0,
    ''' existing rows read 0 rather than NULL.
    ''' </summary>
    Private Sub i2TabFattureR2()


        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            ' The probe fails if the table is absent as well as the column. In that case the ALTER
            ' below fails too, so FattureR has to exist first, as created by i2TabFattureR.
            sql = "SELECT count(NumeroR) FROM FattureR"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            sql = "alter table FattureR add column NumeroR int default 0"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates the fiscal-receipt tables when any of them cannot be queried.
    ''' </summary>
    Private Sub i2TabRicFisc()


        ' Even a connection failure here counts as missing tables and leads to the CREATE
        ' statements in the Catch, which then fail on the same connection problem.
        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            ' count(*) only tests that the tables exist, not which columns they have.
            sql = "SELECT (SELECT count(*) FROM RicevuteFiscali) + (SELECT count(*) FROM ClienteRicevutaFiscale)"
            sql = sql & " + (SELECT count(*) FROM ContenutoRicevutaFiscale) + (SELECT count(*) FROM IntestazioneRicevutaFiscale)"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ' The sum of the four counts is discarded. The probe throws if any one of the four
            ' tables is unknown, so the CREATEs run when even one is missing.
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            ' IF NOT EXISTS makes the CREATEs below idempotent. When only ClienteRicevutaFiscale
            ' is missing, for example, the other three statements do nothing and only that table
            ' is created.
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' This is the same layout as FattureR. The four CREATEs run in sequence with no Try of
            ' their own and skip a table that already exists. If one fails, the exception leaves
            ' the method and the later tables are not created.
            sql = "create table IF NOT EXISTS RicevuteFiscali (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Numero int, Giorno int,"
            sql = sql & " Mese int, Anno int, Pagamento VARCHAR(255), ST int, SIN int,"
            sql = sql & " SIM int, ARTIVA VARCHAR(50), Numerazione VARCHAR(50))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            sql = "create table IF NOT EXISTS ClienteRicevutaFiscale (Fattura int primary key ,RagSociale VARCHAR(255),Cognome VARCHAR(255),"
            sql = sql & "Nome VARCHAR(255),Città VARCHAR(255),Via VARCHAR(255),N VARCHAR(255),"
            sql = sql & "CAP VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Stato VARCHAR(255),Provincia VARCHAR(255),Intestazione VARCHAR(255))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            sql = "create table IF NOT EXISTS ContenutoRicevutaFiscale (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Fattura int,Descrizione VARCHAR(255),"
            sql = sql & "Un VARCHAR(255),Quantità int,PrezzoUni double(19,2),AliquotaIVA double(19,4),"
            sql = sql & "Sconto double(19,2),CODICE VARCHAR(255))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            sql = "create table IF NOT EXISTS IntestazioneRicevutaFiscale (Fattura int,Nome VARCHAR(255),"
            sql = sql & "Via VARCHAR(255),N VARCHAR(255),CAP VARCHAR(255),Citta VARCHAR(255),"
            sql = sql & "Stato VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Reg VARCHAR(255),Logo VARCHAR(255))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates the four FattureR tables when any of them cannot be queried. The probe uses
    ''' count(*), so it checks only that the tables exist. The NumeroR and NumeroRBis columns are
    ''' added separately by i2TabFattureR2 and i2TabFattureR3.
    ''' </summary>
    Private Sub i2TabFattureR()


        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            ' The scalar subqueries are added into one number so that one round trip tests all
            ' four tables. A missing table makes the whole statement fail.
            sql = "SELECT (SELECT count(*) FROM FattureR) + (SELECT count(*) FROM ClienteFatturaR)"
            sql = sql & " + (SELECT count(*) FROM ContenutoFatturaR) + (SELECT count(*) FROM IntestazioneFatturaR)"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' The statements run in this order with no Try around each one. A failure stops the
            ' remaining CREATEs and propagates out after Finally.
            sql = "create table IF NOT EXISTS FattureR (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Numero int, Giorno int,"
            sql = sql & " Mese int, Anno int, Pagamento VARCHAR(255), ST int, SIN int,"
            sql = sql & " SIM int, ARTIVA VARCHAR(50), Numerazione VARCHAR(50))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            ' Fattura is the primary key, so this table holds at most one client row per invoice
            ' number. IntestazioneFatturaR below has no key and can hold several rows with the
            ' same Fattura.
            sql = "create table IF NOT EXISTS ClienteFatturaR (Fattura int primary key ,RagSociale VARCHAR(255),Cognome VARCHAR(255),"
            sql = sql & "Nome VARCHAR(255),Città VARCHAR(255),Via VARCHAR(255),N VARCHAR(255),"
            sql = sql & "CAP VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Stato VARCHAR(255),Provincia VARCHAR(255),Intestazione VARCHAR(255))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            sql = "create table IF NOT EXISTS ContenutoFatturaR (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Fattura int,Descrizione VARCHAR(255),"
            sql = sql & "Un VARCHAR(255),Quantità int,PrezzoUni Double(19,2),AliquotaIVA double(19,4),"
            sql = sql & "Sconto Double(19,2),CODICE VARCHAR(255))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            sql = "create table IF NOT EXISTS IntestazioneFatturaR (Fattura int,Nome VARCHAR(255),"
            sql = sql & "Via VARCHAR(255),N VARCHAR(255),CAP VARCHAR(255),Citta VARCHAR(255),"
            sql = sql & "Stato VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Reg VARCHAR(255),Logo VARCHAR(255))"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar

            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds Confermato to Ordinazioni when selecting it fails. Existing orders receive the default
    ''' 'NO' in that column.
    ''' </summary>
    Private Sub i2TabOrdinazioni()


        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            sql = "SELECT count(Confermato) FROM Ordinazioni"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' The default applies to existing rows as well as to later inserts that omit the
            ' column.
            sql = "alter table Ordinazioni add column Confermato VARCHAR(255) default 'NO'"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds NomeMerce to Fornitori when selecting it fails. The column has no default, so existing
    ''' suppliers get NULL.
    ''' </summary>
    Private Sub i2TabFornitori()


        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            sql = "SELECT count(NomeMerce) FROM Fornitori"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' An unknown Fornitori table also reaches this line. The ALTER then throws and the
            ' exception leaves the method after Dispose.
            sql = "alter table Fornitori add column NomeMerce VARCHAR(255)"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Probes the Sistema column of Visite and adds it as VARCHAR(255) when the probe fails.
    ''' </summary>
    Private Sub i2TabVisiteTI()

        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            Dim Tutte, VuoteS
            ' Both counts run on the one open connection. The first reader is closed before the
            ' second command executes, because MySqlConnection allows only one open reader at a
            ' time.
            sql = "SELECT count(Sistema) FROM Visite"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            Tutte = Reader.Item(0)
            Reader.Close()
            ' count(Sistema) with Sistema='' counts rows holding an empty string. Rows where
            ' Sistema is NULL are counted by neither query.
            sql = "SELECT count(Sistema) FROM Visite WHERE Sistema=''"
            Dim Command2 As New MySqlCommand(sql, con)
            Dim Reader2 As MySqlDataReader
            Reader2 = Command2.ExecuteReader
            Reader2.Read()
            VuoteS = Reader2.Item(0)
            Reader2.Close()

            If VuoteS > 0 Then

            End If

            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' This line is reached only when one of the two probes threw. With no default,
            ' existing visits get NULL in Sistema.
            sql = "alter table Visite add column Sistema VARCHAR(255)"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds DataControllo as a date column to Visite when selecting it fails. Existing rows get
    ''' NULL.
    ''' </summary>
    Private Sub i2TabVisite()

        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            sql = "SELECT count(DataControllo) FROM Visite"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' This method and i2TabVisiteTI each change Visite without depending on each other, so
            ' either can run first.
            sql = "alter table Visite add column DataControllo date"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Probes and adds three integer columns, LAC, VISITA and Buste, on Scadenzario in sequence,
    ''' each with default 0, reusing a single connection. Example: a table that has LAC but not the
    ''' other two passes the first probe, and the second and third blocks each add their column.
    ''' </summary>
    Private Sub i2TabScadenzario()
        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            ' Each of the three blocks uses the same pattern: probe one column, and on any
            ' exception add it.
            sql = "SELECT count(LAC) FROM Scadenzario"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            sql = "alter table Scadenzario add column LAC int DEFAULT 0"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            ' This Finally only closes the connection, so the same con can be reopened by the next
            ' Try. The Dispose calls used elsewhere are not made here.
            If con.State = ConnectionState.Open Then con.Close()
        End Try
        ' This block runs only if the first completed or its Catch succeeded. An exception from
        ' the LAC ALTER leaves the method before VISITA and Buste are checked.
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            sql = "SELECT count(VISITA) FROM Scadenzario"
            Dim Command1 As New MySqlCommand(sql, con)
            Dim Reader1 As MySqlDataReader
            Reader1 = Command1.ExecuteReader
            Reader1.Read()
            ExistDB = Reader1.Item(0)
            Reader1.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' Command2 and Da2 are declared inside the Catch, so they are scoped to it and do not
            ' clash with Command and Da declared at method level.
            sql = "alter table Scadenzario add column VISITA int DEFAULT 0"
            Dim Command2 As New MySqlCommand(sql, con)
            Dim Da2 As MySqlDataAdapter
            Da2 = Command2.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            If con.State = ConnectionState.Open Then con.Close()
        End Try
        ' The third probe uses the same connection, which the previous Finally has left closed, so
        ' it is opened again here.
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            sql = "SELECT count(Buste) FROM Scadenzario"
            Dim Command1 As New MySqlCommand(sql, con)
            Dim Reader1 As MySqlDataReader
            Reader1 = Command1.ExecuteReader
            Reader1.Read()
            ExistDB = Reader1.Item(0)
            Reader1.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' With DEFAULT 0, existing Scadenzario rows read 0 in Buste as soon as the column is
            ' added.
            sql = "alter table Scadenzario add column Buste int DEFAULT 0"
            Dim Command2 As New MySqlCommand(sql, con)
            Dim Da2 As MySqlDataAdapter
            Da2 = Command2.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            ' After this the connection is closed but not disposed, and the method ends.
            If con.State = ConnectionState.Open Then con.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds Numerazione to Fatture when selecting it fails. The column is VARCHAR(50) with default
    ''' '', so existing invoices get an empty string rather than NULL.
    ''' </summary>
    Private Sub i2TabFatture()

        Dim con As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sql As String
        Dim Command As MySqlCommand
        Dim ExistDB
        Dim Reader As MySqlDataReader
        Dim Da As MySqlDataAdapter

        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            sql = "SELECT count(Numerazione) FROM Fatture"
            Command = New MySqlCommand(sql, con)
            Reader = Command.ExecuteReader
            Reader.Read()
            ExistDB = Reader.Item(0)
            Reader.Close()
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Catch e As Exception


            If con.State = ConnectionState.Closed Then
                con.Open()
            End If

            ' VARCHAR(50) matches the width of Numerazione in the FattureR and RicevuteFiscali
            ' layouts created above.
            sql = "alter table Fatture add column Numerazione VARCHAR(50) DEFAULT ''"
            Command = New MySqlCommand(sql, con)
            Da = Command.ExecuteScalar
            If con.State = ConnectionState.Open Then
                con.Close()
            End If
        Finally
            ' Dispose also runs when the ALTER throws, before the exception reaches the caller.
            con.Dispose()
        End Try
    End Sub

End Class
