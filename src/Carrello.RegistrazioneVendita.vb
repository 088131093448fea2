' Records the sale of one cart row, whose index arrives as ii, in the local OleDb database. It can
' also mirror the stock change to a per-network MySQL table, add fidelity points and write
' per-employee and per-customer sales statistics. Each method opens the shared objConnection only
' when it is closed and closes it again before returning. ControllaROL must run before movimento,
' because the ModuloROL flag it sets decides whether movimento calls ConnessioneInternet and then
' sincronizza. sincronizza also depends on IDRete, NomeLocale and objConnection3 already holding
' their values.
Imports System.Data.OleDb

Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class Carrello
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MySQL connection used only by sincronizza, which opens it when closed and closes it at the
    ''' end. It must already be assigned before sincronizza runs.
    ''' </summary>
    Dim objConnection3 As MySql.Data.MySqlClient.MySqlConnection

    ''' <summary>
    ''' Win32 call that returns whether any connection is reported and writes its flag bits into
    ''' Description.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean

    '###     VERIFICA CONNESSIONE INTERNET    ###
    Dim StatoInternet As Integer
    ''' <summary>
    ''' Connessione and StatoInternet are filled by ConnessioneInternet and read right after it in
    ''' movimento.
    ''' </summary>
    Dim Connessione As Boolean
    ''' <summary>
    ''' Set to 1 or 0 by ControllaROL. While it holds its default of 0, movimento never attempts the
    ''' remote sync.
    ''' </summary>
    Dim ModuloROL As Integer
    ''' <summary>
    ''' Forms part of the remote table name, TAB followed by this value. When it is empty, movimento
    ''' skips the sync without any message.
    ''' </summary>
    Dim IDRete As String
    ''' <summary>
    ''' Filter value that keeps remote rows of this location separate from those of other locations
    ''' in the same table.
    ''' </summary>
    Dim NomeLocale As String

    ''' <summary>
    ''' Books the outflow of row ii as a SCARICO movement, optionally syncs the remote stock, then
    ''' appends an entry to the Operazioni log. Any runtime error jumps to Fine, which shows a
    ''' message and appends to Error.log.
    ''' </summary>
    Private Sub movimento(ByVal ii As Integer)
        On Error GoTo Fine

        Dim UltimaModifica As DateTime

        Dim IDProdotto As Integer
        ' Column 1 of the grid holds the product ID. A non-numeric value raises an error and jumps
        ' straight to Fine.
        IDProdotto = CInt(DataGridView1.Item(1, ii).Value)

        Dim MagazzinoProd As Integer

        ' Column 10 is the warehouse, written as both Magazzino1 and Magazzino2 for this outflow.
        MagazzinoProd = DataGridView1.Item(10, ii).Value

        Dim sqlcmd2 As OleDb.OleDbCommand
        Dim dadMov As System.Data.OleDb.OleDbDataAdapter

        UltimaModifica = DateTime.Today.Date

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Only the quantity, taken from grid column 3, is bound as a positional OleDb parameter.
        ' The other values are inlined as quoted text.
        Dim SQLCarrello As String = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & CInt(IDProdotto) & "','" & UltimaModifica & "','" & "SCARICO" & "',?,'" & MagazzinoProd & "','" & MagazzinoProd & "')"
        sqlcmd2 = New OleDb.OleDbCommand(SQLCarrello, objConnection)
        sqlcmd2.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(3, ii).Value))

        ' ExecuteScalar is used only to run the INSERT.
        dadMov = CType(sqlcmd2.ExecuteScalar, OleDb.OleDbDataAdapter)

        ' The connection is closed here, so sincronizza sees it closed, opens it itself and closes
        ' it again.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If ModuloROL = 1 Then
            ConnessioneInternet()
            ' Proceeds only when the call succeeded and at least one of the two lowest flag bits
            ' is set.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                If IDRete <> "" Then
                    sincronizza(ii)
                End If
            Else
                ' Me.Close does not stop this method, so the operation log below is still written.
                MsgBox("Nessuna connessione Internet!" & vbCr & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.Close()
            End If
        End If

        Dim textMod As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'APERTURA DITTA
        textMod = Principale.TextBox6.Text
        ' Single quotes are doubled so the company text can sit inside a quoted SQL literal.
        textMod = textMod.Replace("'", "''")
        'SLASH
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        '_____'
        Dim Testo4 As String = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','" & "Movimento VENDITA merce: " & TextBox1.Text & "  Q.tà " & TextBox13.Text & "  Data " & DateTime.Today.Date & " Magazzino: " & ComboBox1.Text.Replace("'", "''") & " Dipendente: " & ComboBox2.Text.Replace("'", "''") & "','" & textMod & "')"
        Dim sqlcmd3 As OleDb.OleDbCommand
        Dim dadOpe As System.Data.OleDb.OleDbDataAdapter

        sqlcmd3 = New OleDb.OleDbCommand(Testo4, objConnection)

        dadOpe = CType(sqlcmd3.ExecuteScalar, OleDb.OleDbDataAdapter)
        ' Undoes the escaping so the user sees the original text again.
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Fine:
        ' On a normal run control falls through the label with Err.Number at 0, so nothing is
        ' logged.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PathFile As String
            PathFile = Application.StartupPath & "\Error.log"
            Dim CurrentDate As System.DateTime
            CurrentDate = System.DateTime.Now
            Dim ErrMessage As String
            ErrMessage = CurrentDate.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10)
            ' AppendAllText creates Error.log in the application folder if it does not exist yet.
            System.IO.File.AppendAllText(PathFile, ErrMessage)
        End If
    End Sub

    ''' <summary>
    ''' Stores both the call result and the reported flags for movimento to test.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim Descrizione As Integer

        Connessione = InternetGetConnectedState(Descrizione, 0)
        StatoInternet = Descrizione
    End Sub

    ''' <summary>
    ''' Looks up CODBAR and MultiBC of the product in the local Merce table, then counts matching
    ''' remote rows for this location. If a row exists, the sold quantity is subtracted from its Qt;
    ''' otherwise a row is inserted with the negative quantity. Example: Qt 10 and 3 sold gives 7,
    ''' while no row and 3 sold gives -3. Exceptions have no handler here and reach movimento's On
    ''' Error handler.
    ''' </summary>
    Private Sub sincronizza(ByVal ii As Integer)
        Dim SQLSync As String
        Dim sqlcmd3 As MySql.Data.MySqlClient.MySqlCommand
        Dim dadSync As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim StatusSync As Integer
        Dim sqlcmdOLE As OleDb.OleDbCommand
        Dim readerOLE As OleDb.OleDbDataReader

        ' objConnection3 must already be assigned, or this line fails.
        If objConnection3.State = ConnectionState.Closed Then
            objConnection3.Open()
        End If

        'RICERCO IL CODBAR E MULTIBC -----------------------------------------------
        Dim ApertaQui As Boolean = False
        ' ApertaQui ensures the local connection is closed only if it was opened here, so a
        ' caller's open connection stays open.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
            ApertaQui = True
        End If
        Dim SQLCodBarMB = "SELECT CODBAR,MultiBC FROM Merce WHERE ID=?"
        sqlcmdOLE = New OleDb.OleDbCommand(SQLCodBarMB, objConnection)
        sqlcmdOLE.Parameters.AddWithValue("?", DataGridView1.Item(1, ii).Value)
        readerOLE = sqlcmdOLE.ExecuteReader
        ' The Read result is not checked. With no Merce row for the ID, readerOLE(0) raises an
        ' error, and a DBNull value fails the String conversion.
        readerOLE.Read()
        Dim CodBar As String
        Dim MultiBC As String
        CodBar = readerOLE(0)
        MultiBC = readerOLE(1)
        readerOLE.Close()
        If ApertaQui Then
            objConnection.Close()
        End If
        '#############################################################################


        '###     VERIFICO LO STATO DEL CARICO/SCARICO     ###
        SQLSync = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"

        ' Only the table name is concatenated, inside backticks. The filter values are MySQL named
        ' parameters.
        sqlcmd3 = New MySql.Data.MySqlClient.MySqlCommand(SQLSync, objConnection3)
        sqlcmd3.Parameters.AddWithValue("@CodBar", CodBar)
        sqlcmd3.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        sqlcmd3.Parameters.AddWithValue("@MultiBC", MultiBC)

        Dim readerr1 As MySql.Data.MySqlClient.MySqlDataReader
        readerr1 = sqlcmd3.ExecuteReader
        readerr1.Read()
        StatusSync = readerr1(0)
        readerr1.Close()
        Dim QtaCloud As Integer
        ' If several rows match, SELECT reads Qt from the first one, while the UPDATE sets every
        ' matching row to the same result.
        If StatusSync > 0 Then
            'AGGIORNO PER QUANTITA
            Dim SQLSync1 As String
            Dim sqlcmd4 As MySql.Data.MySqlClient.MySqlCommand
            Dim dadSync1 As MySql.Data.MySqlClient.MySqlDataAdapter
            Dim reader2 As MySql.Data.MySqlClient.MySqlDataReader

            SQLSync = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"

            sqlcmd3 = New MySql.Data.MySqlClient.MySqlCommand(SQLSync, objConnection3)
            sqlcmd3.Parameters.AddWithValue("@CodBar", CodBar)
            sqlcmd3.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            sqlcmd3.Parameters.AddWithValue("@MultiBC", MultiBC)
            reader2 = sqlcmd3.ExecuteReader

            reader2.Read()

            QtaCloud = reader2(0)
            reader2.Close()

            Dim QtaFinale As Integer

            ' Int drops the fraction of the sold quantity. For example, Qt 10 with 2.7 sold gives
            ' 10 - 2 = 8.
            QtaFinale = QtaCloud - Int(DataGridView1.Item(3, ii).Value)

            ' Qt is sent as quoted text with a trailing space, and the date as year-month-day
            ' without zero padding.
            SQLSync1 = "UPDATE `TAB" & IDRete & "` SET `Qt`='" & QtaFinale & " ', Data='" & DateTime.Today.Year.ToString & "-" & DateTime.Today.Month.ToString & "-" & DateTime.Today.Day.ToString & "' WHERE `CodBar`=@CodBar AND `NomeLocale`= @NomeLocale AND `MultiBC`=@MultiBC"

            sqlcmd4 = New MySql.Data.MySqlClient.MySqlCommand(SQLSync1, objConnection3)
            sqlcmd4.Parameters.AddWithValue("@CodBar", CodBar)
            sqlcmd4.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            sqlcmd4.Parameters.AddWithValue("@MultiBC", MultiBC)

            dadSync1 = CType(sqlcmd4.ExecuteScalar, MySql.Data.MySqlClient.MySqlDataAdapter)
        Else

            'INSERISCO NUOVO PRODOTTO
            SQLSync = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES " & "(NULL,@Qt,@CodBar,@Desc,@NomeLocale,'" & DateTime.Today.Year.ToString & "-" & DateTime.Today.Month.ToString & "-" & DateTime.Today.Day.ToString & "',@MultiBC);"
            ' With no existing row, the opening stock is the negated sale, so the remote Qt starts
            ' below zero.
            sqlcmd3 = New MySql.Data.MySqlClient.MySqlCommand(SQLSync, objConnection3)
            ' For example, 3 sold becomes the text -3.
            sqlcmd3.Parameters.AddWithValue("@Qt", Convert.ToString(-Int(DataGridView1.Item(3, ii).Value)))
            sqlcmd3.Parameters.AddWithValue("@CodBar", CodBar)
            sqlcmd3.Parameters.AddWithValue("@Desc", DataGridView1.Item(2, ii).Value.ToString())
            sqlcmd3.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            sqlcmd3.Parameters.AddWithValue("@MultiBC", MultiBC)
            dadSync = CType(sqlcmd3.ExecuteScalar, MySql.Data.MySqlClient.MySqlDataAdapter)
        End If

        ' The remote connection is closed even when the local lookup opened nothing.
        If objConnection3.State = ConnectionState.Open Then
            objConnection3.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the Sblocco value from the DatiSoftware row with ID 0. It then counts Table19 rows
    ''' with CODICE ROL, CampoA2 B and Note2 equal to that value plus a fixed suffix.
    ''' </summary>
    Private Sub ControllaROL()
        'PERMESSO MEMORIZZA STORICO CARICO/SCARICO
        On Error Resume Next
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        '*****************************************************************************************************
        'VERIFICO SBLOCCO SOFTWARE****************************************************************************
        '*****************************************************************************************************

        Dim Sbl As String

        Dim SQLSblocco = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim sqlcmdSbl As OleDb.OleDbCommand
        Dim readerSbl As OleDb.OleDbDataReader
        Dim row As Integer

        sqlcmdSbl = New OleDb.OleDbCommand(SQLSblocco, objConnection)
        readerSbl = sqlcmdSbl.ExecuteReader
        readerSbl.Read()

        Sbl = readerSbl(0)
        readerSbl.Close()

        Dim sqlcmdSb As OleDb.OleDbCommand
        Dim readerSb As OleDb.OleDbDataReader
        SQLSblocco = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=?"
        sqlcmdSb = New OleDb.OleDbCommand(SQLSblocco, objConnection)
        sqlcmdSb.Parameters.AddWithValue("?", Sbl & "MMS")
        readerSb = sqlcmdSb.ExecuteReader
        readerSb.Read()
        row = readerSb(0)
        readerSb.Close()
        'END***************************************************************************************************
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Only exactly one matching row enables the flag. Zero rows, or two or more, set it to 0.
        If row = 1 Then
            'SE LA LICENZA è ROL
            '##################################
            ModuloROL = 1
            '##################################
        Else
            ModuloROL = 0
        End If
    End Sub
    ''' <summary>
    ''' Treats ComboBox2.Text as the customer ID. If the customer has a fidelity card, it adds four
    ''' point amounts derived from row price and quantity, then forwards the same amounts to
    ''' Principale.AssegnaPuntiTMaster.
    ''' </summary>
    Private Sub CaricaTesseraFidelity(ByVal ii As Integer)
        Dim IDClienteTF As Integer
        ' A non-numeric entry raises an exception that this method does not handle.
        IDClienteTF = CInt(ComboBox2.Text)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The customer ID is compared as a quoted literal.
        Dim SQLTC = "SELECT count(*) FROM TessereFidelity WHERE IDCliente='" & IDClienteTF & "'"
        Dim sqlcmd As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim RowTF As Integer
        sqlcmd = New OleDb.OleDbCommand(SQLTC, objConnection)

        reader = sqlcmd.ExecuteReader
        reader.Read()
        RowTF = reader(0)
        reader.Close()
        Dim PuntiA1 As Integer
        Dim PuntiA2 As Integer
        Dim PuntiA3 As Integer
        ' All four amounts stay 0 unless a card exists. A1, A3 and A10 are truncated price times
        ' truncated quantity, divided by the GOLD, IVORY and STAR text values; A2 is quantity
        ' divided by SILVER. The Integer assignment rounds to the nearest value, with ties going
        ' to even. Example: price 12, quantity 3, GOLD 10 gives 3.6, stored as 4.
        Dim PuntiA10 As Integer
        'SOLO SE IL CLIENTE HA UNA TESSERA FEDELTA ATTIVATA
        If RowTF > 0 Then
            '####################################
            '####################################
            '####################################
            '###   ASSEGNO PUNTI PER STAT A1  ###
            PuntiA1 = Int(DataGridView1.Item(4, ii).Value) * Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxGOLD.Text
            '#####################################
            '###   ASSEGNO PUNTI PER STAT A2   ###
            PuntiA2 = Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxSILVER.Text
            '######################################
            '####################################
            '####################################
            '###   ASSEGNO PUNTI PER STAT A3  ###
            PuntiA3 = Int(DataGridView1.Item(4, ii).Value) * Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxIVORY.Text
            '#####################################
            Dim SQLTF As String

            '###   ASSEGNO PUNTI PER STAT A10  ###
            PuntiA10 = Int(DataGridView1.Item(4, ii).Value) * Int(DataGridView1.Item(3, ii).Value) / Principale.TextBoxSTAR.Text
            '#####################################
            SQLTF = "UPDATE TessereFidelity SET PuntiA1=PuntiA1+" & PuntiA1 & ",PuntiA2=PuntiA2+" & PuntiA2 & ",PuntiA3=PuntiA3+" & PuntiA3 & ",PuntiA10=PuntiA10+" & PuntiA10 & ""
            ' The WHERE clause updates every card row of this customer, adding to the existing
            ' totals.
            SQLTF = SQLTF & " WHERE IDCliente='" & IDClienteTF & "'"
            Dim sqlcmd4 As OleDb.OleDbCommand
            Dim dadTF As System.Data.OleDb.OleDbDataAdapter
            sqlcmd4 = New OleDb.OleDbCommand(SQLTF, objConnection)

            dadTF = CType(sqlcmd4.ExecuteScalar, OleDb.OleDbDataAdapter)
            'AGGIORNO I PUNTI ANCHE IN MASTER

        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Called even when the customer has no card, in which case all point values passed are 0.
        Principale.AssegnaPuntiTMaster(IDClienteTF, PuntiA1, PuntiA2, PuntiA3, 0, 0, 0, 0, 0, 0, PuntiA10)
    End Sub

    ''' <summary>
    ''' Inserts one StatDip row for the employee in ComboBox6 after looking up the product's CODBAR.
    ''' </summary>
    Private Sub assegnaVENDITADip(ByVal ii As Integer)
        Dim CodBar As String
        Dim MultiBC As String
        ' Grid column 6 fills the CH field, and column 9 fills the PAG field.
        Dim Prezzo As String = DataGridView1.Item(6, ii).Value
        Dim sqlcmd As OleDb.OleDbCommand
        Dim dadSub As System.Data.OleDb.OleDbDataAdapter

        Dim QTAMERCE As String = DataGridView1.Item(9, ii).Value
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'RICERCO IL CODBAR E MULTIBC -----------------------------------------------
        Dim SQLCodBarMB = "SELECT CODBAR,MultiBC FROM Merce WHERE ID=?"
        Dim sqlcmdMB As OleDb.OleDbCommand
        Dim readerMB As OleDb.OleDbDataReader
        sqlcmdMB = New OleDb.OleDbCommand(SQLCodBarMB, objConnection)
        sqlcmdMB.Parameters.AddWithValue("?", DataGridView1.Item(1, ii).Value)
        readerMB = sqlcmdMB.ExecuteReader
        ' The Read result is not checked, so a missing product makes readerMB(0) raise an error.
        readerMB.Read()

        CodBar = readerMB(0)
        MultiBC = readerMB(1)
        readerMB.Close()
        '#############################################################################

        'PER DIPENDENTE *************************************************************
        Dim SQLC = "INSERT INTO StatDip (IDDipendente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeDip) VALUES " & "(?,?,?,?,#" & DateTime.Today.Month & "/" & DateTime.Today.Day & "/" & DateTime.Today.Year & "#,#" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & "#,?,?,?,?,?)"

        ' The date is inlined as an Access #month/day/year# literal, independent of locale. The
        ' nine ? markers bind in the order added: IDDipendente, CodBar, Descrizione, Prezzo from
        ' TextBox9, Qta, CH, PAG, IDMerce, then NomeDip from ComboBox6 again.
        sqlcmd = New OleDb.OleDbCommand(SQLC, objConnection)
        sqlcmd.Parameters.AddWithValue("?", ComboBox6.Text)
        sqlcmd.Parameters.AddWithValue("?", CodBar)
        sqlcmd.Parameters.AddWithValue("?", DataGridView1.Item(2, ii).Value.ToString())
        sqlcmd.Parameters.AddWithValue("?", TextBox9.Text)
        sqlcmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(3, ii).Value))
        sqlcmd.Parameters.AddWithValue("?", Prezzo)
        sqlcmd.Parameters.AddWithValue("?", QTAMERCE)
        sqlcmd.Parameters.AddWithValue("?", DataGridView1.Item(1, ii).Value)
        sqlcmd.Parameters.AddWithValue("?", ComboBox6.Text)
        dadSub = CType(sqlcmd.ExecuteScalar, OleDb.OleDbDataAdapter)
        'END***************************************************************************************************
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Inserts one StatCli row per sold item. The row carries customer, employee, list price and
    ''' the Campo7 value of the product.
    ''' </summary>
    Private Sub assegnaVENDITACLI(ByVal ii As Integer)
        Dim CodBar As String
        Dim MultiBC As String
        Dim Prezzo As String = DataGridView1.Item(6, ii).Value
        Dim sqlcmd As OleDb.OleDbCommand
        Dim dadSub As System.Data.OleDb.OleDbDataAdapter

        Dim IDCliente As Integer
        Dim PrezzoAcquisto As Double
        Dim PrezzoPieno As Double
        Dim IDDipendente As Integer
        Dim NomeClie As String
        Dim QTAMERCE As String = DataGridView1.Item(9, ii).Value

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'PER CLI *******************************************************
        Try
            ' A column 4 value that cannot be converted yields a full price of zero.
            PrezzoPieno = CDbl(DataGridView1.Item(4, ii).Value)
        Catch ex As Exception
            PrezzoPieno = CDbl("0,00")
        End Try

        ' The defaults set first are replaced right away, so the ID and name always come from
        ' ComboBox2 and ComboBox1.
        IDCliente = 0
        IDDipendente = CInt(ComboBox6.Text)
        NomeClie = "Cliente Casuale"
        IDCliente = CInt(ComboBox2.Text)
        NomeClie = ComboBox1.Text


        'RICERCO IL CODBAR E MULTIBC -----------------------------------------------
        Dim IDProdotto As Integer
        IDProdotto = CInt(DataGridView1.Item(1, ii).Value)
        ' Campo7 is read as PrezzoAcquisto and stored in the PrezzoListino column.
        Dim SQLCodBarMB = "SELECT CODBAR,MultiBC,Campo7 FROM Merce WHERE ID=" & IDProdotto
        Dim sqlcmdMB As OleDb.OleDbCommand
        Dim readerMB As OleDb.OleDbDataReader
        sqlcmdMB = New OleDb.OleDbCommand(SQLCodBarMB, objConnection)
        readerMB = sqlcmdMB.ExecuteReader
        readerMB.Read()

        CodBar = readerMB(0)
        MultiBC = readerMB(1)
        PrezzoAcquisto = CDbl(readerMB(2))
        readerMB.Close()
        '#############################################################################


        Dim SQL = "INSERT INTO StatCli(IDCliente,CodBar,Descrizione,Prezzo,Data,Ora,Qta,CH,PAG,IDMerce,NomeCli,IDDipendente,NomeDip,PrezzoListino,MultiBC) VALUES " & "(" & IDCliente & ",?,?,'" & PrezzoPieno & "',#" & DateTime.Today.Month & "/" & DateTime.Today.Day & "/" & DateTime.Today.Year & "#,#" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & ":" & DateTime.Now.Second & "#,?,?,?," & IDProdotto & ",?," & IDDipendente & ",?,'" & PrezzoAcquisto & "',?)"
        ' IDCliente, both prices, the date, the time with seconds, IDProdotto and IDDipendente are
        ' inlined. Prices follow the current culture's decimal separator; for example, 12.5
        ' becomes '12,5' under a comma culture. The eight ? markers bind in order: CodBar,
        ' Descrizione, Qta, CH, PAG, NomeCli, NomeDip from ComboBox5, MultiBC.
        sqlcmd = New OleDb.OleDbCommand(SQL, objConnection)
        sqlcmd.Parameters.AddWithValue("?", CodBar)
        sqlcmd.Parameters.AddWithValue("?", DataGridView1.Item(2, ii).Value.ToString())
        sqlcmd.Parameters.AddWithValue("?", Convert.ToString(DataGridView1.Item(3, ii).Value))
        sqlcmd.Parameters.AddWithValue("?", Prezzo)
        sqlcmd.Parameters.AddWithValue("?", QTAMERCE)
        sqlcmd.Parameters.AddWithValue("?", NomeClie)
        sqlcmd.Parameters.AddWithValue("?", ComboBox5.Text)
        sqlcmd.Parameters.AddWithValue("?", MultiBC)

        dadSub = CType(sqlcmd.ExecuteScalar, OleDb.OleDbDataAdapter)
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

End Class
