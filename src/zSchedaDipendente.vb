' Pushes a change in one goods quantity through the local MySQL stock tables and, optionally, to a
' remote per-network table. Every path starts from the StatCli row whose ID is in TextBox34 and
' from qd, which is QtaTFpre minus the integer value of TextBox32. A qd of zero stops each method
' before it writes anything. CALCOLASTATICO adjusts or creates the stock row in Table20. movimento
' writes a CARICO or SCARICO row in Movimenti, may call sincronizza to mirror qd into
' `TAB<IDRete>` on the second connection, and then logs the operation. Each method opens
' objConnection only when it is closed and closes it when done, so the methods can run one after
' another on the same object.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zSchedaDipendente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the new quantity. Each stock method subtracts its integer value from QtaTFpre to get
    ''' qd.
    ''' </summary>
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its text is the StatCli ID that every method uses to find the goods row.
    ''' </summary>
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Column 1 of the current row supplies the movement date used by movimento.
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Used only inside the text of the operation log written by movimento.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Used only inside the text of the operation log written by movimento.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Built once, when the form is constructed, from the main form's text boxes as they are at
    ''' that moment. Editing those boxes later does not change this connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Remote database connection, used only by sincronizza and always opened after objConnection
    ''' has been closed.
    ''' </summary>
    Dim objConnection3 As New MySqlConnection("Data Source=" & Principale.TextBoxDominioMySql.Text & ";Database=" & Principale.TextBoxDataBaseMySql.Text & ";User=" & Principale.TextBoxUserMySql.Text & ";Password=" & Principale.TextBoxPassMySql.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Flag bits returned by InternetGetConnectedState. movimento tests the low two bits.
    ''' </summary>
    Dim StatoInternet As Integer
    ''' <summary>
    ''' Return value of InternetGetConnectedState. It must be True for the sync to run.
    ''' </summary>
    Dim Connessione As Boolean
    ''' <summary>
    ''' Only the value 1 makes movimento attempt the network sync.
    ''' </summary>
    Dim ModuloROL As Integer
    ''' <summary>
    ''' Baseline quantity. qd = QtaTFpre - TextBox32, so a lower new value gives a positive qd.
    ''' </summary>
    Dim QtaTFpre As Integer

#Region " GESTIONE MAGAZZINO "
    ''' <summary>
    ''' Adds qd to the stock quantity CampoN1 of the Table20 row in the first warehouse. It matches
    ''' the row first by barcode, then by the CODINT value, and inserts a new row built from the
    ''' Merce record when neither matches.
    ''' </summary>
    Private Sub CALCOLASTATICO()
        Dim BusConnection, BusConnectionMagazzino As MySqlConnection
        Dim BusCommand, BusCommand1, BusCommand8 As MySqlCommand
        Dim BusDataReader, BusDataReader11 As MySqlDataReader
        Dim BusDataAdapter As MySqlDataAdapter
        Dim CODBAR As String
        Dim DESCRIZIONE As String
        Dim Conta, Conta1 As Integer
        Dim SearchString As String
        Dim qd As Integer
        Dim Contatore As Integer
        Dim strappoS(4) As String
        Dim IDMagazzino As Integer

        ' Int floors the parsed text, so "2.9" gives 2. Example: QtaTFpre 5 and text "3" give qd
        ' 2. Non-numeric text throws, and this method has no handler.
        qd = QtaTFpre - Int(TextBox32.Text)
        ' Leaving here, before the connection is opened, means nothing is left to close.
        If qd = 0 Then Exit Sub

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        SearchString = "SELECT IDMerce FROM StatCli WHERE ID=@ID"
        BusCommand = New MySqlCommand(SearchString, objConnection)
        BusCommand.Parameters.AddWithValue("@ID", TextBox34.Text)
        ' Read's result is not checked, so a missing StatCli row makes Item(0) throw.
        BusDataReader = BusCommand.ExecuteReader()
        BusDataReader.Read()
        Contatore = BusDataReader.Item(0)
        BusDataReader.Close()

        ' Contatore is an Integer, so concatenating it can only produce a number in the SQL.
        SearchString = "SELECT CODBAR,CODINT FROM Merce WHERE ID=" & Contatore
        BusCommand8 = New MySqlCommand(SearchString, objConnection)
        BusDataReader11 = BusCommand8.ExecuteReader()
        BusDataReader11.Read()
        CODBAR = BusDataReader11.Item(0)
        ' DESCRIZIONE receives the CODINT column. The fallback match compares it with
        ' Table20.CampoA2.
        DESCRIZIONE = BusDataReader11.Item(1).ToString
        BusDataReader11.Close()

        ' Only the first row read is used, and the query has no ORDER BY.
        SearchString = "SELECT ID FROM Magazzino"
        BusCommand1 = New MySqlCommand(SearchString, objConnection)
        BusDataReader11 = BusCommand1.ExecuteReader()
        BusDataReader11.Read()
        IDMagazzino = BusDataReader11.Item(0)
        BusDataReader11.Close()

        ' Matching is limited to the chosen warehouse through CampoN2.
        SearchString = "SELECT Count(*) FROM Table20 WHERE CampoA1=@CODBAR AND CampoN2=" & IDMagazzino & ""
        BusCommand = New MySqlCommand(SearchString, objConnection)
        BusCommand.Parameters.AddWithValue("@CODBAR", CODBAR)
        BusDataReader = BusCommand.ExecuteReader()
        BusDataReader.Read()
        Conta = BusDataReader.Item(0)
        BusDataReader.Close()

        'CONTIENE IL CODBAR-------------------------------------------------------------
        If Conta > 0 Then
            ' A negative qd produces text such as "CampoN1+-3", which MySQL reads as subtraction.
            ' A qd of -3 therefore lowers the stock by 3.
            SearchString = "UPDATE Table20 SET CampoN1=CampoN1+" & qd
            SearchString = SearchString & " WHERE CampoA1=@CODBAR AND CampoN2=" & IDMagazzino & ""
            Dim BusCommand3 As New MySql.Data.MySqlClient.MySqlCommand(SearchString, objConnection)
            BusCommand3.Parameters.AddWithValue("@CODBAR", CODBAR)
            Dim BusDataAdapter3 As MySqlDataAdapter = BusCommand3.ExecuteScalar()
        Else
            'CERCO LA DESCRIZIONE------------------------------------------------------------------
            SearchString = "SELECT Count(*) FROM Table20 WHERE CampoA2=@DESCRIZIONE AND CampoN2=" & IDMagazzino & ""
            BusCommand = New MySqlCommand(SearchString, objConnection)
            BusCommand.Parameters.AddWithValue("@DESCRIZIONE", DESCRIZIONE)
            BusDataReader = BusCommand.ExecuteReader()
            BusDataReader.Read()
            Conta1 = BusDataReader.Item(0)
            BusDataReader.Close()

            'CONTIENE LA DESCRIZIONE-----------------------------------------------------------------
            If Conta1 > 0 Then
                SearchString = "UPDATE Table20 SET CampoN1=CampoN1+" & qd
                SearchString = SearchString & " WHERE CampoA2=@DESCRIZIONE AND CampoN2=" & IDMagazzino & ""
                Dim BusCommand3 As New MySql.Data.MySqlClient.MySqlCommand(SearchString, objConnection)
                BusCommand3.Parameters.AddWithValue("@DESCRIZIONE", DESCRIZIONE)
                Dim BusDataAdapter3 As MySqlDataAdapter = BusCommand3.ExecuteScalar()
            Else


                'AGGIUNGO LA MERCE----------------------------------------------------------------------------
                Dim CampoA3 As String
                Dim CampoA4 As String
                Dim CampoA5 As String
                Dim CampoA6 As String
                Dim CampoA7 As String
                Dim CampoA8 As String
                Dim CampoA9 As String
                Dim CampoA10 As String
                Dim CampoA11 As String

                Dim CampoN1 As Double
                Dim CampoN2 As Double
                Dim CampoV1 As String
                Dim CampoV2 As String
                Dim CampoV3 As String
                Dim CampoV4 As String

                Dim Note1 As String
                Dim Note2 As String
                Dim Note3 As String
                Dim Note4 As String

                ' The values below are read by column position 3 to 18, so the Merce column order
                ' must stay as it is.
                SearchString = "SELECT * FROM Merce WHERE ID=" & Contatore
                BusCommand = New MySqlCommand(SearchString, objConnection)
                BusDataReader = BusCommand.ExecuteReader()
                BusDataReader.Read()
                CampoA3 = BusDataReader.Item(3).ToString
                CampoN1 = BusDataReader.Item(4).ToString.Replace("'", "''")
                CampoA4 = BusDataReader.Item(5).ToString
                CampoA5 = BusDataReader.Item(6).ToString
                CampoA6 = BusDataReader.Item(7).ToString
                CampoA7 = BusDataReader.Item(8).ToString
                CampoN2 = BusDataReader.Item(9).ToString.Replace("'", "''")
                CampoV1 = BusDataReader.Item(10).ToString
                CampoV2 = BusDataReader.Item(11).ToString
                CampoV3 = BusDataReader.Item(12).ToString
                Note1 = BusDataReader.Item(13).ToString
                Note2 = BusDataReader.Item(14).ToString
                Note3 = BusDataReader.Item(15).ToString
                Note4 = BusDataReader.Item(16).ToString
                CampoA8 = BusDataReader.Item(17).ToString
                CampoA9 = BusDataReader.Item(18).ToString
                BusDataReader.Close()
                'esamino se il valore ID_magazzino corrente è stato assegnato ad un articolo senza codice a barre
                SearchString = "INSERT INTO Table20 (CODICE,CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,CampoA6,"
                SearchString = SearchString + "CampoA7,CampoA8,CampoA9,CampoA10,CampoA11,"
                SearchString = SearchString + "CampoV1,CampoV2,"
                SearchString = SearchString + "Note1,Note2,Note3,Note4,CampoN1,CampoN2) VALUES ("
                SearchString = SearchString & "'" & Contatore & "',@CODBAR,"
                SearchString = SearchString & "@DESCRIZIONE,@CampoA3,"
                SearchString = SearchString & "@CampoA4,@CampoA5,"
                SearchString = SearchString & "@CampoA6,@CampoA7,"
                SearchString = SearchString & "@CampoV1,@CampoV2,"
                SearchString = SearchString & "@CampoV3,@CampoA8,"
                SearchString = SearchString & "'" & CampoN1 & "','" & CampoN2 & "',"
                SearchString = SearchString & "@Note1,@Note2,@Note3,@Note4,"
                SearchString = SearchString & "CampoN1+" & qd & "," & IDMagazzino & ""
                SearchString = SearchString + ")"
                Dim BusCommand3 As New MySql.Data.MySqlClient.MySqlCommand(SearchString, objConnection)
                BusCommand3.Parameters.AddWithValue("@CODBAR", CODBAR)
                BusCommand3.Parameters.AddWithValue("@DESCRIZIONE", DESCRIZIONE)
                BusCommand3.Parameters.AddWithValue("@CampoA3", CampoA3)
                BusCommand3.Parameters.AddWithValue("@CampoA4", CampoA4)
                BusCommand3.Parameters.AddWithValue("@CampoA5", CampoA5)
                BusCommand3.Parameters.AddWithValue("@CampoA6", CampoA6)
                BusCommand3.Parameters.AddWithValue("@CampoA7", CampoA7)
                BusCommand3.Parameters.AddWithValue("@CampoV1", CampoV1)
                BusCommand3.Parameters.AddWithValue("@CampoV2", CampoV2)
                BusCommand3.Parameters.AddWithValue("@CampoV3", CampoV3)
                BusCommand3.Parameters.AddWithValue("@CampoA8", CampoA8)
                BusCommand3.Parameters.AddWithValue("@Note1", Note1)
                BusCommand3.Parameters.AddWithValue("@Note2", Note2)
                BusCommand3.Parameters.AddWithValue("@Note3", Note3)
                BusCommand3.Parameters.AddWithValue("@Note4", Note4)
                Dim BusDataAdapter3 As MySqlDataAdapter = BusCommand3.ExecuteScalar()
            End If
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number() & " Line:" & Err.Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        End If
    End Sub
#End Region

#Region " GESTIONE LOCALE "
    ''' <summary>
    ''' Records the quantity change as a dated movement, optionally syncs it to the network table,
    ''' and then writes an operation log entry. The date comes from the grid's current row and falls
    ''' back to today.
    ''' </summary>
    Private Sub movimento()
        Dim dt As Date
        dt = Date.Today.Date
        ' Any runtime error from here on jumps to EH, which only reports and logs it.
        On Error GoTo EH
        'contronta se la data è valida in formato GG/MM/AAAA
        If Date.TryParse(DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value, dt) = True Then
        Else
            ' Characters 0-1 are read as the day, 3-4 as the month and 6-9 as the year, whatever
            ' the separators are.
            Dim cg As String = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value.ToString.Substring(0, 2)
            Dim mm As String = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value.ToString.Substring(3, 2)
            Dim aaaa As String = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value.ToString.Substring(6, 4)
            dt = New Date(CInt(aaaa), CInt(mm), CInt(cg))
            ' When the cell is not a date, dt is rebuilt from its day, month and year parts. The cell
            ' text must be at least 10 characters, or Substring throws and control jumps to EH.
        End If
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim qfinale As Integer
        Dim BusConnection, BusConnectionMagazzino As MySqlConnection
        Dim BusCommand, BusCommand2, BusCommand8 As MySqlCommand
        Dim BusDataReader, BusDataReader2 As MySqlDataReader
        Dim BusDataAdapter As MySqlDataAdapter
        ' Receives StatCli.IDmerce, which is then written into Movimenti.Merce.
        Dim CODBAR As Integer
        Dim IDDOCCAB As Integer
        Dim IDMagazzino As Integer
        Dim qd As Integer

        'Applico o tolgo la giacenza alla merce

        Dim SearchString As String
        SearchString = "SELECT IDmerce FROM StatCli WHERE ID=@ID"
        BusCommand8 = New MySqlCommand(SearchString, objConnection)
        BusCommand8.Parameters.AddWithValue("@ID", TextBox34.Text)
        BusDataReader2 = BusCommand8.ExecuteReader()
        BusDataReader2.Read()
        CODBAR = BusDataReader2.Item(0)
        BusDataReader2.Close()
        SearchString = "SELECT ID FROM Magazzino"
        BusCommand = New MySqlCommand(SearchString, objConnection)
        BusDataReader = BusCommand.ExecuteReader()
        BusDataReader.Read()
        IDMagazzino = BusDataReader.Item(0)
        BusDataReader.Close()


        ' Same formula as in CALCOLASTATICO. When the quantity is unchanged, no movement, sync or
        ' log entry is written.
        qd = QtaTFpre - Int(TextBox32.Text)
        If qd = 0 Then Exit Sub

        ' Example: QtaTFpre 2 and new value 5 give qd -3, which is stored as SCARICO with Quantita
        ' 3. A positive qd is stored unchanged as CARICO.
        If qd < 0 Then
            qfinale = qd * -1
            ' Both warehouse columns get the same ID, because the movement stays inside one
            ' warehouse.
            SearchString = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & CODBAR & "',@Data,'SCARICO','" & qfinale & "','" & IDMagazzino & "','" & IDMagazzino & "')"
            BusCommand2 = New MySqlCommand(SearchString, objConnection)
            ' The date goes in as a parameter, so the driver formats it for MySQL.
            BusCommand2.Parameters.AddWithValue("@Data", dt)
            Dim BusDataAdapter2 As MySqlDataAdapter = BusCommand2.ExecuteScalar()
        Else
            qfinale = qd
            SearchString = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & CODBAR & "',@Data,'CARICO','" & qfinale & "','" & IDMagazzino & "','" & IDMagazzino & "')"
            BusCommand2 = New MySqlCommand(SearchString, objConnection)
            BusCommand2.Parameters.AddWithValue("@Data", dt)
            Dim BusDataAdapter2 As MySqlDataAdapter = BusCommand2.ExecuteScalar()
        End If

        ' Closed here because sincronizza opens and closes the local connection itself.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If ModuloROL = 1 Then
            ConnessioneInternet()
            ' Only a modem or LAN flag passes, so any other value, including 84 listed below,
            ' shows the no-connection message.
            If Connessione = True And (StatoInternet And 3) <> 0 Then
                'le connessioni a internet da me utilizzate
                'Connessione tramite LAN = 81
                'Connessione tramite Wireless = 18
                'Connessione telefonica = 82
                'Connessione tramite provider = 86
                'Connessione senza provider (richiede password) = 84
                If IDRete <> "" Then sincronizza()
            Else
                ' Me.Close does not end this method, so the operation log below is still written.
                MsgBox("Nessuna connessione Internet!" & Chr(13) & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                Me.Close()
            End If
        End If

        ' Reopened because it was closed above before the sync step.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The user name is taken from the main form, not from this form's TextBox6.
        Dim STRINGA As String = Principale.TextBox6.Text

        ' Ora joins the formatted date with H:M:S without zero padding. For example, hour 9,
        ' minute 5, second 7 gives "9:5:7".
        SearchString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") _
                        & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente)"
        Dim BusCommand3 As New MySql.Data.MySqlClient.MySqlCommand(SearchString, objConnection)
        ' qfinale is always positive, so the text does not say whether the movement was a load or
        ' an unload.
        BusCommand3.Parameters.AddWithValue("@Testo", "Movimento Mod VENDITA merce: " & TextBox1.Text & "  Q.tà " & qfinale & "  Data " & DateTimePicker1.Value)
        BusCommand3.Parameters.AddWithValue("@Utente", STRINGA)
        Dim BusDataAdapter3 As MySqlDataAdapter = BusCommand3.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Normal completion also reaches this label. Err.Number is 0 then, so nothing is shown or logged.
EH:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each error appends one line to Error.log beside the executable, with an unpadded
            ' day/month/year and hour:minute stamp.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number() & " Line:" & Err.Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Else
        End If
    End Sub
#End Region

#Region " INZIO GESTIONE COLLEGAMENTI IN RETE "
    Dim ID As Integer
    ''' <summary>
    ''' Suffix of the remote table name `TAB&lt;IDRete&gt;`. When it is empty, movimento skips the
    ''' sync.
    ''' </summary>
    Dim IDRete As String
    ''' <summary>
    ''' Remote rows are keyed by barcode together with this value, so each local site keeps its own
    ''' quantity.
    ''' </summary>
    Dim NomeLocale As String
    ''' <summary>
    ''' Returns True when Windows reports a connection and writes the connection-type flag bits into
    ''' Description.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    ''' <summary>
    ''' Stores the wininet result and flags in the fields that movimento tests right after calling
    ''' this.
    ''' </summary>
    Private Sub ConnessioneInternet()
        Dim Descrizione As Integer
        Connessione = InternetGetConnectedState(Descrizione, 0)
        StatoInternet = Descrizione
    End Sub

    ''' <summary>
    ''' Mirrors qd into the remote table `TAB&lt;IDRete&gt;`. It adds qd to the existing row's Qt,
    ''' or inserts a row whose Qt is qd. Local lookups finish before the remote connection is
    ''' opened.
    ''' </summary>
    Private Sub sincronizza()

        Dim SearchString As String
        Dim qd As Integer
        Dim objCommand2 As MySqlCommand
        Dim objDataReader As MySqlDataReader

        ' Recomputed from the same fields, so it equals the qd that movimento just recorded.
        qd = QtaTFpre - Int(TextBox32.Text)
        If qd = 0 Then Exit Sub

        Dim CODBAR As Integer
        Dim strCODBAR As String
        Dim strDESC As String


        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SearchString = "SELECT IDMerce FROM StatCli WHERE ID=@ID"
        objCommand2 = New MySqlCommand(SearchString, objConnection)
        objCommand2.Parameters.AddWithValue("@ID", TextBox34.Text)
        objDataReader = objCommand2.ExecuteReader()
        objDataReader.Read()
        CODBAR = objDataReader.Item(0)
        objDataReader.Close()

        ' The barcode and Campo1 text identify the goods on the remote side, where the local Merce
        ' ID means nothing.
        SearchString = "SELECT CODBAR,Campo1 FROM Merce WHERE ID=" & CODBAR
        objCommand2 = New MySqlCommand(SearchString, objConnection)
        objDataReader = objCommand2.ExecuteReader()
        objDataReader.Read()
        strCODBAR = objDataReader.Item(0).ToString
        strDESC = objDataReader.Item(1).ToString
        objDataReader.Close()
        ' The local connection is closed before the remote one is opened.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Dim Conta As Integer

        'controllo effettuato sul database di rete ----------------------------------------
        If objConnection3.State = ConnectionState.Closed Then objConnection3.Open()
        ' Table names cannot be SQL parameters, so IDRete is concatenated inside backticks. The
        ' other values are bound as parameters.
        SearchString = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"
        objCommand2 = New MySqlCommand(SearchString, objConnection3)
        objCommand2.Parameters.AddWithValue("@CodBar", strCODBAR)
        objCommand2.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        objDataReader = objCommand2.ExecuteReader()
        objDataReader.Read()
        Conta = objDataReader.Item(0)
        objDataReader.Close()

        ' Example: a remote Qt of 10 with qd -3 gives QTfinale 7.
        If Conta > 0 Then
            'se la merce è gia censita la aggiorniamo
            Dim QTfinale As Integer
            Dim QTariale As Integer
            SearchString = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale"
            objCommand2 = New MySqlCommand(SearchString, objConnection3)
            objCommand2.Parameters.AddWithValue("@CodBar", strCODBAR)
            objCommand2.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            objDataReader = objCommand2.ExecuteReader()
            objDataReader.Read()
            QTariale = objDataReader.Item(0)
            objDataReader.Close()
            QTfinale = QTariale + qd

            ' Qt is sent as quoted text and Data as year-month-day without zero padding. MySQL
            ' converts both to the column types.
            SearchString = "UPDATE `TAB" & IDRete & "` SET `Qt`='" & QTfinale & " ', Data='" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "' WHERE `CodBar`=@CodBar AND `NomeLocale`= @NomeLocale"
            objCommand2 = New MySqlCommand(SearchString, objConnection3)
            objCommand2.Parameters.AddWithValue("@CodBar", strCODBAR)
            objCommand2.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            Dim objAdapter3 As MySqlDataAdapter = objCommand2.ExecuteScalar()
        Else
            'se la merce non è già censita la inseriamo
            SearchString = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`) VALUES "
            ' A new row starts at qd itself, which is negative when the change was an unload.
            SearchString = SearchString & "(NULL,'" & qd & "',@CodBar,@Desc,@NomeLocale,'" & Date.Today.Year.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Day.ToString & "');"
            objCommand2 = New MySqlCommand(SearchString, objConnection3)
            objCommand2.Parameters.AddWithValue("@CodBar", strCODBAR)
            objCommand2.Parameters.AddWithValue("@Desc", strDESC)
            objCommand2.Parameters.AddWithValue("@NomeLocale", NomeLocale)
            Dim objAdapter3 As MySqlDataAdapter = objCommand2.ExecuteScalar()
        End If

        ' Closed only when open, which matches the open check above.
        If objConnection3.State = ConnectionState.Open Then objConnection3.Close()
    End Sub
#End Region

End Class
