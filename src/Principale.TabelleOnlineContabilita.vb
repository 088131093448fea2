' Brings a MySQL schema for accounts, protocol, rentals, contracts, carts and flyers up to date,
' one table group per method, on the server named by the form's connection text boxes. Every
' method follows the same probe-then-create pattern. It opens its own connection and runs a count
' query against a marker table or column. It treats any exception from that probe as the sign that
' the structure is absent, and then runs the DDL in the Catch branch on the same connection. Two
' methods also seed their new tables: ContiPD gets one 'Cassa' account built from DatiFatture, and
' Protocollo gets one numbered entry per FattureR row, so those two source tables must exist for
' the seeding branches to finish.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ensures RagContiPD exists, creating it with an auto-increment ID and a Descrizione column
    ''' when the probe fails; nothing is inserted.
    ''' </summary>
    Private Sub iTabRagContiPD()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        ' The connection string is assembled from the four connection text boxes, each value
        ' inserted verbatim between the key=value pairs; Connect Timeout is in seconds. Every
        ' method in the group builds the same string.
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        ' The count query is only a probe: if the table exists it succeeds, the connection is
        ' closed again and nothing changes.
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM RagContiPD"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            ' Any exception from the Try lands here, not only a missing table. If the probe failed
            ' after Open, the connection is still open and this check skips a second Open. If Open
            ' itself failed, this Open raises again and the exception leaves the method.
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "create table RagContiPD (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Descrizione VARCHAR(255))"
            Dim cm As New MySqlCommand(SQL1, CI)
            ' ExecuteScalar runs the DDL; a CREATE TABLE returns no result set, so the value
            ' assigned to da is Nothing.
            da = cm.ExecuteScalar()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Ensures ContiPD exists. On creation it also inserts a single 'Cassa' account with TIPOLOGIA
    ''' 'Cassa' and IDRag/IDSRag 0, taking the VAT number and fiscal code from DatiFatture when they
    ''' are filled in.
    ''' </summary>
    Private Sub iTabContiPD()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If


            Dim SQL1 As String = "SELECT count(*) FROM ContiPD"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If


            Dim SQL1 As String = "create table ContiPD (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Descrizione VARCHAR(255), Piva VARCHAR(255), CODFISC VARCHAR(255), IBAN VARCHAR(255), TIPOLOGIA VARCHAR(255), IDRag int, IDSRag int)"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            ' Counts DatiFatture rows where Piva or CF differs from '-', the value treated here as
            ' blank. If DatiFatture is missing, the error escapes after ContiPD has already been
            ' created, leaving it without the Cassa row.
            SQL1 = "SELECT count(*) FROM DatiFatture WHERE Piva<>'-' OR CF<>'-'"
            Dim cmd2 As New MySqlCommand(SQL1, CI)

            reader = cmd2.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()

            Dim PivaPD As String = ""
            Dim CFPD As String = ""
            ' rowstotal is the Object returned by count(*); the comparison with 0 relies on
            ' late-bound numeric conversion.
            If rowstotal > 0 Then

                SQL1 = "SELECT Piva,CF FROM DatiFatture WHERE Piva<>'-' OR CF<>'-'"
                cmd = New MySqlCommand(SQL1, CI)
                Dim reader2 As MySqlDataReader
                reader2 = cmd.ExecuteReader()
                ' Only the first matching row is read, so with several qualifying rows the Cassa
                ' account takes the Piva and CF of whichever row the server returns first.
                reader2.Read()
                ' The parametrized INSERT is only selected here. It runs after reader2 is closed,
                ' because the connection cannot execute another command while a reader is open on
                ' it.
                SQL1 = "INSERT INTO ContiPD (Descrizione,Piva,CODFISC,IBAN,TIPOLOGIA,IDRag,IDSRag) VALUES ('Cassa',@Piva,@CodFisc,'','Cassa',0,0)"
                PivaPD = reader2(0).ToString
                CFPD = reader2(1).ToString
                reader2.Close()
            Else
                ' With no qualifying rows, the Cassa account gets empty strings for Piva and
                ' CODFISC.
                SQL1 = "INSERT INTO ContiPD (Descrizione,Piva,CODFISC,IBAN,TIPOLOGIA,IDRag,IDSRag) VALUES ('Cassa','','','','Cassa',0,0)"
            End If
            Dim cm2 As New MySqlCommand(SQL1, CI)
            ' Both parameters are added in either branch. The literal INSERT of the Else branch
            ' does not reference them, and there PivaPD and CFPD stay empty.
            cm2.Parameters.AddWithValue("@Piva", PivaPD)
            cm2.Parameters.AddWithValue("@CodFisc", CFPD)
            da = cm2.ExecuteScalar()

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Ensures PartitaDoppia exists. Each row points to an account through IDContoPD and to its
    ''' source record through Provenienza and IDProvenienza. Nothing is seeded.
    ''' </summary>
    Private Sub iTabParitiaDoppia()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM PartitaDoppia"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "create table PartitaDoppia (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDContoPD int, Descrizione VARCHAR(255), Movimento VARCHAR(255), Modalita VARCHAR(255), Imponibile Double, IVA Double, DataReg Date, Provenienza VARCHAR(255), IDProvenienza int, Nota LONGTEXT)"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Ensures Protocollo exists and, when it is first created, gives every received invoice in
    ''' FattureR a protocol entry.
    ''' </summary>
    Private Sub iTabProtocollo()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM Protocollo"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "create table Protocollo (ID INTEGER NOT NULL AUTO_INCREMENT primary key, NumProtocollo int, Descrizione VARCHAR(255), Provenienza VARCHAR(255), IDProvenienza int, Nota LONGTEXT)"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            ' Protocol numbers start at 1000000000 and grow by one per invoice, in the order
            ' FattureR returns its rows: the first row gets 1000000000 and the third gets
            ' 1000000002.
            Dim NumeroProtocollo As Integer = 1000000000
            SQL1 = "SELECT count(*) FROM FattureR"
            Dim cmd2 As New MySqlCommand(SQL1, CI)

            reader = cmd2.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()

            ' FattureR must exist here; otherwise the error escapes after Protocollo has been
            ' created, leaving it empty.
            If rowstotal > 0 Then
                SQL1 = "SELECT ID,Giorno,Mese,Anno,Numero FROM FattureR"
                cmd2 = New MySqlCommand(SQL1, CI)
                Dim reader2 As MySqlDataReader
                reader2 = cmd2.ExecuteReader()
                Dim FattureTab As New DataTable
                ' The rows are loaded into a DataTable so the INSERTs below work from memory
                ' rather than from the live reader.
                FattureTab.Load(reader2)

                ' The loop bound comes from the earlier count, not from FattureTab.Rows.Count, so
                ' the two must agree.
                For i As Integer = 0 To rowstotal - 1 Step 1
                    Dim NumeroProtocollo_ALL As String
                    Dim riga As DataRow = FattureTab.Rows(i)
                    NumeroProtocollo_ALL = "INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (@NumProtocollo,@Descrizione,'FattureRicevute',@IDProvenienza,'')"
                    Dim cmdALL As New MySqlCommand(NumeroProtocollo_ALL, CI)
                    cmdALL.Parameters.AddWithValue("@NumProtocollo", NumeroProtocollo)
                    ' The description joins Numero (column 4) with Giorno, Mese and Anno (columns
                    ' 1 to 3). A row with Numero 12 gives "Fattura Ricevuta N12 " followed by day,
                    ' month and year separated by slashes. IDProvenienza keeps the FattureR ID and
                    ' Provenienza is fixed to 'FattureRicevute', so each entry can be traced back
                    ' to its invoice.
                    cmdALL.Parameters.AddWithValue("@Descrizione", "Fattura Ricevuta N" & riga(4).ToString & " " & riga(1) & "/" & riga(2) & "/" & riga(3))
                    cmdALL.Parameters.AddWithValue("@IDProvenienza", riga(0))
                    Dim dector = cmdALL.ExecuteScalar()
                    NumeroProtocollo = NumeroProtocollo + 1
                Next
                reader2.Close()
            End If

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Probes only the Noleggio table, but on failure creates five rental tables: pickup points,
    ''' products, rentals, and snapshot copies of products and of points.
    ''' </summary>
    Private Sub iTabNoleggio()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM Noleggio"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            ' The CREATE statements run one after another with no existence check of their own. If
            ' one fails, for example because that table is already present, the exception leaves
            ' the method and the tables after it are not created.
            Dim SQL1 As String = "create table NoleggioPunti (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Denominazione VARCHAR(255), Telefono VARCHAR(255), Indirizzo LONGTEXT)"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            SQL1 = "create table NoleggioProdotti (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Identificativo VARCHAR(255), Targa VARCHAR(255), Modello VARCHAR(255), NSerie VARCHAR(255), Colore VARCHAR(255), Descrizione VARCHAR(255), Immagine LONGTEXT, IDPunto int)"
            Dim cm2 As New MySqlCommand(SQL1, CI)
            da = cm2.ExecuteScalar()

            ' A Noleggio row refers to a product, a client and start and end points by ID. It
            ' stores start and end as Date columns plus hour and minute integers (Ora1/Min1,
            ' Ora2/Min2). It links to neighbouring rentals through IDPrecedente and IDProseguo.
            SQL1 = "create table Noleggio (ID INTEGER NOT NULL AUTO_INCREMENT primary key, BloccoNoleggio int, NumeroNoleggio int, IDProdotto int, IDCliente int, NumeroPersone int, Concluso int, IntestazioneCarta VARCHAR(255), NumeroCarta VARCHAR(255), IDPuntoStart int, IDPuntoEnd int, Inizio Date, Fine Date, IDPrecedente int, IDProseguo int, Modalità VARCHAR(255), Costo double, Saldato VARCHAR(255), Nota LONGTEXT, Ora1 int, Min1 int, Ora2 int, Min2 int, Danni double, TipoCarta VARCHAR(255), CartaAltro VARCHAR(255))"
            Dim cm3 As New MySqlCommand(SQL1, CI)
            da = cm3.ExecuteScalar()

            ' The PerStorico tables repeat the product and point columns and add IDProdotto or
            ' IDPunto, which point back to the live record they copy.
            SQL1 = "create table NoleggioProdottiPerStorico (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Identificativo VARCHAR(255), Targa VARCHAR(255), Modello VARCHAR(255), NSerie VARCHAR(255), Colore VARCHAR(255), Descrizione VARCHAR(255), Immagine LONGTEXT, IDProdotto int)"
            Dim cm4 As New MySqlCommand(SQL1, CI)
            da = cm4.ExecuteScalar()

            SQL1 = "create table NoleggioPuntiPerStorico (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Denominazione VARCHAR(255), Telefono VARCHAR(255), Indirizzo LONGTEXT, IDPunto int)"
            Dim cm5 As New MySqlCommand(SQL1, CI)
            da = cm5.ExecuteScalar()

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Finally
            ' Runs on both paths, including when the Catch itself throws; among these methods,
            ' only this one disposes its connection.
            CI.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Probes Contratti and, if that fails, creates six contract tables: types, per-type
    ''' attachments, per-contract attachments, contracts, and per-contract header and client
    ''' details.
    ''' </summary>
    Private Sub iTabContratti()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM Contratti"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "create table ContrattiTipologia (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Nome VARCHAR(255), Descrizione VARCHAR(255), DataCreazione Date, Eliminato int)"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            SQL1 = "create table ContrattiTipologiaAllegati (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDTipologia int, Numero int, Descrizione VARCHAR(255), percorso LONGTEXT)"
            Dim cm2 As New MySqlCommand(SQL1, CI)
            da = cm2.ExecuteScalar()

            SQL1 = "create table ContrattiAllegati (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDContratto int, Numero int, Descrizione VARCHAR(255), percorso LONGTEXT)"
            Dim cm3 As New MySqlCommand(SQL1, CI)
            da = cm3.ExecuteScalar()

            ' Contratti is fourth in the sequence, so if ContrattiTipologia or either attachments
            ' table already exists, the resulting error stops the sequence before Contratti is
            ' created.
            SQL1 = "create table Contratti (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDTipologia int, IDCliente int, IDIntestaztione int, DataStipula Date, DataScadenzaCheck int, DataScadenza Date, Firmato int, Saldato int, Cifra double, Modalitàcifra VARCHAR(255), IDFattura int, IDPreventivo int, Oggetto LONGTEXT, percorso LONGTEXT, ModalitàPagamento VARCHAR(255), CoordinatePagamento VARCHAR(255))"
            Dim cm4 As New MySqlCommand(SQL1, CI)
            da = cm4.ExecuteScalar()

            ' Header and client rows hang off a contract through IDContratto, while Contratti also
            ' stores IDIntestaztione and IDCliente on its own side.
            SQL1 = "create table ContrattiIntestazione (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDContratto int, Nome VARCHAR(255), Via VARCHAR(255) ,N VARCHAR(255), CAP VARCHAR(255), Citta VARCHAR(255), Stato VARCHAR(255), Piva VARCHAR(255), CF VARCHAR(255), CCIAA VARCHAR(255), Logo LONGTEXT)"
            Dim cm5 As New MySqlCommand(SQL1, CI)
            da = cm5.ExecuteScalar()

            SQL1 = "create table ContrattiCliente (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDContratto int, RagSociale VARCHAR(255), Cognome VARCHAR(255), Nome VARCHAR(255), Via VARCHAR(255), N VARCHAR(255), CAP VARCHAR(255), Città VARCHAR(255), Piva VARCHAR(255), CF VARCHAR(255), Stato VARCHAR(255), Provincia VARCHAR(255))"
            Dim cm6 As New MySqlCommand(SQL1, CI)
            da = cm6.ExecuteScalar()

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Ensures the Carrelli table exists. Each row is a cart line holding a client, a cart ID, an
    ''' item with quantity and unit price, a payment mode, a warehouse and a Concluso flag.
    ''' </summary>
    Private Sub iTabCarrelli()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM Carrelli"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "create table Carrelli (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDCliente int, IDCarrello int, IDMerce int, Descrizione VARCHAR(255), Qtà double, PrezzoUn double, CodInt VARCHAR(255), CH VARCHAR(50), Iva VARCHAR(255), DataLista Date, ModPag VARCHAR(255), Concluso int, IDMagazzino int)"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Adds an Immagine column to Merce when it is missing, after making sure an image folder
    ''' exists on disk.
    ''' </summary>
    Private Sub iTabProdottiImmagini()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        ' The folder path comes from the path in TextBox5 with "Database.mdb" removed: a path
        ' ending in \Dati\Database.mdb yields a folder \Dati\Item\ beside it. This step runs
        ' before, and regardless of, the database step.
        Dim Percorso As String = TextBox5.Text.Replace("Database.mdb", "")
        If Not Directory.Exists(Percorso & "Item\") Then

            Directory.CreateDirectory(TextBox5.Text.Replace("Database.mdb", "") & "Item\")

        End If
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            ' Counting a named column fails when Immagine does not exist, and that failure sends
            ' control to the ALTER in the Catch; Merce itself must already exist.
            Dim SQL1 As String = "SELECT count(Immagine) FROM Merce"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            ' Adds the column to the existing table, so current Merce rows keep their data and
            ' have no Immagine value.
            Dim SQL1 As String = "alter table Merce add column Immagine LONGTEXT"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Ensures ContenutoVolantini exists. Each row is one offer with a code and title and three
    ''' fixed product slots. Each slot has a title, a code, three text lines and a price. The row
    ''' also holds image, notes and protocol fields.
    ''' </summary>
    Private Sub iTabContenutoVolantini()

        Dim reader As MySqlDataReader
        Dim rowstotal As Object
        Dim cmd As MySqlCommand
        Dim da As MySqlDataAdapter
        Dim ConnStringI As String = "Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;"
        Dim CI As New MySqlConnection(ConnStringI)
        Try
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If

            Dim SQL1 As String = "SELECT count(*) FROM ContenutoVolantini"

            cmd = New MySqlCommand(SQL1, CI)
            reader = cmd.ExecuteReader()
            reader.Read()
            rowstotal = reader(0)
            reader.Close()
            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        Catch ex As Exception
            If CI.State = ConnectionState.Closed Then
                CI.Open()
            End If
            Dim SQL1 As String = "create table ContenutoVolantini (ID INTEGER NOT NULL AUTO_INCREMENT primary key,CodiceOfferta VARCHAR(255),Titolo VARCHAR(255),Titolo1 VARCHAR(255),Codice1 VARCHAR(255),riga11 VARCHAR(255),riga12 VARCHAR(255),riga13 VARCHAR(255),prezz1 double,Titolo2 VARCHAR(255),Codice2 VARCHAR(255),riga21 VARCHAR(255),riga22 VARCHAR(255),riga23 VARCHAR(255),prezz2 double,Titolo3 VARCHAR(255),Codice3 VARCHAR(255),riga31 VARCHAR(255),riga32 VARCHAR(255),riga33 VARCHAR(255),prezz3 double,img LONGTEXT,noteO LONGTEXT,Protocollo VARCHAR(255))"
            Dim cm As New MySqlCommand(SQL1, CI)
            da = cm.ExecuteScalar()

            If CI.State = ConnectionState.Open Then
                CI.Close()
            End If
        End Try

    End Sub


End Class
