' Brings an Access database, whose file path is read from TextBox5 on this form, up to the layout
' the rest of the form expects by adding missing tables and columns. Each method opens its own Jet
' OLEDB connection and runs a probing SELECT against the table or column it manages. Any exception
' from that probe is treated as "not there yet": the Catch creates the structure and fills
' existing rows with starting values. The probed value is read and then ignored; only whether the
' query throws matters. The methods share no state but TextBox5.Text and none uses another's
' result, and once a method's probe succeeds that method changes nothing.
Partial Public Class Principale

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates TipologieMerce when a count over it fails, then stores one row whose five text
    ''' values are the labels 'Categoria' and 'Dato1' to 'Dato4'.
    ''' </summary>
    Private Sub TabTipologieMerce()
        ' The connection is created closed with the path taken as typed in TextBox5, and it is
        ' opened only inside the Try, so a bad path also surfaces as an exception there.
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' On a missing table, count(*) makes ExecuteReader throw, which is what sends control
            ' to the Catch. An existing table, even an empty one, yields one row holding 0, so
            ' Read and rs(0) succeed.
            sqlst = "SELECT count(*) FROM TipologieMerce"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            ' If the probe failed after Open had succeeded, the connection is still open and this
            ' check skips reopening. If Open itself was what failed, it is retried here first, and
            ' a repeated failure propagates to the caller.
            If conn1.State = ConnectionState.Closed Then conn1.Open()
            Dim sqlst As String
            ' COUNTER makes ID an autonumber, which is why the INSERT below names only the five
            ' text columns.
            sqlst = "create table TipologieMerce (ID COUNTER primary key, Tipologia text(255), Dato01 text(255), Dato02 text(255), Dato03 text(255), Dato04 text(255))"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            ' ExecuteScalar is used here only to run the statement; a CREATE returns no result
            ' set.
            dataad = comm1.ExecuteScalar()

            sqlst = "INSERT INTO TipologieMerce (Tipologia,Dato01,Dato02,Dato03,Dato04) VALUES ('Categoria','Dato1','Dato2','Dato3','Dato4')"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub
    Private Sub TabDatiFatturazioneProgressivo()
        'inserimento della colonna ProgressivoInvio nella tabella DatiFatture
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' count(ProgressivoInvio) throws only when the column or the table is missing. A
            ' present column whose values are all Null simply counts as 0 and raises no error.
            sqlst = "SELECT count(ProgressivoInvio) FROM DatiFatture"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            ' An exception inside this Catch is not handled here. It leaves the method with the
            ' remaining statements unrun, and the connection is released in Finally.
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table DatiFatture add column ProgressivoInvio text(255)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            ' Gives the new column an empty string on every row already in DatiFatture, so no
            ' existing invoice row keeps it unset.
            sqlst = "UPDATE DatiFatture SET ProgressivoInvio=''"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Finally
            ' This also runs after a successful probe, so the connection object is released
            ' whether or not the column had to be added.
            conn1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs three independent probe-and-add blocks over one connection. Each path closes the
    ''' connection at its end, and the next block's State check reopens it. A missing column in one
    ''' probe does not skip the others, but an exception thrown inside any Catch leaves the method,
    ''' and the later columns are not checked.
    ''' </summary>
    Private Sub TabDatiFattureREAIntestazione()
        'inserimento delle colonne REAUfficio,REANumero e REAStatoLiquidazione in IntestazioneFattura
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(REAUfficio) FROM IntestazioneFattura"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' The widths are fixed when the column is created: REAUfficio and REAStatoLiquidazione
            ' hold two characters, REANumero twenty.
            sqlst = "alter table IntestazioneFattura add column REAUfficio text(2)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            sqlst = "UPDATE IntestazioneFattura SET REAUfficio=''"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try

        ' Reuses the same connection object; the previous block closed it on either path, so this
        ' Open reopens it.
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(REANumero) FROM IntestazioneFattura"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table IntestazioneFattura add column REANumero text(20)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            sqlst = "UPDATE IntestazioneFattura SET REANumero=''"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try

        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(REAStatoLiquidazione) FROM IntestazioneFattura"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table IntestazioneFattura add column REAStatoLiquidazione text(2)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            ' Existing rows get the fixed value 'LS' here, whereas the other two REA columns start
            ' as empty strings.
            sqlst = "UPDATE IntestazioneFattura SET REAStatoLiquidazione='LS'"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the same three columns with the same widths and starting values as
    ''' TabDatiFattureREAIntestazione, but to DatiFatture. The two methods run separately, so one
    ''' table can hold the columns while the other does not.
    ''' </summary>
    Private Sub TabDatiFattureREA()
        'inserimento delle colonne REAUfficio,REANumero e REAStatoLiquidazione in Fattura
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' A missing column makes this count throw, and only that block's Catch runs; the other
            ' two columns are probed on their own.
            sqlst = "SELECT count(REAUfficio) FROM DatiFatture"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table DatiFatture add column REAUfficio text(2)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            sqlst = "UPDATE DatiFatture SET REAUfficio=''"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try

        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(REANumero) FROM DatiFatture"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table DatiFatture add column REANumero text(20)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            sqlst = "UPDATE DatiFatture SET REANumero=''"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try

        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(REAStatoLiquidazione) FROM DatiFatture"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table DatiFatture add column REAStatoLiquidazione text(2)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            sqlst = "UPDATE DatiFatture SET REAStatoLiquidazione='LS'"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds a Numerazione text column to DDT when the probe on it fails.
    ''' </summary>
    Private Sub TabDDTnumerazione()
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(Numerazione) FROM DDT"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' The DEFAULT clause covers rows inserted later, while the UPDATE below sets rows that
            ' already exist.
            sqlst = "alter table DDT add column Numerazione text(50) DEFAULT ' '"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            ' Every existing DDT row gets a single space, the same value as the column default.
            sqlst = "UPDATE DDT SET Numerazione=' '"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The probe checks only the TMaster column, but the Catch also creates two tables. Those
    ''' tables are created only on the call that adds TMaster; a later call finds TMaster and does
    ''' not look for them.
    ''' </summary>
    Private Sub TabTessereFidelityTMaster()
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(TMaster) FROM TessereFidelity"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "alter table TessereFidelity add column TMaster int"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            ' Existing cards start with TMaster equal to 0.
            sqlst = "UPDATE TessereFidelity SET TMaster=0"
            comm1 = New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            comm1.ExecuteScalar()

            ' Holds integer pairs (IDTesseraMaster, IDTesseraAssociata). No foreign key is
            ' declared, so the database does not check that these IDs exist in TessereFidelity.
            sqlst = "create table TessereTMasterAssociazione (ID COUNTER primary key, IDTesseraMaster int, IDTesseraAssociata int)"
            Dim comm2 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad2 As System.Data.OleDb.OleDbDataAdapter
            dataad2 = comm2.ExecuteScalar()

            ' The eleven point columns have no defaults, so a row inserted without one of them
            ' stores Null there rather than 0.
            sqlst = "create table TessereTMasterPunti (ID COUNTER primary key, IDTesseraMaster int, GoldProdotti int, SilverProdotti int, IvoryProdotti int, GoldServizi int, SilverServizi int, IvoryServizi int, GoldBonus int, SilverBonus int, IvoryBonus int,Star int)"
            Dim comm4 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad4 As System.Data.OleDb.OleDbDataAdapter
            dataad4 = comm4.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Probes only the Noleggio table but creates five tables in sequence, and Noleggio is the
    ''' third of them. An error on any CREATE propagates out of the Catch, and the tables after it
    ''' are not created.
    ''' </summary>
    Private Sub TabNoleggio()

        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(*) FROM Noleggio"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' Indirizzo is a Memo column, so addresses are not limited to 255 characters like the
            ' other text fields.
            sqlst = "create table NoleggioPunti (ID COUNTER primary key, Denominazione text(255), Telefono text(255), Indirizzo Memo)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            sqlst = "create table NoleggioProdotti (ID COUNTER primary key, Identificativo text(255), Targa text(255), Modello text(255), NSerie text(255), Colore text(255), Descrizione text(255), Immagine memo, IDPunto int)"
            Dim comm2 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad2 As System.Data.OleDb.OleDbDataAdapter
            dataad2 = comm2.ExecuteScalar()

            ' The column name Modalità contains an accented letter, so any SQL that refers to it
            ' must use that exact spelling.
            sqlst = "create table Noleggio (ID COUNTER primary key, BloccoNoleggio int, NumeroNoleggio int, IDProdotto int, IDCliente int, NumeroPersone int, Concluso int, IntestazioneCarta text(255), NumeroCarta text(255), IDPuntoStart int, IDPuntoEnd int, Inizio Date, Fine Date, IDPrecedente int, IDProseguo int, Modalità text(255), Costo double, Saldato text(255), Nota Memo, Ora1 int, Min1 int, Ora2 int, Min2 int, Danni double, TipoCarta text(255), CartaAltro text(255))"
            Dim comm3 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad3 As System.Data.OleDb.OleDbDataAdapter
            dataad3 = comm3.ExecuteScalar()

            ' Has the same columns as NoleggioProdotti, except that IDProdotto takes the place of
            ' IDPunto.
            sqlst = "create table NoleggioProdottiPerStorico (ID COUNTER primary key, Identificativo text(255), Targa text(255), Modello text(255), NSerie text(255), Colore text(255), Descrizione text(255), Immagine memo, IDProdotto int)"
            Dim comm4 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad4 As System.Data.OleDb.OleDbDataAdapter
            dataad4 = comm4.ExecuteScalar()

            ' Has the same columns as NoleggioPunti, plus an integer IDPunto.
            sqlst = "create table NoleggioPuntiPerStorico (ID COUNTER primary key, Denominazione text(255), Telefono text(255), Indirizzo Memo, IDPunto int)"
            Dim comm5 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad5 As System.Data.OleDb.OleDbDataAdapter
            dataad5 = comm5.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Probes Contratti but creates six tables, with Contratti fourth in order. As in TabNoleggio,
    ''' a failing CREATE stops the remaining ones.
    ''' </summary>
    Private Sub TabContratti()
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(*) FROM Contratti"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "create table ContrattiTipologia (ID COUNTER primary key, Nome text(255), Descrizione text(255), DataCreazione Date, Eliminato int)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            ' Has the same columns as ContrattiAllegati below, except that rows are keyed by
            ' IDTipologia instead of IDContratto.
            sqlst = "create table ContrattiTipologiaAllegati (ID COUNTER primary key, IDTipologia int, Numero int, Descrizione text(255), percorso memo)"
            Dim comm2 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad2 As System.Data.OleDb.OleDbDataAdapter
            dataad2 = comm2.ExecuteScalar()

            sqlst = "create table ContrattiAllegati (ID COUNTER primary key, IDContratto int, Numero int, Descrizione text(255), percorso memo)"
            Dim comm0 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad0 As System.Data.OleDb.OleDbDataAdapter
            dataad0 = comm0.ExecuteScalar()

            ' The column names IDIntestaztione, Modalitàcifra and ModalitàPagamento are stored
            ' exactly as written here, and queries must use these spellings.
            sqlst = "create table Contratti (ID COUNTER primary key, IDTipologia int, IDCliente int, IDIntestaztione int, DataStipula Date, DataScadenzaCheck int, DataScadenza Date, Firmato int, Saldato int, Cifra double, Modalitàcifra text(255), IDFattura int, IDPreventivo int, Oggetto memo, percorso memo, ModalitàPagamento text(255), CoordinatePagamento text(255))"
            Dim comm3 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad3 As System.Data.OleDb.OleDbDataAdapter
            dataad3 = comm3.ExecuteScalar()

            ' This table spells the city column Citta, while ContrattiCliente uses Città, so a
            ' query over either table must match its own spelling.
            sqlst = "create table ContrattiIntestazione (ID COUNTER primary key, IDContratto int, Nome text(255), Via text(255) ,N text(255), CAP text(255), Citta text(255), Stato text(255), Piva text(255), CF text(255), CCIAA text(255), Logo memo)"
            Dim comm4 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad4 As System.Data.OleDb.OleDbDataAdapter
            dataad4 = comm4.ExecuteScalar()

            sqlst = "create table ContrattiCliente (ID COUNTER primary key, IDContratto int, RagSociale text(255), Cognome text(255), Nome text(255), Via text(255), N text(255), CAP text(255), Città text(255), Piva text(255), CF text(255), Stato text(255), Provincia text(255))"
            Dim comm5 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad5 As System.Data.OleDb.OleDbDataAdapter
            dataad5 = comm5.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates Carrelli, with no seed rows, when a count over it fails.
    ''' </summary>
    Private Sub TabCarrelli()
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(*) FROM Carrelli"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            ' Qtà contains an accented letter, and the SQL that reads or writes it must match that
            ' spelling.
            sqlst = "create table Carrelli (ID COUNTER primary key, IDCliente int, IDCarrello int, IDMerce int, Descrizione text(255), Qtà double, PrezzoUn double, CodInt Text(255), CH text(50), Iva text(255), DataLista Date, ModPag text(255), Concluso int, IDMagazzino int)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates Protocollo and then fills it with one entry per row of FattureR, each with an
    ''' increasing protocol number. If FattureR itself is missing, its count throws inside the Catch
    ''' and the method exits after Protocollo has been created but left empty.
    ''' </summary>
    Private Sub TabProtocollo()
        Dim conn1 As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "SELECT count(*) FROM Protocollo"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs As System.Data.OleDb.OleDbDataReader
            rs = comm1.ExecuteReader()
            rs.Read()
            Dim provv As Object = rs(0)
            rs.Close()

            If conn1.State = ConnectionState.Open Then conn1.Close()
        Catch ex As Exception
            If conn1.State = ConnectionState.Closed Then conn1.Open()

            Dim sqlst As String
            sqlst = "create table Protocollo (ID COUNTER primary key, NumProtocollo int, Descrizione text(255), Provenienza text(255), IDProvenienza int, Nota Memo)"
            Dim comm1 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim dataad As System.Data.OleDb.OleDbDataAdapter
            dataad = comm1.ExecuteScalar()

            'inserisci dati nella nuova tabella creata Protocollo
            Dim countReport As Integer = 1000000000
            'Fatture Ricevute
            sqlst = "SELECT count(*) FROM FattureR"
            ' The row count is taken first, because the loop below reads exactly that many rows
            ' from the second query.
            Dim comm0 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
            Dim rs0 As System.Data.OleDb.OleDbDataReader
            rs0 = comm0.ExecuteReader()
            rs0.Read()
            Dim provv0 As Object = rs0(0)
            rs0.Close()
            ' provv0 is an Object holding the count, so the comparison and the CInt below rely on
            ' late binding to its numeric value; with 0 rows the whole copy is skipped.
            If provv0 > 0 Then
                sqlst = "SELECT ID,Giorno,Mese,Anno,Numero FROM FattureR"
                Dim comm01 As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
                Dim rs01 As System.Data.OleDb.OleDbDataReader
                rs01 = comm01.ExecuteReader()
                ' The bound comes from the earlier count. For example, 3 rows give c01 = 0, 1, 2,
                ' which means three Read calls. Without an ORDER BY, rows are numbered in whatever
                ' order the SELECT returns them.
                For c01 As Integer = 0 To CInt(provv0 - 1)

                    rs01.Read()
                    ' Builds the INSERT by concatenation, doubling quotes in Numero. For example,
                    ' Numero 12'B with Giorno 3, Mese 5 and Anno 21 becomes 'Fattura Ricevuta
                    ' N12''B 3/5/21', which stores Fattura Ricevuta N12'B 3/5/21. ID goes in
                    ' unquoted as IDProvenienza.
                    sqlst = "INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (" & CStr(countReport) & ",'Fattura Ricevuta N" & rs01(4).ToString.Replace("'", "''") & " " & rs01(1) & "/" & rs01(2) & "/" & rs01(3) & "','FattureRicevute'," & rs01(0) & ",'')"
                    Dim comm As New System.Data.OleDb.OleDbCommand(sqlst, conn1)
                    Dim rs As System.Data.OleDb.OleDbDataAdapter
                    rs = comm.ExecuteScalar()

                    ' Numbering starts at 1000000000, so the third row read gets 1000000002. The
                    ' values stay well inside the Integer range, which tops out at 2147483647.
                    countReport = countReport + 1

                Next
                ' The reader is closed only after every INSERT has run, and the connection is
                ' closed after it.
                rs01.Close()
            End If

            If conn1.State = ConnectionState.Open Then conn1.Close()
        End Try
    End Sub


End Class
