' Brings an existing MySQL schema up to the layout the rest of the form expects, with one private
' method per group of changes. Each method builds its own connection from the address, database,
' user and password text boxes. It probes for a column or table with a SELECT count(...) and
' treats any exception from that probe as meaning the object is absent, then adds it and fills
' existing rows. Once the column or table exists the probe succeeds and nothing is changed, so
' each method can run again without effect. No method reads state written by another, so their
' order among themselves does not matter.
Imports Excel = Microsoft.Office.Interop.Excel
Imports IMAPI2
Imports IMAPI2FS
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

#Region "IMPORTA da VERSIONI PRECEDENTI"

#Region "IMPORTA da VERSIONE 2.2 a 2.3 beta"

    ''' <summary>
    ''' Ensures Ordinazioni has a Confermato column. The count it reads is discarded; only whether
    ''' the SELECT throws matters.
    ''' </summary>
    Private Sub iTabOrdinazioni()
        Dim Connessione As MySqlConnection
        ' The connection targets the server, database and account typed into the form's text
        ' boxes, and waits up to 30 seconds to connect before Open throws.
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            ' A freshly created connection is always Closed, so this check always opens it here.
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' If the Confermato column does not exist, MySQL rejects the query and control jumps
            ' to the Catch. An empty table still returns one row holding 0 and does not throw.
            stringasql = "SELECT count(Confermato) FROM Ordinazioni"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            ' Closing here on success means the Finally sees a Closed state and does nothing more.
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            ' Any exception takes this path, not only a missing column. If the failure came from
            ' Open itself, this Open is tried again, and a second failure leaves the method.
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' The DEFAULT clause gives every existing row 'NO' when the column is added, which is
            ' why no separate UPDATE follows.
            stringasql = "alter table Ordinazioni add column Confermato VARCHAR(255) default 'NO'"
            comandosql = New MySqlCommand(stringasql, Connessione)
            ' Errors from the ALTER, or from any statement after it, are not caught in this
            ' method. They leave the method after the Finally block closes the connection.
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
        Finally
            ' The Finally runs on both paths, so the connection is closed whether the probe
            ' succeeded or the ALTER ran.
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Ensures Fornitori has a NomeMerce column, seeding it from RagioneSociale when it is first
    ''' added.
    ''' </summary>
    Private Sub iTabFornitori()
        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' COUNT of a named column counts only non-NULL values, but the number is not used; the
            ' query serves only to test whether the column exists.
            stringasql = "SELECT count(NomeMerce) FROM Fornitori"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' With no DEFAULT clause, existing rows hold NULL in the new column until the UPDATE
            ' below runs.
            stringasql = "alter table Fornitori add column NomeMerce VARCHAR(255)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Copies each row's own value across, so a row whose RagioneSociale is 'X' ends with
            ' NomeMerce 'X'. The UPDATE has no WHERE clause and touches every row.
            stringasql = "UPDATE Fornitori SET NomeMerce=RagioneSociale"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

#End Region
#Region "IMPORTA da VERSIONE 2.3 beta a 2.3"

    ''' <summary>
    ''' Ensures Visite has a Sistema column, filling it with a single space for existing rows when
    ''' it is first added.
    ''' </summary>
    Private Sub iTabVisiteTI()
        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim reader1 As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' This first query is the existence test. If Sistema is missing, it throws before the
            ' second query is reached.
            stringasql = "SELECT count(Sistema) FROM Visite"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            ' Runs only when the column already exists, and counts rows whose Sistema equals the
            ' empty string. The result overwrites the earlier count held in Appoggio.
            stringasql = "SELECT count(Sistema) FROM Visite WHERE Sistema=''"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader1 = comandosql.ExecuteReader()
            reader1.Read()
            Appoggio = reader1.Item(0)
            reader1.Close()
            If Appoggio > 0 Then
            End If
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Added with no DEFAULT, so existing rows hold NULL until the UPDATE below.
            stringasql = "alter table Visite add column Sistema VARCHAR(255)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Sets every row to a single space rather than leaving it NULL. The statement is sent
            ' through ExecuteReader, but no rows are read from it before the Finally closes the
            ' connection.
            stringasql = "UPDATE Visite SET Sistema=' '"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

#End Region
#Region "IMPORTA da VERSIONE 2.4.1.0"

    ''' <summary>
    ''' Ensures Visite has a DataControllo date column, seeded from each row's Data column.
    ''' </summary>
    Private Sub iTabVisite()
        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "SELECT count(DataControllo) FROM Visite"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' The new column is of MySQL type date and starts as NULL for existing rows.
            stringasql = "alter table Visite add column DataControllo date"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Copies the value row by row. A visit whose Data is the 10th of a month gets
            ' DataControllo on that same day.
            stringasql = "UPDATE Visite SET DataControllo=Data"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
#End Region
#Region "IMPORTA da VERSIONE 2.5.9.0"

    ''' <summary>
    ''' Adds up to three integer columns to Scadenzario (LAC, VISITA, Buste), each in its own Try
    ''' block with its own probe. A missing column does not stop the later checks, but an error
    ''' thrown out of an ALTER or UPDATE leaves the method and skips the blocks after it.
    ''' </summary>
    Private Sub iTabScadenzario()

        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Probe for LAC. A failure here only triggers the LAC migration; VISITA and Buste are
            ' tested separately below.
            stringasql = "SELECT count(LAC) FROM Scadenzario"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' The DEFAULT 0 applies to rows inserted later without a LAC value.
            stringasql = "alter table Scadenzario add column LAC int DEFAULT 0"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Sets LAC to 0 on every existing row, so a table of 5 rows ends with 5 zeros in the
            ' new column.
            stringasql = "UPDATE Scadenzario SET LAC=0"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        ' Reuses the same connection object. The previous Finally closed it, so this check reopens
        ' it.
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Probe for VISITA, run whether or not LAC had to be added.
            stringasql = "SELECT count(VISITA) FROM Scadenzario"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Same pattern as LAC: add the column with DEFAULT 0, then zero it on every existing
            ' row.
            stringasql = "alter table Scadenzario add column VISITA int DEFAULT 0"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            stringasql = "UPDATE Scadenzario SET VISITA=0"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        ' Third and last probe, for Buste, using the same reopen-then-close cycle on the shared
        ' connection.
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "SELECT count(Buste) FROM Scadenzario"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Added and zeroed exactly as LAC and VISITA above.
            stringasql = "alter table Scadenzario add column Buste int DEFAULT 0"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            stringasql = "UPDATE Scadenzario SET Buste=0"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
#End Region
#Region "IMPORTA da VERSIONE 2.5.9.2"

    ''' <summary>
    ''' Ensures the TABNumeroAssistenza table exists, creating it with a single seeded row on first
    ''' run.
    ''' </summary>
    Private Sub iTabNumeroAssistenza()

        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' COUNT(*) tests whether the table exists, not whether a column does. An existing but
            ' empty table returns 0 without throwing, so it is not recreated or reseeded.
            stringasql = "SELECT count(*) FROM TABNumeroAssistenza"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = System.Data.ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' ID is the primary key, so the table can hold at most one row with ID 0; a second
            ' insert of ID 0 would be rejected.
            stringasql = "create table TABNumeroAssistenza (ID int primary key, NumeroAssistenza int)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            Dim stringasqlIns As String
            Dim comandosqlIns As MySqlCommand
            ' Seeds the single row with ID 0 and NumeroAssistenza 1000000. This runs only in the
            ' same pass that created the table.
            stringasqlIns = "INSERT INTO TABNumeroAssistenza (ID,NumeroAssistenza) VALUES (0,1000000)"
            comandosqlIns = New MySqlCommand(stringasqlIns, Connessione)
            Dim DaIns As MySqlDataAdapter = comandosqlIns.ExecuteScalar()
        Finally
            If Connessione.State = System.Data.ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
#End Region
#Region "IMPORTA da VERSIONE 2.5.9.5 e 2.5.9.6"

    ''' <summary>
    ''' Ensures Fatture has a MarchioCE column, defaulting to 'NO'.
    ''' </summary>
    Private Sub iTabFattureMarchioCE()
        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "SELECT count(MarchioCE) FROM Fatture"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' The DEFAULT covers future inserts that omit MarchioCE.
            stringasql = "alter table Fatture add column MarchioCE VARCHAR(255) DEFAULT 'NO'"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Sets every existing invoice row to 'NO' explicitly, with no WHERE clause.
            stringasql = "UPDATE Fatture SET MarchioCE='NO'"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
#End Region
#Region "IMPORTA da VERSIONE 2.5.9.7 e 2.6.0.2"

    ''' <summary>
    ''' Ensures Fatture has a Numerazione text column of at most 50 characters.
    ''' </summary>
    Private Sub iTabFatture()
        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "SELECT count(Numerazione) FROM Fatture"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' New rows inserted without Numerazione take the column default given here.
            stringasql = "alter table Fatture add column Numerazione VARCHAR(50) DEFAULT ''"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Existing rows receive a single space, which differs from the column default that
            ' later inserts receive.
            stringasql = "UPDATE Fatture SET Numerazione=' '"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
#End Region
#Region "IMPORTA da VERSIONE 2.6.1.0 a 2.6.2.7"

    ''' <summary>
    ''' Adds a Prez3 column to five line-item tables (ContenutoFattura, ContenutoFatturaR,
    ''' ContenutoRicevutaFiscale, ContenutoOrdinazione, ContenutoPreventivo), each in its own probe
    ''' block, and copies PrezzoUni into it. An error escaping one block's Catch ends the method
    ''' before the remaining tables are checked.
    ''' </summary>
    Private Sub iTabFattPrez3()
        Dim Connessione As MySqlConnection
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim stringasql As String
        Dim comandosql As MySqlCommand
        Dim reader As MySqlDataReader
        Dim Appoggio As Object
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Probe on ContenutoFattura. Each of the five tables is tested independently, so a
            ' table that already has Prez3 is left unchanged.
            stringasql = "SELECT count(Prez3) FROM ContenutoFattura"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' double(19,4) keeps four decimal places, so a value such as 1.23456 is stored as
            ' 1.2346.
            stringasql = "alter table ContenutoFattura add column Prez3 double(19,4)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Copies each row's unit price into Prez3, so a line with PrezzoUni 12.5 gets Prez3
            ' 12.5000.
            stringasql = "UPDATE ContenutoFattura SET Prez3=PrezzoUni"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        ' The same connection object is reopened here because the previous Finally closed it.
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "SELECT count(Prez3) FROM ContenutoFatturaR"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Same migration as above, applied to ContenutoFatturaR.
            stringasql = "alter table ContenutoFatturaR add column Prez3 double(19,4)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            stringasql = "UPDATE ContenutoFatturaR SET Prez3=PrezzoUni"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Probe on ContenutoRicevutaFiscale.
            stringasql = "SELECT count(Prez3) FROM ContenutoRicevutaFiscale"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "alter table ContenutoRicevutaFiscale add column Prez3 double(19,4)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Seeds Prez3 from PrezzoUni for every existing row of this table.
            stringasql = "UPDATE ContenutoRicevutaFiscale SET Prez3=PrezzoUni"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            ' Probe on ContenutoOrdinazione, the fourth table.
            stringasql = "SELECT count(Prez3) FROM ContenutoOrdinazione"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "alter table ContenutoOrdinazione add column Prez3 double(19,4)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Seeds Prez3 from PrezzoUni for every existing row of this table.
            stringasql = "UPDATE ContenutoOrdinazione SET Prez3=PrezzoUni"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        ' Fifth and last table, ContenutoPreventivo.
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "SELECT count(Prez3) FROM ContenutoPreventivo"
            comandosql = New MySqlCommand(stringasql, Connessione)
            reader = comandosql.ExecuteReader()
            reader.Read()
            Appoggio = reader.Item(0)
            reader.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            stringasql = "alter table ContenutoPreventivo add column Prez3 double(19,4)"
            comandosql = New MySqlCommand(stringasql, Connessione)
            Dim da As MySqlDataAdapter = comandosql.ExecuteScalar()
            ' Seeds Prez3 from PrezzoUni for every existing row of this table.
            stringasql = "UPDATE ContenutoPreventivo SET Prez3=PrezzoUni"
            comandosql = New MySqlCommand(stringasql, Connessione)
            comandosql.ExecuteScalar()
        Finally
            ' After this Finally the connection is closed on every path through the method.
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try

    End Sub
#End Region

#End Region


End Class
