' Brings an older Jet database, found at the path typed in TextBox5, up to the schema the rest of
' the form expects. Every Sub follows one pattern. It opens a fresh connection and runs a probe
' query that throws when a column, table or option row is missing. The Catch then creates what is
' missing and seeds it with starting data. Only whether the probe throws decides the path, not the
' value it reads. The Subs share no state but the path in TextBox5.Text, and once a Catch has run
' to its end, a later call finds the probe succeeding and changes nothing.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.ListView
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.Math
Imports IMAPI_CDBurner


Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a ModPag text column to StoricoListaVendite when it is absent and marks every existing
    ''' sale 'Contanti'. The probe is count(ModPag), which Jet rejects when the column does not
    ''' exist; that exception sends control to the Catch, where the column is added.
    ''' </summary>
    Private Sub TabStoricoListaVenditeModPag()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        ' A new connection is built on each call from the current TextBox5.Text, so the Sub acts
        ' on whichever database path the box holds at that moment.
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' Only whether this query succeeds decides the path. When the column is present, even
            ' in an empty table, the count is 0 or more and the Try just closes the connection.
            Query = "SELECT count(ModPag) FROM StoricoListaVendite"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception

            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' The Catch runs for any exception from the Try. If the failure came after Open, the
            ' connection is still open and is reused here. If Open itself failed, it is tried
            ' again, and an error now leaves the Sub.
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            ' The column has no default, so rows added later get no ModPag value from this code;
            ' only the rows present now are filled by the UPDATE that follows.
            Query = "alter table StoricoListaVendite add column ModPag text(255)"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            ' With no WHERE clause, every row already in the table is set to 'Contanti'.
            Query = "UPDATE StoricoListaVendite SET ModPag='Contanti'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds payment columns to Fatture, FattureR and RicevuteFiscali, plus Protocollo and DataPag
    ''' on FattureR. Only Fatture.Pagata is probed, so all of these changes happen in a single pass.
    ''' Once Fatture.Pagata exists, none of the later steps run again, even if an earlier pass
    ''' stopped partway through with an exception.
    ''' </summary>
    Private Sub TabFatturePagata()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' Only Fatture.Pagata is probed. A missing column throws and runs the whole upgrade in
            ' the Catch, while an empty Fatture that already has the column counts 0 and changes
            ' nothing.
            Query = "SELECT count(pagata) FROM Fatture"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception

            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            ' Rows inserted later without a Pagata value get 'NO'. Whatever the existing rows hold
            ' after the ALTER, the next UPDATE sets them all to 'SI', so every document present
            ' before the upgrade is marked paid.
            Query = "alter table Fatture add column Pagata text(255) DEFAULT 'NO'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            Query = "UPDATE Fatture SET Pagata='SI'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "alter table Fatture add column DataPag Date"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            ' DataPag takes the document's own date, as day/month/year text built from its parts.
            Query = "UPDATE Fatture SET DataPag=Giorno & '/' & Mese & '/' & Anno"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            ' FattureR and RicevuteFiscali receive the same Pagata and DataPag pair as Fatture,
            ' with DEFAULT 'NO' for new rows and 'SI' written over existing ones.
            Query = "alter table FattureR add column Pagata text(255) DEFAULT 'NO'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "UPDATE FattureR SET Pagata='SI'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            ' Protocollo gets an empty-string default for later rows. Existing rows take their own
            ' ID next, so a record with ID 42 ends up with Protocollo '42' as text.
            Query = "alter table FattureR add column Protocollo text(255) DEFAULT ''"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "UPDATE FattureR SET Protocollo=ID"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "alter table FattureR add column DataPag Date"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "UPDATE FattureR SET DataPag=Giorno & '/' & Mese & '/' & Anno"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "alter table RicevuteFiscali add column Pagata text(255) DEFAULT 'NO'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "UPDATE RicevuteFiscali SET Pagata='SI'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "alter table RicevuteFiscali add column DataPag Date"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            Query = "UPDATE RicevuteFiscali SET DataPag=Giorno & '/' & Mese & '/' & Anno"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates SottoRagContiPD, with an autonumber ID and a Descrizione text, when count(*) on it
    ''' throws, and leaves the new table empty. An existing empty table returns 0 instead of
    ''' throwing, so it is never recreated.
    ''' </summary>
    Private Sub TabSottoRagContiPD()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "SELECT count(*) FROM SottoRagContiPD"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            ' ID COUNTER makes Jet number the rows itself, so later inserts need only supply
            ' Descrizione.
            Query = "create table SottoRagContiPD (ID COUNTER primary key, Descrizione text(255))"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same check-and-create as TabSottoRagContiPD, for a RagContiPD table of identical shape;
    ''' nothing is inserted into it.
    ''' </summary>
    Private Sub TabRagContiPD()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "SELECT count(*) FROM RagContiPD"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Query = "create table RagContiPD (ID COUNTER primary key, Descrizione text(255))"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates ContiPD when count(*) on it throws and seeds it with exactly one account, with
    ''' Descrizione and TIPOLOGIA both 'Cassa', an empty IBAN and IDRag and IDSRag both 0. Its Piva
    ''' and CODFISC come from DatiFatture when a qualifying row exists there; otherwise both are
    ''' empty strings.
    ''' </summary>
    Private Sub TabContiPD()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "SELECT count(*) FROM ContiPD"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            ' IDRag and IDSRag are plain int columns with no constraint declared here; the seed
            ' row stores 0 in both.
            Query = "create table ContiPD (ID COUNTER primary key, Descrizione text(255), Piva text(255), CODFISC text(255), IBAN text(255), TIPOLOGIA text(255), IDRag int, IDSRag int)"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            ' A row qualifies when at least one of Piva and CF differs from '-'. A row with Piva
            ' '-' and a filled CF still counts.
            Query = "SELECT count(*) FROM DatiFatture WHERE Piva<>'-' OR CF<>'-'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()

            ' Risultato is an Object holding the count, so the comparison with 0 is resolved at
            ' run time. A count of 0 takes the Else branch, which inserts empty Piva and CODFISC.
            If Risultato > 0 Then
                ' The values come from the first row the count above took in. Read is expected to
                ' find a row because that count was positive.
                Query = "SELECT Piva,CF FROM DatiFatture WHERE Piva<>'-' OR CF<>'-'"
                Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
                Lettore = Comando.ExecuteReader()
                Lettore.Read()
                ' Single quotes are doubled before the values go inside the SQL literals, so a
                ' value such as A'B is stored as A'B and does not close the string early.
                Query = "INSERT INTO ContiPD (Descrizione,Piva,CODFISC,IBAN,TIPOLOGIA,IDRag,IDSRag) VALUES ('Cassa','" & Lettore(0).ToString.Replace("'", "''") & "','" & Lettore(1).ToString.Replace("'", "''") & "','','Cassa',0,0)"
                Lettore.Close()
            Else
                Query = "INSERT INTO ContiPD (Descrizione,Piva,CODFISC,IBAN,TIPOLOGIA,IDRag,IDSRag) VALUES ('Cassa','','','','Cassa',0,0)"
            End If
            ' Both branches leave their INSERT in Query, so a single command runs whichever branch
            ' was taken. The reader opened in the Then branch is closed before it runs.
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates PartitaDoppia, left empty, when count(*) on it throws. Its columns are an int
    ''' IDContoPD, texts for Descrizione, Movimento, Modalita and Provenienza, Double Imponibile and
    ''' IVA, a DataReg date, an int IDProvenienza and a Memo Nota.
    ''' </summary>
    Private Sub TabParitiaDoppia()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "SELECT count(*) FROM PartitaDoppia"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Query = "create table PartitaDoppia (ID COUNTER primary key, IDContoPD int, Descrizione text(255), Movimento text(255), Modalita text(255), Imponibile Double, IVA Double, DataReg Date, Provenienza text(255), IDProvenienza int, Nota Memo)"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the TORVALIOOpzioni and TORVALIOPermessi tables exist, along with a set of named
    ''' option rows. All blocks share one connection and reopen it when it is closed. An exception
    ''' raised inside any Catch leaves the Sub, so the blocks after it are skipped on that call.
    ''' </summary>
    Private Sub TORVALIOOpzioni()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' First block: when TORVALIOOpzioni cannot be counted, the Catch creates it and
            ' inserts the AvvisoCompleanni and AutoSaveDB rows.
            Query = "SELECT count(*) FROM TORVALIOOpzioni"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            ' The columns are generic (three text states, two ints, two Doubles, three dates and a
            ' Memo), and each option is one row that the later blocks look up by its Descrizione.
            Query = "create table TORVALIOOpzioni (ID COUNTER primary key, Descrizione text(255), Stato1 text(255), Stato2 text(255), Stato3 text(255), Valore1 int, Valore2 int, Valore3 Double, Valore4 Double, Data1 Date , Data2 Date , Data3 Date , Note1 MEMO)"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            ' Every option row is filled the same way. Stato1 carries the setting, Valore3 and
            ' Valore4 are passed as the text '0' into Double columns, and Note1 is a single space.
            ' All three dates are today's date turned to text by ToString, so their format follows
            ' the current culture and includes a midnight time.
            Query = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('AvvisoCompleanni','SI','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            Query = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('AutoSaveDB','Giorno','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try


        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' Second block, run whether or not the first one created anything: creates
            ' TORVALIOPermessi with the same columns when it is missing and inserts one
            ' GeneraBollettini row whose Stato1 is 'Free'.
            Query = "SELECT count(*) FROM TORVALIOPermessi"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Query = "create table TORVALIOPermessi (ID COUNTER primary key, Descrizione text(255), Stato1 text(255), Stato2 text(255), Stato3 text(255), Valore1 int, Valore2 int, Valore3 Double, Valore4 Double, Data1 Date , Data2 Date , Data3 Date , Note1 MEMO)"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            Query = "INSERT INTO TORVALIOPermessi (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('GeneraBollettini','Free','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try

        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' Row probes work differently from table probes. When no row has this Descrizione,
            ' Read returns False and reading Lettore(0) throws, which sends control to the Catch
            ' to insert the row. A table just made by the first block holds only two rows, so on
            ' that call this block and the three after it add four more, six in total.
            Query = "SELECT * FROM TORVALIOOpzioni WHERE Descrizione='AutoCodIntEst'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception

            ' When the throw came from Lettore(0), the connection is still open, so Open is
            ' skipped and the insert runs on the same connection.
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('AutoCodIntEst','SI','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' The insert runs only after this probe fails, so an existing PrecedenzaListini row,
            ' even one holding other values, is left untouched.
            Query = "SELECT * FROM TORVALIOOpzioni WHERE Descrizione='PrecedenzaListini'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('PrecedenzaListini','SI','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' MarchioCE is probed the same way and, when absent, seeded with Stato1 'SI'.
            Query = "SELECT * FROM TORVALIOOpzioni WHERE Descrizione='MarchioCE'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('MarchioCE','SI','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()


            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            ' Audio is the last option checked; an exception raised in its Catch goes to the
            ' caller, with no later block left to skip.
            Query = "SELECT * FROM TORVALIOOpzioni WHERE Descrizione='Audio'"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If

        Catch ex As Exception


            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('Audio','SI','','',0,0,'0','0','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "','" & System.DateTime.Today.Date.ToString() & "',' ')"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds a MultiBC text column to Merce and to Table20, copying Campo1 into the first and
    ''' CampoA3 into the second. Only Merce.MultiBC is probed, so Table20 is changed only in the
    ''' pass that changes Merce. When Merce already has the column, Table20 is left as it is.
    ''' </summary>
    Private Sub TabMerceMultiBarCode()
        Dim Connessione As System.Data.OleDb.OleDbConnection
        Connessione = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim Lettore As System.Data.OleDb.OleDbDataReader
            Dim Risultato As Object
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter
            Query = "SELECT count(MultiBC) FROM Merce"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            Risultato = Lettore(0)
            Lettore.Close()
            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        Catch ex As Exception
            Dim Query As String
            Dim Comando As System.Data.OleDb.OleDbCommand
            Dim DAComando As System.Data.OleDb.OleDbDataAdapter

            If Connessione.State = ConnectionState.Closed Then
                Connessione.Open()
            End If

            ' The empty-string default covers rows inserted later without a MultiBC value;
            ' existing rows get their Campo1 copied in by the next statement.
            Query = "alter table Merce add column MultiBC text(255) DEFAULT ''"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            Query = "UPDATE Merce SET MultiBC=Campo1"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            ' If this ALTER throws, the exception leaves the Sub after Merce has already been
            ' changed. The next call's probe on Merce then succeeds, so Table20 is not tried
            ' again.
            Query = "alter table Table20 add column MultiBC text(255) DEFAULT ''"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            DAComando = Comando.ExecuteScalar()

            Query = "UPDATE Table20 SET MultiBC=CampoA3"
            Comando = New System.Data.OleDb.OleDbCommand(Query, Connessione)
            Comando.ExecuteScalar()

            If Connessione.State = ConnectionState.Open Then
                Connessione.Close()
            End If
        End Try
    End Sub

End Class
