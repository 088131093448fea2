' Brings the local Access database, a Jet 4.0 file whose path is read from TextBox5, up to the
' current schema. AggiornaDB runs a fixed list of upgrade steps in order. Each step shown here
' probes for a table or column with a count query. When the probe throws, the step treats the
' object as missing and creates it in the Catch block, sometimes filling a new column from an
' existing one. Once the object exists the probe succeeds, so running the steps again leaves an
' upgraded database as it is. The steps share nothing but the file: each builds its own
' connection, and TabFixStatCli records a one-time data rewrite with an empty marker table.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Math
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading.Thread
Imports System.Security.AccessControl
Imports System.Security.Cryptography

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every upgrade step in sequence with no error handling of its own, so an exception that
    ''' escapes any step, such as one raised inside a Catch block below, stops all the steps after
    ''' it and reaches the caller. TextBox5 must already hold the database path.
    ''' </summary>
    Public Sub AggiornaDB()
        TabFidelity()
        TabFatture()
        TabReteOnLine()
        TabAGG()
        TabAllarme()
        TabNumeroV()
        TabOrdinazioni()
        TabFornitori()
        TabFattureR()
        TabFattureR2()
        TabFattureR3()
        TabFattPrez3()
        TabTab03RF()
        TabTab03RF2()
        TabIvaFatture()
        TabIvaFattureR()
        TabIvaRicFisc()
        TabIvaOrdinazioni()
        TabIvaPreventivi()
        Tab19ModuloMOD2()
        TabRinnovo()
        TabStatCli()
        TabFatturaIvaPerCassa()
        TabFornitori()
        TabCodaStampaCodBar()
        TabMaterialeDistinct()
        TabMaterialeIVAconsigliata()
        TabAGGxAGG()
        TabFattureMarchioCE()
        TabOrdinazioniconsegna()
        TabMerceOrdinata()
        TabContOrdinIDMerce()
        TabMercePrenotata()
        TabMercePrenotata2()
        TabStoricoListaVendite()
        TabModPointFidelity()
        FixMerce()
        TabMercePeso()
        TabVolantini()
        TabOfferteVolantini()
        TabVolantiniTot()
        TabContenutoVolantini()
        TabProdottiImmagini()
        TabAGGxyz()
        TabNumeroAssistenza()
        TabFtPa()
        TORVALIOOpzioni()
        TabMerceMultiBarCode()
        TabFatturePagata()

        TabContiPD()
        TabParitiaDoppia()
        TabRagContiPD()
        TabSottoRagContiPD()

        TabStoricoListaVenditeModPag()

        TabProtocollo()
        TabCarrelli()
        TabContratti()
        TabNoleggio()
        TabTessereFidelityTMaster()
        TabFtPa()

        FatturePA12.TabFtPa12()
        FatturePR12.TabFtPr12()
        TabDDTnumerazione()
        TabDatiFattureREA()

        TabDatiFatturazioneProgressivo()
        TabDatiFattureREAIntestazione()

        TabTipologieMerce()
        TabeFReedom()

        TabPrezzoListino()
        TabSalone()

        TabFixStatCli()
        TabStatCliMultiBC()

    End Sub

    ''' <summary>
    ''' Adds the text column MultiBC to StatCli and seeds it with each row's Descrizione.
    ''' count(MultiBC) only fails when the column does not exist; a zero count on an existing column
    ''' still takes the Try path and changes nothing.
    ''' </summary>
    Private Sub TabStatCliMultiBC()
        'MultiBC aggiorno i campi per ottimizzare il programma
        Dim MySql As String

        ' Jet connection to the file named in TextBox5; the same pattern is repeated in every
        ' step, so changing the path source means changing it in each method.
        Dim Cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' The result is read and thrown away; only whether the query throws matters.
            MySql = "SELECT count(MultiBC) FROM StatCli"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception

            ' If the probe threw after Open succeeded, the connection is still open here, so the
            ' state check avoids opening it twice.
            If Cn.State = ConnectionState.Closed Then Cn.Open()

            ' DDL run through ExecuteScalar; the returned value is not used, and the statement is
            ' applied immediately.
            MySql = "alter table StatCli  add column MultiBC text"

            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            ' Copies Descrizione into MultiBC for every existing row in one statement, so old rows
            ' get a value without being visited one by one.
            MySql = "UPDATE StatCli SET MultiBC=Descrizione"

            Dim cmd1 As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR1 As OleDbDataAdapter = cmd1.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

    End Sub

    ''' <summary>
    ''' One-time rewrite of StatCli.Data, guarded by the marker table FixStatCli08102020. While the
    ''' marker is missing, each row's date is written back in month/day/year order inside one
    ''' transaction, and then the marker is created so later runs skip the rewrite.
    ''' </summary>
    Private Sub TabFixStatCli()
        'BUG Statistiche Clienti (non ha il pagato)
        Dim MySql As String

        Dim Cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Succeeds only once the marker table exists. Its row count is never used, and an
            ' empty marker is enough to skip the fix.
            MySql = "SELECT count(*) FROM FixStatCli08102020"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception

            ' The connection may still be open from the failed probe; it stays open for the
            ' transaction and the marker creation below.
            If Cn.State = ConnectionState.Closed Then Cn.Open()


            'Qui uso un trucco in quanto create table mi dava errore:
            MySql = "SELECT count(*) FROM StatCli"

            ' conto is the number of StatCli rows and sets how many times the loop below calls
            ' Read.
            Dim cmd11 As New OleDbCommand(MySql, Cn)
            Dim dbRead As OleDbDataReader = cmd11.ExecuteReader()

            dbRead.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object

            conto = dbRead(0)

            dbRead.Close()

            ' conto is an Object compared late-bound with 0. An empty StatCli skips the
            ' transaction and goes straight to creating the marker.
            If conto > 0 Then
                ' Both the reading command and every UPDATE are enlisted in this transaction, so
                ' the reader can stay open while rows are rewritten on the same connection.
                Dim Tr As OleDbTransaction = Cn.BeginTransaction()
                MySql = "SELECT ID,Data FROM StatCli"
                Dim cmdr As New OleDbCommand(MySql, Cn, Tr)
                Dim Data1 As Date
                Dim dbReader As OleDbDataReader = cmdr.ExecuteReader()

                Dim I As Integer = 0
                ' Iterates by the earlier count rather than by Read's return value. Read is called
                ' exactly conto times, once per row counted before the transaction began.
                For I = 0 To conto - 1 Step +1

                    dbReader.Read()
                    ' The Data column is read into a Date, so a row with an empty Data value
                    ' is skipped and left as it is.
                    If Not IsDBNull(dbReader(1)) AndAlso dbReader(1).ToString() <> "" Then
                    Data1 = dbReader(1)

                    ' The date literal is built month first with no zero padding. For example, a
                    ' Data of 3 February 2021 gives Month=2, Day=3, Year=2021, so the literal is
                    ' '2/3/2021'.
                    MySql = "UPDATE StatCli SET Data='" & Data1.Month & "/" & Data1.Day & "/" & Data1.Year & "' WHERE ID=?"

                    Dim cmdre As OleDbCommand = New OleDbCommand(MySql, Cn, Tr)
                    ' The row's ID goes in as the single positional parameter, matched to the one
                    ' ? in the WHERE clause.
                    cmdre.Parameters.AddWithValue("?", dbReader(0))
                    Dim dbReaderre As OleDbDataAdapter = cmdre.ExecuteScalar()
                    End If

                Next

                dbReader.Close()
                ' Commit runs only after the loop finishes, so a partial pass is never saved.
                Tr.Commit()
            End If

            ' The marker is created only after every row has been rewritten. If the loop throws,
            ' the rewritten rows are rolled back when the connection closes, so the next startup
            ' starts again from the original dates.
            MySql = "create table FixStatCli08102020 (ID Counter primary key, FixN int)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Finally
            ' Runs whether or not the Catch block threw, closing the connection the fix path left
            ' open.
            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Creates the set of tables this step manages, each in its own probe-then-create block on the
    ''' same connection object. Because the blocks are independent, a failure in one block's probe
    ''' does not stop the later blocks from running.
    ''' </summary>
    Private Sub TabSalone()
        'qui e nell'update.sql creo le tabelle

        Dim MySql As String

        ' One OleDbConnection object is reused by every block below and is reopened by each one's
        ' state check.
        Dim Cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' count(*) throws only when the table is absent. An empty table counts as present and
            ' is not recreated.
            MySql = "SELECT count(*) FROM ContenutoLavoroAttesa"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            ' Creates the table with only its key and two int columns; later blocks follow the
            ' same pattern with wider column lists.
            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "create table ContenutoLavoroAttesa (ID Counter primary key, SchedaLavoro int, IDCliente int)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM ContenutoLavoroLavorazione"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Five columns after the key, all int, including the IDServizio, IDProdotto and
            ' IDOperatore references.
            MySql = "create table ContenutoLavoroLavorazione (ID Counter primary key, SchedaLavoro int, IDCliente int,IDServizio int, IDProdotto int, IDOperatore int)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM ContenutoLavoroResoconto"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "create table ContenutoLavoroResoconto (ID Counter primary key, SchedaLavoro int, IDCliente int,IVA int, SCONTO int)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM ContenutoLavoroResocontoProdotti"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Checkx is stored as text and Prezzo as Double, the same layout used for the services
            ' table below.
            MySql = "create table ContenutoLavoroResocontoProdotti (ID Counter primary key, SchedaLavoro int, IDProdotto int,Checkx text, Prezzo Double)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM ContenutoLavoroResocontoServizi"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "create table ContenutoLavoroResocontoServizi (ID Counter primary key, SchedaLavoro int, IDServizio int,Checkx text, Prezzo Double)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

        ' Must run after the creation block above. A table just created there already has Checkx,
        ' so only an older ContenutoLavoroResocontoServizi without that column reaches the Catch.
        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Count on the named column throws when Checkx is missing, even if the table itself
            ' exists.
            MySql = "SELECT Count(Checkx) FROM ContenutoLavoroResocontoServizi"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception
            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Dropping discards every existing row of ContenutoLavoroResocontoServizi. The table
            ' is then rebuilt empty with the current layout instead of being altered in place.
            MySql = "DROP TABLE ContenutoLavoroResocontoServizi"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            ' Same column list as the creation block above, so both paths end with an identical
            ' table.
            MySql = "create table ContenutoLavoroResocontoServizi (ID Counter primary key, SchedaLavoro int, IDServizio int,Checkx text, Prezzo Double)"
            Dim cmd1 As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR1 As OleDbDataAdapter = cmd1.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try


        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM ABBControlP"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()


            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Thirteen columns, with Data1 and Data2 as Date. ABBControlS below has the same
            ' layout except that IDServizio replaces IDProdotto.
            MySql = "create table ABBControlP (ID Counter primary key, IDAbbonamento int, IDPacchetto int, IDProdotto int, IDCliente int, Tipo text,Data1 Date, Data2 Date, QTA int, Modo text, Sopnto int, Usato int, TEMP int)"

            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try


        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM ABBControlS"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "create table ABBControlS (ID Counter primary key, IDAbbonamento int, IDPacchetto int, IDServizio int, IDCliente int, Tipo text,Data1 Date, Data2 Date, QTA int, Modo text, Sopnto int, Usato int, TEMP int)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM Abbonamenti"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Prezzo is Double; Note1 to Note4 are free text fields.
            MySql = "create table Abbonamenti (ID Counter primary key, IDPacchetto int, IDCliente int, DataInserimento Date, Prezzo double,Note1 text, Note2 text, Note3 text, Note4 text)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM Servito"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "create table Servito (ID Counter primary key, IDCliente int, Pagato double, Insoluto double, ModPagamento text, Data Date,Note1 text, Note2 text, Note3 text, Note4 text,Checkx text)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM Pacchetti"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()


            ' The statement is built in pieces: five service slots and five product slots, each
            ' pairing a text ID column with an int NumeroS/NumeroP column, then Modo, Prezzo and
            ' Sconto.
            MySql = "create table Pacchetti (ID Counter primary key, Codice text, Descrizione text, Tipo text,Durata int, "
            MySql += "IDServizio1 text, NumeroS1 int,"
            MySql += "IDServizio2 text, NumeroS2 int,"
            MySql += "IDServizio3 text, NumeroS3 int,"
            MySql += "IDServizio4 text, NumeroS4 int,"
            MySql += "IDServizio5 text, NumeroS5 int,"
            MySql += "IDProdotto1 text, NumeroP1 int,"
            MySql += "IDProdotto2 text, NumeroP2 int,"
            MySql += "IDProdotto3 text, NumeroP3 int,"
            MySql += "IDProdotto4 text, NumeroP4 int,"
            MySql += "IDProdotto5 text, NumeroP5 int,"
            MySql += "Modo text, Prezzo double, Sconto int)"

            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM SchedeLavoro"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' The cash columns FondoCassa, Incasso, Contanti, Carta and Assegni are all Double.
            MySql = "create table SchedeLavoro (ID Counter primary key, Data Date, FondoCassa double, Incasso double, Contanti double, Carta double, Assegni double)"


            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

    End Sub

    ''' <summary>
    ''' Adds a PrezzoListino Double column to two tables and backfills it from each table's existing
    ''' price column, so old rows start with a listino equal to the price they were sold at.
    ''' </summary>
    Private Sub TabPrezzoListino()
        'BUG statistiche clienti
        Dim MySql As String

        Dim Cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' As with the other probes, the count value is ignored; the query fails only when
            ' PrezzoListino is missing from StoricoListaVendite.
            MySql = "SELECT count(PrezzoListino) FROM StoricoListaVendite"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception

            If Cn.State = ConnectionState.Closed Then Cn.Open()

            ' Added before the backfill below, which needs the column to exist.
            MySql = "alter table StoricoListaVendite add column PrezzoListino double"

            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            'sistemo anche i dati
            MySql = "UPDATE StoricoListaVendite SET PrezzoListino=PrezzoUnitario"

            ' Copies PrezzoUnitario into the new column for every row in one statement. This runs
            ' only on the pass that creates the column, so later edits to PrezzoListino are never
            ' overwritten.
            cmd = New OleDbCommand(MySql, Cn)
            cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

        ' Independent of the block above; StatCli is probed and altered even when
        ' StoricoListaVendite was already up to date.
        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(PrezzoListino) FROM StatCli"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception

            If Cn.State = ConnectionState.Closed Then Cn.Open()

            ' The new column is Double, matching the copy from Prezzo that follows.
            MySql = "alter table StatCli add column PrezzoListino double"

            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            'sistemo anche i dati
            MySql = "UPDATE StatCli SET PrezzoListino=Prezzo"

            ' Reuses the variable with a fresh command; the UPDATE sets PrezzoListino equal to
            ' Prezzo on every existing StatCli row.
            cmd = New OleDbCommand(MySql, Cn)

            cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Creates AnagraficaDip when a count on it throws, using the same probe-then-create pattern as
    ''' the other steps.
    ''' </summary>
    Private Sub TabeFReedom()
        Dim MySql As String

        Dim Cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try

            If Cn.State = ConnectionState.Closed Then Cn.Open()
            MySql = "SELECT count(*) FROM AnagraficaDip"
            Dim cmd1 As New OleDbCommand(MySql, Cn)
            Dim dbRead1 As OleDbDataReader = cmd1.ExecuteReader()

            dbRead1.Read()

            'Se il valore e'0 lo aggiorno con le istruzioni sotto riportate (ELSE):

            Dim conto As Object
            conto = dbRead1(0)

            dbRead1.Close()

            If Cn.State = ConnectionState.Open Then Cn.Close()

        Catch ex As Exception


            If Cn.State = ConnectionState.Closed Then Cn.Open()
            ' Apart from the autonumber key, all three columns are text.
            MySql = "create table AnagraficaDip (ID Counter primary key, Numero text, Tipologia text, Set1 text)"
            Dim cmd As OleDbCommand = New OleDbCommand(MySql, Cn)
            Dim dbR As OleDbDataAdapter = cmd.ExecuteScalar()

            If Cn.State = ConnectionState.Open Then Cn.Close()


        End Try

    End Sub


End Class
