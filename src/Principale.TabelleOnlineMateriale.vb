' Brings an existing MySQL database up to the schema the rest of the form uses, with one upgrade
' step per method. Each method builds a connection string from the four connection text boxes,
' opens its own connection and runs a probe query against a table or column. If the probe
' succeeds, nothing changes. If it throws for any reason, the Catch branch creates the missing
' table or column and, for some steps, fills in starting data. The methods share only the database
' and the text boxes, but iTabTab03RF2 only acts on a Table03RF that already exists.
Imports MySql.Data.MySqlClient
Imports System
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives each invoice its own set of four VAT values. When IvaFatture cannot be read, it
    ''' creates OpzioniIva with a single seed row, then IvaFatture, then one IvaFatture row for
    ''' every Fatture row. The fourth value depends on the invoice date compared with the cutoff in
    ''' dataLimite. Only that last fill runs inside the inner Try that drops both tables on failure.
    ''' </summary>
    Private Sub iTabIvaFatture()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        ' Rebuilt from the text boxes on every call, so edits to them take effect on the next
        ' step; the connect timeout is 30 seconds.
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim i As Integer
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            ' Only whether this query throws matters; the count itself decides nothing.
            cmdtext = "SELECT count(*) FROM IvaFatture"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            ' In the Catch, conn is normally still open from the probe and is reused; it is
            ' reopened only when the failure came before the connection opened.
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' OpzioniIva is created and seeded before IvaFatture and outside the inner Try, so an
            ' error in these three statements leaves the method without dropping anything.
            cmdtext = "create table OpzioniIva (ID int primary key,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim cmd3 As New MySqlCommand(cmdtext, conn)
            Dim result3 As MySqlDataAdapter = cmd3.ExecuteScalar

            cmdtext = "INSERT INTO OpzioniIva (ID,IVA1,IVA2,IVA3,IVA4) VALUES (0,0,4,10,21)"
            Dim cmd4 As New MySqlCommand(cmdtext, conn)
            Dim result4 As MySqlDataAdapter = cmd4.ExecuteScalar

            cmdtext = "create table IvaFatture (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar

            Dim cnt2 As Object
            cmdtext = "SELECT count(*) FROM Fatture"
            Dim cmd0 As New MySqlCommand(cmdtext, conn)
            Dim reader1 As MySqlDataReader = cmd0.ExecuteReader()
            reader1.Read()
            cnt2 = reader1.Item(0)
            reader1.Close()
            ' cnt2 is compared late-bound as an Object. With zero invoices, both new tables stay
            ' in place and IvaFatture stays empty.
            If cnt2 > 0 Then
                Dim corrispond As Date
                Dim dataLimite As Object
                cmdtext = "SELECT ID,Giorno,Mese,Anno FROM Fatture"
                Dim cmd1 As New MySqlCommand(cmdtext, conn)
                Dim reader2 As MySqlDataReader = cmd1.ExecuteReader()
                ' reader2 keeps conn busy until it is closed, and a MySQL connection allows only
                ' one open reader, so the inserts go through this second connection built from the
                ' same string.
                Dim conn2 As New MySqlConnection(mioDBInfo)
              Try
                conn2.Open()
                ' The loop runs exactly cnt2 times, using the count taken before the reader
                ' opened, and calls Read once per pass without checking its result.
                For i = 0 To cnt2 - 1
                    reader2.Read()
                    ' Giorno, Mese and Anno build the Date whatever the current culture.
                    corrispond = New Date(CInt(reader2.Item(3)), CInt(reader2.Item(2)), CInt(reader2.Item(1)))
                    dataLimite = New Date(2011, 9, 17)
                    ' The test is strictly less-than. An invoice dated the day before the cutoff
                    ' gets 20 as its fourth value, and one dated on the cutoff day itself gets 21.
                    If corrispond < dataLimite Then
                        cmdtext = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@idFattura,0,4,10,20)"
                    Else
                        cmdtext = "INSERT INTO IvaFatture (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@idFattura,0,4,10,21)"
                    End If
                    Dim cmd5 As New MySqlCommand(cmdtext, conn2)
                    ' Each IvaFatture row is tied to its invoice through the Fatture ID, passed as
                    ' a parameter rather than pasted into the SQL.
                    cmd5.Parameters.AddWithValue("@idFattura", reader2.Item(0))
                    Dim result5 As MySqlDataAdapter = cmd5.ExecuteScalar
                Next
              Catch
                ' A fill that stops partway drops both new tables, so the next start runs this
                ' branch again.
                reader2.Close()
                Dim cmdDrop As New MySqlCommand("drop table IvaFatture, OpzioniIva", conn)
                cmdDrop.ExecuteNonQuery()
                ' Rethrows the original error to the caller. The inner Finally and the outer
                ' Finally still run, closing conn2 and conn.
                Throw
              Finally
                conn2.Close()
                ' Runs on success and after the rethrow; closing reader2 again after the Catch
                ' already closed it is harmless.
                reader2.Close()
              End Try
            End If


            ' Closing here on success leaves the outer Finally nothing to do. On an error, the
            ' Finally is what closes conn.
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks for the IVAconsigliata column by counting it in Materiale. If that fails, it adds the
    ''' column as text, and existing rows get NULL there.
    ''' </summary>
    Private Sub iTabMaterialeIVAconsigliata()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(IVAconsigliata) FROM Materiale"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            ' The early close lets the Catch start from a known state. A failure in the Catch
            ' itself escapes with conn possibly left open, since this method has no Finally.
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            cmdtext = "alter table Materiale add column IVAconsigliata text"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the StatCli table when counting its rows fails. Each row holds a client, an item
    ''' with barcode, description, price and quantity, the date and time, and the employee.
    ''' </summary>
    Private Sub iTabStatCli()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(*) FROM StatCli"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Prices use double(19,4), so four decimal places are kept.
            cmdtext = "create table StatCli (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDCliente int,CodBar VARCHAR(255), Descrizione VARCHAR(255), Prezzo double(19,4), Data Date, Ora Time, Qta int, CH text, PAG text, IDMerce int, NomeCli VARCHAR(255), IDDipendente int, NomeDip VARCHAR(255))"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only TabCodaStampaCodBar is probed, but the Catch creates two tables. Running them in this
    ''' order means the second create runs only if the first succeeds.
    ''' </summary>
    Private Sub iTabCodaStampaCodBar()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(*) FROM TabCodaStampaCodBar"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Both tables share the first six columns; only TabCodaStampaCodBar adds Pagina, Riga
            ' and Colonna, and prices keep two decimals.
            cmdtext = "create table TabCodaCaricoCodBar (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODBAR VARCHAR(255), Modello VARCHAR(255), Colore VARCHAR(255), Prezzo double(19,2), Linea VARCHAR(255))"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar
            cmdtext = "create table TabCodaStampaCodBar (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODBAR VARCHAR(255), Modello VARCHAR(255), Colore VARCHAR(255), Prezzo double(19,2), Linea VARCHAR(255),Pagina int, Riga int, Colonna int)"
            Dim cmd3 As New MySqlCommand(cmdtext, conn)
            Dim result3 As MySqlDataAdapter = cmd3.ExecuteScalar
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Before adding the MerceDistinct column to Materiale, it reduces the table to one row per
    ''' Merce value by keeping the row with the highest ID. Then it adds the column, which is left
    ''' NULL in every row.
    ''' </summary>
    Private Sub iTabMaterialeDistinct()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(MerceDistinct) FROM Materiale"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            Dim cmd0 As MySqlCommand
            Dim Reader0 As MySqlDataReader
            Dim res0 As Object
            ' A table with no Merce skips the cleanup.
            cmdtext = "SELECT count(Merce) FROM Materiale"
            ' This runs on conn as the probe left it, without the open check used elsewhere.
            cmd0 = New MySqlCommand(cmdtext, conn)
            Reader0 = cmd0.ExecuteReader()
            Reader0.Read()
            res0 = Reader0.Item(0)
            Reader0.Close()
            ' res0 is compared late-bound, so the count returned as an Object is converted for the
            ' comparison.
            If res0 > 0 Then
                Dim cmd2 As MySqlCommand
                Dim Reader2 As MySqlDataReader
                ' One row for each Merce, with its highest ID, read in full before the deletes.
                ' Each pass deletes every other row that has the same Merce.
                cmdtext = "SELECT Merce,MAX(ID) FROM Materiale GROUP BY Merce"
                cmd2 = New MySqlCommand(cmdtext, conn)
                Reader2 = cmd2.ExecuteReader()
                Dim tabMerce As New DataTable()
                ' Loading the groups into a DataTable lets the reader close before any DELETE
                ' runs, since conn cannot run a command while a reader is open on it.
                tabMerce.Load(Reader2)
                Reader2.Close()
                For Each rowMerce As DataRow In tabMerce.Rows
                    ' For Merce 'A' with IDs 3, 7 and 9, the group row is ('A', 9), so rows 3 and
                    ' 7 are deleted and 9 stays.
                    cmdtext = "DELETE FROM Materiale WHERE Merce=@merce AND ID<>@id"
                    Dim cmd3 As New MySqlCommand(cmdtext, conn)
                    ' Rows whose Merce is NULL form one group, but Merce=NULL is never true in
                    ' SQL, so none of them are deleted.
                    cmd3.Parameters.AddWithValue("@merce", rowMerce(0))
                    cmd3.Parameters.AddWithValue("@id", rowMerce(1))
                    Dim result3 As MySqlDataAdapter = cmd3.ExecuteScalar
                Next
            End If

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

            ' The connection is closed and reopened before the ALTER, so the column is added on a
            ' fresh session.
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "alter table Materiale add column MerceDistinct int"
            Dim cmd1 As New MySqlCommand(cmdtext, conn)
            Dim result1 As MySqlDataAdapter = cmd1.ExecuteScalar

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Handles a Table03RF that lacks the Mod1 column. If the table is empty, it is dropped and
    ''' recreated with Mod1. If it has rows, nothing changes, so the probe fails again on every
    ''' later call.
    ''' </summary>
    Private Sub iTabTab03RF2()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(Mod1) FROM Table03RF"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            ' If Table03RF does not exist at all, this count throws out of the Catch and the
            ' method ends with that error.
            cmdtext = "SELECT count(*) FROM Table03RF"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()
            If res = 0 Then
                cmdtext = "DROP TABLE Table03RF"
                Dim cmd2 As New MySqlCommand(cmdtext, conn)
                Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar
                ' This is the same definition that iTabTab03RF uses, so both paths give the same
                ' columns.
                cmdtext = "create table Table03RF (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODICE VARCHAR(255), CampoA1 VARCHAR(255), Note1 VARCHAR(255),Mod1 int)"
                Dim cmd3 As New MySqlCommand(cmdtext, conn)
                Dim result3 As MySqlDataAdapter = cmd3.ExecuteScalar
            End If
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the TORVALIOOpzioni settings table when it cannot be read, then seeds it with two
    ''' rows keyed by Descrizione: AvvisoCompleanni and AutoSaveDB. The user's answer to a Yes/No
    ''' prompt sets Stato1 of the first row.
    ''' </summary>
    Private Sub iTORVALIOOpzioni()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(*) FROM TORVALIOOpzioni"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "create table TORVALIOOpzioni (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Descrizione VARCHAR(255), Stato1 VARCHAR(255), Stato2 VARCHAR(255), Stato3 VARCHAR(255), Valore1 int, Valore2 int, Valore3 double(19,4), Valore4 double(19,4), Data1 Date , Data2 Date , Data3 Date , Note1 TEXT)"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar


            ' The prompt appears only on the run that creates the table. Answering Yes stores
            ' 'SI', and any other answer stores 'NO'.
            If MsgBox("Vuoi che TORVALIO Ottica, ad ogni suo avvio, ti avvisi dei compleanni dei tuoi clienti?", vbYesNo) = vbYes Then
                ' All three date columns get today's date as text, written as year-month-day.
                cmdtext = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('AvvisoCompleanni','SI','','',0,0,'0','0','" + Date.Today.Date.ToString("yyyy-MM-dd") + "','" + Date.Today.Date.ToString("yyyy-MM-dd") + "','" + Date.Today.Date.ToString("yyyy-MM-dd") + "',' ')"
            Else
                cmdtext = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('AvvisoCompleanni','NO','','',0,0,'0','0','" + Date.Today.Date.ToString("yyyy-MM-dd") + "','" + Date.Today.Date.ToString("yyyy-MM-dd") + "','" + Date.Today.Date.ToString("yyyy-MM-dd") + "',' ')"
            End If
            Dim cmd3 As New MySqlCommand(cmdtext, conn)
            Dim result3 As MySqlDataAdapter = cmd3.ExecuteScalar

            ' AutoSaveDB always starts with Stato1 set to 'Giorno'. Valore3 and Valore4 are given
            ' as the text '0', which MySQL converts for the double columns.
            cmdtext = "INSERT INTO TORVALIOOpzioni (Descrizione,Stato1,Stato2,Stato3,Valore1,Valore2,Valore3,Valore4,Data1,Data2,Data3,Note1) VALUES ('AutoSaveDB','" + "Giorno" + "','','',0,0,'0','0','" + Date.Today.Date.ToString("yyyy-MM-dd") + "','" + Date.Today.Date.ToString("yyyy-MM-dd") + "','" + Date.Today.Date.ToString("yyyy-MM-dd") + "',' ')"
            Dim cmd4 As New MySqlCommand(cmdtext, conn)
            Dim result4 As MySqlDataAdapter = cmd4.ExecuteScalar

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds the Clan column to Table19 when counting it fails, and seeds it from the existing Note1
    ''' values.
    ''' </summary>
    Private Sub iTab19Client()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(Clan) FROM Table19"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "alter table Table19 add column Clan TEXT"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar

            ' With no WHERE clause, every row gets Clan equal to its own Note1, and Note1 is left
            ' unchanged.
            cmdtext = "UPDATE Table19 SET Clan=Note1"
            Dim cmd3 As New MySqlCommand(cmdtext, conn)
            Dim result3 As MySqlDataAdapter = cmd3.ExecuteScalar

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates Table03RF, including Mod1, when counting its rows fails. A table made here already
    ''' passes the Mod1 probe in iTabTab03RF2.
    ''' </summary>
    Private Sub iTabTab03RF()
        Dim cmdtext As String
        Dim cmd As MySqlCommand
        Dim Reader As MySqlDataReader
        Dim mioDBInfo As String = "Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;"
        Dim conn As New MySqlConnection(mioDBInfo)
        Dim res As Object
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmdtext = "SELECT count(*) FROM Table03RF"
            cmd = New MySqlCommand(cmdtext, conn)
            Reader = cmd.ExecuteReader()
            Reader.Read()
            res = Reader.Item(0)
            Reader.Close()

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        Catch ex As Exception

            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            cmdtext = "create table Table03RF (ID INTEGER NOT NULL AUTO_INCREMENT primary key, CODICE VARCHAR(255), CampoA1 VARCHAR(255), Note1 VARCHAR(255),Mod1 int)"
            Dim cmd2 As New MySqlCommand(cmdtext, conn)
            Dim result2 As MySqlDataAdapter = cmd2.ExecuteScalar

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

End Class
