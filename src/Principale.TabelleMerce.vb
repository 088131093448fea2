Imports System.Data.OleDb
Imports System.Web
Imports System.IO
Imports IMAPI_CDBurner
Imports Microsoft.Office.Interop.Excel

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes every Anagrafica row have a non-null RagioneSociale. It compares the total row count
    ''' with the count of rows whose RagioneSociale matches a pattern, and only runs the update when
    ''' the two counts differ.
    ''' </summary>
    Private Sub FixDB()
        Dim dbP As String = TextBox5.Text
        ' The connection string is built by appending the raw path from TextBox5 to a Jet 4.0
        ' provider string. Every method in this class builds its own connection this way and
        ' shares no connection with the others.
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Try
            ' State 0 is ConnectionState.Closed and 1 is Open. A newly built connection is always
            ' closed, so this check always leads to Open.
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim dbRD As OleDbDataReader
            Dim dbRD1 As OleDbDataReader
            Dim sValue As Object
            Dim daAI As OleDbDataAdapter
            ' count(*) always yields exactly one row, even for an empty table, so the Read and
            ' Item(0) that follow succeed whenever the table exists.
            Dim sSQL As String = "SELECT count(*) FROM Anagrafica"
            Dim sSQL1 As String
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            dbRD = dbCom1.ExecuteReader
            dbRD.Read()
            Dim sValue1 As Object = dbRD.Item(0)
            dbRD.Close()
            ' Through OLE DB, Jet uses ANSI wildcards, so '%%' matches any non-null text,
            ' including the empty string. Rows whose RagioneSociale is NULL are the only ones left
            ' out of this count.
            sSQL = "SELECT count(*) FROM Anagrafica WHERE RagioneSociale LIKE '%%'"
            dbCom = New OleDbCommand(sSQL, dbConn)
            dbRD1 = dbCom.ExecuteReader
            dbRD1.Read()
            Dim sValue2 As Object = dbRD1.Item(0)
            dbRD1.Close()
            ' Example: with 10 rows, two of which have a NULL RagioneSociale, sValue1 is 10 and
            ' sValue2 is 8. The counts differ, so the Else branch runs. When no NULLs exist,
            ' nothing is written.
            If sValue1 = sValue2 Then

            Else
                ' Jet's ISNULL returns a Boolean, so the filter picks exactly the NULL rows that
                ' the LIKE count left out. Writing '' makes them match '%%' afterwards, so a
                ' second call finds equal counts and does nothing.
                sSQL = "UPDATE Anagrafica SET RagioneSociale='' WHERE ISNULL(RagioneSociale)=True"
                Dim daCmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
                Dim daRes As OleDbDataAdapter = daCmd.ExecuteScalar
            End If
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds an ATTIVO column to Anagrafica when it is missing and marks every existing customer
    ''' 'SI'.
    ''' </summary>
    Private Sub TabAnagraficaCliAttivi()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            ' Counting a named column fails when that column does not exist, and that failure is
            ' the only thing that sends control to the Catch. When the column exists, the single
            ' count row always reads without error.
            sSQL = "SELECT count(Attivo) FROM Anagrafica"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' Jet column names are case-insensitive, so the ATTIVO added here is the same column
            ' that the Attivo probe looks for on later calls.
            sSQL = "alter table Anagrafica add column ATTIVO text default 'SI'"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            ' This sets 'SI' on every row explicitly instead of relying on the column default to
            ' fill rows that existed before the ALTER.
            sSQL = "UPDATE Anagrafica SET ATTIVO='SI'"
            dbCom = New OleDbCommand(sSQL, dbConn)
            dbCom.ExecuteScalar()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the CoordStamp table, which holds four integer values per code, and seeds it with
    ''' one 'IntestLettera' row.
    ''' </summary>
    Private Sub TabCoordStamp()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            ' Unlike the count probes, this SELECT returns one row per record. If the table exists
            ' but is empty, Read returns False and Item(0) throws, which also sends control to the
            ' Catch, where CREATE TABLE then raises its own error.
            sSQL = "SELECT Val1 FROM CoordStamp"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            sSQL = "create table CoordStamp (ID int primary key, COD text,Val1 int,Val2 int,Val3 int,Val4 int)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            ' Inserts the seed row with ID 0 and Val1 set to 40. The ID column is a plain int
            ' primary key, not a counter, so it must be given explicitly.
            sSQL = "INSERT INTO CoordStamp (ID,COD,Val1,Val2,Val3,Val4) VALUES (0,'IntestLettera',40,0,0,0)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds a CodBol column to three services tables and fills it from each row's Codice.
    ''' </summary>
    Private Sub TabServiziB()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            ' Only Servizi is probed. The Catch assumes ServiziOLD and ServiziCliente lack the
            ' column as well, and stops at the first ALTER that fails.
            sSQL = "SELECT count(CodBol) FROM Servizi"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim daRes1 As OleDbDataAdapter
            Dim dbCom2 As OleDbCommand
            Dim dbCom3 As OleDbCommand
            Dim dbCom4 As OleDbCommand
            Dim dbCom5 As OleDbCommand
            Dim daRes As OleDbDataAdapter

            ' Each table gets its ALTER before its UPDATE, because the UPDATE refers to CodBol and
            ' would fail if run against a table without that column.
            sSQL = "alter table Servizi add column CodBol text(255)"
            dbCom4 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom4.ExecuteScalar
            sSQL = "UPDATE Servizi SET CodBol=Codice"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar

            ' The same add-then-copy pair as above, run for the ServiziOLD table.
            sSQL = "alter table ServiziOLD add column CodBol text(255)"
            dbCom5 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom5.ExecuteScalar
            sSQL = "UPDATE ServiziOLD SET CodBol=Codice"
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom1.ExecuteScalar

            ' The same add-then-copy pair again, run for the ServiziCliente table.
            sSQL = "alter table ServiziCliente add column CodBol text(255)"
            dbCom3 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom3.ExecuteScalar
            sSQL = "UPDATE ServiziCliente SET CodBol=Codice"
            dbCom2 = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom2.ExecuteScalar

            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure an Item folder exists next to the database file, and adds a memo column Immagine
    ''' to Merce.
    ''' </summary>
    Private Sub TabProdottiImmagini()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        ' Example: a path of C:\Gest\Database.mdb gives C:\Gest\Item\. With any other file name,
        ' Replace changes nothing, and the folder name is the full path with Item\ appended
        ' directly to it.
        Dim folder As String = dbP.Replace("Database.mdb", "") + "Item\"
        ' The folder check runs on every call, before the database is touched, and it does not
        ' depend on whether the column probe succeeds.
        If Directory.Exists(folder) = False Then
            Directory.CreateDirectory(folder)
        End If
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(Immagine) FROM Merce"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' Memo is used so the column can hold text longer than the 255-character text columns
            ' used elsewhere.
            sSQL = "alter table Merce add column Immagine memo"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the ContenutoVolantini table the first time, when it is missing.
    ''' </summary>
    Private Sub TabContenutoVolantini()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM ContenutoVolantini"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' Each row holds three product slots, numbered 1 to 3. Each slot has a title, a code,
            ' three text lines riga<slot><line> and a double price prezz<slot>. The row also holds
            ' image and note memos and a Protocollo text column.
            sSQL = "create table ContenutoVolantini (ID counter primary key,CodiceOfferta text(255),Titolo text(255),Titolo1 text(255),Codice1 text(255),riga11 text(255),riga12 text(255),riga13 text(255),prezz1 double,Titolo2 text(255),Codice2 text(255),riga21 text(255),riga22 text(255),riga23 text(255),prezz2 double,Titolo3 text(255),Codice3 text(255),riga31 text(255),riga32 text(255),riga33 text(255),prezz3 double,img memo,noteO memo,Protocollo text(255))"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the VolantiniTot table the first time, when it is missing.
    ''' </summary>
    Private Sub TabVolantiniTot()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM VolantiniTot"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' The column name Validità contains a non-ASCII letter, so any SQL that refers to it
            ' must spell it the same way.
            sSQL = "create table VolantiniTot (ID counter primary key, Protocollo text(255),nome text(255), codice text(255), Titolo text(255), Data1 date, Validità date ,noteO memo)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates DBVolantini, a single-row table keyed by ID 1, and stores the current database path
    ''' from TextBox5 in it.
    ''' </summary>
    Private Sub TabVolantini()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM DBVolantini"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim daRes As OleDbDataAdapter
            Dim daRes1 As OleDbDataAdapter

            sSQL = "create table DBVolantini (ID int primary key, DBV memo)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar

            ' OLE DB command parameters are positional. The '?' is filled from the first parameter
            ' added, and the name @DBV plays no part in the binding.
            sSQL = "INSERT INTO DBVolantini (ID,DBV) VALUES (1,?)"
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            dbCom1.Parameters.AddWithValue("@DBV", TextBox5.Text)
            daRes1 = dbCom1.ExecuteScalar

            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the OfferteVolantini table the first time, when it is missing.
    ''' </summary>
    Private Sub TabOfferteVolantini()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM OfferteVolantini"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            ' The count is converted implicitly to Integer here. Any value or conversion error
            ' would send control to the Catch just like a missing table.
            Dim sValue As Integer = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' The layout matches ContenutoVolantini, with the same three price slots. The image
            ' memo here is named imgO, and there is no Protocollo column.
            sSQL = "create table OfferteVolantini (ID counter primary key,CodiceOfferta text(255),Titolo text(255),Titolo1 text(255),Codice1 text(255),riga11 text(255),riga12 text(255),riga13 text(255),prezz1 double,Titolo2 text(255),Codice2 text(255),riga21 text(255),riga22 text(255),riga23 text(255),prezz2 double,Titolo3 text(255),Codice3 text(255),riga31 text(255),riga32 text(255),riga33 text(255),prezz3 double,imgO memo,noteO memo)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar

            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds a Peso column to Movimenti and changes three quantity columns in different tables to
    ''' double. All of these changes depend on the single probe of Movimenti.Peso.
    ''' </summary>
    Private Sub TabMercePeso()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(Peso) FROM Movimenti"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            ' Here the Catch closes an open connection before reopening it. Both checks together
            ' leave a single open connection for the DDL that follows.
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim dbCom2 As OleDbCommand
            Dim dbCom3 As OleDbCommand
            Dim daRes As OleDbDataAdapter
            Dim daRes1 As OleDbDataAdapter
            Dim daRes2 As OleDbDataAdapter
            Dim daRes3 As OleDbDataAdapter
            sSQL = "alter table Movimenti add column Peso text(255)"
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom1.ExecuteScalar
            ' ALTER TABLE ... ALTER changes the column's type in place. If any of the four
            ' statements fails, the ones after it are skipped.
            sSQL = "alter table Movimenti alter Quantita double"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            sSQL = "alter table Table20 alter CampoN1 double"
            dbCom2 = New OleDbCommand(sSQL, dbConn)
            daRes2 = dbCom2.ExecuteScalar
            sSQL = "alter table StatCli alter Qta double"
            dbCom3 = New OleDbCommand(sSQL, dbConn)
            daRes3 = dbCom3.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Replaces empty strings in Merce.Campo2 and Campo7 with the text '0,00'.
    ''' </summary>
    Private Sub FixMerce()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Dim dbCom As OleDbCommand
        Dim dbCom1 As OleDbCommand
        Dim daRes As OleDbDataAdapter
        Dim daRes1 As OleDbDataAdapter

        ' This method has no Try, so a missing table or column, or a failed open, propagates to
        ' the caller and leaves the connection open.
        If dbConn.State = 0 Then
            dbConn.Open()
        End If

        ' The values are written as text with a comma decimal separator. A NULL does not satisfy
        ' Campo2='', so NULL cells are left unchanged; the same is true for Campo7.
        sSQL = "UPDATE MERCE SET Campo2='0,00' WHERE Campo2=''"
        dbCom = New OleDbCommand(sSQL, dbConn)
        daRes = dbCom.ExecuteScalar
        sSQL = "UPDATE MERCE SET Campo7='0,00' WHERE Campo7=''"
        dbCom1 = New OleDbCommand(sSQL, dbConn)
        daRes1 = dbCom1.ExecuteScalar

        If dbConn.State = 1 Then
            dbConn.Close()
        End If
    End Sub
    ''' <summary>
    ''' Creates the SetPointFidelity table and seeds one row for each of four tiers.
    ''' </summary>
    Private Sub TabModPointFidelity()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM SetPointFidelity"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim dbCom2 As OleDbCommand
            Dim dbCom3 As OleDbCommand
            Dim dbCom4 As OleDbCommand
            Dim daRes As OleDbDataAdapter
            Dim daRes1 As OleDbDataAdapter
            Dim daRes2 As OleDbDataAdapter
            Dim daRes3 As OleDbDataAdapter
            Dim daRes4 As OleDbDataAdapter
            ' ID is a Counter, so the INSERTs below leave it out and Jet assigns the keys.
            sSQL = "create table SetPointFidelity (ID Counter primary key, Tipo text(50), Valore double)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            ' Valore is a double column, and the quoted numbers in these INSERTs are converted to
            ' double by Jet when stored.
            sSQL = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('GOLD','10')"
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom1.ExecuteScalar
            sSQL = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('SILVER','1')"
            dbCom2 = New OleDbCommand(sSQL, dbConn)
            daRes2 = dbCom2.ExecuteScalar
            sSQL = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('IVORY','1')"
            dbCom3 = New OleDbCommand(sSQL, dbConn)
            daRes3 = dbCom3.ExecuteScalar
            sSQL = "INSERT INTO SetPointFidelity (Tipo,Valore) VALUES ('STAR','50')"
            dbCom4 = New OleDbCommand(sSQL, dbConn)
            daRes4 = dbCom4.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the StoricoListaVendite table the first time, when it is missing.
    ''' </summary>
    Private Sub TabStoricoListaVendite()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM StoricoListaVendite"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' Each row records a sales-list line: the list and item IDs, description, integer
            ' quantity, unit price, internal code, CH and IVA text, and the list date.
            sSQL = "create table StoricoListaVendite (ID Counter primary key, IDLista int,IDMerce int, Descrizione text(255), Qta int, PrezzoUnitario double, CodiceInterno text(255),CH text,IVA text,DataLista date)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds the RitirataSINO flag and the Ritirata date to MercePrenotata. The probe checks
    ''' Ritirata, so a table that TabMercePrenotata has just created, which lacks both columns,
    ''' falls into the Catch. If MercePrenotata itself does not exist yet, the first ALTER throws
    ''' out of this method.
    ''' </summary>
    Private Sub TabMercePrenotata2()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(Ritirata) FROM MercePrenotata"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim dbCom2 As OleDbCommand
            Dim daRes As OleDbDataAdapter
            Dim daRes1 As OleDbDataAdapter
            Dim daRes2 As OleDbDataAdapter
            ' RitirataSINO is added first and Ritirata second. If the second ALTER fails, the
            ' probe still finds Ritirata missing on the next call, and the first ALTER is tried
            ' again.
            sSQL = "alter table MercePrenotata add column RitirataSINO VarChar(2) default 'NO'"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            sSQL = "alter table MercePrenotata add column Ritirata date"
            dbCom2 = New OleDbCommand(sSQL, dbConn)
            daRes2 = dbCom2.ExecuteScalar
            ' Every row is set to 'NO' explicitly, so existing reservations do not depend on the
            ' column default.
            sSQL = "UPDATE MercePrenotata SET RitirataSINO='NO'"
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom1.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the MercePrenotata table without the Ritirata columns. Those columns are added
    ''' afterwards by TabMercePrenotata2.
    ''' </summary>
    Private Sub TabMercePrenotata()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(*) FROM MercePrenotata"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim daRes As OleDbDataAdapter
            ' Consegnata is a two-character text flag whose default is 'NO'. IDMerce,
            ' IDMerceOrdinata and IDCliente are plain int columns with no constraint declared
            ' here.
            sSQL = "create table MercePrenotata (ID Counter primary key, IDMerce int, IDMerceOrdinata int, IDCliente int, QtaPrenotata int, Consegnata text(2) default 'NO',Acconto double)"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds the IDMerce and Caricata integer columns to ContenutoOrdinazione and zeroes them on
    ''' every existing row.
    ''' </summary>
    Private Sub TabContOrdinIDMerce()
        Dim dbP As String = TextBox5.Text
        Dim dbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbP + ";Persist Security Info=False")
        Dim sSQL As String
        Try
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            sSQL = "SELECT count(IDMerce) FROM ContenutoOrdinazione"
            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            dr.Read()
            Dim sValue As Object = dr.Item(0)
            dr.Close()
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        Catch ex As Exception
            If dbConn.State = 0 Then
                dbConn.Open()
            End If
            Dim dbCom As OleDbCommand
            Dim dbCom1 As OleDbCommand
            Dim dbCom2 As OleDbCommand
            Dim daRes As OleDbDataAdapter
            Dim daRes1 As OleDbDataAdapter
            Dim daRes2 As OleDbDataAdapter
            ' Both columns are added before the UPDATE, because that single statement sets IDMerce
            ' and Caricata together.
            sSQL = "alter table ContenutoOrdinazione add column IDMerce int"
            dbCom = New OleDbCommand(sSQL, dbConn)
            daRes = dbCom.ExecuteScalar
            sSQL = "alter table ContenutoOrdinazione add column Caricata int"
            dbCom2 = New OleDbCommand(sSQL, dbConn)
            daRes2 = dbCom2.ExecuteScalar
            ' Zero is written for every existing order line, so no row is left with NULL in either
            ' new column.
            sSQL = "UPDATE ContenutoOrdinazione SET IDMerce=0, Caricata=0"
            dbCom1 = New OleDbCommand(sSQL, dbConn)
            daRes1 = dbCom1.ExecuteScalar
            If dbConn.State = 1 Then
                dbConn.Close()
            End If
        End Try
    End Sub


End Class
