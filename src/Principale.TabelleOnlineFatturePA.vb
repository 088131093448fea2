' Ensures that a MySQL database holds a fixed set of invoice-related tables and creates any that
' are missing. One private method builds a single connection from four text boxes on the form. It
' then walks twenty-seven tables in a fixed order, running a row-count query against each one and,
' if that query throws for any reason, running a CREATE TABLE statement in the handler. One extra
' probe on the ModChiaro column of FattureElettroniche adds four columns when it fails. The
' connection is opened and closed around every step and disposed once at the end, so a second run
' against a complete schema changes nothing.
Imports MySql.Data.MySqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Web
Imports System.Security.Cryptography


Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Preconditions: the four text boxes hold server, database name, user and password, and that
    ''' database already exists, because only tables are created here. Each step either probes
    ''' successfully or creates; an exception thrown inside any Catch block is not handled here and
    ''' leaves the method after the Finally disposes the connection, so every table after the
    ''' failing step stays unchecked. FattureElettroniche must be created before the ModChiaro
    ''' probe, which is why that probe follows it.
    ''' </summary>
    Private Sub iTabFtPa()

        'Creazione tabelle Fattura PA
        Dim mySQLConnectioni As New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        ' Reused for every statement in turn; each block overwrites it before building its
        ' command, so nothing carries over between steps.
        Dim sqli As String
        ' This outer Try has only a Finally. Errors still propagate to the caller, but the
        ' connection is disposed on every exit path, including an exception escaping from one of
        ' the inner handlers.
        Try
        ' Existence probe: if the count query runs, the table exists and the result in contai is
        ' never used. An empty table still passes, because count(*) always returns exactly one
        ' row, for example 0.
        Try
            ' At the start of each step the previous step has already closed the connection, so
            ' this normally opens it; the check keeps Open from being called on a connection that
            ' is already open, which would throw.
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FtPAIntestazioneCP"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            ' For a missing table, ExecuteReader throws a server error, and that exception is the
            ' only route into the Catch block that creates the table.
            myReaderi = mySQLCommandi.ExecuteReader
            ' Read moves onto the single row that count(*) produces; Item(0) reads the count,
            ' which is discarded.
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            ' The reader must be closed before the connection runs another command or is closed,
            ' since one connection allows only one open reader at a time.
            myReaderi.Close()
            ' With the connector's default pooling, Close hands the session back to the pool, so
            ' the next step's Open is cheap.
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            ' The probe usually failed after Open succeeded, so the connection is still open and
            ' is reused as it is. If Open itself failed, the state is Closed and Open is tried
            ' once more; a second failure propagates.
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' FtPAIntestazioneCP is the only table here whose ID is a plain int primary key
            ' without AUTO_INCREMENT, so every insert must supply an ID value that is not already
            ' in use. The table has no IDFattura column, unlike the saved copies created below.
            sqli = "create table FtPAIntestazioneCP (ID int primary key, IDPaeseCP VARCHAR(255),IDCodiceCP VARCHAR(255),CodiceFiscaleCP VARCHAR(255),PGCP VARCHAR(255),"
            ' The fragments are joined with no separators of their own, so each boundary depends
            ' on the trailing comma or space already in the text; for example, "RegFisc
            ' VARCHAR(255)," followed by "IndirizzoCP". Dropping one of those commas produces a
            ' syntax error that escapes this handler.
            sqli = sqli + "DenominazioneCP VARCHAR(255),NomeCP VARCHAR(255),CognomeCP VARCHAR(255),TitoloCP VARCHAR(255), EoriCP VARCHAR(255), "
            sqli = sqli + "AlboProf VARCHAR(255), ProvProf VARCHAR(255), NumProf VARCHAR(255), DataProf VARCHAR(255), RegFisc VARCHAR(255),"
            sqli = sqli + "IndirizzoCP VARCHAR(255), CivicoCP VARCHAR(255), CAPCP VARCHAR(255), ComuneCP VARCHAR(255), ProvinciaCP VARCHAR(255),NazioneCP VARCHAR(255),"
            sqli = sqli + "SO VARCHAR(255), IndirizzoSO VARCHAR(255), CivicoSO VARCHAR(255), CAPSO VARCHAR(255), "
            sqli = sqli + "ComuneSO VARCHAR(255), ProvSO VARCHAR(255), REA VARCHAR(255), UfficioREA VARCHAR(255), NumREA VARCHAR(255), SpA VARCHAR(255), SApA VARCHAR(255), Srl VARCHAR(255), Capitale VARCHAR(255), SU VARCHAR(255), "
            ' The closing parenthesis of the column list comes only in this last fragment.
            sqli = sqli + "SL VARCHAR(255), TelCP VARCHAR(255), FaxCP VARCHAR(255), MailCP VARCHAR(255), RifAmCP VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            ' ExecuteScalar is used only to execute the DDL statement; a CREATE returns no rows,
            ' and the value stored in dai is never read.
            dai = mySQLCommandi.ExecuteScalar
            ' Closing here leaves the connection in the Closed state that the next step's check
            ' expects.
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Same probe pattern as above, applied to DocFtPA.
            sqli = "SELECT count(*) FROM DocFtPA"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' DocFtPA holds an auto-increment ID plus integer Numero and Anno. No unique key
            ' covers the pair, so the schema itself does not block two rows with the same number
            ' and year.
            sqli = "create table DocFtPA (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Numero int,Anno int)"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Probing FattureElettroniche must come before the ModChiaro probe; otherwise that
            ' probe would fail on the missing table, and its ALTER statements would fail as well.
            sqli = "SELECT count(*) FROM FattureElettroniche"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Created with its base columns only. On a blank database, this step creates the
            ' table, the next probe then fails because ModChiaro does not exist, and the four
            ' ALTER statements complete the layout. Generata, Firmata, Spedita and Archiviata are
            ' free text, so any status values in them are not constrained by the schema.
            sqli = "create table FattureElettroniche (ID INTEGER NOT NULL AUTO_INCREMENT primary key, FattID int, Numero int,Anno int,Mese int,Giorno int,Numerazione VARCHAR(255),Generata VARCHAR(255),Firmata VARCHAR(255),Spedita VARCHAR(255),Archiviata VARCHAR(255),DOC int)"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' count(ModChiaro) works as a column-existence check: it throws an unknown-column
            ' error when ModChiaro is absent. It also throws when the table itself is missing.
            sqli = "SELECT count(ModChiaro) FROM FattureElettroniche"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            ' The four ALTER statements below share this one open connection and run one after
            ' another, each through its own command object.
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Only ModChiaro is probed. If ModChiaro exists but a later column is missing, nothing
            ' adds it. If ModChiaro is missing but ModXML is present, the second ALTER throws;
            ' that skips NomeFile, FileFirmato and every later table, and the exception reaches
            ' the caller.
            sqli = "Alter table FattureElettroniche add column ModChiaro LONGTEXT"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar

            ' LONGTEXT, like ModChiaro and FileFirmato, so large text bodies are not cut to a
            ' VARCHAR length.
            sqli = "Alter table FattureElettroniche add column ModXML LONGTEXT"
            Dim mySQLCommandi1 As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai1 As MySqlDataAdapter
            dai1 = mySQLCommandi1.ExecuteScalar

            ' Unlike the three LONGTEXT columns, this one is limited to 255 characters.
            sqli = "Alter table FattureElettroniche add column NomeFile VARCHAR(255)"
            Dim mySQLCommandi2 As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai2 As MySqlDataAdapter
            dai2 = mySQLCommandi2.ExecuteScalar

            sqli = "Alter table FattureElettroniche add column FileFirmato LONGTEXT"
            Dim mySQLCommandi3 As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai3 As MySqlDataAdapter
            dai3 = mySQLCommandi3.ExecuteScalar

            ' The connection is closed only after all four ALTER statements succeed; if one
            ' throws, the outer Finally disposes the connection instead.
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try


        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' The Salva tables that follow all carry an IDFattura int column. None of them
            ' declares a foreign key, so rows referring to a missing invoice are not rejected by
            ' the database.
            sqli = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaDT"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Besides the link column IDFattura, every field is VARCHAR(255), including
            ' ProgressivoInvio and the contact fields.
            sqli = "create table FattureElettronicheIntestazioneSalvaDT (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IDPaese VARCHAR(255),IDCodice VARCHAR(255),ProgressivoInvio VARCHAR(255),FormatoTrasmissione VARCHAR(255),CodiceDestinatario VARCHAR(255),Telefono VARCHAR(255),Mail VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaCP"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Holds the same column names, in the same order, as FtPAIntestazioneCP, with an
            ' auto-increment ID and IDFattura placed first. A row can therefore be filled column
            ' for column from that table; a column added to one table without the other breaks
            ' that match.
            sqli = "create table FattureElettronicheIntestazioneSalvaCP (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDPaeseCP VARCHAR(255),IDCodiceCP VARCHAR(255),CodiceFiscaleCP VARCHAR(255),PGCP VARCHAR(255),DenominazioneCP VARCHAR(255),NomeCP VARCHAR(255),CognomeCP VARCHAR(255),TitoloCP VARCHAR(255), EoriCP VARCHAR(255), "
            sqli = sqli + "AlboProf VARCHAR(255), ProvProf VARCHAR(255), NumProf VARCHAR(255), DataProf VARCHAR(255), RegFisc VARCHAR(255),"
            sqli = sqli + "IndirizzoCP VARCHAR(255), CivicoCP VARCHAR(255), CAPCP VARCHAR(255), ComuneCP VARCHAR(255), ProvinciaCP VARCHAR(255),NazioneCP VARCHAR(255),"
            sqli = sqli + "SO VARCHAR(255), IndirizzoSO VARCHAR(255), CivicoSO VARCHAR(255), CAPSO VARCHAR(255), "
            sqli = sqli + "ComuneSO VARCHAR(255), ProvSO VARCHAR(255), REA VARCHAR(255), UfficioREA VARCHAR(255), NumREA VARCHAR(255), SpA VARCHAR(255), SApA VARCHAR(255), Srl VARCHAR(255), Capitale VARCHAR(255), SU VARCHAR(255), "
            ' As in FtPAIntestazioneCP, the statement is split across fragments whose trailing
            ' commas and spaces form the boundaries.
            sqli = sqli + "SL VARCHAR(255), TelCP VARCHAR(255), FaxCP VARCHAR(255), MailCP VARCHAR(255), RifAmCP VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaRF"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Only party identity fields with the RF suffix, plus an RF column; unlike the CP and
            ' CC tables, it has no address columns.
            sqli = "create table FattureElettronicheIntestazioneSalvaRF (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,RF VARCHAR(255), IDPaeseRF VARCHAR(255),IDCodiceRF VARCHAR(255), CodiceFiscaleRF VARCHAR(255),PGRF VARCHAR(255),DenominazioneRF VARCHAR(255),NomeRF VARCHAR(255),CognomeRF VARCHAR(255),TitoloRF VARCHAR(255), EoriRF VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaCC"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Identity fields followed by address fields, all with the CC suffix, built from four
            ' concatenated fragments.
            sqli = "create table FattureElettronicheIntestazioneSalvaCC (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDPaeseCC VARCHAR(255),IDCodiceCC VARCHAR(255),"
            sqli = sqli + "CodiceFiscaleCC VARCHAR(255),PGCC VARCHAR(255),DenominazioneCC VARCHAR(255),NomeCC VARCHAR(255),CognomeCC VARCHAR(255),TitoloCC VARCHAR(255), EoriCC VARCHAR(255), "
            sqli = sqli + "IndirizzoCC VARCHAR(255), CivicoCC VARCHAR(255), CAPCC VARCHAR(255), "
            sqli = sqli + "ComuneCC VARCHAR(255), ProvCC VARCHAR(255), NazioneCC VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheIntestazioneSalvaTI"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Same identity layout as the RF table with the TI suffix, plus an extra
            ' SoggettoEmittente column.
            sqli = "create table FattureElettronicheIntestazioneSalvaTI (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, TI VARCHAR(255), IDPaeseTI VARCHAR(255),IDCodiceTI VARCHAR(255), CodiceFiscaleTI VARCHAR(255),PGTI VARCHAR(255),DenominazioneTI VARCHAR(255),NomeTI VARCHAR(255),CognomeTI VARCHAR(255),TitoloTI VARCHAR(255), EoriTI VARCHAR(255), SoggettoEmittente VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' From this point every Corpo table carries both IDFattura and IDFatt as separate int
            ' columns.
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiGeneraliDG"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Amounts, rates and the document date are stored as VARCHAR(255), so sums,
            ' comparisons and date ordering on these columns need explicit conversion in queries;
            ' text order puts "10" before "9".
            sqli = "create table FattureElettronicheCorpoSalvaDatiGeneraliDG (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, TipoDocumento VARCHAR(255), Divisa VARCHAR(255),Data VARCHAR(255), Numero VARCHAR(255),Numerazione VARCHAR(255),Ritenuta VARCHAR(255),ImportoRitenuta VARCHAR(255),AliquotaRitenuta VARCHAR(255),CausaleRitenuta VARCHAR(255), Bollo VARCHAR(255), ImportoTotDocumento VARCHAR(255),Arrotondamento VARCHAR(255), Causale VARCHAR(255), Art73 VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiGeneraliSM"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Three free-text values per row, with any number of rows per invoice, since nothing
            ' here limits how many rows share one IDFattura.
            sqli = "create table FattureElettronicheCorpoSalvaDatiGeneraliSM (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, Tipo VARCHAR(255), Percentuale VARCHAR(255),Importo VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try


        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiGeneraliCP"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Both Aliquota and AliquotaIVA exist as separate columns here, so readers and writers
            ' must agree on which one holds which value.
            sqli = "create table FattureElettronicheCorpoSalvaDatiGeneraliCP (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, Tipo VARCHAR(255), Importo VARCHAR(255), Aliquota VARCHAR(255), Imponibile VARCHAR(255), AliquotaIVA VARCHAR(255), Ritenuta VARCHAR(255), Natura VARCHAR(255), RifAmministrazione VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziDL"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' The widest body table. It holds two rate columns (AliqIva and AliquotaIVA) and two
            ' nature columns (Natura and Natura2), which are independent fields, so code that maps
            ' line data must pick the intended one of each pair.
            sqli = "create table FattureElettronicheCorpoSalvaDatiBeniServiziDL (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, LineaID VARCHAR(255), NumLinea VARCHAR(255), Tipo VARCHAR(255), Descrizione VARCHAR(255), Qta VARCHAR(255), UnMisura VARCHAR(255), DataInizioPeriodo VARCHAR(255), DataFinePeriodo VARCHAR(255), PrezzoUnitario VARCHAR(255), PrezzoTotale VARCHAR(255), AliqIva VARCHAR(255), Ritenuta VARCHAR(255), Natura VARCHAR(255), RifAmministrazione VARCHAR(255), AliquotaIVA VARCHAR(255), Natura2 VARCHAR(255), SpeseAccessorie VARCHAR(255), Arrotondamento VARCHAR(255), ImponibileImporto VARCHAR(255), Imposta VARCHAR(255), EsigibilitaIVA VARCHAR(255), RifNormativo VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziCA"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Rows in this table and the next two point to a line through IDLinea, a VARCHAR,
            ' while LineaID and NumLinea in the DL table are VARCHAR too, so a join between them
            ' compares text.
            sqli = "create table FattureElettronicheCorpoSalvaDatiBeniServiziCA (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, IDLinea VARCHAR(255), Tipo VARCHAR(255), Valore VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziSM"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Same link columns as the CA table, with Percentuale and Importo in place of Valore.
            sqli = "create table FattureElettronicheCorpoSalvaDatiBeniServiziSM (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, IDLinea VARCHAR(255), Tipo VARCHAR(255), Percentuale VARCHAR(255), Importo VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiBeniServiziDG"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Line-level references, keyed by the text column IDLinea.
            sqli = "create table FattureElettronicheCorpoSalvaDatiBeniServiziDG (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, IDLinea VARCHAR(255), Tipo VARCHAR(255), RifTesto VARCHAR(255), RifNumero VARCHAR(255), RifData VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoOA"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' NumLinea is int here, unlike the VARCHAR line columns of the goods and services
            ' tables. The OA, DCO, DCE, DR and DFC tables are created with identical column lists.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoOA (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc VARCHAR(255), Data VARCHAR(255), NumItem VARCHAR(255), CodCUP VARCHAR(255), CodCIG VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDCO"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Identical layout to the OA table; only the table name differs.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDCO (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc VARCHAR(255), Data VARCHAR(255), NumItem VARCHAR(255), CodCUP VARCHAR(255), CodCIG VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDCE"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Identical layout to the OA table.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDCE (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc VARCHAR(255), Data VARCHAR(255), NumItem VARCHAR(255), CodCUP VARCHAR(255), CodCIG VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try


        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDR"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Identical layout to the OA table.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDR (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc VARCHAR(255), Data VARCHAR(255), NumItem VARCHAR(255), CodCUP VARCHAR(255), CodCIG VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDFC"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Last of the five identically shaped reference tables.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDFC (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, NumLinea int, IDDoc VARCHAR(255), Data VARCHAR(255), NumItem VARCHAR(255), CodCUP VARCHAR(255), CodCIG VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDSAL"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' The smallest body table: only the two link columns and RiferimentoFase.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDSAL (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, RiferimentoFase VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiRiferimentoDV"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Data and TotPercorso, both as text.
            sqli = "create table FattureElettronicheCorpoSalvaDatiRiferimentoDV (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, Data VARCHAR(255), TotPercorso VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try


        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiDDTDDT"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' DDTID is an int column, separate from the auto-increment ID, so its values come from
            ' the code that inserts rows.
            sqli = "create table FattureElettronicheCorpoSalvaDatiDDTDDT (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, DDTID int, NumDDT VARCHAR(255), Data VARCHAR(255), RifNumLinea VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiDDTDT"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' IDDDT is an int column; the remaining transport fields, including weights and
            ' date-times, are all VARCHAR(255).
            sqli = "create table FattureElettronicheCorpoSalvaDatiDDTDT (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, IDDDT int, IDPaese VARCHAR(255), IDCodice VARCHAR(255), CodiceFiscale VARCHAR(255), Denominazione VARCHAR(255), Nome VARCHAR(255), Cognome VARCHAR(255), Titolo VARCHAR(255), CodEORI VARCHAR(255), NumLicenzaGuida VARCHAR(255), MezzoTrasporto VARCHAR(255), CausaleTrasporto VARCHAR(255), Numcolli VARCHAR(255), Descriz VARCHAR(255), PesoUM VARCHAR(255), PesoLordo VARCHAR(255), PesoNetto VARCHAR(255), DataOraRitiro VARCHAR(255), DataInizioTrasporto VARCHAR(255), Resa VARCHAR(255), Indirizzo VARCHAR(255), Civico VARCHAR(255), CAP VARCHAR(255), Comune VARCHAR(255), Provincia VARCHAR(255), Nazione VARCHAR(255), DataOraConsegna VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiDDTFP"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Only Numero and Data, both as text.
            sqli = "create table FattureElettronicheCorpoSalvaDatiDDTFP (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, Numero VARCHAR(255), Data VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try


        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaDatiPagamento"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' All payment fields, including IBAN, dates and amounts, are VARCHAR(255); the schema
            ' imposes no format or length check beyond 255 characters.
            sqli = "create table FattureElettronicheCorpoSalvaDatiPagamento (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, CondizioniPagamento VARCHAR(255), Beneficiario VARCHAR(255), ModalitaPagamento VARCHAR(255), DataRifTerminiPagamento VARCHAR(255), GiorniTerminiPagamento VARCHAR(255), DataScadenzaPagamento VARCHAR(255), OmportoPagamento VARCHAR(255), CodUfficioPostale VARCHAR(255), CognomeQuietanza VARCHAR(255), NomeQuietanza VARCHAR(255), CFQuietanza VARCHAR(255), TitoloQuietanza VARCHAR(255), IstitutoFinanziario VARCHAR(255), IBAN VARCHAR(255), ABI VARCHAR(255), CAB VARCHAR(255), BIC VARCHAR(255), ScontoPagamentoAnticipato VARCHAR(255), DataLimitePagamentoAnticipato VARCHAR(255), PenalitaPagamentoRitardato VARCHAR(255), DataDecorrenzaPenale VARCHAR(255), CodicePagamento VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try

        Try
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            sqli = "SELECT count(*) FROM FattureElettronicheCorpoSalvaAllegati"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim myReaderi As MySqlDataReader
            myReaderi = mySQLCommandi.ExecuteReader
            myReaderi.Read()
            Dim contai = myReaderi.Item(0)
            myReaderi.Close()
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        Catch ex As Exception
            If mySQLConnectioni.State = ConnectionState.Closed Then
                mySQLConnectioni.Open()
            End If
            ' Allegato is LONGTEXT, so attachment content is stored as text, not as a binary
            ' column; any binary content has to be text-encoded before insertion. MySQL accepts
            ' the table name written directly before the parenthesis.
            sqli = "create table FattureElettronicheCorpoSalvaAllegati(ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int, IDFatt int, Allegato LONGTEXT, NomeAllegato VARCHAR(255), AlgoritmoDiCompressione VARCHAR(255), FormatoAllegato VARCHAR(255), DescrizioneAllegato VARCHAR(255))"
            Dim mySQLCommandi As New MySqlCommand(sqli, mySQLConnectioni)
            Dim dai As MySqlDataAdapter
            dai = mySQLCommandi.ExecuteScalar
            If mySQLConnectioni.State = ConnectionState.Open Then
                mySQLConnectioni.Close()
            End If
        End Try
        'End Tabelle Fattura PA
        Finally
            ' Runs on normal completion and whenever an exception escapes one of the handlers.
            ' Disposing also closes a connection that such an exception left open.
            mySQLConnectioni.Dispose()
        End Try

    End Sub


End Class
