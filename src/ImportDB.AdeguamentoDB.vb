' Brings an existing MySQL database up to the schema the program expects, one table or column at a
' time. Adegua2 runs the upgrade steps in a fixed order. Each step opens its own connection from
' the address, database, user and password typed into Principale's text boxes. In this file, each
' step probes with a SELECT count on a table or column and takes a thrown exception to mean it is
' missing; its Catch block then creates the table or adds the columns. Steps share only the
' database itself, so a step that alters a table must run after the step that creates it.
Imports MySql.Data.MySqlClient
Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient.MySqlCommand
Imports MySql.Data.MySqlClient.MySqlDataReader


Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has no exception handling, so an error that escapes a step's Catch block reaches Adegua2's
    ''' caller and skips every later step. For the steps in this file, a probe that succeeds changes
    ''' nothing, so running Adegua2 again on an upgraded database only repeats the probes.
    ''' </summary>
    Private Sub Adegua2()
        i2TabFidelity()
        i2TabFatture()
        i2TabReteOnLine()
        i2TabRicFisc()
        i2TabAGG()
        i2TabAllarme()
        i2TabNumeroV()
        i2TabOrdinazioni()
        i2TabFornitori()
        i2TabFattureR()
        i2TabFattureR2()
        i2TabFattureR3()
        i2TabFattPrez3()
        i2TabTab03RF()
        i2TabTab03RF2()
        i2TabIvaFatture()
        i2TabIvaFattureR()
        i2TabIvaRicFisc()
        i2TabIvaOrdinazioni()
        i2TabIvaPreventivi()
        i2Tab19ModuloMOD2()
        iTabRinnovo()
        i2TabStatCli()
        i2TabFatturaIvaPerCassa()
        i2TabFornitori()
        i2TabCodaStampaCodBar()
        i2TabMaterialeDistinct()
        i2TabMaterialeIVAconsigliata()
        i2TabAGGxAGG()
        iTabOrdinazioniconsegna()
        iTabMerceOrdinata()
        iTabCountOrdinIDMerce()
        ' Must stay ahead of iTabMercePrenotata2, whose ALTER and UPDATE statements need the
        ' MercePrenotata table that this step creates.
        iTabMercePrenotata()
        iTabMercePrenotata2()
        iTabStoricoListaVendite()
        i2TabModPointFidelity()

    End Sub

    Private Sub iTabOrdinazioniconsegna()

        ' The connection string is rebuilt from Principale's text boxes on every call and nothing
        ' is cached. Connect Timeout=30 gives Open 30 seconds before it throws, and that exception
        ' also sends control to the Catch block.
        Dim cn As New MySqlConnection("Data Source=" & _
                       Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                       Principale.TextBoxiDatabase.Text & ";User=" & _
                       Principale.TextBoxiUser.Text & ";Password=" & _
                       Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta

            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Only whether this query throws decides the branch. The count itself, even zero for
            ' an empty table or an all-NULL column, does not. An unknown column or a missing
            ' Ordinazioni table both lead to the ALTER below.
            sSQL = "SELECT count(Consegnata) FROM Ordinazioni"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            ' The connection is closed here only on the success path. When the probe throws,
            ' control skips this line with the connection still open.
            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            ' If the probe failed after Open, the connection is still open, so this check avoids a
            ' second Open, which throws on an open connection. If Open itself failed, it is tried
            ' once more, and a second failure leaves the method through Finally.
            If cn.State = ConnectionState.Closed Then cn.Open()
            sSQL = "alter table Ordinazioni add column Consegnata int"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            ' ExecuteScalar is used only to run the statement. An ALTER yields no value, and the
            ' variable is never read.
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()
            ' The new int column has no default, so rows that existed before the upgrade hold
            ' NULL. This UPDATE sets every row to 0, so an order saved before the upgrade reads
            ' Consegnata=0 afterwards.
            sSQL = "UPDATE Ordinazioni SET Consegnata=0"
            Dim cmd2 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd10 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd2.ExecuteScalar()
            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            ' Runs on every path, including when a statement inside the Catch block throws, so the
            ' connection is always released.
            cn.Dispose()
        End Try

    End Sub

    Private Sub iTabRinnovo()

        Dim cn As New MySqlConnection("Data Source=" & _
                           Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                           Principale.TextBoxiDatabase.Text & ";User=" & _
                           Principale.TextBoxiUser.Text & ";Password=" & _
                           Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta

            If cn.State = ConnectionState.Closed Then cn.Open()

            ' count(*) checks only that Statistica exists, not its columns. An existing Statistica
            ' with a different layout is left as it is.
            sSQL = "SELECT count(*) FROM Statistica"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' ID is filled by AUTO_INCREMENT, so inserts can leave it out. The three value columns
            ' are unbounded text with no default.
            sSQL = "create table Statistica (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Valore1 text, Valore2 text, Valore3 text)"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub i2TabModPointFidelity()

        Dim cn As New MySqlConnection("Data Source=" & _
                           Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                           Principale.TextBoxiDatabase.Text & ";User=" & _
                           Principale.TextBoxiUser.Text & ";Password=" & _
                           Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta
            If cn.State = ConnectionState.Closed Then cn.Open()

            ' The probe works like the others: a missing SetPointFidelity table throws and leads
            ' to the CREATE below, while an empty one counts as present.
            sSQL = "SELECT count(*) FROM SetPointFidelity"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' double(19,4) keeps 4 digits after the point out of 19 in all, so a stored 1.23456
            ' reads back as 1.2346.
            sSQL = "create table SetPointFidelity (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Tipo VARCHAR(50), Valore double(19,4))"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()
            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub iTabStoricoListaVendite()

        Dim cn As New MySqlConnection("Data Source=" & _
                           Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                           Principale.TextBoxiDatabase.Text & ";User=" & _
                           Principale.TextBoxiUser.Text & ";Password=" & _
                           Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta
            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Succeeds for an existing StoricoListaVendite table whatever its columns, so only a
            ' missing table reaches the CREATE.
            sSQL = "SELECT count(*) FROM StoricoListaVendite"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' No column other than ID has a default, so each insert must set the fields it needs
            ' or they stay NULL. DataLista is a date column, so it holds no time of day.
            sSQL = "create table StoricoListaVendite (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDLista int,IDMerce int, Descrizione text(255), Qta int, PrezzoUnitario double, CodiceInterno text(255),CH text,IVA text,DataLista date)"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()
            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub iTabMercePrenotata2()

        Dim cn As New MySqlConnection("Data Source=" & _
                       Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                       Principale.TextBoxiDatabase.Text & ";User=" & _
                       Principale.TextBoxiUser.Text & ";Password=" & _
                       Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta

            If cn.State = ConnectionState.Closed Then cn.Open()

            ' The probe looks only at Ritirata, while both RitirataSINO and Ritirata are added
            ' below. If only RitirataSINO exists, its ALTER is skipped and Ritirata is added.
            sSQL = "SELECT count(Ritirata) FROM MercePrenotata"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' The ALTER is prepared here but runs only if the nested probe below shows that
            ' RitirataSINO is missing.
            sSQL = "alter table MercePrenotata add column RitirataSINO text default 'NO'"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter
            Dim SINOPresente As Boolean = True
            ' The nested Try keeps the expected failure of this second probe from escaping the
            ' outer Catch block, so the remaining statements still run.
            Try
                ' Runs on the connection already open in this Catch block. Its count value is
                ' ignored, just like the outer probe's.
                Dim cmdProva As New MySql.Data.MySqlClient.MySqlCommand("SELECT count(RitirataSINO) FROM MercePrenotata", cn)
                cmdProva.ExecuteScalar()
            Catch exSINO As Exception
                SINOPresente = False
            End Try
            If Not SINOPresente Then
                rd1 = cmd.ExecuteScalar()
            End If

            ' Added without its own probe. This point is reached only because the outer probe on
            ' Ritirata failed, which normally means this column is absent.
            sSQL = "alter table MercePrenotata add column Ritirata date"
            Dim cmd3 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd3 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd3.ExecuteScalar()

            ' Runs whether RitirataSINO was just added or already existed. Every row therefore
            ' ends up 'NO', including rows that held another value before this step.
            sSQL = "UPDATE MercePrenotata SET RitirataSINO='NO'"
            Dim cmd2 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd10 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd2.ExecuteScalar()
            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub iTabMercePrenotata()

        Dim cn As New MySqlConnection("Data Source=" & _
                                  Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                                  Principale.TextBoxiDatabase.Text & ";User=" & _
                                  Principale.TextBoxiUser.Text & ";Password=" & _
                                  Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta

            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Only a missing MercePrenotata table leads to the CREATE. An existing one, even
            ' empty, is left as it is.
            sSQL = "SELECT count(*) FROM MercePrenotata"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception

            If cn.State = ConnectionState.Closed Then cn.Open()
            ' Rows inserted without Consegnata get 'NO', and the VARCHAR(2) column holds at most
            ' two characters. ID is auto-incremented, and Acconto has no default.
            sSQL = "create table MercePrenotata (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDMerce int, IDMerceOrdinata int, IDCliente int, QtaPrenotata int, Consegnata VARCHAR(2) default 'NO',Acconto double)"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub iTabCountOrdinIDMerce()

        Dim cn As New MySqlConnection("Data Source=" & _
                       Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                       Principale.TextBoxiDatabase.Text & ";User=" & _
                       Principale.TextBoxiUser.Text & ";Password=" & _
                       Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta

            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Probes only IDMerce, although the repair below also adds Caricata. Whether Caricata
            ' exists plays no part in the branch.
            sSQL = "SELECT count(IDMerce) FROM ContenutoOrdinazione"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' Adds IDMerce with no default, so existing rows hold NULL until the UPDATE below.
            sSQL = "alter table ContenutoOrdinazione add column IDMerce int"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()


            ' If Caricata already exists, this ALTER throws. The exception leaves the method
            ' through Finally before the UPDATE runs, with IDMerce already added.
            sSQL = "alter table ContenutoOrdinazione add column Caricata int"
            Dim cmd2 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd3 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd2.ExecuteScalar()

            ' Neither new column has a default, so every existing row is set to IDMerce=0 and
            ' Caricata=0. An order line saved before the upgrade reads 0 in both afterwards.
            sSQL = "UPDATE ContenutoOrdinazione SET IDMerce=0, Caricata=0"
            Dim cmd3 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd10 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd3.ExecuteScalar()
            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub iTabMerceOrdinata()

        Dim cn As New MySqlConnection("Data Source=" & _
                  Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                  Principale.TextBoxiDatabase.Text & ";User=" & _
                  Principale.TextBoxiUser.Text & ";Password=" & _
                  Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta

            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Only a missing MerceOrdinata table reaches the CREATE, and an empty one counts as
            ' present.
            sSQL = "SELECT count(*) FROM MerceOrdinata"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception

            If cn.State = ConnectionState.Closed Then cn.Open()
            ' IDPrenotazione defaults to 0 and Consegnata to 'NO', so inserts can leave them out.
            ' The three Date columns and the other int columns have no default and stay NULL
            ' unless set.
            sSQL = "create table MerceOrdinata (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDOrdinazione int, IDPrenotazione int default 0, DataOrdinazione Date, DataConsegna Date, DataPrevista Date, IDMerce int, Qta int, Consegnata VARCHAR(2) default 'NO')"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub i2TabFattureMarchioCE()

        Dim cn As New MySqlConnection("Data Source=" & _
                           Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                           Principale.TextBoxiDatabase.Text & ";User=" & _
                           Principale.TextBoxiUser.Text & ";Password=" & _
                           Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta
            If cn.State = ConnectionState.Closed Then cn.Open()

            ' The probe fails when the MarchioCE column or the Fatture table is missing. Either
            ' way the repair is the single ALTER below.
            sSQL = "SELECT count(MarchioCE) FROM Fatture"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' MySQL gives existing rows the column default when a column with a DEFAULT is added,
            ' so every Fatture row reads 'NO' afterwards without a separate UPDATE.
            sSQL = "alter table Fatture add column MarchioCE VARCHAR(255) DEFAULT 'NO'"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub i2TabPermessoListini()

        Dim cn As New MySqlConnection("Data Source=" & _
                          Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                          Principale.TextBoxiDatabase.Text & ";User=" & _
                          Principale.TextBoxiUser.Text & ";Password=" & _
                          Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta
            If cn.State = ConnectionState.Closed Then cn.Open()
            ' A missing PermessoListini table leads to the CREATE and the DatiSoftware read. An
            ' existing one, even empty, skips both.
            sSQL = "SELECT count(*) FROM PermessoListini"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception

            Dim conta
            Dim strInstall As Date
            If cn.State = ConnectionState.Closed Then cn.Open()
            ' ID is a plain primary key with no AUTO_INCREMENT, so every insert must supply a
            ' distinct ID. PassList holds at most 10 characters.
            sSQL = "create table PermessoListini (ID int primary key, PassList VARCHAR(10))"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            ' Runs after the CREATE. If DatiSoftware is missing, this throws out of the Catch
            ' block with PermessoListini already created, so the next run finds that table and
            ' skips this block entirely.
            sSQL = "SELECT count(*) FROM DatiSoftware"
            Dim cmd2 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd2 As MySql.Data.MySqlClient.MySqlDataReader = cmd2.ExecuteReader()
            rd2.Read()
            conta = rd2.Item(0)
            rd2.Close()
            ' Starts as today's date and is replaced by DataInstall only when DatiSoftware has at
            ' least one row. With zero rows, oggi stays today.
            Dim oggi = Date.Today
            If conta > 0 Then
                sSQL = "SELECT DataInstall FROM DatiSoftware WHERE ID=0"
                Dim cmd3 As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
                Dim rd3 As MySql.Data.MySqlClient.MySqlDataReader = cmd3.ExecuteReader()

                ' The result of Read is not checked. If DatiSoftware has rows but none with ID=0,
                ' Item(0) throws. A NULL DataInstall also throws when converted to Date.
                rd3.Read()
                strInstall = rd3.Item(0)
                rd3.Close()
                oggi = strInstall
            End If
            Dim dataLimExp As Date
            dataLimExp = "20/03/2013"
            If oggi > dataLimExp Then

            End If


            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub i2TabAGGxListini()

        Dim cn As New MySqlConnection("Data Source=" & _
                          Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                          Principale.TextBoxiDatabase.Text & ";User=" & _
                          Principale.TextBoxiUser.Text & ";Password=" & _
                          Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta
            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Only the existence of ListiniV matters. The count, zero for a new empty table, is
            ' ignored.
            sSQL = "SELECT count(*) FROM ListiniV"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' ID has no AUTO_INCREMENT and no rows are inserted here, so ListiniV starts empty and
            ' each insert must supply its own ID.
            sSQL = "create table ListiniV (ID int primary key, Numero int)"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub i2TabAGGxAGG()

        Dim cn As New MySqlConnection("Data Source=" & _
                        Principale.TextBoxiIndirizzo.Text & ";Database=" & _
                        Principale.TextBoxiDatabase.Text & ";User=" & _
                        Principale.TextBoxiUser.Text & ";Password=" & _
                        Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim sSQL As String

        Try
            Dim conta
            If cn.State = ConnectionState.Closed Then cn.Open()

            ' Only a missing AggiornamentiV table reaches the CREATE. An empty existing table
            ' counts as present.
            sSQL = "SELECT count(*) FROM AggiornamentiV"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            rd1.Read()
            conta = rd1.Item(0)
            rd1.Close()

            If cn.State = ConnectionState.Open Then cn.Close()

        Catch ex As Exception


            If cn.State = ConnectionState.Closed Then cn.Open()
            ' Same layout as ListiniV: a caller-supplied int ID and one Numero column. The table
            ' is created empty and nothing here seeds it.
            sSQL = "create table AggiornamentiV (ID int primary key, Numero int)"
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cn)
            Dim rd1 As MySql.Data.MySqlClient.MySqlDataAdapter = cmd.ExecuteScalar()

            If cn.State = ConnectionState.Open Then cn.Close()

        Finally
            cn.Dispose()
        End Try

    End Sub

End Class
