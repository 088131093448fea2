' Brings the Jet database whose file path is in Principale.TextBox5 up to a fixed set of tables
' and columns, creating or widening any that are missing. TabFtPr12 runs a long, fixed sequence of
' probe-then-create blocks over one OleDbConnection. Each block runs a SELECT count over a table
' or a single column and throws the result away. Any exception from that probe counts as
' "missing", and the Catch then runs CREATE TABLE or ALTER TABLE. Order matters: later blocks
' alter tables that earlier blocks create, and an exception raised inside a Catch leaves the
' method and skips every block after it. On a database that already has everything, a call only
' runs the probes and changes nothing.
Imports System.Data.OleDb

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole schema check top to bottom on every call and returns nothing; its only effect
    ''' is which tables and columns exist afterwards. The blocks share just MyConnectionFtPr12 and
    ''' strFtPr12, so a new table or column is added by copying one block: a probe that throws when
    ''' the object is absent, and a Catch that creates it. A block that alters a table must sit
    ''' below the block that creates that table. Otherwise its ALTER throws out of the Catch, the
    ''' method ends, and the Using disposes the connection.
    ''' </summary>
    Sub TabFtPr12()
        '-------------------------------------''
        'tabella contenente valori PA''
        '-------------------------------------''
        Using MyConnectionFtPr12 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

        ' strFtPr12 holds the probe text and is then overwritten with the DDL, so its value on
        ' entering a block never matters. The connection declared above is built from the text in
        ' Principale.TextBox5 at the moment of the call. With an empty or wrong path, the first
        ' Open fails, the Catch tries Open again, and that second failure leaves the method before
        ' any table is touched.
        Dim strFtPr12 As String
        'Scrivo effettivamente le varie tabella direttamente nella query sottostante
        Try
            ' Open is guarded by State because calling Open on an OleDbConnection that is already
            ' open throws InvalidOperationException. A block can inherit an open connection from a
            ' failed probe, or from the iPDAPR12 Catch further down, which never closes it.
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' count(*) succeeds on any table that exists, including an empty one, where it returns
            ' a single row holding 0. So an empty table counts as present and is never recreated;
            ' only a table that cannot be queried sends control to the Catch.
            strFtPr12 = "SELECT count(*) FROM FtPAIntestazioneCP"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            ' A missing table makes ExecuteReader throw. When it does, the reader is never
            ' assigned and the Close calls below are skipped, so the Catch starts with the
            ' connection still open.
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            ' The return value of Read is not tested because an aggregate without GROUP BY always
            ' yields exactly one row.
            myDataReaderFtPr12.Read()
            ' appoggioFtPr12 receives the count but is never read; only whether the query ran
            ' matters. The same holds for every appoggioFtPr12 in the later blocks.
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            ' The reader is closed before the connection so the command's resources are released
            ' before the next block reuses the same connection object.
            myDataReaderFtPr12.Close()
            ' After a successful probe the connection goes back to Closed, the state each
            ' following guard expects before it calls Open again.
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            ' This Catch receives every exception from the probe, not only a missing table, and
            ' answers each one by trying to create the table. Because the failure normally happens
            ' after the Try opened the connection, the guard usually finds it open and skips Open.
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' FtPAIntestazioneCP is the only table here whose ID is a plain int primary key rather
            ' than counter, so Jet generates no value for it. Every insert must supply a unique
            ' ID, and an insert with a duplicate ID, or with no ID at all, is rejected by the
            ' primary key. All other columns are text(255), holding at most 255 characters each.
            strFtPr12 = "create table FtPAIntestazioneCP (ID int primary key, IDPaeseCP text(255),IDCodiceCP text(255),CodiceFiscaleCP text(255),PGCP text(255),"
            strFtPr12 &= "DenominazioneCP text(255),NomeCP text(255),CognomeCP text(255),TitoloCP text(255), EoriCP text(255), "
            strFtPr12 &= "AlboProf text(255), ProvProf text(255), NumProf text(255), DataProf text(255), RegFisc text(255),"
            strFtPr12 &= "IndirizzoCP text(255), CivicoCP text(255), CAPCP text(255), ComuneCP text(255), ProvinciaCP text(255),NazioneCP text(255),"
            strFtPr12 &= "SO text(255), IndirizzoSO text(255), CivicoSO text(255), CAPSO text(255), "
            strFtPr12 &= "ComuneSO text(255), ProvSO text(255), REA text(255), UfficioREA text(255), NumREA text(255), SpA text(255), SApA text(255), Srl text(255), Capitale text(255), SU text(255), "
            strFtPr12 &= "SL text(255), TelCP text(255), FaxCP text(255), MailCP text(255), RifAmCP text(255))"
            ' The command reuses the name declared in the Try; this compiles because the Try and
            ' Catch parts are separate scopes.
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            ' ExecuteScalar is used only to run the DDL. CREATE TABLE returns no row, so the call
            ' yields Nothing and the variable is never read. If the statement fails, for example
            ' because the table exists but the probe failed for another reason, the exception is
            ' not caught and TabFtPr12 stops here.
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' Closing keeps the hand-off that most blocks follow: a block leaves the connection
            ' Closed unless it throws.
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'tabella contenente valore che conta documenti inviati''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' DocFtPAPR12 is probed the same way as the table above.
            strFtPr12 = "SELECT count(*) FROM DocFtPAPR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            ' Reached whenever the DocFtPAPR12 probe throws; on a database that already has the
            ' table, this Catch is skipped entirely, including the loop at its end.
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' counter makes Jet generate ID on each insert, so callers insert only Numero and
            ' Anno. The table is created empty; no starting row is written here.
            strFtPr12 = "create table DocFtPAPR12 (ID counter primary key, Numero int,Anno int)"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
            ' Counts c from 0 through 100000, 100,001 passes, assigning c to itself each time. It
            ' changes no data and only spends time, and only on the call that has just created
            ' DocFtPAPR12.
            For c As Integer = 0 To 100000
                c = c
            Next
        End Try
        '-------------------------------------''
        'Tabella contenente doc elettronici emessi managed''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' FattureElettronichePR12 must exist before the next four blocks run, because they
            ' alter it; if it were missing, their ALTER TABLE would fail inside their Catch and
            ' end the method.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' The table is created with its base columns only. ModChiaro, ModXML, NomeFile,
            ' FileFirmato, RifArchivio, DataUltimoControllo and PdAPR12 are added by the blocks
            ' that follow, so a fresh database goes through this CREATE and then each of those
            ' ALTERs in the same call. No constraint ties FattID or DOC to another table.
            strFtPr12 = "create table FattureElettronichePR12 (ID counter primary key, FattID int, Numero int,Anno int,Mese int,Giorno int,Numerazione text(255),Generata text(255),Firmata text(255),Spedita text(255),Archiviata text(255),DOC int)"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'tabella contenente doc elettronici emessi AGGIORNA ''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' count(ModChiaro) tests a single column. It runs when the column exists and fails
            ' when it does not, so only a database without ModChiaro reaches the Catch. The count
            ' of non-Null values it returns is ignored.
            strFtPr12 = "SELECT count(ModChiaro) FROM FattureElettronichePR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            ' The guard matters here as in the other blocks: a failed column probe leaves the
            ' connection open.
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Four columns are added one after another under a single probe, with ModChiaro first.
            ' If a later ALTER in this Catch fails, the method ends with ModChiaro already
            ' present. On the next call the probe then passes, and the remaining columns are not
            ' retried.
            strFtPr12 = "Alter table FattureElettronichePR12 add column ModChiaro memo"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' memo columns hold text longer than the 255-character limit of a text(255) column.
            strFtPr12 = "Alter table FattureElettronichePR12 add column ModXML memo"
            Dim MyCommand1FtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapter1FtPr12 As OleDbDataAdapter = MyCommand1FtPr12.ExecuteScalar()
            strFtPr12 = "Alter table FattureElettronichePR12 add column NomeFile text(255)"
            Dim MyCommand2 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapter2 As OleDbDataAdapter = MyCommand2.ExecuteScalar()
            ' This FileFirmato belongs to FattureElettronichePR12. A later block adds columns of
            ' the same name to PdAPR12 and iPDAPR12, and each is a separate column in its own
            ' table.
            strFtPr12 = "Alter table FattureElettronichePR12 add column FileFirmato memo"
            Dim MyCommand3 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapter3 As OleDbDataAdapter = MyCommand3.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'Modifiche tabella gestione doc in PDA''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Count(RifArchivio) fails only when the column is absent, which is what sends an
            ' older database into the Catch.
            strFtPr12 = "SELECT Count(RifArchivio) FROM FattureElettronichePR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' The DEFAULT clause supplies an empty string for RifArchivio when a later insert
            ' gives no value for it.
            strFtPr12 = "alter table FattureElettronichePR12 add column RifArchivio text(255) DEFAULT ''"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' Right after the column is added, this UPDATE writes '' into every row already in the
            ' table, so old rows and new rows both carry an empty string. It has no WHERE clause
            ' and would overwrite real values if it ran at any other time. The probe limits it to
            ' the call that has just created the column.
            strFtPr12 = "UPDATE FattureElettronichePR12 SET RifArchivio=''"
            MyCommandFtPr12 = New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'Modifiche tabella doc elet per salvataggio data verifica PDA''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for DataUltimoControllo; the extra space in the SQL text has no effect.
            strFtPr12 = "SELECT  Count(DataUltimoControllo) FROM FattureElettronichePR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' DataUltimoControllo is declared integer, which Jet DDL treats as a 32-bit Long. Its
            ' default, 100000000 (nine digits), fits well under the 2147483647 maximum.
            strFtPr12 = "alter table FattureElettronichePR12 add column DataUltimoControllo integer DEFAULT '100000000'"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' Exactly as with RifArchivio, every row that existed before the column appeared gets
            ' 100000000 once. The probe keeps this unfiltered UPDATE from running again and
            ' overwriting values set later.
            strFtPr12 = "UPDATE FattureElettronichePR12 SET DataUltimoControllo='100000000'"
            MyCommandFtPr12 = New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'mod fattura elett pdaPR12_ ''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' This probes a column named PdAPR12 in FattureElettronichePR12. A table with the same
            ' name is probed in the next block, and the two are distinct objects.
            strFtPr12 = "SELECT  Count(PdAPR12) FROM FattureElettronichePR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' New rows get 0 in PdAPR12 through the DEFAULT clause.
            strFtPr12 = "alter table FattureElettronichePR12 add column PdAPR12 integer DEFAULT '0'"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' Existing rows are set to 0 once, in the same call that adds the column, so old rows
            ' and new rows start from the same value.
            strFtPr12 = "UPDATE FattureElettronichePR12 SET PdAPR12='0'"
            MyCommandFtPr12 = New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'tabella per PdA PR12 _ ''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' count(*) on the PdAPR12 table decides whether three tables are created together:
            ' PdAPR12, iPDAPR12 and FileGruppoPR12. Neither of the other two is probed on its own.
            strFtPr12 = "SELECT count(*) FROM PdAPR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' PdAPR12 is created first. If it succeeds and a later CREATE in this Catch fails, the
            ' method ends; the next call then finds PdAPR12, skips this Catch, and does not retry
            ' iPDAPR12 or FileGruppoPR12.
            strFtPr12 = "create table PdAPR12 (ID counter primary key, IDPdA text(255),Descrizione text(255),Chiuso text(255),Zippato text(255),Firmato text(255),Marcato text(255),Archiviato text(255),Impronta Memo)"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' iPDAPR12 is created with IDiPDAPR12 as int. A later block changes it to text(255)
            ' and adds IDiPDAPR12Text, so on a fresh database both shapes occur within one call.
            strFtPr12 = "create table iPDAPR12 (ID counter primary key, IDiPDAPR12 int,ApplicazioneNome text(255),ApplicazioneVersione text(255),ApplicazioneProduttore text(255),PdaID text(255),Tempo memo,FileXML memo,FileChiaro memo,Firmato text(255),Marcato text(255),Archiviato text(255),Impronta Memo)"
            Dim MyCommand1FtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapter1FtPr12 As OleDbDataAdapter = MyCommand1FtPr12.ExecuteScalar()
            ' FileGruppoPR12 stores IDiPDAPR12 and IDPdA as text(255). No foreign key is declared,
            ' so matching its rows to iPDAPR12 or PdAPR12 is left entirely to the queries that
            ' read them.
            strFtPr12 = "create table FileGruppoPR12 (ID counter primary key, IDiPDAPR12 text(255),FileID text(255),FileImpronta text(255),IDPdA text(255),FileNome text(255),Impronta Memo)"
            Dim MyCommand2FtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapter2FtPr12 As OleDbDataAdapter = MyCommand2FtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'tabella per PdA PR12 aggiornamento testo ''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for IDiPDAPR12Text on iPDAPR12. Unlike the other blocks, this block's Catch
            ' neither opens nor closes the connection.
            strFtPr12 = "SELECT count(IDiPDAPR12Text) FROM iPDAPR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            ' No Open guard here. The Catch normally runs after the Try has opened the connection
            ' and the probe has failed, so the connection is still open. If Open itself had failed
            ' in the Try, this ALTER throws on the closed connection and the method ends.
            strFtPr12 = "alter table iPDAPR12 add column IDiPDAPR12Text text(255)"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' ALTER COLUMN changes IDiPDAPR12 from int to text(255) in place. The connection stays
            ' open after this block, which is why the next block's State check skips its Open.
            strFtPr12 = "alter table iPDAPR12 alter column IDiPDAPR12 text(255)"
            MyCommandFtPr12 = New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            MyCommandFtPr12.ExecuteScalar()
        End Try
        '--------------------------------------------------
        'tabella per PdA PR12 aggiornamento file firmato
        '_______________________________________________
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' count(FileFirmato) on PdAPR12 is the only test for this block. The iPDAPR12 columns
            ' added in the Catch are assumed present whenever PdAPR12.FileFirmato is present.
            strFtPr12 = "SELECT count(FileFirmato) FROM PdAPR12"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' One ALTER TABLE lists six columns after a single ADD COLUMN, adding them all to
            ' PdAPR12 in one statement.
            strFtPr12 = "alter table PdAPR12 add column FileFirmato memo,NomeFileFirmato text(255),FileMarcato Memo,NomeFileMarcato Text(255),MarcaturaTemporale2 text(255),NomeArchivio text(255)"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            ' iPDAPR12 receives the same six columns plus Zippato, which PdAPR12 already had from
            ' its CREATE. If this statement fails after the one above succeeded, the next call's
            ' probe passes and these columns are not retried.
            strFtPr12 = "alter table iPDAPR12 add column FileFirmato memo,NomeFileFirmato text(255),FileMarcato Memo,NomeFileMarcato Text(255),MarcaturaTemporale2 text(255),NomeArchivio text(255),Zippato text(255)"
            Dim MyCommand2 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapter2 As OleDbDataAdapter = MyCommand2.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        '-------------------------------------''
        'tabelle contenti dati fattura elettronica managed''
        '-------------------------------------''
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' From here on, each block guards one table that no other block alters. So the order
            ' only decides which tables exist if a Catch throws part-way. The Intestazione tables
            ' link rows through an IDFattura int column; the Corpo tables carry both IDFattura and
            ' IDFatt.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12IntestazioneSalvaDT"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Apart from ID and IDFattura, every column is text(255), so values such as
            ' ProgressivoInvio are stored and compared as strings.
            strFtPr12 = "create table FattureElettronichePR12IntestazioneSalvaDT (ID counter primary key, IDFattura int,IDPaese text(255),IDCodice text(255),ProgressivoInvio text(255),FormatoTrasmissione text(255),CodiceDestinatario text(255),Telefono text(255),Mail text(255),PEC text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12IntestazioneSalvaCP; same table-level pattern.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12IntestazioneSalvaCP"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' This table has the same text(255) columns as FtPAIntestazioneCP, plus an autonumber
            ' ID and an IDFattura column, so it can hold many rows told apart by IDFattura. A
            ' column later added to one of the two tables is not added to the other.
            strFtPr12 = "create table FattureElettronichePR12IntestazioneSalvaCP (ID counter primary key, IDFattura int, IDPaeseCP text(255),IDCodiceCP text(255),CodiceFiscaleCP text(255),PGCP text(255),DenominazioneCP text(255),NomeCP text(255),CognomeCP text(255),TitoloCP text(255), EoriCP text(255), "
            strFtPr12 &= "AlboProf text(255), ProvProf text(255), NumProf text(255), DataProf text(255), RegFisc text(255),"
            strFtPr12 &= "IndirizzoCP text(255), CivicoCP text(255), CAPCP text(255), ComuneCP text(255), ProvinciaCP text(255),NazioneCP text(255),"
            strFtPr12 &= "SO text(255), IndirizzoSO text(255), CivicoSO text(255), CAPSO text(255), "
            strFtPr12 &= "ComuneSO text(255), ProvSO text(255), REA text(255), UfficioREA text(255), NumREA text(255), SpA text(255), SApA text(255), Srl text(255), Capitale text(255), SU text(255), "
            strFtPr12 &= "SL text(255), TelCP text(255), FaxCP text(255), MailCP text(255), RifAmCP text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12IntestazioneSalvaRF.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12IntestazioneSalvaRF"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' The RF-suffixed identity columns follow the same layout used for CP and TI: IDPaese,
            ' IDCodice, CodiceFiscale, PG, Denominazione, Nome, Cognome, Titolo, Eori. Code that
            ' fills one group can follow the same order for the others.
            strFtPr12 = "create table FattureElettronichePR12IntestazioneSalvaRF (ID counter primary key, IDFattura int,RF text(255), IDPaeseRF text(255),IDCodiceRF text(255), CodiceFiscaleRF text(255),PGRF text(255),DenominazioneRF text(255),NomeRF text(255),CognomeRF text(255),TitoloRF text(255), EoriRF text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12IntestazioneSalvaCC.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12IntestazioneSalvaCC"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' SalvaCC is created with its base columns only. The next block widens it, so a
            ' database created now passes through both blocks in one call.
            strFtPr12 = "create table FattureElettronichePR12IntestazioneSalvaCC (ID counter primary key, IDFattura int, IDPaeseCC text(255),IDCodiceCC text(255),"
            strFtPr12 &= "CodiceFiscaleCC text(255),PGCC text(255),DenominazioneCC text(255),NomeCC text(255),CognomeCC text(255),TitoloCC text(255), EoriCC text(255), "
            strFtPr12 &= "IndirizzoCC text(255), CivicoCC text(255), CAPCC text(255), "
            strFtPr12 &= "ComuneCC text(255), ProvCC text(255), NazioneCC text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' count(StabOrg) alone decides whether all the columns below are added; they arrive
            ' together in one statement.
            strFtPr12 = "SELECT count(StabOrg) FROM FattureElettronichePR12IntestazioneSalvaCC"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Thirteen columns are added. StabOrg, RaprFisc and FRAnagrafica are int, and the rest
            ' are text(255). SQL that reads or writes them must use the names exactly as declared
            ' here, such as FRAnagrafica and RFCognime.
            strFtPr12 = "Alter table FattureElettronichePR12IntestazioneSalvaCC add column StabOrg int, SOindirizzo text(255),SOnumciv text(255),"
            strFtPr12 &= "SOCAP text(255),SOComune text(255),SOProvincia text(255),"
            strFtPr12 &= "RaprFisc int,RFIDPaese text(255),RFIDCodice text(255),FRAnagrafica int,RFDenominazione text(255),"
            strFtPr12 &= "RFNome text(255),RFCognime text(255)"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12IntestazioneSalvaTI.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12IntestazioneSalvaTI"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' This table mirrors the SalvaRF layout with TI-suffixed names and adds
            ' SoggettoEmittente, a text(255) column.
            strFtPr12 = "create table FattureElettronichePR12IntestazioneSalvaTI (ID counter primary key, IDFattura int, TI text(255), IDPaeseTI text(255),IDCodiceTI text(255), CodiceFiscaleTI text(255),PGTI text(255),DenominazioneTI text(255),NomeTI text(255),CognomeTI text(255),TitoloTI text(255), EoriTI text(255), SoggettoEmittente text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiGeneraliDG.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiGeneraliDG"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Dates, amounts and rates such as Data, ImportoTotDocumento and AliquotaRitenuta are
            ' text(255). Any sum, range check or date comparison therefore has to convert them in
            ' code or in the query.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiGeneraliDG (ID counter primary key, IDFattura int, IDFatt int, TipoDocumento text(255), Divisa text(255),Data text(255), Numero text(255),Numerazione text(255),Ritenuta text(255),ImportoRitenuta text(255),AliquotaRitenuta text(255),CausaleRitenuta text(255), Bollo text(255), ImportoTotDocumento text(255),Arrotondamento text(255), Causale text(255), Art73 text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiGeneraliSM.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiGeneraliSM"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Tipo, Percentuale and Importo are all text(255); a percentage such as 10 is stored
            ' as the string "10".
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiGeneraliSM (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Percentuale text(255),Importo text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiGeneraliCP.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiGeneraliCP"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Aliquota and AliquotaIVA are separate text columns, so each must be written and read
            ' on its own.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiGeneraliCP (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Importo text(255), Aliquota text(255), Imponibile text(255), AliquotaIVA text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiBeniServiziDL.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDL"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' The widest Corpo table. NumLinea and LineaID are text(255), so ordering rows by
            ' NumLinea in SQL sorts them as text: "10" comes before "9" unless the query converts
            ' the value.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiBeniServiziDL (ID counter primary key, IDFattura int, IDFatt int, LineaID text(255), NumLinea text(255), Tipo text(255), Descrizione text(255), Qta text(255), UnMisura text(255), DataInizioPeriodo text(255), DataFinePeriodo text(255), PrezzoUnitario text(255), PrezzoTotale text(255), AliqIva text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255), AliquotaIVA text(255), Natura2 text(255), SpeseAccessorie text(255), Arrotondamento text(255), ImponibileImporto text(255), Imposta text(255), EsigibilitaIVA text(255), RifNormativo text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiBeniServiziCA.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziCA"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' This table, and the SM and DG tables below it, name their line column IDLinea, while
            ' the DL table uses LineaID. A join must pair those two names explicitly.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiBeniServiziCA (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), Valore text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiBeniServiziSM.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziSM"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Percentuale and Importo are text(255), the same as in the DatiGeneraliSM table.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiBeniServiziSM (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), Percentuale text(255), Importo text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiBeniServiziDG.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiBeniServiziDG"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' RifNumero and RifData are text(255), so references are stored exactly as given.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiBeniServiziDG (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), RifTesto text(255), RifNumero text(255), RifData text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoOA.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoOA"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' The OA, DCO, DCE, DR and DFC tables all get identical columns. Here NumLinea is int,
            ' whereas NumLinea in the DL table is text(255), so a join on NumLinea between them
            ' needs a type conversion.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoOA (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Same columns as the OA table.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoDCO (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Same columns as the OA table.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoDCE (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoDR.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDR"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Same columns as the OA table.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoDR (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Same columns as the OA table; this is the last table of that group.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoDFC (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Apart from the key columns, the only column is RiferimentoFase, a text(255).
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoDSAL (ID counter primary key, IDFattura int, IDFatt int, RiferimentoFase text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiRiferimentoDV.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiRiferimentoDV"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Data and TotPercorso are text(255).
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiRiferimentoDV (ID counter primary key, IDFattura int, IDFatt int, Data text(255), TotPercorso text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiDDTDDT.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiDDTDDT"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' DDTID is int, while NumDDT, Data and RifNumLinea are text(255).
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiDDTDDT (ID counter primary key, IDFattura int, IDFatt int, DDTID int, NumDDT text(255), Data text(255), RifNumLinea text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiDDTDT.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiDDTDT"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' The table gets thirty columns. ID, IDFattura, IDFatt and IDDDT are numeric, and the
            ' other twenty-six, weights and date-times included, are text(255).
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiDDTDT (ID counter primary key, IDFattura int, IDFatt int, IDDDT int, IDPaese text(255), IDCodice text(255), CodiceFiscale text(255), Denominazione text(255), Nome text(255), Cognome text(255), Titolo text(255), CodEORI text(255), NumLicenzaGuida text(255), MezzoTrasporto text(255), CausaleTrasporto text(255), Numcolli text(255), Descriz text(255), PesoUM text(255), PesoLordo text(255), PesoNetto text(255), DataOraRitiro text(255), DataInizioTrasporto text(255), Resa text(255), Indirizzo text(255), Civico text(255), CAP text(255), Comune text(255), Provincia text(255), Nazione text(255), DataOraConsegna text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiDDTFP.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiDDTFP"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Only Numero and Data beyond the keys, both text(255).
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiDDTFP (ID counter primary key, IDFattura int, IDFatt int, Numero text(255), Data text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaDatiPagamento.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaDatiPagamento"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Every payment field, including IBAN, the dates and the amount column
            ' OmportoPagamento, is text(255). SQL must use the column names exactly as declared
            ' here.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaDatiPagamento (ID counter primary key, IDFattura int, IDFatt int, CondizioniPagamento text(255), Beneficiario text(255), ModalitaPagamento text(255), DataRifTerminiPagamento text(255), GiorniTerminiPagamento text(255), DataScadenzaPagamento text(255), OmportoPagamento text(255), CodUfficioPostale text(255), CognomeQuietanza text(255), NomeQuietanza text(255), CFQuietanza text(255), TitoloQuietanza text(255), IstitutoFinanziario text(255), IBAN text(255), ABI text(255), CAB text(255), BIC text(255), ScontoPagamentoAnticipato text(255), DataLimitePagamentoAnticipato text(255), PenalitaPagamentoRitardato text(255), DataDecorrenzaPenale text(255), CodicePagamento text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        Try
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Probe for FattureElettronichePR12CorpoSalvaAllegati; this is the last block.
            strFtPr12 = "SELECT count(*) FROM FattureElettronichePR12CorpoSalvaAllegati"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim myDataReaderFtPr12 As OleDbDataReader
            myDataReaderFtPr12 = MyCommandFtPr12.ExecuteReader
            myDataReaderFtPr12.Read()
            Dim appoggioFtPr12 = myDataReaderFtPr12.Item(0)
            myDataReaderFtPr12.Close()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        Catch ex As Exception
            If MyConnectionFtPr12.State = ConnectionState.Closed Then
                MyConnectionFtPr12.Open()
            End If
            ' Allegato is memo, so its content can exceed 255 characters, but it is a text type;
            ' binary content has to be turned into text by the caller before it is stored. After
            ' this block the End Using disposes the connection, closing it if any block left it
            ' open.
            strFtPr12 = "create table FattureElettronichePR12CorpoSalvaAllegati(ID counter primary key, IDFattura int, IDFatt int, Allegato memo, NomeAllegato text(255), AlgoritmoDiCompressione text(255), FormatoAllegato text(255), DescrizioneAllegato text(255))"
            Dim MyCommandFtPr12 As New OleDbCommand(strFtPr12, MyConnectionFtPr12)
            Dim MyDataAdapterFtPr12 As OleDbDataAdapter = MyCommandFtPr12.ExecuteScalar()
            If MyConnectionFtPr12.State = ConnectionState.Open Then
                MyConnectionFtPr12.Close()
            End If
        End Try
        End Using
    End Sub

End Class
