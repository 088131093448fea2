' Sets up tables and applies one-time schema changes in the MySQL database named by the form's
' address, database, user and password text boxes. Each method builds its own connection from
' those boxes and runs a probe query against a table or column. Any exception from the probe
' counts as that object being missing, so the Catch block creates it and seeds default rows where
' needed. The methods share only the text boxes, but some depend on each other: the FattureR
' column changes need the table iTabFattureR creates, and the NumeroRBis copy needs the NumeroR
' column that iTabFattureR2 adds.
Imports System
Imports System.Data
Imports Microsoft.Win32
Imports MySql.Data.MySqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Math
Imports System.Globalization.UnicodeCategory
Imports System.Windows.Forms
Imports MySql.Data.Types
Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes sure TabPrivacy exists. When it creates the table, it also seeds one row and shifts
    ''' every Utente password once. Because the probe succeeds from then on, the new table marks
    ''' that the shift has been done, so later calls never shift the passwords again.
    ''' </summary>
    Private Sub iTabPrivacy()
        Dim DBConn As MySqlConnection
        ' A new connection is made on every call, so any change to the text boxes takes effect on
        ' the next call. Connect Timeout=30 limits the wait for the server to 30 seconds.
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' The count is read and then discarded. The query only matters for whether it throws,
            ' which is what sends control to the Catch block.
            Sql = "SELECT count(*) FROM TabPrivacy"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "create table TabPrivacy (ID int primary key, DPS text)"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            ' Seeds the single row with ID 0 and a fixed DPS text. The ID is given explicitly
            ' because the key column is not auto-increment.
            Sql = "INSERT INTO TabPrivacy (ID,DPS ) VALUES (0,'20111024')"
            Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs2 As MySqlDataAdapter = CMD2.ExecuteScalar
            ' This user count sets how many rows the read loop below takes. With zero users the
            ' whole password pass is skipped.
            Sql = "SELECT count(*) FROM Utente"
            Dim comandoC As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = comandoC.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If conteggio > 0 Then
                ' IDs and passwords are copied into lists and the reader is closed first.
                ' MySqlConnection allows only one open reader at a time, and the UPDATEs below run
                ' on this same connection.
                Sql = "SELECT ID,password FROM Utente"
                Dim CMDU As MySqlCommand = New MySqlCommand(Sql, DBConn)
                Dim RsU As MySqlDataReader = CMDU.ExecuteReader
                Dim id As Integer
                Dim ids As New List(Of Integer)
                Dim passwords As New List(Of String)
                For i As Integer = 0 To conteggio - 1
                    RsU.Read()
                    ids.Add(RsU(0))
                    ' ToString turns a NULL password into an empty string. The shift loop then
                    ' does nothing and an empty password is written back.
                    passwords.Add(RsU(1).ToString)
                Next
                RsU.Close()
                For i As Integer = 0 To ids.Count - 1
                    id = ids(i)
                    Dim p = passwords(i)
                    Dim nuovaP As String = ""
                    ' Builds the new password one character at a time, adding 4 to each character
                    ' code. For example, 'a' (97) becomes 'e' (101), so "abc" becomes "efg".
                    For i2 = 0 To p.Length - 1
                        ' c holds the character code as a String inside an Object. The late-bound
                        ' + and - below convert it back to a number, so they do arithmetic rather
                        ' than join text.
                        Dim c As Object = Asc(p.Substring(i2, 1)).ToString
                        Dim c2 As String = ""
                        Dim c3 As Integer = 4
                        ' Wraps codes that would go past 255. For 253: 253+4 = 257 > 255, so c
                        ' becomes 253-255 = -2, then -2+4 = 2 gives Chr(2). For 251: 251+4 = 255
                        ' is not over the limit, so it becomes Chr(255).
                        If c + c3 > 255 Then
                            c = c - 255
                        End If
                        c2 = Chr(CInt(c + c3)).ToString
                        nuovaP = nuovaP + c2
                    Next
                    ' The numeric ID is joined into the SQL text. The shifted password goes in as
                    ' a parameter, so characters such as quotes produced by the shift cannot break
                    ' the statement.
                    Sql = "UPDATE Utente SET Password=@Password WHERE ID = " + id.ToString
                    Dim CMDU2 As MySqlCommand
                    CMDU2 = New MySqlCommand(Sql, DBConn)
                    CMDU2.Parameters.AddWithValue("@Password", nuovaP)
                    Dim RsU2 As MySqlDataAdapter = CMDU2.ExecuteScalar
                Next
            End If

            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Creates TABNumeroV, with an integer key and a NumeroV column, when the probe fails. No rows
    ''' are seeded, so the table starts empty.
    ''' </summary>
    Private Sub iTabNumeroV()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM TABNumeroV"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "create table TABNumeroV (ID int primary key, NumeroV int)"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Creates the Allarme table when the probe fails and seeds five rows with IDs 0 to 4. Each row
    ''' is dated today and carries a fixed description, while Ora1, Min1 and OK take their default
    ''' of 0.
    ''' </summary>
    Private Sub iTabAllarme()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM Allarme"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' ID is a plain primary key without auto-increment, so the inserts below must give
            ' distinct IDs themselves.
            Sql = "create table Allarme (ID int primary key,Data1 Date ,Ora1 int default 0,Min1 int default 0,Descrizione TEXT, OK int default 0)"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            ' Day, Month and Year are numbers assigned to Strings, and values under 10 get a
            ' leading zero. For the 7th of a month it gives "07", so DataS takes the year-MM-dd
            ' form that MySQL reads for a Date column.
            Dim Giorno As String = DateTime.Today.Day
            If Int(Giorno) < 10 Then Giorno = "0" + Giorno
            Dim Mese As String = DateTime.Today.Month
            If Int(Mese) < 10 Then Mese = "0" + Mese
            Dim Anno As String = DateTime.Today.Year
            Dim DataS As String = Anno + "-" + Mese + "-" + Giorno
            ' The date is joined into the SQL as a quoted literal. All five inserts reuse the same
            ' DataS, so every seeded row has the same date.
            Sql = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (0,'" + DataS + "','Nessuna Nota')"
            Dim comando As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs2 As MySqlDataAdapter = comando.ExecuteScalar
            Sql = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (1,'" + DataS + "','Nessuna Nota')"
            Dim comando3 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs2 = comando3.ExecuteScalar
            Sql = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (2,'" + DataS + "','Nessuna Nota')"
            Dim comando4 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs2 = comando4.ExecuteScalar
            Sql = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (3,'" + DataS + "','Nessuna Nota')"
            Dim comando5 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs2 = comando5.ExecuteScalar
            Sql = "INSERT INTO Allarme (ID,Data1,Descrizione) VALUES (4,'" + DataS + "','Nessuna Nota')"
            Dim comando6 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs2 = comando6.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Updates the stored download address. Only when exactly one TABAGG row holds the old URL is
    ''' that address replaced with the new one.
    ''' </summary>
    Private Sub iTabAGGxyz()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM TABAGG WHERE URL='http://www.shopsoft.example/software/ottica/AGG/TORVALIO%20Negozio.exe'"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            ' Declared As Integer, so the count is converted from the value the reader returns
            ' before it is compared.
            Dim conteggio As Integer = rcdset(0)
            rcdset.Close()
            ' A count of 1 triggers the rewrite. A count of 0 (already moved, or no such row) or 2
            ' or more leaves the table unchanged. The UPDATE has no WHERE clause, so it sets URL
            ' on every row, and the single row seeded by iTabAGG is the case it fits.
            If conteggio = 1 Then
                Sql = "UPDATE TABAGG SET URL='http://www.shopsoft-updates.example/public/Software/TORVALIONegozio/TORVALIO%20Negozio.exe'"
                Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
                Dim Rs2 As MySqlDataAdapter = CMD2.ExecuteScalar
            End If
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates TABAGG and seeds row 0 with a download URL and a name. The seeded URL is the exact
    ''' value that iTabAGGxyz checks for, so calling iTabAGGxyz after this method moves a freshly
    ''' created table to the newer address.
    ''' </summary>
    Private Sub iTabAGG()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM TABAGG"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "create table TABAGG (ID int primary key ,URL TEXT, Nome VARCHAR(255))"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            Sql = "INSERT INTO TABAGG (ID,URL ,Nome) VALUES (0,'http://www.shopsoft.example/software/ottica/AGG/TORVALIO%20Negozio.exe','TORVALIO%20Negozio')"
            Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs2 As MySqlDataAdapter = CMD2.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Creates ReteOnLine when the probe fails and seeds one row with ID 0, CODICE 0 and empty
    ''' strings in the three text columns, so readers find one row from the start.
    ''' </summary>
    Private Sub iTabReteOnLine()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM ReteOnLine"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "create table ReteOnLine (ID int primary key ,CODICE int ,Nome VARCHAR(255), PasswordX VARCHAR(255), NomeLocale VARCHAR(255))"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            Sql = "INSERT INTO ReteOnLine (ID,CODICE ,Nome, PasswordX,NomeLocale) VALUES (0,0,'','','')"
            Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs2 As MySqlDataAdapter = CMD2.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Adds the text column NumeroRBis to FattureR and fills it from NumeroR.
    ''' </summary>
    Private Sub iTabFattureR3()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' Naming a column that does not exist makes the SELECT throw. This makes the probe a
            ' test for the column rather than for the table.
            Sql = "SELECT count(NumeroRBis) FROM FattureR"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la colonna non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' ALTER TABLE gives existing rows NULL in the new column until the UPDATE below fills
            ' them.
            Sql = "alter table FattureR add column NumeroRBis VARCHAR(255)"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            ' Copies each row's integer NumeroR into the text column; for example, 12 is stored as
            ' '12'. This needs the NumeroR column. If it is missing, the UPDATE throws after the
            ' column was added, and later probes then skip the copy.
            Sql = "UPDATE FattureR SET NumeroRBis=NumeroR"
            Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs2 As MySqlDataAdapter = CMD2.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Adds the integer column NumeroR to an existing FattureR when the probe on that column fails.
    ''' </summary>
    Private Sub iTabFattureR2()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(NumeroR) FROM FattureR"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la colonna non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' With default 0, every row that already exists gets 0, and later inserts that leave
            ' NumeroR out also get 0.
            Sql = "alter table FattureR add column NumeroR int default 0"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Creates the four tables for fiscal receipts: header, client, line items and issuer details.
    ''' Only RicevuteFiscali is probed, so the other three are created only in the same pass that
    ''' creates it.
    ''' </summary>
    Private Sub iTabRicFisc()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM RicevuteFiscali"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' The receipt header uses an auto-increment ID, with Numero and the day, month and
            ' year kept as separate integers. ST, SIN, SIM, ARTIVA and Numerazione are used as
            ' they stand.
            Sql = "create table RicevuteFiscali (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Numero int, Giorno int,"
            Sql = Sql + " Mese int, Anno int, Pagamento VARCHAR(255), ST int, SIN int,"
            Sql = Sql + " SIM int, ARTIVA VARCHAR(50), Numerazione VARCHAR(50))"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar

            ' Fattura is the primary key, so each receipt has at most one client row. The key
            ' value is supplied by the writer, not generated.
            Sql = "create table ClienteRicevutaFiscale (Fattura int primary key ,RagSociale VARCHAR(255),Cognome VARCHAR(255),"
            Sql = Sql + "Nome VARCHAR(255),Città VARCHAR(255),Via VARCHAR(255),N VARCHAR(255),"
            Sql = Sql + "CAP VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Stato VARCHAR(255),Provincia VARCHAR(255),Intestazione VARCHAR(255))"
            Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs = CMD2.ExecuteScalar

            ' Line items get their own auto-increment ID, and Fattura is not unique, so one
            ' receipt can have many rows. Prices and discounts keep 2 decimals, while AliquotaIVA
            ' keeps 4.
            Sql = "create table ContenutoRicevutaFiscale (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Fattura int,Descrizione VARCHAR(255),"
            Sql = Sql + "Un VARCHAR(255),Quantità int,PrezzoUni double(19,2),AliquotaIVA double(19,4),"
            Sql = Sql + "Sconto double(19,2),CODICE VARCHAR(255))"
            Dim CMD3 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs = CMD3.ExecuteScalar

            ' This table has no primary key, so nothing stops two issuer rows for the same
            ' Fattura.
            Sql = "create table IntestazioneRicevutaFiscale (Fattura int,Nome VARCHAR(255),"
            Sql = Sql + "Via VARCHAR(255),N VARCHAR(255),CAP VARCHAR(255),Citta VARCHAR(255),"
            Sql = Sql + "Stato VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Reg VARCHAR(255),Logo VARCHAR(255))"
            Dim CMD4 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs = CMD4.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Creates the four invoice tables (FattureR, ClienteFatturaR, ContenutoFatturaR,
    ''' IntestazioneFatturaR), laid out the same way as the receipt tables. Only FattureR is probed.
    ''' NumeroR and NumeroRBis are not part of this CREATE and come later from iTabFattureR2 and
    ''' iTabFattureR3.
    ''' </summary>
    Private Sub iTabFattureR()
        Dim DBConn As MySqlConnection
        DBConn = New MySqlConnection("Data Source=" + TextBoxiIndirizzo.Text + ";Database=" + TextBoxiDatabase.Text + ";User=" + TextBoxiUser.Text + ";Password=" + TextBoxiPassword.Text + ";Connect Timeout=30;")
        Dim Sql As String
        Try
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            Sql = "SELECT count(*) FROM FattureR"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim rcdset As MySqlDataReader = CMD.ExecuteReader
            rcdset.Read()
            Dim conteggio = rcdset(0)
            rcdset.Close()
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If
        Catch ex As Exception
            'la tabella non è stata ancora creata
            If DBConn.State = ConnectionState.Closed Then
                DBConn.Open()
            End If
            ' Same header columns as RicevuteFiscali, so code that reads one table can read the
            ' other by changing the table name.
            Sql = "create table FattureR (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Numero int, Giorno int,"
            Sql = Sql + " Mese int, Anno int, Pagamento VARCHAR(255), ST int, SIN int,"
            Sql = Sql + " SIM int, ARTIVA VARCHAR(50), Numerazione VARCHAR(50))"
            Dim CMD As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Dim Rs As MySqlDataAdapter = CMD.ExecuteScalar

            Sql = "create table ClienteFatturaR (Fattura int primary key ,RagSociale VARCHAR(255),Cognome VARCHAR(255),"
            Sql = Sql + "Nome VARCHAR(255),Città VARCHAR(255),Via VARCHAR(255),N VARCHAR(255),"
            Sql = Sql + "CAP VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Stato VARCHAR(255),Provincia VARCHAR(255),Intestazione VARCHAR(255))"
            Dim CMD2 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs = CMD2.ExecuteScalar

            ' As with receipt lines, many rows share one Fattura value and each row has its own
            ' auto-increment ID.
            Sql = "create table ContenutoFatturaR (ID INTEGER NOT NULL AUTO_INCREMENT primary key ,Fattura int,Descrizione VARCHAR(255),"
            Sql = Sql + "Un VARCHAR(255),Quantità int,PrezzoUni Double(19,2),AliquotaIVA double(19,4),"
            Sql = Sql + "Sconto Double(19,2),CODICE VARCHAR(255))"
            Dim CMD3 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs = CMD3.ExecuteScalar

            Sql = "create table IntestazioneFatturaR (Fattura int,Nome VARCHAR(255),"
            Sql = Sql + "Via VARCHAR(255),N VARCHAR(255),CAP VARCHAR(255),Citta VARCHAR(255),"
            Sql = Sql + "Stato VARCHAR(255),Piva VARCHAR(255),CF VARCHAR(255),Reg VARCHAR(255),Logo VARCHAR(255))"
            Dim CMD4 As MySqlCommand = New MySqlCommand(Sql, DBConn)
            Rs = CMD4.ExecuteScalar
            If DBConn.State = ConnectionState.Open Then
                DBConn.Close()
            End If

        End Try
    End Sub

End Class
