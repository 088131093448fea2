' Brings an existing MySQL schema up to date by adding missing columns and tables, and runs the
' import sequence from a click handler. Each i2 method builds its own connection from the server,
' database, user and password text boxes on Principale. It then runs a cheap SELECT against the
' column or table it needs and treats any exception from that probe as "missing", running ALTER
' TABLE or CREATE TABLE in the Catch block. The probe and the repair share one connection object,
' which is reopened when closed and closed again in Finally. The methods keep no shared state, and
' once the schema is current a repeat call only runs the probes.
Imports Microsoft.Win32
Imports System.IO
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Graphics
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types
Imports System.Windows.Forms


Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    'SISTEMI SU TAB FATTURE E PREVENTIVI
    Private Sub i2TabFattPrez3()
        ' The connection string is read from Principale's text boxes at call time, so changing
        ' them before a call points the upgrade at another server or database; the same conn
        ' object serves all five table checks below.
        Dim conn As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim query As String
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            ' count(Prez3) works as an existence test. On a table with three rows and one non-null
            ' Prez3 it returns 1, while a missing column makes MySQL raise an unknown-column error
            ' that jumps to Catch.
            query = "SELECT count(Prez3) FROM ContenutoFattura" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            ' count with no GROUP BY yields exactly one row, even on an empty table, so Read and
            ' Item(0) need no row check.
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            ' Any exception from the probe leads here, not only a missing column. An error raised
            ' inside this block is not caught, so it leaves the method after Finally runs, and the
            ' tables after this one are not checked.
            If conn.State = ConnectionState.Closed Then conn.Open()
            ' double(19,4) stores up to 19 digits with 4 after the point, so the largest value is
            ' 999999999999999.9999.
            query = "alter table ContenutoFattura add column Prez3 double(19,4)"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            ' Closes the connection when a Read or the ALTER throws, so the next block starts from
            ' a closed connection and reopens it.
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        ' Same probe-and-add step for ContenutoFatturaR. Each table is handled in its own Try, so
        ' a table that already has Prez3 does not stop the checks on the others.
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "SELECT count(Prez3) FROM ContenutoFatturaR" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "alter table ContenutoFatturaR add column Prez3 double(19,4)"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        '------------------------------------------------------------------------------------------

        Try
            ' The remaining three blocks repeat the pattern for ContenutoRicevutaFiscale,
            ' ContenutoOrdinazione and ContenutoPreventivo, in that order.
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "SELECT count(Prez3) FROM ContenutoRicevutaFiscale" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "alter table ContenutoRicevutaFiscale add column Prez3 double(19,4)"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "SELECT count(Prez3) FROM ContenutoOrdinazione" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "alter table ContenutoOrdinazione add column Prez3 double(19,4)"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "SELECT count(Prez3) FROM ContenutoPreventivo" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "alter table ContenutoPreventivo add column Prez3 double(19,4)"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub


    'SISTEMI SU TAB LENTINE PREFERITE CLIENTI
    Private Sub i2TabLentineScheda()
        Dim conn As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim query As String

        ' Only MaterialeD is probed. When it is missing, both MaterialeD and MaterialeS are added,
        ' so the two columns are treated as a pair.
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "SELECT count(MaterialeD) FROM LentineScheda" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            ' DEFAULT '' fills existing rows with empty strings rather than NULL, so code reading
            ' these columns sees a string on old rows too.
            query = "alter table LentineScheda add column MaterialeD VARCHAR(255) DEFAULT ''"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            ' The command variable is reused for the second ALTER, and both statements run on the
            ' same open connection before it is closed.
            query = "alter table LentineScheda add column MaterialeS VARCHAR(255) DEFAULT ''"
            cmd = New MySqlCommand(query, conn)
            cmd.ExecuteScalar()
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub


    'TAB 21 PUNTI
    Private Sub i2Tab21Punti()
        Dim conn As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim query As String

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            ' count(*) fails only when the table itself is missing, so an empty Scheda21Punti
            ' still counts as present and is left untouched.
            query = "SELECT count(*) FROM Scheda21Punti" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            ' The statement is built by concatenation: an auto-increment ID primary key plus 27
            ' text columns, CampoA1 to CampoA27, each VARCHAR(50). Each appended piece must keep
            ' its trailing comma and leading space so the column list stays valid SQL.
            query = "create table Scheda21Punti (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,"
            query = query + "CampoA1 VARCHAR(50), CampoA2 VARCHAR(50),"
            query = query + " CampoA3 VARCHAR(50), CampoA4 VARCHAR(50), CampoA5 VARCHAR(50), CampoA6 VARCHAR(50), CampoA7 VARCHAR(50),"
            query = query + " CampoA8 VARCHAR(50), CampoA9 VARCHAR(50), CampoA10 VARCHAR(50), CampoA11 VARCHAR(50), CampoA12 VARCHAR(50),"
            query = query + " CampoA13 VARCHAR(50), CampoA14 VARCHAR(50), CampoA15 VARCHAR(50), CampoA16 VARCHAR(50), CampoA17 VARCHAR(50),"
            query = query + " CampoA18 VARCHAR(50), CampoA19 VARCHAR(50), CampoA20 VARCHAR(50), CampoA21 VARCHAR(50), CampoA22 VARCHAR(50),"
            query = query + " CampoA23 VARCHAR(50), CampoA24 VARCHAR(50), CampoA25 VARCHAR(50), CampoA26 VARCHAR(50), CampoA27 VARCHAR(50))"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub

    'TAB TESSERE FIDELITY
    Private Sub i2TabFidelity()
        Dim conn As MySqlConnection = New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
        Dim query As String

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            ' As with Scheda21Punti, only a missing table, or a failure of the probe itself, sends
            ' control to the CREATE TABLE below.
            query = "SELECT count(*) FROM TessereFidelity" ' CONTROLLA QUNTI CAMPI CI SONO
            Dim command As MySqlCommand = New MySqlCommand(query, conn)
            Dim reader As MySqlDataReader
            reader = command.ExecuteReader()
            Dim nCampi As Object
            reader.Read()
            nCampi = reader.Item(0)
            reader.Close()
            If conn.State = ConnectionState.Open Then conn.Close()
        Catch ex As Exception
            If conn.State = ConnectionState.Closed Then conn.Open()
            query = "create table TessereFidelity (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,"
            ' Codice and IDCliente are plain VARCHAR(50) with no key or unique constraint, so the
            ' schema itself accepts duplicate codes and several cards for one IDCliente.
            query = query + "Codice VARCHAR(50), IDCliente VARCHAR(50),"
            ' The ten PuntiA columns default to 0, so a new row starts with zero in every slot
            ' even when the insert does not name them.
            query = query + "DataIN date,PuntiA1 int DEFAULT 0,PuntiA2 int DEFAULT 0,PuntiA3 int DEFAULT 0,PuntiA4 int DEFAULT 0,PuntiA5 int DEFAULT 0,"
            query = query + "PuntiA6 int DEFAULT 0,PuntiA7 int DEFAULT 0,PuntiA8 int DEFAULT 0,PuntiA9 int DEFAULT 0,PuntiA10 int DEFAULT 0,"
            query = query + "Note1 VARCHAR(255),Note2 VARCHAR(255),Note3 VARCHAR(255),Note4 VARCHAR(255))"
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(query, conn)
            Dim myData As MySqlDataAdapter
            myData = cmd.ExecuteScalar
            If conn.State = ConnectionState.Open Then conn.Close()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub


    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The text "1" marks the Windows path. There the user is told to pick the .sql file for
        ' iimporta first and then the .mdb file for importa; on any other value only importa runs.
        If Principale.TextBoxiSystem.Text = "1" Then ' Se il sistema è windows
            MsgBox("1) Importare il file .sql", MsgBoxStyle.Information)
            iimporta()
            MsgBox("2) Importare il file .mdb", MsgBoxStyle.Information)
            importa()
            ' The picture import is optional and is offered only after the database import
            ' returns, on both paths.
            If MsgBox("Importare anche la cartella immagini prodotti?", MsgBoxStyle.YesNo) = vbYes Then
                ImportPics()
            End If
        Else
            importa()
            If MsgBox("Importare anche la cartella immagini prodotti?", MsgBoxStyle.YesNo) = vbYes Then
                ImportPics()
            End If
        End If

        ' CheckBox1 on Principale is inverted whatever its previous state, so checked becomes
        ' unchecked and the reverse. This raises its CheckedChanged event once per click.
        If Principale.CheckBox1.Checked Then
            Principale.CheckBox1.Checked = False
        Else
            Principale.CheckBox1.Checked = True
        End If
    End Sub


End Class
