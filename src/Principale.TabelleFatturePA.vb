' Brings the Access database named in TextBox5 up to the schema the electronic invoice code uses:
' FtPAIntestazioneCP, DocFtPA, the FattureElettroniche register and its added columns, the PdA,
' iPdA and FileGruppo archiving tables, and a long run of Salva tables keyed by IDFattura whose
' columns hold invoice header and body fields. Control passes straight down a chain of independent
' blocks. In each block a probe query either succeeds and nothing changes, or fails and its Catch
' creates the table or adds the columns. The single Using connection DC1 is the only shared state,
' and its Open or Closed state carries from one block to the next. Some blocks rely on earlier
' ones in the same pass: the ModChiaro, RifArchivio, DataUltimoControllo and PdA column blocks
' need FattureElettroniche, and the IDiPdAText and FileFirmato blocks need PdA and iPdA.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.Web
Imports iTextSharp.text.pdf
Imports iTextSharp.text.xml
Imports iTextSharp.text
Imports System.Net.Mail
Imports System.Runtime.InteropServices.Marshal
Imports Org.BouncyCastle.Bcpg.OpenPgp

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes sure the Access database has every table and column used for electronic invoices and
    ''' their archiving, and creates or adds whatever is missing. Each Try block checks one table or
    ''' column group on its own and opens and closes DC1 itself, so blocks can be added or moved
    ''' independently. The one ordering rule is that a table's column blocks must come after the
    ''' block that creates that table.
    ''' </summary>
    Private Sub TabFtPa()
        ' Microsoft.Jet.OLEDB.4.0 is only available to 32-bit processes, so the program has to run
        ' as x86 for this connection to open. TextBox5 must already hold the database file path,
        ' and its text goes into the connection string exactly as typed.
        Using DC1 As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        ' All the Try blocks sit inside the Using. If an exception escapes any Catch, it leaves
        ' TabFtPa through End Using, so DC1 is disposed on that path too, not only at the normal
        ' end.
        Try
            ' In this first block DC1 has just been constructed, so it is always Closed here.
            ' Later blocks may find it open instead, after the IDiPdAText Catch, and they test
            ' State for that reason.
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            ' Each Try and each Catch has its own scope. That is why comando, cmd, dr and Prova
            ' can be declared again in every block without clashing, and why the Catch cannot see
            ' the reader the Try declared.
            Dim comando As String
            ' The SELECT is only a probe, and its count is never used. Any exception leads to the
            ' Catch, whether the table is missing or something else went wrong. On an empty table
            ' count still returns one row holding 0 without error, so an existing table is never
            ' created again.
            comando = "SELECT count(*) FROM FtPAIntestazioneCP"
            Dim cmd As New OleDbCommand(comando, DC1)
            ' This is where a missing table makes the probe fail. ExecuteReader throws before dr
            ' is assigned, so the Catch starts with no reader open on DC1.
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            ' The result of Read is not checked. An aggregate such as count(*) with no GROUP BY
            ' returns exactly one row, even on an empty table, so there is always a row to read.
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            ' On the success path DC1 ends the block closed. The next block's Closed check then
            ' reopens it, which is the common route through this method.
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            ' A new connection starts closed, but a SELECT that fails leaves DC1 open, and
            ' checking State lets the Catch work either way. If the CREATE fails as well, the
            ' exception is not caught here and TabFtPa stops. The remaining tables are then left
            ' unchecked until TabFtPa runs again, and on that run the blocks that already
            ' succeeded just pass their probe.
            If DC1.State = ConnectionState.Closed Then
                ' If the Try failed at Open, for example because TextBox5 holds an empty or wrong
                ' path, DC1 is still Closed here. This Open then throws again, and the exception
                ' leaves TabFtPa through End Using with nothing after this point checked.
                DC1.Open()
            End If
            Dim comando As String
            ' ID is a plain int primary key here, not counter. Every insert into
            ' FtPAIntestazioneCP must therefore supply its own unique ID, and a repeated ID is
            ' rejected.
            comando = "create table FtPAIntestazioneCP (ID int primary key, IDPaeseCP text(255),IDCodiceCP text(255),CodiceFiscaleCP text(255),PGCP text(255),"
            ' The CREATE text is joined from pieces, and every piece ends with a comma or a comma
            ' and a space, so the columns stay separated at each join. The finished statement
            ' defines 40 columns: ID and 39 text(255) fields. A new column inserted at a join
            ' needs its own trailing comma.
            comando = comando & "DenominazioneCP text(255),NomeCP text(255),CognomeCP text(255),TitoloCP text(255), EoriCP text(255), "
            comando = comando & "AlboProf text(255), ProvProf text(255), NumProf text(255), DataProf text(255), RegFisc text(255),"
            comando = comando & "IndirizzoCP text(255), CivicoCP text(255), CAPCP text(255), ComuneCP text(255), ProvinciaCP text(255),NazioneCP text(255),"
            comando = comando & "SO text(255), IndirizzoSO text(255), CivicoSO text(255), CAPSO text(255), "
            comando = comando & "ComuneSO text(255), ProvSO text(255), REA text(255), UfficioREA text(255), NumREA text(255), SpA text(255), SApA text(255), Srl text(255), Capitale text(255), SU text(255), "
            comando = comando & "SL text(255), TelCP text(255), FaxCP text(255), MailCP text(255), RifAmCP text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            ' ExecuteScalar is used only to run the statement. A CREATE or ALTER returns no value,
            ' and dr is never read afterwards.
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' Closing after the CREATE leaves DC1 in the same state as the success path, so the
            ' next block behaves the same whichever branch ran here.
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        ' Blocks that probe with count(*) find out only whether a table exists. An existing
        ' DocFtPA with any other column layout passes this check and is left untouched.
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The two-column DocFtPA has no unique constraint beyond ID. Several rows may carry
            ' the same Numero and Anno pair unless the code that writes them prevents it.
            comando = "SELECT count(*) FROM DocFtPA"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' ID is a counter, so Jet numbers new rows itself and inserts leave ID out.
            comando = "create table DocFtPA (ID counter primary key, Numero int,Anno int)"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' This probe tests the table, not its columns. An older FattureElettroniche passes
            ' here, and the blocks below then add the columns it lacks one group at a time.
            comando = "SELECT count(*) FROM FattureElettroniche"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' FattureElettroniche is created here without ModChiaro, ModXML, NomeFile,
            ' FileFirmato, RifArchivio, DataUltimoControllo or PdA. A new database gets those
            ' columns from the following blocks in the same pass, so those blocks have to stay
            ' after this one.
            comando = "create table FattureElettroniche (ID counter primary key, FattID int, Numero int,Anno int,Mese int,Giorno int,Numerazione text(255),Generata text(255),Firmata text(255),Spedita text(255),Archiviata text(255),DOC int)"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Only ModChiaro is counted, but when it is missing all four columns below are added.
            ' The four must stay together. If some of them exist without ModChiaro, the first
            ' ALTER that meets an existing column throws inside the Catch, and TabFtPa ends there.
            comando = "SELECT count(ModChiaro) FROM FattureElettroniche"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' These are memo rather than text(255), so each of them can hold more than 255
            ' characters.
            comando = "Alter table FattureElettroniche add column ModChiaro memo"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' No transaction wraps these ALTER statements, so each one takes effect on its own. If
            ' a later ALTER in the group fails, the columns already added stay. On the next run
            ' the ModChiaro probe then passes, and this block does not add the remaining columns.
            comando = "Alter table FattureElettroniche add column ModXML memo"
            cmd = New OleDbCommand(comando, DC1)
            dr = cmd.ExecuteScalar
            ' NomeFile is text(255), unlike the three memo columns around it. A file name longer
            ' than 255 characters does not fit this column.
            comando = "Alter table FattureElettroniche add column NomeFile text(255)"
            cmd = New OleDbCommand(comando, DC1)
            dr = cmd.ExecuteScalar
            comando = "Alter table FattureElettroniche add column FileFirmato memo"
            cmd = New OleDbCommand(comando, DC1)
            dr = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Count on a named column counts only its non-Null values. The result does not matter
            ' here, because an existing column always lets the query run, even when every value is
            ' Null.
            comando = "SELECT Count(RifArchivio) FROM FattureElettroniche"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The UPDATE gives the rows that existed before this column the same value that
            ' DEFAULT gives to rows inserted afterwards. It has no WHERE clause, so every row is
            ' set. It only runs on the start that adds the column.
            comando = "alter table FattureElettroniche add column RifArchivio text(255) DEFAULT ''"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' This UPDATE and the ALTER before it run on the same open DC1 without closing it in
            ' between, so the new column can be used straight away in this Catch.
            comando = "UPDATE FattureElettroniche SET RifArchivio=''"
            cmd = New OleDbCommand(comando, DC1)
            cmd.ExecuteScalar()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT  Count(DataUltimoControllo) FROM FattureElettroniche"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' In Jet DDL, integer is the 32-bit Long type, so 100000000 fits. As with RifArchivio,
            ' the UPDATE gives every existing row the same value as the default.
            comando = "alter table FattureElettroniche add column DataUltimoControllo integer DEFAULT '100000000'"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' The UPDATE only runs when the probe above has just failed, so rows written after the
            ' column exists keep their own values on later starts.
            comando = "UPDATE FattureElettroniche SET DataUltimoControllo='100000000'"
            cmd = New OleDbCommand(comando, DC1)
            cmd.ExecuteScalar()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' This probe looks for PdA as a column of FattureElettroniche. The next block probes
            ' PdA as a table of its own, and the two checks are independent.
            comando = "SELECT  Count(PdA) FROM FattureElettroniche"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Every invoice row already present starts with PdA 0, the same value new rows get
            ' from the default.
            comando = "alter table FattureElettroniche add column PdA integer DEFAULT '0'"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            comando = "UPDATE FattureElettroniche SET PdA='0'"
            cmd = New OleDbCommand(comando, DC1)
            cmd.ExecuteScalar()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Here count(*) reads the PdA table, not the PdA column just added to
            ' FattureElettroniche. A database can pass either probe and fail the other.
            comando = "SELECT count(*) FROM PdA"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' iPdA and FileGruppo are created only when PdA is missing, so their presence is
            ' inferred from PdA alone. A database that has PdA but lacks either of the other two
            ' is not completed by this block.
            comando = "create table PdA (ID counter primary key, IDPdA text(255),Descrizione text(255),Chiuso text(255),Zippato text(255),Firmato text(255),Marcato text(255),Archiviato text(255),Impronta Memo)"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' iPdA has its own ID counter and a separate IDiPdA column. The block after this one
            ' changes IDiPdA from int to text(255).
            comando = "create table iPdA (ID counter primary key, IDiPdA int,ApplicazioneNome text(255),ApplicazioneVersione text(255),ApplicazioneProduttore text(255),PdaID text(255),Tempo memo,FileXML memo,FileChiaro memo,Firmato text(255),Marcato text(255),Archiviato text(255),Impronta Memo)"
            cmd = New OleDbCommand(comando, DC1)
            dr = cmd.ExecuteScalar
            ' In FileGruppo, IDiPdA and IDPdA are text(255) from the start. This matches the text
            ' type that iPdA.IDiPdA gets from the IDiPdAText block and the text IDPdA column of
            ' PdA, so values can be compared without conversion.
            comando = "create table FileGruppo (ID counter primary key, IDiPdA text(255),FileID text(255),FileImpronta text(255),IDPdA text(255),FileNome text(255),Impronta Memo)"
            cmd = New OleDbCommand(comando, DC1)
            dr = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' On a new database this check fails as well, because iPdA is created above without
            ' IDiPdAText. Both the add and the type change below therefore run on first creation
            ' too.
            comando = "SELECT count(IDiPdAText) FROM iPdA"
            ' If this ExecuteReader throws, DC1 stays open from the Open above. The Catch below
            ' depends on that, because it runs its ALTER statements without opening DC1 itself.
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            ' This branch neither opens nor closes DC1. It runs on the connection the Try opened
            ' before the SELECT failed, and it leaves that connection open. The next block opens
            ' DC1 only when it is closed, so it simply carries on with the same connection.
            Dim comando As String
            ' If the Try failed at Open rather than at the SELECT, DC1 is still Closed here. A
            ' command needs an open connection, so this ExecuteScalar throws and TabFtPa ends at
            ' this point.
            comando = "alter table iPdA add column IDiPdAText text(255)"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' iPdA is created above with IDiPdA as int, and this statement turns it into
            ' text(255). It runs only when IDiPdAText is missing. On a new database that happens
            ' in the same pass that creates iPdA, and on later starts the check above skips it.
            comando = "alter table iPdA alter column IDiPdA text(255)"
            ' The add and the type change are separate commands. If the type change fails after
            ' IDiPdAText was added, later runs pass the probe and do not repeat the type change.
            cmd = New OleDbCommand(comando, DC1)
            cmd.ExecuteScalar()
        End Try

        Try
            ' After a failed IDiPdAText probe DC1 arrives here already open, so this check skips
            ' Open and the block reuses the connection.
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' FileFirmato in PdA stands for every column added below, in PdA and in iPdA alike. If
            ' iPdA already has any of these columns while PdA lacks FileFirmato, the second ALTER
            ' throws out of TabFtPa. iPdA also gets Zippato here, which PdA already has from its
            ' CREATE.
            comando = "SELECT count(FileFirmato) FROM PdA"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' A single ALTER lists six column definitions after one ADD COLUMN, separated by
            ' commas. Columns added to PdA this way are Null in existing rows, because this block
            ' runs no UPDATE.
            comando = "alter table PdA add column FileFirmato memo,NomeFileFirmato text(255),FileMarcato Memo,NomeFileMarcato Text(255),MarcaturaTemporale2 text(255),NomeArchivio text(255)"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            comando = "alter table iPdA add column FileFirmato memo,NomeFileFirmato text(255),FileMarcato Memo,NomeFileMarcato Text(255),MarcaturaTemporale2 text(255),NomeArchivio text(255),Zippato text(255)"
            cmd = New OleDbCommand(comando, DC1)
            ' The iPdA ALTER runs after the PdA one. If it fails, PdA already has FileFirmato, so
            ' later runs pass the probe and iPdA stays without these columns.
            dr = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        ' From here to the end, each block probes a table with count(*) and creates it whole. None
        ' of these tables gets columns added later. A column added to one of the CREATE statements
        ' below therefore reaches only databases that do not have that table yet.
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The Intestazione Salva tables carry only IDFattura to tie a row to an invoice. The
            ' Corpo tables further down carry IDFatt as well.
            comando = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaDT"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' IDFattura has no REFERENCES clause, so the database neither enforces nor cascades
            ' the link to an invoice. Rows here and in the other Salva tables have to be kept
            ' consistent by the code that writes and deletes them.
            comando = "create table FattureElettronicheIntestazioneSalvaDT (ID counter primary key, IDFattura int,IDPaese text(255),IDCodice text(255),ProgressivoInvio text(255),FormatoTrasmissione text(255),CodiceDestinatario text(255),Telefono text(255),Mail text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' SalvaCP is probed apart from FtPAIntestazioneCP. Either table can exist without the
            ' other, and each is created only from its own failed probe.
            comando = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaCP"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' This table repeats the FtPAIntestazioneCP columns with an added IDFattura, and its
            ' ID is a counter instead of a plain int. A column added to one of the two is not
            ' added to the other.
            comando = "create table FattureElettronicheIntestazioneSalvaCP (ID counter primary key, IDFattura int, IDPaeseCP text(255),IDCodiceCP text(255),CodiceFiscaleCP text(255),PGCP text(255),DenominazioneCP text(255),NomeCP text(255),CognomeCP text(255),TitoloCP text(255), EoriCP text(255), "
            comando = comando & "AlboProf text(255), ProvProf text(255), NumProf text(255), DataProf text(255), RegFisc text(255),"
            comando = comando & "IndirizzoCP text(255), CivicoCP text(255), CAPCP text(255), ComuneCP text(255), ProvinciaCP text(255),NazioneCP text(255),"
            comando = comando & "SO text(255), IndirizzoSO text(255), CivicoSO text(255), CAPSO text(255), "
            comando = comando & "ComuneSO text(255), ProvSO text(255), REA text(255), UfficioREA text(255), NumREA text(255), SpA text(255), SApA text(255), Srl text(255), Capitale text(255), SU text(255), "
            comando = comando & "SL text(255), TelCP text(255), FaxCP text(255), MailCP text(255), RifAmCP text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaRF"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The RF column sits next to the usual identity fields. SalvaTI below has the same
            ' layout with TI in its place, plus SoggettoEmittente.
            comando = "create table FattureElettronicheIntestazioneSalvaRF (ID counter primary key, IDFattura int,RF text(255), IDPaeseRF text(255),IDCodiceRF text(255), CodiceFiscaleRF text(255),PGRF text(255),DenominazioneRF text(255),NomeRF text(255),CognomeRF text(255),TitoloRF text(255), EoriRF text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaCC"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' SalvaCC has address columns, from IndirizzoCC to NazioneCC, that SalvaRF and SalvaTI
            ' lack. It does not have SalvaCP's register, REA, share capital or contact columns.
            comando = "create table FattureElettronicheIntestazioneSalvaCC (ID counter primary key, IDFattura int, IDPaeseCC text(255),IDCodiceCC text(255),"
            comando = comando & "CodiceFiscaleCC text(255),PGCC text(255),DenominazioneCC text(255),NomeCC text(255),CognomeCC text(255),TitoloCC text(255), EoriCC text(255), "
            comando = comando & "IndirizzoCC text(255), CivicoCC text(255), CAPCC text(255), "
            comando = comando & "ComuneCC text(255), ProvCC text(255), NazioneCC text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try


        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaTI"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The first twelve columns follow SalvaRF one for one, with the RF suffix replaced by
            ' TI. SoggettoEmittente is the only extra column.
            comando = "create table FattureElettronicheIntestazioneSalvaTI (ID counter primary key, IDFattura int, TI text(255), IDPaeseTI text(255),IDCodiceTI text(255), CodiceFiscaleTI text(255),PGTI text(255),DenominazioneTI text(255),NomeTI text(255),CognomeTI text(255),TitoloTI text(255), EoriTI text(255), SoggettoEmittente text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try
        ' ---------------------------- DATI GENERALI
        Try
            ' Every Corpo table from here on has IDFattura and IDFatt, both int. An insert that
            ' leaves one of them out stores Null there, because no NOT NULL is declared.
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiGeneraliDG"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Dates, amounts and rates are stored as text(255), like nearly every field in these
            ' tables. The database compares and sorts these values as text, and readers have to
            ' parse them.
            comando = "create table FattureElettronicheCorpoSalvaDatiGeneraliDG (ID counter primary key, IDFattura int, IDFatt int, TipoDocumento text(255), Divisa text(255),Data text(255), Numero text(255),Numerazione text(255),Ritenuta text(255),ImportoRitenuta text(255),AliquotaRitenuta text(255),CausaleRitenuta text(255), Bollo text(255), ImportoTotDocumento text(255),Arrotondamento text(255), Causale text(255), Art73 text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The SM layout of Tipo, Percentuale and Importo reappears in the BeniServiziSM table
            ' below, which adds an IDLinea column.
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiGeneraliSM"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Percentuale and Importo are text(255) like the other fields. Summing them in SQL
            ' requires a conversion in the query.
            comando = "create table FattureElettronicheCorpoSalvaDatiGeneraliSM (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Percentuale text(255),Importo text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiGeneraliCP"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' This table has both Aliquota and AliquotaIVA as separate text columns, and code must
            ' name the one it means.
            comando = "create table FattureElettronicheCorpoSalvaDatiGeneraliCP (ID counter primary key, IDFattura int, IDFatt int, Tipo text(255), Importo text(255), Aliquota text(255), Imponibile text(255), AliquotaIVA text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        ' ------------------------------------------------------------------------ SALVA DATI BENI SERVIZI---------------------------------------------
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' DL is the line table. Besides the usual IDFattura and IDFatt it has two line
            ' identifiers, LineaID and NumLinea, both text.
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziDL"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Every line field is text(255), including Qta, PrezzoUnitario and PrezzoTotale.
            ' Nothing in the database checks that they hold numbers.
            comando = "create table FattureElettronicheCorpoSalvaDatiBeniServiziDL (ID counter primary key, IDFattura int, IDFatt int, LineaID text(255), NumLinea text(255), Tipo text(255), Descrizione text(255), Qta text(255), UnMisura text(255), DataInizioPeriodo text(255), DataFinePeriodo text(255), PrezzoUnitario text(255), PrezzoTotale text(255), AliqIva text(255), Ritenuta text(255), Natura text(255), RifAmministrazione text(255), AliquotaIVA text(255), Natura2 text(255), SpeseAccessorie text(255), Arrotondamento text(255), ImponibileImporto text(255), Imposta text(255), EsigibilitaIVA text(255), RifNormativo text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziCA"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' IDLinea here is text(255), and so are DL's line numbers. The DatiRiferimento tables
            ' below use NumLinea as int, so a join on a line number between the two groups must
            ' convert one side.
            comando = "create table FattureElettronicheCorpoSalvaDatiBeniServiziCA (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), Valore text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziSM"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' This table repeats the DatiGeneraliSM columns and adds IDLinea, so a discount or
            ' surcharge can be stored against a line as well as against the whole document.
            comando = "create table FattureElettronicheCorpoSalvaDatiBeniServiziSM (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), Percentuale text(255), Importo text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' BeniServiziDG is a different table from DatiGeneraliDG above, although both names
            ' end in DG. Each probe names its full table, so the two are checked and created
            ' apart.
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziDG"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' RifData is text(255), like every other date in these tables.
            comando = "create table FattureElettronicheCorpoSalvaDatiBeniServiziDG (ID counter primary key, IDFattura int, IDFatt int, IDLinea text(255), Tipo text(255), RifTesto text(255), RifNumero text(255), RifData text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoOA"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The OA, DCO, DCE, DR and DFC tables are created with exactly this column layout.
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoOA (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Each of the five reference tables is probed on its own. On a database where only
            ' some of them exist, just the missing ones are created, and the existing ones are not
            ' compared to the shared layout.
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDCO"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' A change to the shared reference layout has to be made in the OA, DCO, DCE, DR and
            ' DFC statements alike. Otherwise new databases end up with tables that differ.
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDCO (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDCE"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDCE (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDR"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDR (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDFC"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDFC (ID counter primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc text(255), Data text(255), NumItem text(255), CodCUP text(255), CodCIG text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' DSAL does not follow the reference layout above. It has no NumLinea, IDDoc or code
            ' columns, only RiferimentoFase beside the usual keys.
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDSAL"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDSAL (ID counter primary key, IDFattura int, IDFatt int, RiferimentoFase text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDV"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' DV has no line column, so its rows are tied to an invoice only through IDFattura and
            ' IDFatt.
            comando = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDV (ID counter primary key, IDFattura int, IDFatt int, Data text(255), TotPercorso text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiDDTDDT"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' The DDT reference is kept as DDTID here. The DT table below names its int column
            ' IDDDT instead, so queries must use each table's own name.
            comando = "create table FattureElettronicheCorpoSalvaDatiDDTDDT (ID counter primary key, IDFattura int, IDFatt int, DDTID int, NumDDT text(255), Data text(255), RifNumLinea text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiDDTDT"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            ' The statement is joined from three pieces, and each join ends with a comma and a
            ' space. The pieces hold a carrier's identity fields, the transport details, and a
            ' final DataOraConsegna column.
            Dim comando As String
            comando = "create table FattureElettronicheCorpoSalvaDatiDDTDT (ID counter primary key, IDFattura int, IDFatt int, IDDDT int, IDPaese text(255), IDCodice text(255), CodiceFiscale text(255), Denominazione text(255), Nome text(255), Cognome text(255), Titolo text(255), CodEORI text(255), "
            comando = comando & "NumLicenzaGuida text(255), MezzoTrasporto text(255), CausaleTrasporto text(255), Numcolli text(255), Descriz text(255), PesoUM text(255), PesoLordo text(255), PesoNetto text(255), DataOraRitiro text(255), DataInizioTrasporto text(255), Resa text(255), Indirizzo text(255), Civico text(255), CAP text(255), Comune text(255), Provincia text(255), Nazione text(255), "
            comando = comando & "DataOraConsegna text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiDDTFP"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' FP stores only Numero and Data as text, beside the usual keys.
            comando = "create table FattureElettronicheCorpoSalvaDatiDDTFP (ID counter primary key, IDFattura int, IDFatt int, Numero text(255), Data text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try
        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiPagamento"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            ' The amount column is created under the name OmportoPagamento, and every query on
            ' this table has to use exactly that name.
            Dim comando As String
            ' CondizioniPagamento and every payment detail sit in one row per IDFattura and IDFatt
            ' pair. The table itself does not limit how many rows such a pair may have.
            comando = "create table FattureElettronicheCorpoSalvaDatiPagamento (ID counter primary key, IDFattura int, IDFatt int, CondizioniPagamento text(255), Beneficiario text(255), ModalitaPagamento text(255), DataRifTerminiPagamento text(255), GiorniTerminiPagamento text(255), DataScadenzaPagamento text(255), OmportoPagamento text(255), CodUfficioPostale text(255), CognomeQuietanza text(255), NomeQuietanza text(255), CFQuietanza text(255), TitoloQuietanza text(255), IstitutoFinanziario text(255), IBAN text(255), ABI text(255), CAB text(255), BIC text(255), ScontoPagamentoAnticipato text(255), DataLimitePagamentoAnticipato text(255), PenalitaPagamentoRitardato text(255), DataDecorrenzaPenale text(255), CodicePagamento text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        Try
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Allegati is the last table checked. Nothing after it depends on it, so a new block
            ' can be added below without changing the blocks above.
            comando = "SELECT count(*) FROM FattureElettronicheCorpoSalvaAllegati"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            dr.Read()
            Dim Prova = dr(0)
            dr.Close()
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        Catch ex As Exception
            If DC1.State = ConnectionState.Closed Then
                DC1.Open()
            End If
            Dim comando As String
            ' Allegato is memo, so the attachment content is kept in a text column rather than a
            ' binary one.
            comando = "create table FattureElettronicheCorpoSalvaAllegati(ID counter primary key, IDFattura int, IDFatt int, Allegato memo, NomeAllegato text(255), AlgoritmoDiCompressione text(255), FormatoAllegato text(255), DescrizioneAllegato text(255))"
            Dim cmd As New OleDbCommand(comando, DC1)
            Dim dr As OleDbDataAdapter = cmd.ExecuteScalar
            ' This is the final Close. End Using then disposes DC1 whether the last block left it
            ' open or closed.
            If DC1.State = ConnectionState.Open Then
                DC1.Close()
            End If
        End Try

        End Using

    End Sub


End Class
