' Brings a Jet/Access database up to the table and column layout that the FatturePA12 form uses,
' creating each missing table and adding each missing column. TabFtPa12 opens one OleDb connection
' and runs a fixed sequence of Try/Catch pairs. Each Try runs a probe SELECT count against a table
' or a column, and the matching Catch runs the CREATE TABLE or ALTER TABLE that supplies it. The
' count a probe returns is read and then ignored: the branch depends only on whether the probe
' raised an exception. Order matters because later steps alter tables that earlier steps create,
' and an error inside any Catch leaves the method and skips every step after it.
Imports System.Data.OleDb

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Meant to be called when the database may be new or at an older layout. On a database that
    ''' already has every table and probed column, each probe succeeds, no DDL runs, and stored rows
    ''' are left as they are. On an empty database, every probe fails in turn and the whole layout
    ''' is built in the order below.
    ''' </summary>
    Public Sub TabFtPa12()
        ' The database path is read from TextBox5 on the Principale form at call time, so that box
        ' must hold the path before this runs. With a wrong path, the Open in the first Try
        ' throws, the first Catch calls Open again, and that second exception leaves the method.
        ' Using disposes the connection on every exit, including one caused by an exception thrown
        ' inside a Catch.
        Using Mycon As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
        ' Shared by every step and overwritten before each command, so at any point it holds only
        ' the statement about to run.
        Dim SQl As String
        Try
            ' Each step opens the connection only when it is closed. Normally the previous step
            ' closed it, but the iPDAPA12Text step further down can leave it open, and this check
            ' then skips the Open instead of calling Open on an open connection.
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the header table. count(*) still returns one row when the table is empty
            ' (value 0), so an empty table counts as present. Only an error, in practice a missing
            ' table, sends control to the Catch.
            SQl = "SELECT count(*) FROM FtPAIntestazioneCP"
            Dim cmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            ' The reader is opened and one row is read only to make the query execute against the
            ' table. When the table is missing, the exception is raised here, after Open has
            ' succeeded.
            Dim rs As OleDbDataReader = cmd.ExecuteReader()
            rs.Read()
            ' The count itself is never used; only the fact that the read succeeded matters.
            Dim Numero As Object = rs(0)
            rs.Close()
            ' Closing at the end of each successful probe leaves the connection Closed for the
            ' next step's state check.
            If Mycon.State = ConnectionState.Open Then Mycon.Close()
        Catch ex As Exception

            ' When the exception came from ExecuteReader, the connection is still open from the
            ' Try, and this check avoids opening it a second time. When the Open in the Try was
            ' what failed, this call retries it.
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' ID is declared as a plain int primary key rather than counter, so it gets no
            ' automatic numbering. Each insert into FtPAIntestazioneCP must supply a distinct ID,
            ' or the primary key rejects the row.
            SQl = "create table FtPAIntestazioneCP (ID int primary key, IDPaeseCP text(255),IDCodiceCP text(255),CodiceFiscaleCP text(255),PGCP text(255),"
            SQl += "DenominazioneCP text(255),NomeCP text(255),CognomeCP text(255),TitoloCP text(255), EoriCP text(255), "
            SQl += "AlboProf text(255), ProvProf text(255), NumProf text(255), DataProf text(255), RegFisc text(255),"
            SQl += "IndirizzoCP text(255), CivicoCP text(255), CAPCP text(255), ComuneCP text(255), ProvinciaCP text(255),NazioneCP text(255),"
            SQl += "SO text(255), IndirizzoSO text(255), CivicoSO text(255), CAPSO text(255), "
            SQl += "ComuneSO text(255), ProvSO text(255), REA text(255), UfficioREA text(255), NumREA text(255), SpA text(255), SApA text(255), Srl text(255), Capitale text(255), SU text(255), "
            SQl += "SL text(255), TelCP text(255), FaxCP text(255), MailCP text(255), RifAmCP text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            ' ExecuteScalar is used only to run the DDL statement. A CREATE TABLE produces no
            ' result set, so the value stored in DataR carries nothing and is not read afterwards.
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Same probe pattern, this time for DocFtPAPA12. An existing but empty table passes,
            ' because count(*) yields 0.
            SQl = "SELECT count(*) FROM DocFtPAPA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' ID counter is Jet's AutoNumber type, so Jet generates IDs on insert. This differs
            ' from FtPAIntestazioneCP, whose ID is a plain int.
            SQl = "create table DocFtPAPA12 (ID counter primary key, Numero int,Anno int)"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR7 As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()
            For N1 As Integer = 0 To 100000
                N1 = N1
            Next

        End Try


        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for FattureElettronichePA12. The next five steps add columns to this table, so
            ' it must exist before they run; that is why this step comes first.
            SQl = "SELECT count(*) FROM FattureElettronichePA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Creates the table with only its base columns. ModChiaro, ModXML, NomeFile,
            ' FileFirmato, RifArchivio, DataUltimoControllo and PdAPA12 are added by the ALTER
            ' steps that follow, so a freshly created table always goes through those steps as
            ' well.
            SQl = "create table FattureElettronichePA12 (ID counter primary key, FattID int, Numero int,Anno int,Mese int,Giorno int,Numerazione text(255),Generata text(255),Firmata text(255),Spedita text(255),Archiviata text(255),DOC int)"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR7 As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' count(ModChiaro) fails when that column is absent, including right after the table
            ' was created one step earlier. ModChiaro is the only column checked here: the other
            ' three columns added in this Catch are assumed to be present whenever ModChiaro is.
            SQl = "SELECT count(ModChiaro) FROM FattureElettronichePA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            ' Adds four columns with separate ALTER statements on the same open connection. If one
            ' of them already exists, for example ModXML present while ModChiaro is missing, the
            ' ALTER at that point throws. The exception leaves the method, so the remaining ALTERs
            ' and all later steps are skipped.
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' memo is Jet's long-text type, used here and for FileFirmato where values may exceed
            ' the 255 characters a text column holds.
            SQl = "Alter table FattureElettronichePA12 add column ModChiaro memo"

            Dim MyCom4 As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR4 As OleDbDataAdapter = MyCom4.ExecuteScalar()

            SQl = "Alter table FattureElettronichePA12 add column ModXML memo"

            Dim MyCom2 As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR3 As OleDbDataAdapter = MyCom2.ExecuteScalar()

            SQl = "Alter table FattureElettronichePA12 add column NomeFile text(255)"

            Dim MyCom As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR2 As OleDbDataAdapter = MyCom.ExecuteScalar()


            SQl = "Alter table FattureElettronichePA12 add column FileFirmato memo"

            Dim MyCom3 As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR As OleDbDataAdapter = MyCom3.ExecuteScalar()
            ' The connection is closed only after all four ALTERs succeed; the next step reopens
            ' it.
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for RifArchivio, added separately from the four columns above, so a database
            ' that already has ModChiaro can still be missing it.
            SQl = "SELECT Count(RifArchivio) FROM FattureElettronichePA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' The DEFAULT clause supplies the value for rows inserted later. The UPDATE that
            ' follows writes the same value into every row already in the table, so old and new
            ' rows start out alike.
            SQl = "alter table FattureElettronichePA12 add column RifArchivio text(255) DEFAULT ''"
            Dim MyCommand4 As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR4 As OleDbDataAdapter = MyCommand4.ExecuteScalar()

            ' Runs only in the same Catch that adds the column, so it touches existing rows once,
            ' when the column is first created, and never again on later calls.
            SQl = "UPDATE FattureElettronichePA12 SET RifArchivio=''"
            MyCommand4 = New OleDbCommand(SQl, Mycon)

            MyCommand4.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for DataUltimoControllo. It follows the same add-then-backfill pattern as
            ' RifArchivio.
            SQl = "SELECT  Count(DataUltimoControllo) FROM FattureElettronichePA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Declared as integer with a quoted default of '100000000'. Jet receives the value as
            ' a literal in the statement and applies it to new rows.
            SQl = "alter table FattureElettronichePA12 add column DataUltimoControllo integer DEFAULT '100000000'"
            Dim MyCommand4 As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR4 As OleDbDataAdapter = MyCommand4.ExecuteScalar()

            ' Backfills every existing row with the same literal as the default. Rows written
            ' before this column existed then hold the same starting value as rows inserted
            ' afterwards.
            SQl = "UPDATE FattureElettronichePA12 SET DataUltimoControllo='100000000'"
            MyCommand4 = New OleDbCommand(SQl, Mycon)

            MyCommand4.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the PdAPA12 column of FattureElettronichePA12. This is a column of the
            ' invoice table, not the table of the same name that the next step checks.
            SQl = "SELECT  Count(PdAPA12) FROM FattureElettronichePA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Adds the column with default '0' for new rows. The UPDATE below sets every existing
            ' row to the same value, so no row is left without one.
            SQl = "alter table FattureElettronichePA12 add column PdAPA12 integer DEFAULT '0'"
            Dim MyCommand4 As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR4 As OleDbDataAdapter = MyCommand4.ExecuteScalar()

            SQl = "UPDATE FattureElettronichePA12 SET PdAPA12='0'"
            MyCommand4 = New OleDbCommand(SQl, Mycon)

            MyCommand4.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try


        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the PdAPA12 table. Its Catch creates three tables together. If PdAPA12
            ' exists but iPDAPA12 or FileGruppoPA12 does not, this step does not create the
            ' missing ones.
            SQl = "SELECT count(*) FROM PdAPA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Creates PdAPA12 with its base columns. FileFirmato and the five columns listed with
            ' it are added later, by the step that probes FileFirmato.
            SQl = "create table PdAPA12 (ID counter primary key, IDPdA text(255),Descrizione text(255),Chiuso text(255),Zippato text(255),Firmato text(255),Marcato text(255),Archiviato text(255),Impronta Memo)"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR As OleDbDataAdapter = MyCommand.ExecuteScalar()


            ' IDiPDAPA12 is created here as int. The step that probes IDiPDAPA12Text then changes
            ' it to text(255), so on a new database the column ends up as text within the same
            ' call.
            SQl = "create table iPDAPA12 (ID counter primary key, IDiPDAPA12 int,ApplicazioneNome text(255),ApplicazioneVersione text(255),ApplicazioneProduttore text(255),PdaID text(255),Tempo memo,FileXML memo,FileChiaro memo,Firmato text(255),Marcato text(255),Archiviato text(255),Impronta Memo)"
            Dim MyCommandI As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandRI As OleDbDataAdapter = MyCommandI.ExecuteScalar()

            ' In this table IDiPDAPA12 is already text(255), matching the type that the iPDAPA12
            ' column is converted to two steps later.
            SQl = "create table FileGruppoPA12 (ID counter primary key, IDiPDAPA12 text(255),FileID text(255),FileImpronta text(255),IDPdA text(255),FileNome text(255),Impronta Memo)"
            Dim MyCommandIF As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandRIF As OleDbDataAdapter = MyCommandIF.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probes a column that exists only after the conversion below has run. Its presence
            ' therefore marks an iPDAPA12 whose IDiPDAPA12 has already been changed to text.
            SQl = "SELECT count(IDiPDAPA12Text) FROM iPDAPA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception
            ' Unlike the other Catch blocks, this one does not call Open. It relies on the
            ' exception coming from ExecuteReader, after the Open in the Try succeeded. It also
            ' leaves the connection open, and the state check in the next step then skips its
            ' Open.
            SQl = "alter table iPDAPA12 add column IDiPDAPA12Text text(255)"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            ' ALTER COLUMN changes the declared type of the existing IDiPDAPA12 column in place;
            ' it runs only together with the add above, once per database.
            SQl = "alter table iPDAPA12 alter column IDiPDAPA12 text(255)"
            MyCommand = New OleDbCommand(SQl, Mycon)

            MyCommand.ExecuteScalar()
        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for FileFirmato on PdAPA12. This one column decides whether both PdAPA12 and
            ' iPDAPA12 receive their file-related columns.
            SQl = "SELECT count(FileFirmato) FROM PdAPA12"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' A single ALTER TABLE adds all six columns; memo is used for the file contents and
            ' text(255) for names.
            SQl = "alter table PdAPA12 add column FileFirmato memo,NomeFileFirmato text(255),FileMarcato Memo,NomeFileMarcato Text(255),MarcaturaTemporale2 text(255),NomeArchivio text(255)"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandR As OleDbDataAdapter = MyCommand.ExecuteScalar()


            ' Adds the same six columns to iPDAPA12, plus Zippato. PdAPA12 already has Zippato
            ' from its CREATE, but iPDAPA12 was created without it. If this statement fails, the
            ' PdAPA12 columns added just above remain in place.
            SQl = "alter table iPDAPA12 add column FileFirmato memo,NomeFileFirmato text(255),FileMarcato Memo,NomeFileMarcato Text(255),MarcaturaTemporale2 text(255),NomeArchivio text(255),Zippato text(255)"
            Dim MyCommandI As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim MyCommandRI As OleDbDataAdapter = MyCommandI.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()
        End Try



        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the first table in the FattureElettronichePA12IntestazioneSalva family.
            ' Each of these tables holds an int IDFattura column alongside its own counter ID.
            SQl = "SELECT count(*) FROM FattureElettronichePA12IntestazioneSalvaDT"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' IDFattura is a plain int with no declared relationship, so the schema itself does
            ' not tie these rows to an invoice; the code that writes them supplies the value.
            SQl = "create table FattureElettronichePA12IntestazioneSalvaDT (ID counter primary key, IDFattura int,IDPaese text(255),IDCodice text(255),ProgressivoInvio text(255),FormatoTrasmissione text(255),CodiceDestinatario text(255),Telefono text(255),Mail text(255),PEC text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the table that stores CP header data per invoice.
            SQl = "SELECT count(*) FROM FattureElettronichePA12IntestazioneSalvaCP"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Repeats the column list of FtPAIntestazioneCP, adding an AutoNumber ID and an
            ' IDFattura. Unlike that table, its ID is generated, so several rows can be saved
            ' without the writer choosing keys.
            SQl = "create table FattureElettronichePA12IntestazioneSalvaCP (ID counter primary key, IDFattura int, IDPaeseCP text(255),IDCodiceCP text(255),CodiceFiscaleCP text(255),PGCP text(255),DenominazioneCP text(255),NomeCP text(255),CognomeCP text(255),TitoloCP text(255), EoriCP text(255), "
            SQl += "AlboProf text(255), ProvProf text(255), NumProf text(255), DataProf text(255), RegFisc text(255),"
            SQl += "IndirizzoCP text(255), CivicoCP text(255), CAPCP text(255), ComuneCP text(255), ProvinciaCP text(255),NazioneCP text(255),"
            SQl += "SO text(255), IndirizzoSO text(255), CivicoSO text(255), CAPSO text(255), "
            SQl += "ComuneSO text(255), ProvSO text(255), REA text(255), UfficioREA text(255), NumREA text(255), SpA text(255), SApA text(255), Srl text(255), Capitale text(255), SU text(255), "
            SQl += "SL text(255), TelCP text(255), FaxCP text(255), MailCP text(255), RifAmCP text(255))"

            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try


        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the RF header table, created below with one text column per field.
            SQl = "SELECT count(*) FROM FattureElettronichePA12IntestazioneSalvaRF"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Every value column is text(255); only ID and IDFattura are numeric.
            SQl = "create table FattureElettronichePA12IntestazioneSalvaRF (ID counter primary key, IDFattura int,RF text(255), IDPaeseRF text(255),IDCodiceRF text(255), CodiceFiscaleRF text(255),PGRF text(255),DenominazioneRF text(255),NomeRF text(255),CognomeRF text(255),TitoloRF text(255), EoriRF text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the CC header table. Its extra columns are added by the separate StabOrg
            ' step that follows, not by this CREATE.
            SQl = "SELECT count(*) FROM FattureElettronichePA12IntestazioneSalvaCC"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Built from four concatenated pieces. Each piece ends with a comma or with the
            ' closing parenthesis, which keeps the column list valid when the pieces are joined.
            SQl = "create table FattureElettronichePA12IntestazioneSalvaCC (ID counter primary key, IDFattura int, IDPaeseCC text(255),IDCodiceCC text(255),"
            SQl += "CodiceFiscaleCC text(255),PGCC text(255),DenominazioneCC text(255),NomeCC text(255),CognomeCC text(255),TitoloCC text(255), EoriCC text(255), "
            SQl += "IndirizzoCC text(255), CivicoCC text(255), CAPCC text(255), "
            SQl += "ComuneCC text(255), ProvCC text(255), NazioneCC text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' count(StabOrg) fails both on an older CC table and on one created one step earlier,
            ' so the thirteen columns below are added in either case.
            SQl = "SELECT count(StabOrg) FROM FattureElettronichePA12IntestazioneSalvaCC"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' One ALTER adds thirteen columns. StabOrg, RaprFisc and FRAnagrafica are int and the
            ' rest are text(255). Code that reads or writes them has to use the names exactly as
            ' spelled here, for example RFCognime and FRAnagrafica.
            SQl = "Alter table FattureElettronichePA12IntestazioneSalvaCC add column StabOrg int, SOindirizzo text(255),SOnumciv text(255),"
            SQl += "SOCAP text(255),SOComune text(255),SOProvincia text(255),"
            SQl += "RaprFisc int,RFIDPaese text(255),RFIDCodice text(255),FRAnagrafica int,RFDenominazione text(255),"
            SQl += "RFNome text(255),RFCognime text(255)"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the TI header table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12IntestazioneSalvaTI"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Compared with the RF table's layout, this one adds SoggettoEmittente and replaces
            ' the RF column with TI; the other column suffixes follow the same pattern.
            SQl = "create table FattureElettronichePA12IntestazioneSalvaTI (ID counter primary key, IDFattura int, TI text(255), IDPaeseTI text(255),IDCodiceTI text(255), CodiceFiscaleTI text(255),PGTI text(255),DenominazioneTI text(255),NomeTI text(255),CognomeTI text(255),TitoloTI text(255), EoriTI text(255), SoggettoEmittente text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the first FattureElettronichePA12CorpoSalva table. These tables hold both
            ' IDFattura and IDFatt as int columns.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiGeneraliDG"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Amounts, dates and rates such as ImportoTotDocumento, Data and AliquotaRitenuta are
            ' stored as text(255). Any arithmetic or date comparison therefore needs a conversion
            ' in the code that reads them.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiGeneraliDG (ID counter primary key, IDFattura int, IDFatt int, TipoDocumento text(255), Divisa text(255),Data text(255), Numero text(255),Numerazione text(255),Ritenuta text(255),ImportoRitenuta text(255),AliquotaRitenuta text(255),CausaleRitenuta text(255), Bollo text(255), ImportoTotDocumento text(255),Arrotondamento text(255), Causale text(255), Art73 text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the body SM table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiGeneraliSM"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Percentuale and Importo are text, as in the other CorpoSalva tables.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiGeneraliSM (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Percentuale text(255),Importo text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the body CP table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiGeneraliCP"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Imponibile, AliquotaIVA and Importo are kept as text(255), like the other amounts in
            ' these tables.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiGeneraliCP (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Importo text(255), Aliquota text(255), Imponibile text(255), AliquotaIVA text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try


        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the line-detail table, which has the widest body layout.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDL"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' The statement is built from several string pieces joined with &, and each piece ends
            ' with a comma and a space before the next. If a column is added, the same separator
            ' rule has to be kept.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiBeniServiziDL (ID counter primary key, IDFattura int, IDFatt int, LineaID text(255), NumLinea text(255), Tipo text(255), " &
                "Descrizione text(255), Qta text(255), UnMisura text(255), DataInizioPeriodo text(255), " &
                "DataFinePeriodo text(255), PrezzoUnitario text(255), PrezzoTotale text(255), " &
                "AliqIva text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255), AliquotaIVA text(255), Natura2 text(255), SpeseAccessorie text(255), Arrotondamento text(255), ImponibileImporto text(255), " &
                "Imposta text(255), EsigibilitaIVA text(255), RifNormativo text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the CA table. It has an IDLinea text column next to IDFattura and IDFatt.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziCA"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Each row holds one Tipo and Valore pair for the line named by IDLinea.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiBeniServiziCA (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), Valore text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the line-level SM table. Apart from IDLinea, it has the same columns as
            ' the document-level SM table created earlier.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziSM"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' IDLinea is text(255), like LineaID in the line-detail table.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiBeniServiziSM (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), Percentuale text(255), Importo text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the line-level DG table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiBeniServiziDG"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' RifData and RifNumero are text, like the other stored dates and numbers.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiBeniServiziDG (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), RifTesto text(255), RifNumero text(255), RifData text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the first of five Riferimento tables: OA, DCO, DCE, DR and DFC. All five
            ' are created with an identical column layout.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoOA"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' NumLinea is int here, while the line-detail table stores NumLinea as text(255). A
            ' join between them needs a conversion.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoOA (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DCO table. Its layout is the same as OA's.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCO"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Same column list as the OA table, so the same read and write code can serve either
            ' table by changing the table name.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoDCO (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DCE table, the third of the five identical Riferimento layouts.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDCE"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Same columns as OA and DCO.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoDCE (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DR table, the fourth identical layout.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDR"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Same column list as the other Riferimento tables; only the table name differs.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoDR (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()
        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DFC table, the last of the five identical layouts.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDFC"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()
            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Same column list as OA, DCO, DCE and DR.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoDFC (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)

            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DSAL table. Unlike the five tables above, it holds a single
            ' RiferimentoFase value per row.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDSAL"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Besides ID, IDFattura and IDFatt, the only column is RiferimentoFase.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoDSAL (ID counter primary key, IDFattura int, IDFatt int, RiferimentoFase text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DV table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiRiferimentoDV"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Data and TotPercorso are both stored as text(255).
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiRiferimentoDV (ID counter primary key, IDFattura int, IDFatt int, Data text(255), TotPercorso text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DDTDDT table, where each row carries its own DDTID int.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiDDTDDT"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' RifNumLinea is text(255), unlike NumLinea in the Riferimento tables, which is int.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiDDTDDT (ID counter primary key, IDFattura int, IDFatt int, DDTID int, NumDDT text(255), Data text(255), RifNumLinea text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try


        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DDTDT table, the widest of the DDT-related layouts.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiDDTDT"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Includes an int IDDDT column next to IDFattura and IDFatt, and stores every other
            ' field, weights and dates included, as text(255).
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiDDTDT (ID counter primary key, IDFattura int, IDFatt int, IDDDT int, IDPaese text(255), IDCodice text(255), CodiceFiscale text(255), Denominazione text(255), Nome text(255), Cognome text(255), Titolo text(255), CodEORI text(255), NumLicenzaGuida text(255), MezzoTrasporto text(255), CausaleTrasporto text(255), Numcolli text(255), Descriz text(255), PesoUM text(255), PesoLordo text(255), PesoNetto text(255), DataOraRitiro text(255), DataInizioTrasporto text(255), Resa text(255), Indirizzo text(255), Civico text(255), CAP text(255), Comune text(255), Provincia text(255), Nazione text(255), DataOraConsegna text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the DDTFP table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiDDTFP"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Numero and Data are both text(255).
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiDDTFP (ID counter primary key, IDFattura int, IDFatt int, Numero text(255), Data text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the payment table.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaDatiPagamento"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Every payment field, including IBAN, ABI, CAB and the amounts, is text(255). Code
            ' that writes to it must use the column names exactly as declared, OmportoPagamento
            ' among them.
            SQl = "create table FattureElettronichePA12CorpoSalvaDatiPagamento (ID counter primary key, IDFattura int, IDFatt int, CondizioniPagamento text(255), Beneficiario text(255), ModalitaPagamento text(255), DataRifTerminiPagamento text(255), GiorniTerminiPagamento text(255), DataScadenzaPagamento text(255), OmportoPagamento text(255), CodUfficioPostale text(255), CognomeQuietanza text(255), NomeQuietanza text(255), CFQuietanza text(255), TitoloQuietanza text(255), IstitutoFinanziario text(255), IBAN text(255), ABI text(255), CAB text(255), BIC text(255), ScontoPagamentoAnticipato text(255), DataLimitePagamentoAnticipato text(255), PenalitaPagamentoRitardato text(255), DataDecorrenzaPenale text(255), CodicePagamento text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        Try
            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Probe for the attachments table, the last step. If its CREATE succeeds, the method
            ' ends and Using disposes the connection.
            SQl = "SELECT count(*) FROM FattureElettronichePA12CorpoSalvaAllegati"

            Dim McCmd As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim rsC As OleDbDataReader = McCmd.ExecuteReader()
            rsC.Read()
            Dim NN As Object = rsC(0)
            rsC.Close()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        Catch ex As Exception

            If Mycon.State = ConnectionState.Closed Then Mycon.Open()
            ' Allegato is memo, so attachment content is stored as long text rather than in a
            ' 255-character text column. Name, format, compression and description go in text(255)
            ' columns.
            SQl = "create table FattureElettronichePA12CorpoSalvaAllegati(ID counter primary key, IDFattura int, IDFatt int, Allegato memo, NomeAllegato text(255), AlgoritmoDiCompressione text(255), FormatoAllegato text(255), DescrizioneAllegato text(255))"
            Dim MyCommand As OleDbCommand = New OleDbCommand(SQl, Mycon)
            Dim DataR As OleDbDataAdapter = MyCommand.ExecuteScalar()

            If Mycon.State = ConnectionState.Open Then Mycon.Close()

        End Try

        End Using
    End Sub


End Class
