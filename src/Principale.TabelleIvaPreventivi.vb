' Each routine checks the Jet database whose file path is in TextBox5.Text and brings its schema
' up to date by adding a missing table, column or row. Most routines use the same pattern: they
' run a query that names the table or column, and if that query throws any exception they treat
' the object as missing. The Catch block then creates the object and, where needed, fills it for
' rows that already exist. Every routine opens and closes its own connection, so the routines
' share no state beyond TextBox5.Text. Each one that alters or fills from a parent table, such as
' Materiale, Ordinazioni, Fatture or Preventivi, needs that table to exist already.
Imports System
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Xml.XPath
Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the MerceOrdinata table when it is missing and leaves an existing one unchanged.
    ''' </summary>
    Private Sub TabMerceOrdinata()
        ' The connection string is rebuilt from TextBox5.Text on every call, so changing that text
        ' points the routine at another database file.
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' The count itself is never used; the query only tests whether the table exists. The
            ' Catch block runs on any failure, not only on a missing table.
            sSQL = "SELECT count(*) FROM MerceOrdinata"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' The column defaults mean that inserts which leave out IDPrenotazione or Consegnata
            ' get 0 and 'NO'.
            sSQL = "create table MerceOrdinata (ID Counter primary key, IDOrdinazione int, IDPrenotazione int default 0, DataOrdinazione Date, DataConsegna Date, DataPrevista Date, IDMerce int, Qta int, Consegnata text(2) default 'NO')"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds the integer column Consegnata to Ordinazioni when it is missing, then sets it to 0 on
    ''' every existing row.
    ''' </summary>
    Private Sub TabOrdinazioniconsegna()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' Counting a named column makes the query fail when that column is absent, so the same
            ' probe works for columns as well as tables.
            sSQL = "SELECT count(Consegnata) FROM Ordinazioni"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "alter table Ordinazioni add column Consegnata int"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            ' ALTER TABLE leaves the new column null on existing rows; this update gives each of
            ' them 0.
            sSQL = "UPDATE Ordinazioni SET Consegnata=0"
            Dim CMDTab2 As New OleDbCommand(sSQL, conTab)
            Dim drTab2 As OleDbDataAdapter = CMDTab2.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates AggiornamentiV with exactly one seed row when the table is missing.
    ''' </summary>
    Private Sub TabAGGxAGG()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(*) FROM AggiornamentiV"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' ID is a plain int rather than Counter, so the insert below must supply the key 1
            ' itself. Running it twice would break the primary key.
            sSQL = "create table AggiornamentiV (ID int primary key, Numero int)"
            Dim CMDTab2 As New OleDbCommand(sSQL, conTab)
            Dim drTab2 As OleDbDataAdapter = CMDTab2.ExecuteScalar
            sSQL = "INSERT INTO AggiornamentiV (ID,Numero) values (1,0)"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' When Materiale has no MerceDistinct column, first removes duplicate Merce rows, keeping only
    ''' the highest ID of each, and then adds the column. Because of this order the cleanup runs
    ''' only once, just before the column appears.
    ''' </summary>
    Private Sub TabMaterialeDistinct()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(MerceDistinct) FROM Materiale"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            ' consS is the number of distinct Merce values and sets how many rows the grouped
            ' query below is read for.
            sSQL = "SELECT count(*) FROM (SELECT Distinct(Merce) FROM Materiale)"
            Dim CMDValue As New OleDbCommand(sSQL, conTab)
            Dim RDRValue As OleDbDataReader
            RDRValue = CMDValue.ExecuteReader
            RDRValue.Read()
            Dim consS = RDRValue(0)
            RDRValue.Close()
            ' If Materiale is empty, the cleanup is skipped and only the column is added.
            If consS > 0 Then
                ' One row for each Merce, with its highest ID.
                sSQL = "SELECT Merce,MAX(ID) FROM Materiale GROUP BY Merce"
                Dim CMDTestd As New OleDbCommand(sSQL, conTab)
                Dim RDRTestd As OleDbDataReader
                RDRTestd = CMDTestd.ExecuteReader
                ' Each pass reads one group and deletes every other row with that Merce. For
                ' example, Merce A with IDs 3, 7 and 9 keeps 9 and loses 3 and 7.
                For i As Integer = 0 To consS - 1
                    RDRTestd.Read()
                    sSQL = "DELETE FROM Materiale WHERE Merce=? AND ID<>?"
                    Dim CMDDelete As New OleDbCommand(sSQL, conTab)
                    CMDDelete.Parameters.AddWithValue("@Merce", RDRTestd(0))
                    CMDDelete.Parameters.AddWithValue("@ID", RDRTestd(1))
                    Dim ADPTestd As OleDbDataAdapter = CMDDelete.ExecuteScalar
                Next
                RDRTestd.Close()
            End If
            ' Closing and reopening the connection here gives the ALTER TABLE a connection that is
            ' open whether or not the cleanup ran.
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "alter table Materiale add column MerceDistinct int"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds the text column IVAconsigliata to Materiale when it is missing. Existing rows keep a
    ''' null value there.
    ''' </summary>
    Private Sub TabMaterialeIVAconsigliata()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(IVAconsigliata) FROM Materiale"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "alter table Materiale add column IVAconsigliata text"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Only the existence of TabCodaStampaCodBar is tested, but the Catch block creates both
    ''' barcode queue tables, the load queue first.
    ''' </summary>
    Private Sub TabCodaStampaCodBar()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(*) FROM TabCodaStampaCodBar"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' The load queue holds the same barcode, model, colour, price and line fields as the
            ' print queue, but not the page, row and column placement fields.
            sSQL = "create table TabCodaCaricoCodBar (ID Counter primary key, CODBAR text(255), Modello text(255), Colore text(255), Prezzo double, Linea text(255))"
            Dim CMDTab1 As New OleDbCommand(sSQL, conTab)
            Dim drTab1 As OleDbDataAdapter = CMDTab1.ExecuteScalar
            ' Pagina, Riga and Colonna hold each label's position on the printed sheet, which only
            ' this print queue stores.
            sSQL = "create table TabCodaStampaCodBar (ID Counter primary key, CODBAR text(255), Modello text(255), Colore text(255), Prezzo double, Linea text(255),Pagina int, Riga int, Colonna int)"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds the integer column IPC to Fatture when it is missing and sets it to 0 on every existing
    ''' invoice.
    ''' </summary>
    Private Sub TabFatturaIvaPerCassa()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(IPC) FROM Fatture"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "alter table Fatture add column IPC int"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            ' Without this update, rows that existed before the ALTER would hold null in IPC
            ' instead of 0.
            sSQL = "UPDATE Fatture SET IPC=0"
            CMDTab = New OleDbCommand(sSQL, conTab)
            CMDTab.ExecuteScalar()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the StatCli table when it is missing.
    ''' </summary>
    Private Sub TabStatCli()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(*) FROM StatCli"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' Client and employee names are stored next to their IDs, so each row keeps the names
            ' as they were when the row was written.
            sSQL = "create table StatCli (ID Counter primary key, IDCliente int,CodBar text(255), Descrizione text(255), Prezzo double, Data Date, Ora Date, Qta int, CH text, PAG text, IDMerce int, NomeCli text(255), IDDipendente int, NomeDip text(255))"
            Dim CMD3 As New OleDbCommand(sSQL, conTab)
            Dim dr1 As OleDbDataAdapter = CMD3.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates Statistica, with three generic text values per row, when the table is missing.
    ''' </summary>
    Private Sub TabRinnovo()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(*) FROM Statistica"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "create table Statistica (ID Counter primary key, Valore1 text, Valore2 text, Valore3 text)"
            Dim CMD3 As New OleDbCommand(sSQL, conTab)
            Dim dr1 As OleDbDataAdapter = CMD3.ExecuteScalar
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other routines, this one tests for a row rather than a table. It inserts the MOD2
    ''' row into Table19 only when no such row exists.
    ''' </summary>
    Private Sub Tab19ModuloMOD2()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            Dim sSQL As String = "SELECT count(*) FROM Table19 WHERE CODICE='MOD2'"
            Dim CMD As New OleDbCommand(sSQL, conTab)
            Dim rdr As OleDbDataReader = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            ' Because the row is added only when the count is 0, repeated calls never create a
            ' duplicate MOD2 row.
            If cons = 0 Then
                ' All six CampoA fields start as empty strings rather than null.
                sSQL = "INSERT INTO Table19 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6) VALUES ('MOD2','','','','','','')"
                CMD = New OleDbCommand(sSQL, conTab)
                Dim dr As OleDbDataAdapter = CMD.ExecuteScalar
            End If
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception

        Finally
            ' This is the only routine that disposes its connection, and Finally makes that happen
            ' on both the success path and the error path.
            conTab.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates IvaPreventivi and adds one row of four VAT rates for each existing quote in
    ''' Preventivi.
    ''' </summary>
    Private Sub TabIvaPreventivi()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(*) FROM IvaPreventivi"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            ' IDFattura holds the ID of a Preventivi row. IVA1 to IVA4 are the four rates that
            ' apply to that document.
            sSQL = "create table IvaPreventivi (ID Counter primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            sSQL = "SELECT count(*) FROM Preventivi"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            ' With no quotes, the new table is left empty.
            If cons > 0 Then
                sSQL = "SELECT ID,Giorno,Mese,Anno FROM Preventivi"
                Dim CMDTest As New OleDbCommand(sSQL, conTab)
                Dim RDRTest As OleDbDataReader = CMDTest.ExecuteReader
                ' The loop runs for the counted number of rows and ignores the return value of
                ' Read. Its result depends on the count and the SELECT returning the same rows.
                For i As Integer = 0 To cons - 1
                    RDRTest.Read()
                    ' The date is built from the separate Giorno, Mese and Anno fields as day,
                    ' month and year, independent of the current culture.
                    Dim DataT As Date = New Date(CInt(RDRTest(3)), CInt(RDRTest(2)), CInt(RDRTest(1)))
                    ' DataC is typed Object, so the comparison below is late-bound.
                    Dim DataC As Object = New Date(2011, 9, 17)
                    ' Only the fourth rate depends on the date. A quote dated before the fixed
                    ' cutoff gets 20, and one on or after the cutoff gets 21.
                    If DataT < DataC Then
                        sSQL = "INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,20)"
                    Else
                        sSQL = "INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,21)"
                    End If
                    Dim CMDTx As New OleDbCommand(sSQL, conTab)
                    ' The quote's own ID is bound to the single ? placeholder, and the four rates
                    ' are literal values in the SQL.
                    CMDTx.Parameters.AddWithValue("@IDFattura", RDRTest(0))
                    Dim RDRTestx As OleDbDataAdapter = CMDTx.ExecuteScalar
                Next
                RDRTest.Close()
            End If
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Does the same for orders as the quotes routine does: it creates IvaOrdinazioni and adds one
    ''' rate row for each Ordinazioni row.
    ''' </summary>
    Private Sub TabIvaOrdinazioni()
        Dim conTab As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")
        Dim CMD As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSQL As String
        Try
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "SELECT count(*) FROM IvaOrdinazioni"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        Catch ex As Exception
            If conTab.State = ConnectionState.Closed Then
                conTab.Open()
            End If
            sSQL = "create table IvaOrdinazioni (ID Counter primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Dim CMDTab As New OleDbCommand(sSQL, conTab)
            Dim drTab As OleDbDataAdapter = CMDTab.ExecuteScalar
            sSQL = "SELECT count(*) FROM Ordinazioni"
            CMD = New OleDbCommand(sSQL, conTab)
            rdr = CMD.ExecuteReader
            rdr.Read()
            Dim cons = rdr(0)
            rdr.Close()
            ' With no orders, the table is created empty.
            If cons > 0 Then
                sSQL = "SELECT ID,Giorno,Mese,Anno FROM Ordinazioni"
                Dim CMDTest As New OleDbCommand(sSQL, conTab)
                Dim RDRTest As OleDbDataReader = CMDTest.ExecuteReader
                ' As with quotes, each pass reads one row, and the row count must match the count
                ' read above.
                For i As Integer = 0 To cons - 1
                    RDRTest.Read()
                    ' The date is built from day, month and year, as in the quotes routine.
                    Dim DataT As Date = New Date(CInt(RDRTest(3)), CInt(RDRTest(2)), CInt(RDRTest(1)))
                    Dim DataC As Object = New Date(2011, 9, 17)
                    ' An order dated before the cutoff gets 20 as IVA4 and any later order gets
                    ' 21, while the first three rates are always 0, 4 and 10.
                    If DataT < DataC Then
                        sSQL = "INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,20)"
                    Else
                        sSQL = "INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,0,4,10,21)"
                    End If
                    Dim CMDTx As New OleDbCommand(sSQL, conTab)
                    ' IDFattura here stores an Ordinazioni ID, not an invoice ID, despite the
                    ' column name.
                    CMDTx.Parameters.AddWithValue("@IDFattura", RDRTest(0))
                    Dim RDRTestx As OleDbDataAdapter = CMDTx.ExecuteScalar
                Next
                RDRTest.Close()
            End If
            If conTab.State = ConnectionState.Open Then
                conTab.Close()
            End If
        End Try
    End Sub
End Class
