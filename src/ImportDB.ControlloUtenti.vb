' Checks whether the demo is unlocked and how many users are active, using the shared OleDb
' connection, and drops a fixed list of tables on a MySQL server. sblocco reads the stored unlock
' value and a hardware code. It maps each digit and hyphen of the hardware code to the
' codice0A..codice0M substitutes and compares the result with the stored value, then hands over to
' controllaSECliente on both mismatch and match. ControlloUtenti counts active users and sets the
' main window's menu items to match, then opens the first-administrator form, logs a startup
' operation or opens the user selection form. Both OleDb routines open objConnection only when it
' is closed and close it on their normal path, while any error jumps to L0, which shows a message
' and appends to Error.log.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class ImportDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows InsSbloccoDEMO as an MDI child of Principale and closes it straight away, before any
    ''' database work.
    ''' </summary>
    Private Sub sblocco()
        On Error GoTo L0
            InsSbloccoDEMO.MdiParent = Principale
            InsSbloccoDEMO.Show()
            InsSbloccoDEMO.Close()

            ' Opening only when closed avoids the exception OleDb raises when Open is called on an
            ' already open connection.
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim Codes As OleDbCommand
            Dim Codes1 As OleDbCommand
            Dim datase As OleDbDataReader
            Dim SblOK As String
            Dim CodHD As String
            Dim CodiceCalcolatoHD As String
            Dim strCommand1 As String = "SELECT Sblocco FROM DatiSoftware"
            Codes = New OleDbCommand(strCommand1, objConnection)

            ' Only the first row of DatiSoftware is used. With no rows, Read returns False and
            ' Item(0) raises, sending control to L0, and a DBNull value also fails the String
            ' conversion.
            datase = Codes.ExecuteReader()

            datase.Read()

            SblOK = CType(datase.Item(0), String)

            datase.Close()

            strCommand1 = "SELECT CodiceHD FROM DatiHardware"
            Codes1 = New OleDbCommand(strCommand1, objConnection)
            Dim datase1 As OleDbDataReader = Codes1.ExecuteReader()
            datase1.Read()

            CodHD = CType(datase1.Item(0), String)
            datase1.Close()

            ' Each Replace works on the output of the one before. So if a substitute string
            ' contains a digit handled by a later step, that digit is replaced again: for example,
            ' a substitute for "0" that contains "5" would be rewritten by the "5" step. Changing
            ' the order therefore changes the computed code.
            CodiceCalcolatoHD = CodHD
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "0", codice0A)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "1", codice0B)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "2", codice0C)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "3", codice0D)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "4", codice0E)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "5", codice0F)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "6", codice0G)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "7", codice0H)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "8", codice0I)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "9", codice0L)
            CodiceCalcolatoHD = Replace(CodiceCalcolatoHD, "-", codice0M)

            ' An empty stored value means no unlock code has been entered. The local "000000000"
            ' is never written back, and this branch does not call controllaSECliente.
            If SblOK = "" Then
                SblOK = "000000000"
                objConnection.Close()
            Else
                ' A mismatch shows two messages, including the supplier number numtel, and then
                ' still continues to controllaSECliente.
                If CodiceCalcolatoHD <> SblOK Then
                    MsgBox("Codice Errato!")
                    MsgBox("Per ottenere il codice di accesso," & vbCr & "contattare il fornitore" & vbCr & "al numero telefonico : " & numtel)
                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If

                    controllaSECliente()
                Else
                    MsgBox("Codice Corretto." & vbCr & "Demo sbloccata!")
                    ' On a match, the code is written back and Licenza is set to -2 on the row
                    ' with ID=0. OleDb binds the ? placeholders by position, so "@Sblocco" is only
                    ' a label.
                    strCommand1 = "UPDATE DatiSoftware SET Sblocco=? , Licenza=-2 WHERE ID=0"
                    Dim CMD As OleDbCommand = New OleDbCommand(strCommand1, objConnection)
                    CMD.Parameters.AddWithValue("@Sblocco", SblOK)
                    Dim DAda As OleDbDataAdapter = CMD.ExecuteScalar()

                    ' After unlocking, menu item 57 of the main window is disabled.
                    Principale.ToolStripMenuItem57.Enabled = False

                    If objConnection.State = ConnectionState.Open Then
                        objConnection.Close()
                    End If

                    controllaSECliente()

                End If

            End If

' L0 is reached both by falling through and on error. On the normal path Err.Number is 0, so
' nothing is shown or logged. The log date and time are not zero-padded, so 9:05 is written as
' "9:5".
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' The three If blocks on the active-user count are separate tests. A count of zero runs the
    ''' first block, skips the other two and closes the connection at the end. A count of one leaves
    ''' early through Exit Sub, and a count above one reaches the last block.
    ''' </summary>
    Private Sub ControlloUtenti()
        On Error GoTo L0

            Dim Codes As OleDbCommand
            Dim Codes1 As OleDbCommand
            Dim Codes2 As OleDbCommand
            Dim datase1 As OleDbDataReader

            Dim CMD As OleDbCommand = New OleDbCommand
            Dim DAda As OleDbDataAdapter
            Dim Nu_U As Integer

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            CMD.Connection = objConnection

            ' count(*) always returns exactly one row, so a single Read is enough to get the
            ' number.
            Dim strCommand1 As String = "SELECT count(*) FROM Utente WHERE Attivo='SI'"
            Codes = New OleDbCommand(strCommand1, objConnection)
            datase1 = Codes.ExecuteReader()
            datase1.Read()
            Nu_U = CType(datase1.Item(0), Integer)
            datase1.Close()

            ' With no active user, every user-related menu item except 47 is disabled and the
            ' administrator entry form InsUtente is opened. Any nonzero count instead sets PRIMO
            ' to 0.
            If Nu_U = 0 Then
                Principale.ToolStripMenuItem48.Enabled = False
                Principale.ToolStripMenuItem49.Enabled = False
                Principale.ToolStripMenuItem47.Enabled = True
                Principale.ToolStripMenuItem50.Enabled = False
                Principale.ToolStripMenuItem51.Enabled = False
                Principale.ToolStripMenuItem52.Enabled = False
                Principale.ToolStripMenuItem53.Enabled = False
                Principale.ToolStripMenuItem57.Enabled = False
                Principale.ElencoUtentiToolStripMenuItem.Enabled = False
                MsgBox("Per prima cosa inserire i dati dell'Utente Amministratore")
                InsUtente.MdiParent = Principale
                InsUtente.Show()
            Else
                PRIMO = 0
            End If
            ' With exactly one active user, menu item 48 is enabled and that user's name drives
            ' the rest of this block.
            If Nu_U = 1 Then
                Principale.ToolStripMenuItem47.Enabled = False
                Principale.ToolStripMenuItem48.Enabled = True
                Principale.ToolStripMenuItem51.Enabled = False
                Principale.ToolStripMenuItem52.Enabled = False
                Principale.ElencoUtentiToolStripMenuItem.Enabled = False
                Dim nOME As String
                ' Only the active user is read, so the name is that of the single user counted
                ' above.
                Dim strCommand As String = "SELECT Nome FROM Utente WHERE Attivo='SI'"
                Codes1 = New OleDbCommand(strCommand, objConnection)
                Dim sdatase As OleDbDataReader = Codes1.ExecuteReader()
                sdatase.Read()
                nOME = CType(sdatase.Item(0), String)
                sdatase.Close()

                ' Copies the active user's name into the Utente2 row with ID=1.
                strCommand1 = "UPDATE Utente2 SET Nome = ? WHERE ID=1"
                Codes = New OleDbCommand(strCommand1, objConnection)
                Codes.Parameters.AddWithValue("@Nome", nOME)
                DAda = Codes.ExecuteScalar()
                ' Nu_U is reused for the count of inactive users. Because this block ends with
                ' Exit Sub, the Nu_U > 1 test below never sees the reused value.
                strCommand1 = "SELECT count(*) FROM Utente WHERE Attivo='NO'"
                Codes2 = New OleDbCommand(strCommand1, objConnection)
                Dim datase2 As OleDbDataReader = Codes2.ExecuteReader()
                datase2.Read()
                Nu_U = CType(datase2.Item(0), Integer)
                datase2.Close()
                ' Menu item 52 is enabled only when at least one inactive user exists.
                If Nu_U > 0 Then
                    Principale.ToolStripMenuItem52.Enabled = True
                End If

                ' The operator name logged with the operation is taken from TextBox6 of the main
                ' window.
                Dim Op As String = Principale.TextBox6.Text

                ' Only Utente is a parameter. Date and time are concatenated as text, so Now.Date
                ' follows the current culture format and the time is unpadded, for example "9:5".
                ' The doubled quote in L''Utente escapes the apostrophe inside the SQL literal.
                strCommand = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','L''Utente Amministratore ha aviato il Software',?);"
                Codes = New OleDbCommand(strCommand, objConnection)
                Codes.Parameters.AddWithValue("@Utente", Op)
                DAda = Codes.ExecuteScalar()

                If objConnection.State = ConnectionState.Open Then
                    objConnection.Close()
                End If

                ' Exit Sub also skips L0, which is why the connection is closed just above.
                Exit Sub
            End If
            ' With several active users, only menu item 47 stays enabled and the user selection
            ' form SelUtente is opened.
            If Nu_U > 1 Then
                Principale.ToolStripMenuItem47.Enabled = True
                Principale.ToolStripMenuItem48.Enabled = False
                Principale.ToolStripMenuItem49.Enabled = False
                Principale.ToolStripMenuItem50.Enabled = False
                Principale.ToolStripMenuItem51.Enabled = False
                Principale.ToolStripMenuItem52.Enabled = False
                Principale.ToolStripMenuItem53.Enabled = False
                Principale.ToolStripMenuItem57.Enabled = False
                Principale.ElencoUtentiToolStripMenuItem.Enabled = False

                SelUtente.MdiParent = Principale
                SelUtente.Show()

            End If

            ' Reached only by the zero and more-than-one cases, since the single-user case has
            ' already returned.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub
    ''' <summary>
    ''' This method has no On Error handler, so exceptions from opening the connection or running
    ''' the statement go to the caller. The local objConnection hides the class field, leaving the
    ''' OleDb connection untouched.
    ''' </summary>
    Private Sub Elimina()
        ' Server, database, user and password are concatenated from text boxes on the main window,
        ' with a 30-second connect timeout.
        Dim objConnection As New MySql.Data.MySqlClient.MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";Database=" + Principale.TextBoxiDatabase.Text + ";User=" + Principale.TextBoxiUser.Text + ";Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' A single DROP TABLE statement names every table. Without IF EXISTS, a table missing on
        ' the server makes it report an error, which reaches the caller as an exception.
        Dim SqlQ As String = "DROP TABLE `StatisticheBilancio`,`StatisticheClienti`,`Abbonamenti`,`ABBControlP`,`ABBControlS`,`AggiornamentiV`, `Allarme`, `Anagrafica`, `ARTIVA`, `ClienteDDT`, `ClienteFattura`, `ClienteFatturaR`, `ClienteOrdinazione`, `ClientePreventivo`, `ClienteRicevutaFiscale`, `Comuni`, `ContattiFornitori`, `ContenutoDDT`, `ContenutoFattura`, `ContenutoFatturaR`, `ContenutoOrdinazione`, `ContenutoPreventivo`, `ContenutoRicevutaFiscale`, `DatiDDT`, `DatiFatture`, `DatiHardware`, `DatiMail`, `DatiOrdinazione`, `DatiPreventivi`, `DatiSoftware`, `DDT`, `DettaglioLenteDX`, `DettaglioLenteSX`, `DettaglioMontatura`, `Dipendenti`, `Fatture`, `FattureR`, `Fornitori`, `TORVALIOOpzioni`, `IntestazioneDDT`, `IntestazioneFattura`, `IntestazioneFatturaR`, `IntestazioneOrdinazione`, `IntestazionePreventivi`, `IntestazioneRicevutaFiscale`, `IvaFatture`, `IvaFattureR`, `IvaOrdinazioni`, `IvaPreventivi`, `IvaRicFisc`, `LentineScheda`, `LentiOcchialiDX`, `LentiOcchialiSX`, `Listini`, `ListiniV`, `Magazzino`, `Materiale`, `Merce`, `Misura`, `Montature`, `Movimenti`, `Occhiali`, `Operazioni`, `OpzioniIva`, `Ordinazioni`, `Pagamento`, `PermessoListini`, `Preventivi`, `Privacy`, `Rappresentanti`, `ReteOnLine`, `RicevuteFiscali`, `Scadenzario`, `Scheda21Punti`, `ScontiFornitori`, `SetPointFidelity`, `SMTP`, `StatCli`, `TABAGG`, `TabCodaCaricoCodBar`, `TabCodaStampaCodBar`, `Table01`, `Table02`, `Table03`, `Table03RF`, `Table04`, `Table05`, `Table06`, `Table07`, `Table08`, `Table09`, `Table10`, `Table11`, `Table12`, `Table13`, `Table14`, `Table15`, `Table16`, `Table17`, `Table18`, `Table19`, `Table20`, `TABNumeroV`, `TabPrivacy`, `TessereFidelity`, `Utente`, `Utente2`, `Visite`;"
        Dim Cmd As New MySql.Data.MySqlClient.MySqlCommand(SqlQ, objConnection)
        ' ExecuteScalar is used only to send the statement to the server.
        Dim Da As MySql.Data.MySqlClient.MySqlDataAdapter = Cmd.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub


End Class
