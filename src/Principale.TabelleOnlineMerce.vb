' Brings the MySQL schema up to the layout the rest of Principale expects, with one routine per
' table or column change. Each routine except iFixMerce builds its own connection from the four
' server text boxes and runs a probe SELECT that names the table or column it adds. Any exception
' from that probe is taken as the sign that the change is still missing, and the Catch block then
' reopens the connection and runs its CREATE, ALTER, INSERT and UPDATE statements in order. A
' probe that succeeds leaves the database untouched, so repeated calls only change what is absent.
' The routines share nothing but the text boxes, yet several need tables that other routines
' create, as noted at each one.
Imports MySql.Data.MySqlClient


Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Imports System.Drawing.Printing
Imports System.Threading

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Widens quantity columns in five tables to double and adds Peso to Movimenti, using
    ''' count(Peso) as the probe. The query fails while Movimenti has no Peso column or the server
    ''' cannot be reached, and that failure is what starts the conversions.
    ''' </summary>
    Private Sub iTabMercePeso()

        Dim ConnessioneIN As MySqlConnection
        ' The connection string is built from the address, database, user and password text boxes
        ' on every call, so it uses whatever the user has typed at that moment. Each Open has a 30
        ' second connect timeout.
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            ' The count itself is never used; only whether the statement throws matters. A missing
            ' Peso column raises an unknown-column error and sends control to the Catch. An empty
            ' Movimenti still returns 0 and is treated as up to date.
            StringaSql = "SELECT count(Peso) FROM Movimenti"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            ' If the earlier failure was Open itself, for example a wrong password, this second
            ' Open throws as well. Because it is inside the Catch, that exception goes to the
            ' caller and none of the ALTERs run.
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'MODIFICO DATABASE
            Dim ScriptMySQLCreaTabella As String
            ' Peso is added last. If an earlier ALTER throws, the marker is still missing, so the
            ' conversions run again on the next startup.

            ScriptMySQLCreaTabella = "alter table Movimenti MODIFY COLUMN Quantita double"
            Dim RispostaCreaTabella6 As MySqlDataAdapter
            Dim cmdCreaTabella6 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            ' ExecuteScalar returns nothing useful for DDL, so only success or failure counts. An
            ' exception here leaves the Catch at once and skips every later statement, including
            ' the Peso addition.
            RispostaCreaTabella6 = cmdCreaTabella6.ExecuteScalar
            'MODIFICO DATABASE
            ScriptMySQLCreaTabella = "alter table Table20 MODIFY COLUMN CampoN1 double"
            Dim RispostaCreaTabella4 As MySqlDataAdapter
            Dim cmdCreaTabella4 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella4 = cmdCreaTabella4.ExecuteScalar
            'MODIFICO DATABASE
            ScriptMySQLCreaTabella = "alter table StatCli MODIFY COLUMN Qta double"
            Dim RispostaCreaTabella5 As MySqlDataAdapter
            Dim cmdCreaTabella5 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella5 = cmdCreaTabella5.ExecuteScalar

            'MODIFICO DATABASE
            ScriptMySQLCreaTabella = "alter table StoricoListaVendite MODIFY COLUMN Qta double"
            Dim RispostaCreaTabella2 As MySqlDataAdapter
            Dim cmdCreaTabella2 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella2 = cmdCreaTabella2.ExecuteScalar
            'MODIFICO DATABASE
            ScriptMySQLCreaTabella = "alter table ContenutoOrdinazione MODIFY COLUMN Quantità double"
            Dim RispostaCreaTabella3 As MySqlDataAdapter
            Dim cmdCreaTabella3 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella3 = cmdCreaTabella3.ExecuteScalar

            ScriptMySQLCreaTabella = "alter table Movimenti add column Peso VARCHAR(255)"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        Finally
            ' Finally runs on every exit path. The State check makes it do nothing when the Try or
            ' the Catch has already closed the connection.
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' This routine has no Catch block, so a failed connection or statement goes straight to the
    ''' caller. It runs in full on every call. Each UPDATE changes only empty strings, so running it
    ''' again changes nothing.
    ''' </summary>
    Private Sub iFixMerce()

        Dim ScriptMySQLCreaTabella As String
        Dim RispostaCreaTabella As MySqlDataAdapter
        Dim cmdCreaTabella As MySqlCommand
        Dim RispostaCreaTabella2 As MySqlDataAdapter
        Dim cmdCreaTabella2 As MySqlCommand


        Dim Connessione As MySqlConnection
        ' Open is called before the Try, so if it fails the exception reaches the caller without
        ' entering the Finally.
        Connessione = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        If Connessione.State = ConnectionState.Closed Then
            Connessione.Open()
        End If
        Try
            'MODIFICO DATABASE
            ScriptMySQLCreaTabella = "UPDATE Merce SET Campo2='0,00' WHERE Campo2=''"
            cmdCreaTabella = New MySqlCommand(ScriptMySQLCreaTabella, Connessione)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar
            'MODIFICO DATABASE
            ScriptMySQLCreaTabella = "UPDATE Merce SET Campo7='0,00' WHERE Campo7=''"
            cmdCreaTabella2 = New MySqlCommand(ScriptMySQLCreaTabella, Connessione)
            RispostaCreaTabella2 = cmdCreaTabella2.ExecuteScalar
        Finally
            ' The connection is closed here whether or not either UPDATE threw.
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Creates SetPointFidelity and seeds it with four Tipo/Valore rows when a count(*) probe shows
    ''' the table is absent. A table that exists but is empty passes the probe and gets no seed
    ''' rows.
    ''' </summary>
    Private Sub iTabModPointFidelity()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM SetPointFidelity"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            ' On success the connection is closed here. This routine has no Finally, so this Close
            ' and the one at the end of the Catch are the only places it is closed.
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ' Valore is double(19,4), so values are kept to four decimal places. ID
            ' auto-increments, so on a new table with default settings the four INSERTs below get
            ' IDs 1 to 4 in the order GOLD, SILVER, IVORY, STAR.
            ScriptMySQLCreaTabella = "create table SetPointFidelity (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Tipo VARCHAR(50), Valore double(19,4))"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar

            ' Valore is passed as a quoted string, and MySQL converts it for the double column, so
            ' '10' is stored as 10.0000.
            ScriptMySQLCreaTabella = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('GOLD','10')"
            Dim RispostaCreaTabella2 As MySqlDataAdapter
            Dim cmdCreaTabella2 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella2 = cmdCreaTabella2.ExecuteScalar

            ScriptMySQLCreaTabella = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('SILVER','1')"
            Dim RispostaCreaTabella3 As MySqlDataAdapter
            Dim cmdCreaTabella3 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella3 = cmdCreaTabella3.ExecuteScalar

            ScriptMySQLCreaTabella = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('IVORY','1')"
            Dim RispostaCreaTabella4 As MySqlDataAdapter
            Dim cmdCreaTabella4 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella4 = cmdCreaTabella4.ExecuteScalar

            ScriptMySQLCreaTabella = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('STAR','50')"
            Dim RispostaCreaTabella5 As MySqlDataAdapter
            Dim cmdCreaTabella5 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella5 = cmdCreaTabella5.ExecuteScalar

            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Creates StoricoListaVendite, empty, when count(*) on it throws.
    ''' </summary>
    Private Sub iTabStoricoListaVendite()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM StoricoListaVendite"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ' Qta is declared int here; only the Catch of iTabMercePeso changes it to double.
            ScriptMySQLCreaTabella = "create table StoricoListaVendite (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDLista int,IDMerce int, Descrizione VARCHAR(255), Qta int, PrezzoUnitario double, CodiceInterno VARCHAR(255),CH text,IVA text,DataLista date)"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar

            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds RitirataSINO and the Ritirata date column to MercePrenotata, using count(Ritirata) as
    ''' the probe. MercePrenotata must already exist: if iTabMercePrenotata has not created it, both
    ''' probes fail and the first ALTER throws to the caller.
    ''' </summary>
    Private Sub iTabMercePrenotata2()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(Ritirata) FROM MercePrenotata"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'MODIFICO DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "alter table MercePrenotata add column RitirataSINO VarChar(2) default 'NO'"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            ' RitirataSINO is probed separately because adding an existing column again would
            ' throw. For example, a run that added RitirataSINO but failed on Ritirata leaves
            ' count(Ritirata) failing, so the next call skips straight to adding Ritirata.
            Dim SINOPresente As Boolean = True
            Try
                Dim cmdProva As New MySqlCommand("SELECT count(RitirataSINO) FROM MercePrenotata", ConnessioneIN)
                ' The scalar result is discarded; only whether the statement throws decides
                ' SINOPresente.
                cmdProva.ExecuteScalar()
            Catch exSINO As Exception
                SINOPresente = False
            End Try
            If Not SINOPresente Then
                RispostaCreaTabella = cmdCreaTabella.ExecuteScalar
            End If

            ' Ritirata is the probe column, so it is added after RitirataSINO. Once it exists,
            ' later calls skip this whole Catch.
            ScriptMySQLCreaTabella = "alter table MercePrenotata add column Ritirata date"
            Dim RispostaCreaTabella2 As MySqlDataAdapter
            Dim cmdCreaTabella2 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella2 = cmdCreaTabella2.ExecuteScalar

            ' Every existing row is set to 'NO', overwriting any value an earlier partial run
            ' left. Rows inserted later without a value get 'NO' from the column default.
            ScriptMySQLCreaTabella = "UPDATE MercePrenotata SET RitirataSINO='NO'"
            Dim RispostaCreaTabella3 As MySqlDataAdapter
            Dim cmdCreaTabella3 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella3 = cmdCreaTabella3.ExecuteScalar
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Creates MercePrenotata when it is absent, with Consegnata defaulting to 'NO'. The Ritirata
    ''' columns are added afterwards by iTabMercePrenotata2.
    ''' </summary>
    Private Sub iTabMercePrenotata()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM MercePrenotata"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "create table MercePrenotata (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDMerce int, IDMerceOrdinata int, IDCliente int, QtaPrenotata int, Consegnata VarChar(2) default 'NO',Acconto double)"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar


            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds IDMerce and Caricata to ContenutoOrdinazione, probing with count(IDMerce), and then
    ''' sets both columns to zero on all rows.
    ''' </summary>
    Private Sub iTabContOrdinIDMerce()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(IDMerce) FROM ContenutoOrdinazione"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'MODIFICO DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "alter table ContenutoOrdinazione add column IDMerce int"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar

            ScriptMySQLCreaTabella = "alter table ContenutoOrdinazione add column Caricata int"
            Dim RispostaCreaTabella2 As MySqlDataAdapter
            Dim cmdCreaTabella2 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella2 = cmdCreaTabella2.ExecuteScalar


            ' The new int columns have no default, so existing rows hold NULL after the ALTERs.
            ' This UPDATE sets every row to 0. It runs only inside this Catch, so it never touches
            ' rows written after the columns exist.
            ScriptMySQLCreaTabella = "UPDATE ContenutoOrdinazione SET IDMerce=0, Caricata=0"
            Dim RispostaCreaTabella3 As MySqlDataAdapter
            Dim cmdCreaTabella3 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella3 = cmdCreaTabella3.ExecuteScalar


            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Creates MerceOrdinata when it is absent. IDPrenotazione defaults to 0 and Consegnata to
    ''' 'NO', so inserts that leave them out get those values.
    ''' </summary>
    Private Sub iTabMerceOrdinata()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM MerceOrdinata"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "create table MerceOrdinata (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDOrdinazione int, IDPrenotazione int default 0, DataOrdinazione Date, DataConsegna Date, DataPrevista Date, IDMerce int, Qta int, Consegnata Varchar(2) default 'NO')"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the single-row PermessoListini table and inserts row 1. Its PassList is empty or a
    ''' fixed non-empty value, depending on the installation date stored in DatiSoftware.
    ''' </summary>
    Private Sub iTabPermessoListini()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM PermessoListini"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ' ID has no auto-increment, so the row key is the fixed 1 written below. The primary
            ' key would reject a second row with ID 1, and the insert runs only right after the
            ' table is created.
            ScriptMySQLCreaTabella = "create table PermessoListini (ID INTEGER NOT NULL primary key, PassList VARCHAR(10))"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar

            Dim risposta As MySqlDataAdapter
            Dim Cont1 As Object
            Dim DataInstallazione As Date
            ' DatiSoftware is counted first, so an empty table falls back to today's date instead
            ' of reading a row that is not there.
            StringaSql = "SELECT count(*) FROM DatiSoftware"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont1 = RDR.Item(0)
            RDR.Close()
            If Cont1 > 0 Then
                ' Only the row with ID 0 supplies the installation date.
                StringaSql = "SELECT DataInstall FROM DatiSoftware WHERE ID=0"
                cmd = New MySqlCommand(StringaSql, ConnessioneIN)
                RDR = cmd.ExecuteReader()
                RDR.Read()
                DataInstallazione = RDR.Item(0)
                RDR.Close()
            Else
                ' With no DatiSoftware rows, the comparison below uses the current date as the
                ' installation date.
                DataInstallazione = Date.Today
            End If
            'CONTROLLO DATA INSTALLAZIONE A UN ANNO
            Dim DataControlloListini As Date = "20/03/2013"
            ' Installation dates strictly later than the fixed cutoff take the first branch and
            ' get an empty PassList. A date on the cutoff day or earlier takes the second branch.
            If DataInstallazione > DataControlloListini Then
                StringaSql = "INSERT INTO PermessoListini (ID,PassList) values (1,'')"
            Else
                StringaSql = "INSERT INTO PermessoListini (ID,PassList) values (1,'TORVALIO33')"
            End If
            Dim cmd1 As New MySqlCommand(StringaSql, ConnessioneIN)
            risposta = cmd1.ExecuteScalar
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the one-row ListiniV table when count(*) on it fails, and seeds it with ID 1 and
    ''' Numero 0.
    ''' </summary>
    Private Sub iTabAGGxListini()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM ListiniV"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "create table ListiniV (ID INTEGER NOT NULL primary key, Numero int)"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar

            Dim risposta As MySqlDataAdapter
            ' The row uses the fixed ID 1 because the table has no auto-increment, and Numero
            ' starts at 0.
            StringaSql = "INSERT INTO ListiniV (ID,Numero) values (1,0)"
            Dim cmd1 As New MySqlCommand(StringaSql, ConnessioneIN)
            risposta = cmd1.ExecuteScalar
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds an int Consegnata column to Ordinazioni when count(Consegnata) throws, then sets it to
    ''' 0 on all rows.
    ''' </summary>
    Private Sub iTabOrdinazioniconsegna()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(Consegnata) FROM Ordinazioni"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'MODIFICO DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "alter table Ordinazioni add column Consegnata int"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar


            ' Without this UPDATE, existing orders would keep NULL in the new column, because the
            ' ALTER gives it no default.
            ScriptMySQLCreaTabella = "UPDATE Ordinazioni SET Consegnata=0"
            Dim RispostaCreaTabella2 As MySqlDataAdapter
            Dim cmdCreaTabella2 As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella2 = cmdCreaTabella2.ExecuteScalar

            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Works the same way as iTabAGGxListini, for the AggiornamentiV table: a failed count(*)
    ''' creates the table and inserts the single row (1, 0).
    ''' </summary>
    Private Sub iTabAGGxAGG()

        Dim ConnessioneIN As MySqlConnection
        ConnessioneIN = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")

        Dim StringaSql As String
        Dim cmd As MySqlCommand
        Dim RDR As MySqlDataReader
        Dim Cont As Object
        Try
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            StringaSql = "SELECT count(*) FROM AggiornamentiV"
            cmd = New MySqlCommand(StringaSql, ConnessioneIN)
            RDR = cmd.ExecuteReader()
            RDR.Read()
            Cont = RDR.Item(0)
            RDR.Close()
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If

        Catch exx As Exception
            If ConnessioneIN.State = ConnectionState.Closed Then
                ConnessioneIN.Open()
            End If
            'CREO TABELLA DATABASE
            Dim ScriptMySQLCreaTabella As String
            ScriptMySQLCreaTabella = "create table AggiornamentiV (ID INTEGER NOT NULL primary key, Numero int)"
            Dim RispostaCreaTabella As MySqlDataAdapter
            Dim cmdCreaTabella As New MySqlCommand(ScriptMySQLCreaTabella, ConnessioneIN)
            RispostaCreaTabella = cmdCreaTabella.ExecuteScalar

            Dim risposta As MySqlDataAdapter
            ' The INSERT runs on the same connection right after the CREATE. If it throws, the
            ' exception reaches the caller and the table stays empty, because later probes succeed
            ' on the existing table.
            StringaSql = "INSERT INTO AggiornamentiV (ID,Numero) values (1,0)"
            Dim cmd1 As New MySqlCommand(StringaSql, ConnessioneIN)
            risposta = cmd1.ExecuteScalar
            If ConnessioneIN.State = ConnectionState.Open Then
                ConnessioneIN.Close()
            End If
        End Try
    End Sub

End Class
