' Records a CARICO (load) movement of goods into a chosen warehouse, and shows the item's stock in
' that warehouse up to the picked date. movimento looks up the item and warehouse IDs and inserts
' the Movimenti row. When ModuloROL is 1 it may then push the quantity to a network table through
' sincronizza on objConnection3, and it finally writes an Operazioni log row. calcolagiacenza
' rebuilds the stock from Movimenti when the warehouse selection changes, and Button4 fills
' TextBox1 with a generated EAN-13 or UPC-A code that passes the check-digit test and is not yet
' in Merce. The form's text boxes are shared state: movimento doubles the single quotes in them
' before its queries and halves them again afterwards or in its error handler.
Partial Public Class zCaricoMerce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection flags filled by InternetGetConnectedState through its ByRef argument;
    ''' ConnessioneInternet sets it together with Connessione.
    ''' </summary>
    Dim StatoInternet As Int32
    ''' <summary>
    ''' Result of the last connectivity check; movimento reads it right after calling
    ''' ConnessioneInternet to choose between syncing and the local-only warning.
    ''' </summary>
    Dim Connessione As Boolean
    ''' <summary>
    ''' Completes the network table name as TAB followed by this value in sincronizza; movimento
    ''' skips the sync when it is empty.
    ''' </summary>
    Dim IDRete As String
    ''' <summary>
    ''' Second connection, used only by sincronizza and opened and closed inside it; it must be
    ''' created before movimento reaches the sync, or reading its State fails.
    ''' </summary>
    Dim objConnection3 As MySql.Data.MySqlClient.MySqlConnection
    Private NomeLocale As String

    ''' <summary>
    ''' Windows wininet call that returns True when the system reports an Internet connection and
    ''' writes flags into Description; ReservedValue is passed as 0.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Int32, ByVal ReservedValue As Int32) As Boolean

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' The item and warehouse IDs are read before the INSERT, and the Movimenti row is written and
    ''' the connection closed before any sync, so a skipped or failed sync leaves the local movement
    ''' in place. Raddoppiati tells errore whether the fields still hold doubled quotes, so they are
    ''' halved only once. On Error GoTo sends every failure to errore, including a lookup that finds
    ''' no row.
    ''' </summary>
    Sub movimento() 'apre un movimento carico di quantita
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Raddoppiati As Boolean = True
        ' Doubles each single quote; every value bound as a parameter below is undoubled with
        ' Replace first, so the database gets the text as typed. Example: O'Neil becomes O''Neil
        ' here and O'Neil again in @CodBar.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")
        TextBox5.Text = TextBox5.Text.Replace("'", "''")
        TextBox6.Text = TextBox6.Text.Replace("'", "''")
        TextBox7.Text = TextBox7.Text.Replace("'", "''")
        TextBox8.Text = TextBox8.Text.Replace("'", "''")
        TextBox9.Text = TextBox9.Text.Replace("'", "''")
        TextBox10.Text = TextBox10.Text.Replace("'", "''")
        TextBox11.Text = TextBox11.Text.Replace("'", "''")
        TextBox12.Text = TextBox12.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")
        ComboBox1.Text = ComboBox1.Text.Replace("'", "''")

        Dim mySqlCmd As MySql.Data.MySqlClient.MySqlCommand
        Dim completodata As Date
        Dim MioDataAdapter As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim sqlcodice, sqlcodice2 As MySql.Data.MySqlClient.MySqlCommand
        Dim IdMerce, ContatoreLocale As Integer

        Dim myReader_2, myReader_3 As MySql.Data.MySqlClient.MySqlDataReader
        Dim sqlcodice_2 As MySql.Data.MySqlClient.MySqlCommand
        Dim MioDataAdapter_2 As MySql.Data.MySqlClient.MySqlDataAdapter

        Dim strSQL As String
        Dim strSQL_2 As String

        ' Recupero l'ID della merce
        strSQL = "SELECT ID FROM Merce WHERE (CODBAR=@CodBar AND CODBAR<>'' AND MultiBC=@MultiBC) OR (CODINT=@CodInt AND CODINT<>'' AND MultiBC=@MultiBC)"
        ' Matches on barcode or internal code, ignoring empty codes, and both branches require the
        ' same MultiBC value from TextBox17; if several rows match, only the first one read is
        ' used.
        sqlcodice = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        sqlcodice.Parameters.AddWithValue("@CodBar", TextBox1.Text.Replace("''", "'"))
        sqlcodice.Parameters.AddWithValue("@CodInt", TextBox2.Text.Replace("''", "'"))
        sqlcodice.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        myReader_3 = sqlcodice.ExecuteReader 'myReader_3 contiene l'ID della merce
        ' When nothing matches, Read returns False and Item(0) raises an error, which jumps to
        ' errore before anything is inserted.
        myReader_3.Read()
        IdMerce = myReader_3.Item(0)
        myReader_3.Close()

        ' Recupero l'ID del magazzino
        strSQL = "SELECT ID FROM Magazzino WHERE Nome=@Nome"
        sqlcodice2 = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        sqlcodice2.Parameters.AddWithValue("@Nome", ComboBox1.Text.Replace("''", "'"))
        myReader_2 = sqlcodice2.ExecuteReader
        myReader_2.Read() 'myReader_2 contiene l'ID del magazzino
        ' The warehouse ID for the name shown in ComboBox1; an unknown name fails the same way as
        ' an unknown item.
        ContatoreLocale = myReader_2.Item(0)
        myReader_2.Close()

        'date
        completodata = Today.Date
        ' The picker's date replaces today's date from the line above, with its time part dropped,
        ' so the movement carries the date the user chose.
        completodata = DateTimePicker1.Value.Date
        ' Both warehouse columns get the same ID because calcolagiacenza counts CARICO rows by
        ' Magazzino2.
        strSQL = "INSERT INTO Movimenti (Merce,Data,Tipologia,Quantita,Magazzino1,Magazzino2) VALUES ('" & IdMerce & "','" & Principale.DataMySql(completodata, "D") & "','CARICO',@Quantita,'" & ContatoreLocale & "','" & ContatoreLocale & "')"
        ' The IDs and date are concatenated into the SQL text as quoted literals, and only the
        ' quantity from TextBox13 is bound as a parameter.
        mySqlCmd = New MySql.Data.MySqlClient.MySqlCommand(strSQL, objConnection)
        mySqlCmd.Parameters.AddWithValue("@Quantita", TextBox13.Text.Replace("''", "'"))
        ' Executes the INSERT; from here on the movement is stored, whatever happens in the sync
        ' or log steps.
        MioDataAdapter = mySqlCmd.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


        ' Restores what the user typed. After an error, errore restores them.
        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        TextBox5.Text = TextBox5.Text.Replace("''", "'")
        TextBox6.Text = TextBox6.Text.Replace("''", "'")
        TextBox7.Text = TextBox7.Text.Replace("''", "'")
        TextBox8.Text = TextBox8.Text.Replace("''", "'")
        TextBox9.Text = TextBox9.Text.Replace("''", "'")
        TextBox10.Text = TextBox10.Text.Replace("''", "'")
        TextBox11.Text = TextBox11.Text.Replace("''", "'")
        TextBox12.Text = TextBox12.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")
        ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
        ' The fields now hold undoubled text, so errore must not halve them again: a typed a''b
        ' would otherwise be saved back into the box as a'b.
        Raddoppiati = False

        ' Sync runs only when ModuloROL is 1, the connection check succeeds, and IDRete is not
        ' empty. When the check fails, the movement has already been committed locally above,
        ' and the form closes.
        If ModuloROL = 1 Then
            ConnessioneInternet()
            If Connessione = True Then
                If IDRete <> "" Then
                    ' With an empty IDRete nothing is synced and no message is shown.
                    sincronizza()
                End If
            Else
                MsgBox("Nessuna connessione Internet!" & Chr(13) & "La merce sarà caricata solamente in locale.", MsgBoxStyle.Critical)
                ' Closing the form does not return from this method, so the log insert below is
                ' still attempted.
                Me.Close()
            End If
        End If


        ' Inserimento su Log
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim codiceOP As String
        codiceOP = My.Forms.Principale.TextBox6.Text
        ' Doubling here and undoubling at binding cancel out, so @Utente receives the operator
        ' code exactly as it appears in Principale's TextBox6.
        codiceOP = codiceOP.Replace("'", "''")

        ' Only the two fields that appear in the log text are doubled again, and they are halved
        ' back right after the insert.
        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox13.Text = TextBox13.Text.Replace("'", "''")

        ' Ora is built as hour:minute text, for example 9:5 at 09:05, parsed with CDate and passed
        ' to DataMySql with an empty second argument, so seconds are not kept.
        strSQL_2 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & My.Forms.Principale.DataMySql(Now.Date, "D") & "','" & My.Forms.Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), "") & "',@Testo,@Utente)"
        sqlcodice_2 = New MySql.Data.MySqlClient.MySqlCommand(strSQL_2, objConnection)
        ' The log text includes the picker's full value, time included, and the warehouse name as
        ' currently shown in ComboBox1.
        sqlcodice_2.Parameters.AddWithValue("@Testo", "Movimento CARICO merce: " & TextBox1.Text.Replace("''", "'") & "  Q.tà " & TextBox13.Text.Replace("''", "'") & "  Data " & DateTimePicker1.Value & " Magazzino: " & ComboBox1.Text)
        sqlcodice_2.Parameters.AddWithValue("@Utente", codiceOP.Replace("''", "'"))
        MioDataAdapter_2 = sqlcodice_2.ExecuteScalar

        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox13.Text = TextBox13.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached by falling through after success, where Err.Number is 0 and the sub exits, and by a jump
' on any failure.
errore:
        If Err.Number <> 0 Then
            ' Closes the shared connection on every failure, so later handlers find it closed and
            ' open it themselves.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            If Raddoppiati Then
                TextBox1.Text = TextBox1.Text.Replace("''", "'")
                TextBox2.Text = TextBox2.Text.Replace("''", "'")
                TextBox3.Text = TextBox3.Text.Replace("''", "'")
                TextBox4.Text = TextBox4.Text.Replace("''", "'")
                TextBox5.Text = TextBox5.Text.Replace("''", "'")
                TextBox6.Text = TextBox6.Text.Replace("''", "'")
                TextBox7.Text = TextBox7.Text.Replace("''", "'")
                TextBox8.Text = TextBox8.Text.Replace("''", "'")
                TextBox9.Text = TextBox9.Text.Replace("''", "'")
                TextBox10.Text = TextBox10.Text.Replace("''", "'")
                TextBox11.Text = TextBox11.Text.Replace("''", "'")
                TextBox12.Text = TextBox12.Text.Replace("''", "'")
                TextBox13.Text = TextBox13.Text.Replace("''", "'")
                ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
            End If
            ' Str puts a leading space before a positive number, so the message reads like
            ' Unexpected error 5.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the startup folder, creating the file if
            ' it is absent, with day/month/year, hour:minute, number and description.
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", (Date.Now.Day).ToString & "/" & (Date.Now.Month).ToString & "/" & (Date.Now.Year).ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Only asks Windows for the local connection state; no remote server is contacted, so True
    ''' does not prove the network table can be reached.
    ''' </summary>
    Private Sub ConnessioneInternet() 'controllo connessione internet
        Dim x As Integer
        Connessione = InternetGetConnectedState(x, 0)
        StatoInternet = x
    End Sub

    ''' <summary>
    ''' Has no Handles clause, unlike ComboBox1_SelectedIndexChanged_1, which handles the event and
    ''' also recomputes the stock.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub


    ''' <summary>
    ''' Has no Handles clause; TextBox13_TextChanged_1 is the handler wired to TextBox13.
    ''' </summary>
    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        provabottone()
    End Sub

    ''' <summary>
    ''' The button's caption chooses which barcode form opens, as an MDI child of Principale; any
    ''' other caption does nothing.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Button3.Text = "Stampa EAN-13" Then

            My.Forms.CodBarCreator.MdiParent = My.Forms.Principale
            My.Forms.CodBarCreator.Show()
        End If
        If Button3.Text = "Stampa UPC" Then

            My.Forms.CodBarCreatorUPC.MdiParent = My.Forms.Principale
            My.Forms.CodBarCreatorUPC.Show()
        End If

    End Sub

    ''' <summary>
    ''' Swallows every typed character, so a warehouse can only be picked from the list and
    ''' ComboBox1.Text always holds an existing name.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Updates the button state, then recomputes the stock for the newly selected warehouse.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        provabottone()
        calcolagiacenza()
    End Sub

    ''' <summary>
    ''' Stock = loads + incoming transfers - (unloads + outgoing transfers), counting only movements
    ''' on or before the picked date for the selected warehouse. Each SUM is guarded by a COUNT
    ''' first, because SUM over no rows gives NULL and assigning that to a Double would raise an
    ''' error.
    ''' </summary>
    Private Sub calcolagiacenza()
        On Error GoTo errore
        ' Cleared first, so the box stays blank when no code is entered or a query fails.
        TextBox14.Text = ""

        If TextBox1.Text <> "" Or TextBox2.Text <> "" Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim nummov1 As Integer
            Dim sqlnummov1, sqlmerce As String
            Dim SqlCmdnun1, SqlCmdnum4, SqlCmd3, msqlcmd3, msqlcmd4, SqlCmd_2, MultiSql As MySql.Data.MySqlClient.MySqlCommand
            Dim mioreadernumov1, mioreadernumov4, myReader2, myReaderSi, myReader_2, myReader_3, myReader_4 As MySql.Data.MySqlClient.MySqlDataReader
            Dim IdMerce, oggi As Object
            Dim datainizio As String
            Dim carico, scarico, spostamenti, spostamenti2, giacenza As Double
            Dim giacenzaultima As Object
            Dim sqlCodice2 As MySql.Data.MySqlClient.MySqlCommand
            Dim myreader11, myreader22 As MySql.Data.MySqlClient.MySqlDataReader

            oggi = Date.Today
            ' The picker date overwrites today's date, in the server's year-month-day form.
            datainizio = oggi.Month & "/" & oggi.Day & "/" & oggi.Year
            datainizio = Principale.DataMySql(DateTimePicker1.Value.Date, "D")

            ' MultiBC comes from TextBox16 here; zero matches shows a stock of 0 instead of
            ' failing on a missing ID.
            sqlmerce = "SELECT count(*) FROM Merce WHERE (CODBAR=@CodBar and MultiBC=@MultiBC ) or (CODINT=@CodInt and MultiBC=@MultiBC)"
            msqlcmd4 = New MySql.Data.MySqlClient.MySqlCommand(sqlmerce, objConnection)
            msqlcmd4.Parameters.AddWithValue("@CodBar", TextBox1.Text)
            msqlcmd4.Parameters.AddWithValue("@CodInt", TextBox2.Text)
            msqlcmd4.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
            myreader11 = msqlcmd4.ExecuteReader 'MyReader contiene il contatoredella merce
            myreader11.Read()
            nummov1 = myreader11.Item(0)
            myreader11.Close()

            If nummov1 < 1 Then
                TextBox14.Text = "0"
            Else
                ' The quantity box is enabled only after the item is found in Merce.
                TextBox13.Enabled = True

                sqlmerce = "SELECT ID FROM Merce WHERE  (CODBAR=@CodBar and MultiBC=@MultiBC ) or (CODINT=@CodInt and MultiBC=@MultiBC)"
                msqlcmd3 = New MySql.Data.MySqlClient.MySqlCommand(sqlmerce, objConnection)
                msqlcmd3.Parameters.AddWithValue("@CodBar", TextBox1.Text)
                msqlcmd3.Parameters.AddWithValue("@CodInt", TextBox2.Text)
                msqlcmd3.Parameters.AddWithValue("@MultiBC", TextBox16.Text)
                myReader_2 = msqlcmd3.ExecuteReader 'MyReader contiene l'ID della merce
                myReader_2.Read()
                IdMerce = myReader_2.Item(0)
                myReader_2.Close()

                ' Uses <= on the date, so movements dated on the picked day itself are counted.
                ' The warehouse value comes from MAGAZZINO for the selected list index.
                sqlnummov1 = "SELECT count(*) FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                SqlCmdnun1 = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                mioreadernumov1 = SqlCmdnun1.ExecuteReader 'mioreadernumov1 contiene il numero dei cariichi
                mioreadernumov1.Read()
                nummov1 = mioreadernumov1.Item(0)
                mioreadernumov1.Close()

                carico = 0
                If nummov1 > 0 Then
                    sqlnummov1 = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    MultiSql = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                    myReader2 = MultiSql.ExecuteReader
                    myReader2.Read()
                    carico = myReader2.Item(0) 'carico contiene la somma delle quantita' caricate
                    myReader2.Close()
                End If

                sqlnummov1 = "SELECT count(*) FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                SqlCmd3 = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                myReader_3 = SqlCmd3.ExecuteReader 'myReader_3 contiene il numero degli scarichi
                myReader_3.Read()
                nummov1 = myReader_3.Item(0)
                myReader_3.Close()

                scarico = 0
                If nummov1 > 0 Then
                    sqlnummov1 = "SELECT sum(Quantita) FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    MultiSql = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                    myReaderSi = MultiSql.ExecuteReader
                    myReaderSi.Read()
                    scarico = myReaderSi.Item(0) 'scarico contiene la somma delle quantita' scaricate
                    myReaderSi.Close()
                End If

                ' A transfer counts as outgoing for the warehouse stored in Magazzino1.
                sqlnummov1 = "SELECT count(*) FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                SqlCmd_2 = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                myReader_4 = SqlCmd_2.ExecuteReader 'myReader_4 contiene il numero degli spostamenti in uscita
                myReader_4.Read()
                nummov1 = myReader_4.Item(0)
                myReader_4.Close()

                spostamenti = 0
                If nummov1 > 0 Then
                    sqlnummov1 = "SELECT Quantita FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    SqlCmd_2 = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                    myReader_2 = SqlCmd_2.ExecuteReader 'myReader_2 contiene le quantita' spostate in uscita
                    ' Reads exactly as many rows as the COUNT returned and adds their quantities,
                    ' which gives the same total a SUM would.
                    For I As Integer = 0 To nummov1 - 1
                        myReader_2.Read()
                        giacenzaultima = myReader_2.Item(0)
                        spostamenti = spostamenti + myReader_2.Item(0)
                    Next
                    myReader_2.Close()
                End If

                ' A transfer counts as incoming for the warehouse stored in Magazzino2.
                sqlnummov1 = "SELECT count(*) FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                SqlCmdnum4 = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                mioreadernumov4 = SqlCmdnum4.ExecuteReader 'mioreadernumov4 contiene il numero degli spostamenti in entrata
                mioreadernumov4.Read()
                nummov1 = mioreadernumov4.Item(0)
                mioreadernumov4.Close()

                spostamenti2 = 0
                If nummov1 > 0 Then
                    sqlnummov1 = "SELECT Quantita FROM Movimenti WHERE Merce=" & IdMerce & " and DAta<='" & datainizio & "' and Tipologia='SPOSTAMENTO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
                    sqlCodice2 = New MySql.Data.MySqlClient.MySqlCommand(sqlnummov1, objConnection)
                    myreader22 = sqlCodice2.ExecuteReader 'myreader22 contiene le quantita' spostate in entrata
                    For I As Integer = 0 To nummov1 - 1
                        myreader22.Read()
                        giacenzaultima = myreader22.Item(0)
                        spostamenti2 = spostamenti2 + myreader22.Item(0)
                    Next
                    myreader22.Close()
                End If

                ' Example: loads 10, incoming 3, unloads 4, outgoing 2 gives 10 + 3 - (4 + 2) = 7.
                giacenza = carico + spostamenti2 - (scarico + spostamenti)
                ' The Double becomes text under the current culture, so 7.5 shows as 7,5 under
                ' comma-decimal settings.
                TextBox14.Text = giacenza

            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

errore:
        ' The text fields are left alone here because this method does not double their quotes.
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath & "\Error.log", (Date.Now.Day).ToString & "/" & (Date.Now.Month).ToString & "/" & (Date.Now.Year).ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)

        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox13_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        provabottone()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempicombomagazzini()
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Digits, backspace (8) and comma (44) pass. A period (46) shows the hint and is then
    ''' rejected, since it is not numeric, and every other key is blocked as well.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenziopne!" & Chr(13) & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Pasted text bypasses KeyPress, so a value that IsNumeric rejects under the current culture
    ''' is reset to 0,00 when focus leaves.
    ''' </summary>
    Private Sub TextBox4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
        If Not IsNumeric(TextBox4.Text) Then
            TextBox4.Text = "0,00"
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    ''' <summary>
    ''' Same filter as TextBox4: digits, backspace and comma pass, and a period shows the comma hint
    ''' and is blocked.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        If Asc(e.KeyChar) = 46 Then
            MsgBox("Attenziopne!" & Chr(13) & "Per le cifre decimali utilizzare la virgola.", MsgBoxStyle.Information)
        End If
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same reset as TextBox4 for non-numeric text when focus leaves.
    ''' </summary>
    Private Sub TextBox9_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.Leave
        If Not IsNumeric(TextBox9.Text) Then
            TextBox9.Text = "0,00"
        End If
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' Both branches ask for confirmation and clear the form through canc before generating;
    ''' RadioButton3 chooses EAN-13, otherwise UPC-A.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If RadioButton3.Checked = True Then
            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." & Chr(13) & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                canc()
                geberaCODBAR()
            End If
        Else
            If MsgBox("Generando un Codice a Barre i dati visualizzati saranno cancellati." & Chr(13) & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                canc()
                geberaCODBAR2()
            End If
        End If

    End Sub

    Private Sub geberaCODBAR()
        ' EAN-13: the first free code of 13 digits beginning with 100.
        geberaCODBARcifre(13)
    End Sub

    Private Sub geberaCODBAR2()
        ' UPC-A: the first free code of 12 digits beginning with 100.
        geberaCODBARcifre(12)
    End Sub

    Private Sub geberaCODBARcifre(ByVal cifre As Integer)
        ' Starts from the highest code of the series in Merce (or 100 followed by zeros) and
        ' takes the first one whose last digit is its check digit and that Merce does not hold.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' MAX works on the text column, but every code kept has the same length and starts with
        ' 100, so for all-digit codes the text order matches the numeric order.
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("SELECT MAX(CODBAR) FROM Merce WHERE CODBAR LIKE '100%' AND LENGTH(CODBAR)=@cifre", objConnection)
        cmd.Parameters.AddWithValue("@cifre", cifre)
        Dim massimo As Object = cmd.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Without existing codes the search starts at 1 followed by cifre-1 zeros, for example
        ' 100000000000 for 12 digits.
        Dim valore As Int64 = CLng("1" & New String("0"c, cifre - 1))
        If Not IsDBNull(massimo) And Not massimo Is Nothing Then valore = CLng(massimo)
        Do
            Dim codice As String = valore.ToString
            ' The weight 3 falls on the digits at an odd distance from the check digit.
            Dim somma As Integer = 0
            For i As Integer = 1 To cifre - 1
                ' Example with 12 digits from 100000000000: only the first digit is nonzero and
                ' weighs 3, so the sum is 3 and the check digit is (10-3) mod 10 = 7; the loop
                ' stops at 100000000007 if that code is free. For 13 digits the first digit weighs
                ' 1, which gives 1000000000009.
                somma = somma + Int(codice.Chars(i - 1).ToString) * If((cifre - i) Mod 2 = 1, 3, 1)
            Next
            If (10 - somma Mod 10) Mod 10 = Int(codice.Chars(cifre - 1).ToString) Then
                ' The starting value is the highest code already present, so it fails this test
                ' and the search moves past it.
                If controlloESISTENZA(valore) = 1 Then
                    TextBox1.Text = codice
                    Exit Do
                End If
            End If
            ' Values that differ only in the last digit share the same weighted sum, so exactly
            ' one in each run of ten passes the check.
            valore = valore + 1
        Loop
    End Sub

    ''' <summary>
    ''' Returns 1 when no Merce row has the barcode and 0 otherwise; it opens and closes
    ''' objConnection on each call, so the generator pays one round trip per candidate.
    ''' </summary>
    Public Function controlloESISTENZA(ByVal numero) As Object
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("SELECT count(*) FROM Merce WHERE CODBAR=@codbar", objConnection)
        cmd.Parameters.AddWithValue("@codbar", CStr(numero))
        Dim totale As Object = cmd.ExecuteScalar()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If totale > 0 Then Return 0 Else Return 1
    End Function

    Private Sub sincronizza()
        ' The 'Ricerca On Line' table of the network: the loaded quantity is added to this shop's
        ' row for the barcode and identifier, or a row is made for it.
        If objConnection3.State = ConnectionState.Closed Then objConnection3.Open()
        ' The table name comes from IDRete inside backticks, because an identifier cannot be a
        ' query parameter; only the values are bound.
        Dim sqlStr As String = "SELECT count(*) FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlStr, objConnection3)
        cmd.Parameters.AddWithValue("@CodBar", TextBox1.Text)
        cmd.Parameters.AddWithValue("@NomeLocale", NomeLocale)
        cmd.Parameters.AddWithValue("@MultiBC", TextBox17.Text)
        Dim esiste As Integer = cmd.ExecuteScalar()
        If esiste > 0 Then
            sqlStr = "SELECT Qt FROM `TAB" & IDRete & "` WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
            cmd.CommandText = sqlStr
            ' Int drops any fraction, so with 4 stored, a loaded quantity of 2.5 gives 6.
            Dim quantitaNEW As Integer = cmd.ExecuteScalar() + Int(TextBox13.Text)
            sqlStr = "UPDATE `TAB" & IDRete & "` SET `Qt`=@Qt, Data=@Data WHERE `CodBar`=@CodBar AND `NomeLocale`=@NomeLocale AND `MultiBC`=@MultiBC"
            cmd.CommandText = sqlStr
            ' The same command keeps @CodBar, @NomeLocale and @MultiBC from the count query, so
            ' only @Qt and, below, @Data need adding.
            cmd.Parameters.AddWithValue("@Qt", quantitaNEW)
        Else
            sqlStr = "INSERT INTO `TAB" & IDRete & "` (`ID`, `Qt`, `CodBar`, `Desc`, `NomeLocale`, `Data`, `MultiBC`) VALUES (NULL,@Qt,@CodBar,@Desc,@NomeLocale,@Data,@MultiBC)"
            cmd.CommandText = sqlStr
            ' The new row takes the quantity text as typed and the description from TextBox3.
            cmd.Parameters.AddWithValue("@Qt", TextBox13.Text)
            cmd.Parameters.AddWithValue("@Desc", TextBox3.Text)
        End If
        ' Added after the branch because both the UPDATE and the INSERT use @Data; only the date
        ' is stored, with no time.
        cmd.Parameters.AddWithValue("@Data", Date.Today)
        cmd.ExecuteNonQuery()
        If objConnection3.State = ConnectionState.Open Then objConnection3.Close()
    End Sub

End Class
