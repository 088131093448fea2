' Creates missing tables, columns and rows in the MySQL database and fills the new tables with
' starting values. Each method builds its own connection from the text of four form text boxes;
' apart from those boxes, the methods share no state. Each method tests whether a table exists by
' running a count on it. If the count succeeds, the method just closes the connection. If it
' throws, the Catch block runs the creation steps. The four methods for the Iva tables follow one
' pattern: they create the table, read ID and date from a source table, and insert one row of four
' fixed integers per source ID. The last integer depends on the row's date. The inserts go through
' a second connection while a reader keeps the first one busy.
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Math
Imports System.Net.Mail
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ' routine di aggiornamento tabelle indice per cassa
    Private Sub iTabFatturaIvaPerCassa()
        ' Adds the integer column IPC to Fatture when it is absent. Any failure of the count below
        ' sends control to the Catch block, whether the column is missing or the cause is
        ' something else. An error raised inside the Catch is not caught here and reaches the
        ' caller.
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        ' The connection string is rebuilt on each call from the current text of the four boxes.
        ' Connect Timeout=30 limits the wait in Open to 30 seconds.
        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            ' Naming IPC inside count() makes the query fail with a server error when Fatture
            ' lacks that column. The number it returns plays no part in the result.
            CMySQL = "SELECT count(IPC) FROM Fatture"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            ' The state check matters because the failure may come after Open succeeded, which
            ' leaves the connection already open. If Open itself had failed, it is tried again
            ' here, and a second failure leaves the method.
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "alter table Fatture add column IPC int"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Scrittore = Comando.ExecuteScalar
            ' Without this step the new column would hold NULL on every row that already exists.
            ' After it, each row starts from 0.
            CMySQL = "UPDATE Fatture SET IPC=0"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Comando.ExecuteScalar()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates Statistica, with an auto-increment ID and three text columns, when the count on it
    ''' fails. An existing table is left untouched, whatever rows it holds.
    ''' </summary>
    Private Sub iTabRinnovo()
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "SELECT count(*) FROM Statistica"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            ' If Statistica exists but the count failed for another reason, this CREATE fails as
            ' well. Because it runs inside the Catch block, its exception leaves the method.
            CMySQL = "create table Statistica (ID INTEGER NOT NULL AUTO_INCREMENT primary key, Valore1 text, Valore2 text, Valore3 text)"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Scrittore = Comando.ExecuteScalar
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure Table19 holds a row whose CODICE is 'MOD2', inserting one with the six CampoA
    ''' fields empty when the count for that code is 0. Here every exception is absorbed: the Catch
    ''' only closes the connection, so a missing Table19 or a failed insert goes unreported to the
    ''' caller.
    ''' </summary>
    Private Sub iTab19ModuloMOD2()
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "SELECT count(*) FROM Table19 WHERE CODICE='MOD2'"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            ' The count arrives as an Object and is compared late-bound. A count of 1 or more
            ' skips the insert, and rows already present are never altered or removed.
            If k = 0 Then
                CMySQL = "INSERT INTO Table19 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6) VALUES ('MOD2','','','','','','')"
                Comando = New MySqlCommand(CMySQL, CMySQLConnection)
                Scrittore = Comando.ExecuteScalar
            End If
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates IvaPreventivi when its count fails, then fills it with one row per quote in
    ''' Preventivi. IDFattura holds the quote ID, and the four values are 0, 4, 10, then 20 or 21
    ''' depending on the quote's date. When the table already exists, the method only runs the count
    ''' and closes.
    ''' </summary>
    Private Sub iTabIvaPreventivi()
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQLConnectionScrittura As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        Dim i As Integer
        Dim DataF As Date
        Dim DataR As Object
        Dim LettoreOrdinazioni As MySqlDataReader
        Dim ComandoOrdinazioni As MySqlCommand

        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "SELECT count(*) FROM IvaPreventivi"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "create table IvaPreventivi (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Scrittore = Comando.ExecuteScalar
            ' This count sets how many rows the loop below reads. With an empty Preventivi, k is
            ' 0, the fill is skipped and the new table stays empty; later calls find the table and
            ' do not fill it.
            CMySQL = "SELECT count(*) FROM Preventivi"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            ' Rates are filled in only when the table has just been created, so a later start
            ' never adds duplicate rows. If this fill stops partway, the table is dropped so that a
            ' later run creates and fills it again.
            If k > 0 Then
              Try
                CMySQL = "SELECT ID,Giorno,Mese,Anno FROM Preventivi"
                ComandoOrdinazioni = New MySqlCommand(CMySQL, CMySQLConnection)
                LettoreOrdinazioni = ComandoOrdinazioni.ExecuteReader()
                ' A second connection carries the inserts because a MySqlConnection allows only
                ' one open data reader at a time. LettoreOrdinazioni keeps the first connection
                ' busy for the whole loop.
                CMySQLConnectionScrittura = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
                CMySQLConnectionScrittura.Open()
                ' Exactly k rows are read. For k = 3 the loop runs with i = 0, 1, 2 and makes
                ' three inserts. The return value of Read is not checked, so if the SELECT yields
                ' fewer rows than counted, the next field access throws and control passes to the
                ' Catch below.
                For i = 0 To k - 1
                    LettoreOrdinazioni.Read()
                    ' The Date is built from Anno, Mese and Giorno whatever the current culture.
                    ' For example, Giorno=5, Mese=3, Anno=2012 gives March 5.
                    DataF = New Date(CInt(LettoreOrdinazioni(3)), CInt(LettoreOrdinazioni(2)), CInt(LettoreOrdinazioni(1)))
                    DataR = New Date(2011, 9, 17)
                    ' The comparison is strict. A quote dated before the cutoff gets 20 in IVA4,
                    ' while one dated on the cutoff day itself or later gets 21.
                    If DataF < DataR Then
                        CMySQL = "INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,20)"
                    Else
                        CMySQL = "INSERT INTO IvaPreventivi (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,21)"
                    End If
                    Comando = New MySqlCommand(CMySQL, CMySQLConnectionScrittura)
                    ' The ID is bound as a parameter, so it reaches the INSERT with the type the
                    ' reader returned instead of as text joined into the SQL.
                    Comando.Parameters.AddWithValue("@IDFattura", LettoreOrdinazioni(0))
                    Scrittore = Comando.ExecuteScalar
                Next
                CMySQLConnectionScrittura.Close()
                LettoreOrdinazioni.Close()
              Catch
                ' The write connection is still Nothing when the SELECT failed before it was
                ' created, hence the check. The reader has to be closed before the drop, because
                ' the DROP runs on the same connection the reader occupies.
                If CMySQLConnectionScrittura IsNot Nothing Then CMySQLConnectionScrittura.Close()
                If LettoreOrdinazioni IsNot Nothing AndAlso Not LettoreOrdinazioni.IsClosed Then LettoreOrdinazioni.Close()
                Comando = New MySqlCommand("drop table IvaPreventivi", CMySQLConnection)
                Comando.ExecuteNonQuery()
                ' The original exception is passed on to the caller once the cleanup and the drop
                ' are done.
                Throw
              End Try
            End If
            ' Reached on the creation path after the fill has finished or been skipped. On the
            ' other path, the connection was already closed inside the Try.
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as for quotes, applied to Ordinazioni: IvaOrdinazioni is created only when its
    ''' count fails, then gets one row per order ID with values chosen by the order's date.
    ''' </summary>
    Private Sub iTabIvaOrdinazioni()
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQLConnectionScrittura As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        Dim i As Integer
        Dim DataF As Date
        Dim DataR As Object
        Dim LettoreOrdinazioni As MySqlDataReader
        Dim ComandoOrdinazioni As MySqlCommand

        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "SELECT count(*) FROM IvaOrdinazioni"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "create table IvaOrdinazioni (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Scrittore = Comando.ExecuteScalar
            ' Ordinazioni must exist at this point. If this count fails, the exception leaves the
            ' method and the newly created IvaOrdinazioni stays without rows.
            CMySQL = "SELECT count(*) FROM Ordinazioni"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If k > 0 Then
              Try
                CMySQL = "SELECT ID,Giorno,Mese,Anno FROM Ordinazioni"
                ComandoOrdinazioni = New MySqlCommand(CMySQL, CMySQLConnection)
                LettoreOrdinazioni = ComandoOrdinazioni.ExecuteReader()
                ' The inserts use this separate connection because the reader opened just above
                ' holds the first one until the loop ends.
                CMySQLConnectionScrittura = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
                CMySQLConnectionScrittura.Open()
                ' Exactly as many rows are read as were counted. A shortfall, a bad date field or
                ' a failed insert all end in the Catch, which drops IvaOrdinazioni and rethrows.
                For i = 0 To k - 1
                    LettoreOrdinazioni.Read()
                    ' Same conversion from day, month and year as for quotes.
                    DataF = New Date(CInt(LettoreOrdinazioni(3)), CInt(LettoreOrdinazioni(2)), CInt(LettoreOrdinazioni(1)))
                    DataR = New Date(2011, 9, 17)
                    ' Orders dated before the cutoff get 20 as the last value; those on or after
                    ' it get 21.
                    If DataF < DataR Then
                        CMySQL = "INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,20)"
                    Else
                        CMySQL = "INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,21)"
                    End If
                    Comando = New MySqlCommand(CMySQL, CMySQLConnectionScrittura)
                    Comando.Parameters.AddWithValue("@IDFattura", LettoreOrdinazioni(0))
                    Scrittore = Comando.ExecuteScalar
                Next
                CMySQLConnectionScrittura.Close()
                LettoreOrdinazioni.Close()
              Catch
                ' The cleanup order matters. The reader must be closed before the DROP is issued
                ' on the connection it occupies.
                If CMySQLConnectionScrittura IsNot Nothing Then CMySQLConnectionScrittura.Close()
                If LettoreOrdinazioni IsNot Nothing AndAlso Not LettoreOrdinazioni.IsClosed Then LettoreOrdinazioni.Close()
                Comando = New MySqlCommand("drop table IvaOrdinazioni", CMySQLConnection)
                Comando.ExecuteNonQuery()
                Throw
              End Try
            End If
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the quote procedure for RicevuteFiscali: IvaRicFisc is created when its count fails,
    ''' and each receipt ID gets one row whose last value depends on the receipt's date.
    ''' </summary>
    Private Sub iTabIvaRicFisc()
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQLConnectionScrittura As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        Dim i As Integer
        Dim DataF As Date
        Dim DataR As Object
        Dim LettoreOrdinazioni As MySqlDataReader
        Dim ComandoOrdinazioni As MySqlCommand

        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "SELECT count(*) FROM IvaRicFisc"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "create table IvaRicFisc (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Scrittore = Comando.ExecuteScalar
            ' An empty RicevuteFiscali leaves k at 0, so the fill is skipped and IvaRicFisc stays
            ' empty.
            CMySQL = "SELECT count(*) FROM RicevuteFiscali"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If k > 0 Then
              Try
                CMySQL = "SELECT ID,Giorno,Mese,Anno FROM RicevuteFiscali"
                ComandoOrdinazioni = New MySqlCommand(CMySQL, CMySQLConnection)
                LettoreOrdinazioni = ComandoOrdinazioni.ExecuteReader()
                CMySQLConnectionScrittura = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
                CMySQLConnectionScrittura.Open()
                ' The loop trusts the earlier count. If rows are removed between the count and the
                ' SELECT, a field access fails once Read runs past the end, and the table is
                ' dropped.
                For i = 0 To k - 1
                    LettoreOrdinazioni.Read()
                    ' The date is built from Giorno, Mese and Anno of RicevuteFiscali, with the
                    ' same conversion as for quotes.
                    DataF = New Date(CInt(LettoreOrdinazioni(3)), CInt(LettoreOrdinazioni(2)), CInt(LettoreOrdinazioni(1)))
                    DataR = New Date(2011, 9, 17)
                    If DataF < DataR Then
                        CMySQL = "INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,20)"
                    Else
                        CMySQL = "INSERT INTO IvaRicFisc (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,21)"
                    End If
                    ' Each insert runs on the second connection, because the first is still
                    ' serving LettoreOrdinazioni.
                    Comando = New MySqlCommand(CMySQL, CMySQLConnectionScrittura)
                    Comando.Parameters.AddWithValue("@IDFattura", LettoreOrdinazioni(0))
                    Scrittore = Comando.ExecuteScalar
                Next
                CMySQLConnectionScrittura.Close()
                LettoreOrdinazioni.Close()
              Catch
                If CMySQLConnectionScrittura IsNot Nothing Then CMySQLConnectionScrittura.Close()
                If LettoreOrdinazioni IsNot Nothing AndAlso Not LettoreOrdinazioni.IsClosed Then LettoreOrdinazioni.Close()
                ' Dropping IvaRicFisc means the next call's count fails again, so the table is
                ' created and filled once more from RicevuteFiscali.
                Comando = New MySqlCommand("drop table IvaRicFisc", CMySQLConnection)
                Comando.ExecuteNonQuery()
                Throw
              End Try
            End If
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the same procedure for FattureR: IvaFattureR is created when its count fails, and
    ''' each ID in FattureR gets one row with 0, 4, 10 and a date-chosen 20 or 21.
    ''' </summary>
    Private Sub iTabIvaFattureR()
        Dim CMySQLConnection As MySqlConnection
        Dim CMySQLConnectionScrittura As MySqlConnection
        Dim CMySQL As String
        Dim Comando As MySqlCommand
        Dim Lettore As MySqlDataReader
        Dim Scrittore As MySqlDataAdapter
        Dim k As Object
        Dim i As Integer
        Dim DataF As Date
        Dim DataR As Object
        Dim LettoreOrdinazioni As MySqlDataReader
        Dim ComandoOrdinazioni As MySqlCommand

        CMySQLConnection = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
        Try
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "SELECT count(*) FROM IvaFattureR"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        Catch ex As Exception
            If CMySQLConnection.State = ConnectionState.Closed Then CMySQLConnection.Open()
            CMySQL = "create table IvaFattureR (ID INTEGER NOT NULL AUTO_INCREMENT primary key, IDFattura int,IVA1 int,IVA2 int,IVA3 int,IVA4 int)"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Scrittore = Comando.ExecuteScalar
            CMySQL = "SELECT count(*) FROM FattureR"
            Comando = New MySqlCommand(CMySQL, CMySQLConnection)
            Lettore = Comando.ExecuteReader()
            Lettore.Read()
            k = Lettore(0)
            Lettore.Close()
            If k > 0 Then
              Try
                ' The indexes read below depend on this column order: 0 is ID, 1 Giorno, 2 Mese
                ' and 3 Anno.
                CMySQL = "SELECT ID,Giorno,Mese,Anno FROM FattureR"
                ComandoOrdinazioni = New MySqlCommand(CMySQL, CMySQLConnection)
                LettoreOrdinazioni = ComandoOrdinazioni.ExecuteReader()
                CMySQLConnectionScrittura = New MySqlConnection("Data Source=" & TextBoxiIndirizzo.Text & ";Database=" & TextBoxiDatabase.Text & ";User=" & TextBoxiUser.Text & ";Password=" & TextBoxiPassword.Text & ";Connect Timeout=30;")
                CMySQLConnectionScrittura.Open()
                For i = 0 To k - 1
                    LettoreOrdinazioni.Read()
                    ' The Date is built as year, month, day from indexes 3, 2 and 1. A NULL or
                    ' out-of-range field throws and leads to the drop.
                    DataF = New Date(CInt(LettoreOrdinazioni(3)), CInt(LettoreOrdinazioni(2)), CInt(LettoreOrdinazioni(1)))
                    DataR = New Date(2011, 9, 17)
                    ' A strict comparison: a FattureR row on the cutoff day or later gets 21; only
                    ' earlier rows get 20.
                    If DataF < DataR Then
                        CMySQL = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,20)"
                    Else
                        CMySQL = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (@IDFattura,0,4,10,21)"
                    End If
                    Comando = New MySqlCommand(CMySQL, CMySQLConnectionScrittura)
                    Comando.Parameters.AddWithValue("@IDFattura", LettoreOrdinazioni(0))
                    ' The result of ExecuteScalar is not read for any purpose; the insert itself
                    ' is the effect.
                    Scrittore = Comando.ExecuteScalar
                Next
                CMySQLConnectionScrittura.Close()
                LettoreOrdinazioni.Close()
              Catch
                ' The write connection is Nothing if the SELECT failed before it was opened. The
                ' reader is closed before the DROP because it occupies the connection the DROP
                ' uses.
                If CMySQLConnectionScrittura IsNot Nothing Then CMySQLConnectionScrittura.Close()
                If LettoreOrdinazioni IsNot Nothing AndAlso Not LettoreOrdinazioni.IsClosed Then LettoreOrdinazioni.Close()
                Comando = New MySqlCommand("drop table IvaFattureR", CMySQLConnection)
                Comando.ExecuteNonQuery()
                Throw
              End Try
            End If
            ' Closes the first connection on the creation path once the fill has finished or been
            ' skipped.
            If CMySQLConnection.State = ConnectionState.Open Then CMySQLConnection.Close()
        End Try
    End Sub

End Class
