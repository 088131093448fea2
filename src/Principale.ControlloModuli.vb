' Reads unlock records from the form's OLE DB database to decide which optional menus the main
' form shows or enables. It also decides whether this station runs as server or client, toggles a
' toolbar clock, and shows a birthday reminder. Each module check reads the key from DatiSoftware
' row ID 0, appends a module-specific suffix, and counts matching Table19 rows; a count of exactly
' 1 unlocks the module. Every method shares objConnection, opening it when closed and closing it
' before returning. The client database path is kept in Table19's NET row with every character
' shifted by 3, and TextBox5 ends up holding the database file path in use.
Imports System.Data.OleDb
Imports System.Diagnostics

Partial Public Class Principale
    Inherits System.Windows.Forms.Form

    ' MODIFICATO(RICERCA ONLINE / FATTURE PLUS / FIDELITY)
#Region "Attivazione Modulo RICERCA ONLINE"
    ''' <summary>
    ''' Unlocks the online product search. On a match it shows the menu and fills text boxes with
    ''' the registered ID and shop name from ReteOnLine, plus the remote MySQL domain, database,
    ''' user and password from the matched Table19 row. Otherwise the separator is still shown but
    ''' the menu item is disabled.
    ''' </summary>
    Private Sub ModuloRicercaOnLine()
        ' Any failing statement is skipped. If the key or count cannot be read, Risultato keeps
        ' its default 0 and the locked branch runs.
        On Error Resume Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' SBLOCCO KEY
        Dim myQuery As String = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()

        ' CHIAVE is the stored unlock key, and each module check in this file combines it with its
        ' own suffix.
        Dim CHIAVE As String = CStr(myReader.Item(0))
        myReader.Close()

        Dim Risultato As Integer
        ' SBLOCCO KEY

        ' SBLOCCO RICERCA PRODOTTI ON LINE
        Dim myQuery1 As String = "SELECT Count(*) FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=?"
        Dim myCommand1 As New OleDbCommand(myQuery1, objConnection)
        ' The parameter is the key with "MMS" appended, so a key K matches only a row whose Note2
        ' is exactly "KMMS".
        myCommand1.Parameters.AddWithValue("@Note2", CHIAVE & "MMS")
        Dim myReader1 As OleDbDataReader = myCommand1.ExecuteReader()
        myReader1.Read()

        ' Only a count of exactly 1 unlocks. Both 0 and duplicate matching rows (2 or more) fall
        ' to the locked branch.
        Risultato = CInt(myReader1.Item(0))
        myReader1.Close()

        ' The connection is closed after the check and reopened below only in the unlocked branch.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' SBLOCCO RICERCA PRODOTTI ON LINE

        If Risultato = 1 Then
            ToolStripSeparator17.Visible = True
            RiceraOnLineToolStripMenuItem.Visible = True

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' PRENDE LA PAR.IVA REGISTRATA IN DATABASE
            Dim myQuery3 As String = "SELECT ID,NomeLocale FROM ReteOnLine Where CODICE=0"
            Dim myCommand3 As New OleDbCommand(myQuery3, objConnection)
            Dim myReader3 As OleDbDataReader = myCommand3.ExecuteReader()
            myReader3.Read()

            ' A zero ID in the CODICE=0 row leaves TextBoxROL and TextBoxLocal with whatever they
            ' already held.
            If myReader3.Item(0) <> 0 Then
                TextBoxROL.Text = CStr(myReader3.Item(0))
                TextBoxLocal.Text = CStr(myReader3.Item(1))
            End If

            myReader3.Close()
            ' PRENDE LA PAR.IVA REGISTRATA IN DATABASE

            ' PRENDE TUTTI I DATI PER RICERCA DATABASE REMOTO
            Dim myQuery2 As String = "SELECT CampoA6,CampoA1,CampoA3,CampoA4 FROM Table19 WHERE (CODICE='ROL' AND CampoA2='B') and Note2=?"
            ' Uses the same filter and parameter as the count query, so with one match Read lands
            ' on that single row.
            Dim myCommand2 As New OleDbCommand(myQuery2, objConnection)
            myCommand2.Parameters.AddWithValue("@Note2", CHIAVE & "MMS")
            Dim myReader2 As OleDbDataReader = myCommand2.ExecuteReader()
            myReader2.Read()

            TextBoxDominioMySql.Text = myReader2.Item(0).ToString
            TextBoxDataBaseMySql.Text = myReader2.Item(1).ToString
            TextBoxUserMySql.Text = myReader2.Item(2).ToString
            TextBoxPassMySql.Text = myReader2.Item(3).ToString

            myReader2.Close()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' PRENDE TUTTI I DATI PER RICERCA DATABASE REMOTO

        Else
            ' When locked, the separator is still made visible; only the menu item is disabled.
            ToolStripSeparator17.Visible = True
            RiceraOnLineToolStripMenuItem.Enabled = False
        End If

    End Sub
#End Region
#Region "Attivazione Modulo FATTURE PLUS"
    ''' <summary>
    ''' Sets the electronic invoicing and protocol menus, plus the SI/NO flag in TextBox7, from the
    ''' FP unlock row. The install date and the fixed key literal also take part in the decision.
    ''' </summary>
    Private Sub ModuloFatturePlus()
        On Error Resume Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' SBLOCCO KEY
        Dim myQuery As String = "SELECT Sblocco,DataInstall FROM DatiSoftware WHERE ID=0"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()

        Dim CHIAVE As String = CStr(myReader.Item(0))
        ' DataI is the install date from DatiSoftware, compared below with a fixed cutoff date.
        Dim DataI As Date = myReader.Item(1)
        myReader.Close()

        Dim Risultato As Integer
        ' SBLOCCO KEY

        ' SBLOCCO FATTURE PLUS E NUOVO PROTOCOLLO
        Dim myQuery2 As String = "SELECT Count(*) FROM Table19 WHERE (CODICE='FP' AND CampoA1='Q') and Note2=?"
        Dim myCommand2 As New OleDbCommand(myQuery2, objConnection)
        ' Matches a Table19 row with CODICE 'FP' and CampoA1 'Q' whose Note2 equals the key
        ' followed by "YLK".
        myCommand2.Parameters.AddWithValue("@Note2", CHIAVE & "YLK")
        Dim myReader2 As OleDbDataReader = myCommand2.ExecuteReader()
        myReader2.Read()

        Risultato = CInt(myReader2.Item(0))
        myReader2.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ' SBLOCCO FATTURE PLUS E NUOVO PROTOCOLLO

        Dim Data1 As Date = "18/01/2013"

        ' There are three outcomes. A count of 1 gives the plain labels with both items enabled.
        ' With no match, a key equal to the literal plus an install date before the cutoff gives
        ' the "(mod agg)" labels with both items enabled. Anything else shows NO, keeps invoicing
        ' enabled with the "(mod agg)" label, and disables Protocollo.
        If Risultato = 1 Or (CHIAVE = "0000000000" And DataI < Data1) Then
            TextBox7.Text = "SI"
            If Risultato = 1 Then
                FatturazioneElettronicaToolStripMenuItem.Enabled = True
                FatturazioneElettronicaToolStripMenuItem.Text = "Fatturazione Elettronica"
                ProtocolloToolStripMenuItem.Enabled = True
                ProtocolloToolStripMenuItem.Text = "Protocollo"
            Else
                FatturazioneElettronicaToolStripMenuItem.Enabled = True
                FatturazioneElettronicaToolStripMenuItem.Text = "Fatturazione Elettronica (mod agg)"
                ProtocolloToolStripMenuItem.Enabled = True
                ProtocolloToolStripMenuItem.Text = "Protocollo (mod agg)"
            End If
        Else
            TextBox7.Text = "NO"
            FatturazioneElettronicaToolStripMenuItem.Enabled = True
            FatturazioneElettronicaToolStripMenuItem.Text = "Fatturazione Elettronica (mod agg)"
            ProtocolloToolStripMenuItem.Enabled = False
            ProtocolloToolStripMenuItem.Text = "Protocollo (mod agg)"
        End If
        ' This runs after the branches, so the literal key re-enables Protocollo whatever the
        ' install date, even when TextBox7 says NO.
        If CHIAVE = "0000000000" Then
            ProtocolloToolStripMenuItem.Enabled = True
        End If

    End Sub
#End Region
    ' MODIFICATO(RICERCA ONLINE / FATTURE PLUS / FIDELITY)

#Region "Attivazione Ricevute Fiscal"
    ''' <summary>
    ''' Shows the fiscal receipts menu item and its separator only if a query on RicevuteFiscali
    ''' succeeds. The row count itself is not used; only success or exception matters.
    ''' </summary>
    Private Sub controlloRicevutaFiscale()

        ' The connection is opened outside the Try, so a failure to open reaches the caller
        ' instead of hiding the menu.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Try

            Dim myQuery2 As String = "SELECT count(*) FROM RicevuteFiscali"
            Dim myCommand2 As New OleDbCommand(myQuery2, objConnection)
            Dim myReader2 As OleDbDataReader = myCommand2.ExecuteReader()
            myReader2.Read()

            Dim conta As String = myReader2.Item(0)

            myReader2.Close()

            ToolStripMenuItem6.Visible = True
            ToolStripSeparator18.Visible = True

        Catch ex As Exception

            ' Any exception from the query, such as the table being absent, hides both entries.
            ToolStripMenuItem6.Visible = False
            ToolStripSeparator18.Visible = False

        End Try

        ' This runs after the Try/Catch, so the connection is closed on both paths.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub
#End Region
#Region "Attivazione Modulo FIDELITY"
    ''' <summary>
    ''' Enables the Prodotti menu item and shows separator 16 when the TF unlock row matches or the
    ''' key equals the literal. Otherwise both are disabled or hidden.
    ''' </summary>
    Private Sub ModuloFidelity()
        On Error Resume Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' SBLOCCO KEY
        Dim myQuery As String = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()

        Dim CHIAVE As String = CStr(myReader.Item(0))
        myReader.Close()

        Dim RisultatoFidelity As Integer
        ' SBLOCCO KEY

        Dim myQuery1 As String = "SELECT Count(*) FROM Table19 WHERE (CODICE='TF' AND CampoA1='C') And Note2=?"
        Dim myCommand1 As New OleDbCommand(myQuery1, objConnection)
        ' The suffix here is "X1X" on Note2, with CODICE 'TF' and CampoA1 'C'.
        myCommand1.Parameters.AddWithValue("@Note2", CHIAVE & "X1X")
        Dim myReader1 As OleDbDataReader = myCommand1.ExecuteReader()
        myReader1.Read()

        RisultatoFidelity = CInt(myReader1.Item(0))
        myReader1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If RisultatoFidelity = 1 Or CHIAVE = "0000000000" Then
            ProdottiToolStripMenuItem1.Enabled = True
            ToolStripSeparator16.Visible = True
        Else
            ProdottiToolStripMenuItem1.Enabled = False
            ToolStripSeparator16.Visible = False
        End If

    End Sub
#End Region

#Region "Attivazione Modulo PRIMA NOTA"
    ''' <summary>
    ''' Enables the Prima Nota menu and its separator on a PN unlock match or the literal key. It
    ''' works like the Fidelity check apart from the column and suffix used.
    ''' </summary>
    Private Sub ModuloPrimaNota()
        On Error Resume Next

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' SBLOCCO KEY
        Dim myQuery As String = "SELECT Sblocco FROM DatiSoftware WHERE ID=0"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()

        Dim CHIAVE As String = CStr(myReader.Item(0))
        myReader.Close()

        Dim RisultatoPN As Integer
        ' SBLOCCO KEY

        Dim myQuery1 As String = "SELECT Count(*) FROM Table19 WHERE (CODICE='PN' AND CampoA3='W') and Note3=?"
        Dim myCommand1 As New OleDbCommand(myQuery1, objConnection)
        ' Unlike the other checks, this one matches on Note3, with suffix "FR" and CampoA3 'W'.
        myCommand1.Parameters.AddWithValue("@Note3", CHIAVE & "FR")
        Dim myReader1 As OleDbDataReader = myCommand1.ExecuteReader()
        myReader1.Read()

        RisultatoPN = CInt(myReader1.Item(0))
        myReader1.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Or evaluates both sides, so a duplicate PN match (count 2) still locks unless the key
        ' equals the literal.
        If RisultatoPN = 1 Or CHIAVE = "0000000000" Then
            ToolStripSeparator3.Visible = True
            PrimaNotaToolStripMenuItem.Enabled = True
        Else
            ToolStripSeparator3.Visible = False
            PrimaNotaToolStripMenuItem.Enabled = False
        End If

    End Sub

    Private Sub PrimaNotaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrimaNotaToolStripMenuItem.Click

    End Sub
#End Region

    ''' <summary>
    ''' Decides at startup between server and client mode and sets TextBox5 and the window title.
    ''' With no NET row, the local Database.mdb is used. With a stored path, the path is decoded and
    ''' used if the file exists. With a NET row but an empty path, a technician password prompt
    ''' leads to choosing and storing a server database.
    ''' </summary>
    Private Sub controlloCLIENT()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim myQuery As String = "SELECT count(*) FROM Table19 WHERE CODICE='NET'"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()
        Dim conta As Integer = CInt(myReader.Item(0))
        myReader.Close()

        ' conta counts NET rows; any value above 0 means this station was configured as a client.
        If conta > 0 Then

            ' The second count separates a NET row that has a stored path from one whose note1 is
            ' empty.
            Dim myQuery0 As String = "SELECT count(*) FROM Table19 WHERE CODICE='NET' AND note1<>''"
            Dim myCommand0 As New OleDbCommand(myQuery0, objConnection)
            Dim myReader0 As OleDbDataReader = myCommand0.ExecuteReader()
            myReader0.Read()
            Dim control As Integer = CInt(myReader0.Item(0))
            myReader0.Close()

            If control > 0 Then

                Dim myQuery1 As String = "SELECT note1 FROM Table19 WHERE CODICE='NET'"
                Dim myCommand1 As New OleDbCommand(myQuery1, objConnection)
                Dim myReader1 As OleDbDataReader = myCommand1.ExecuteReader()
                myReader1.Read()
                ' Only the first NET row returned is read, even if several exist.
                Dim stringa As String = CStr(myReader1.Item(0))
                myReader1.Close()

                Dim Caratteri() As String
                ' The array gets Length+1 slots; only the first Length are filled and read back.
                ReDim Caratteri(stringa.Length)

                Dim i As Integer
                For i = 0 To stringa.Length - 1
                    ' Decoding subtracts 3 from each character code, so a stored 'F' becomes 'C';
                    ' the encoders below add 3.
                    Caratteri(i) = Chr(Asc(stringa.Substring(i, 1)) - 3)
                Next

                TextBox5.Text = ""
                Dim xx As Integer
                For xx = 0 To stringa.Length - 1
                    TextBox5.Text = TextBox5.Text & Caratteri(xx)
                Next

                ' The decoded path is used only if that file exists right now. A network path that
                ' is unreachable at startup therefore falls back to server mode.
                If IO.File.Exists(TextBox5.Text) Then
                    MsgBox("Client Collegato.", MsgBoxStyle.Information)
                    Me.Text = "TORVALIO Negozio - modalità Client"
                Else
                    MsgBox("Impossibile trovare il Database del Server remoto." & Chr(13) & "Il software sarà avviato in modalità Server.", MsgBoxStyle.Critical)
                    ' The fallback does not touch the NET row, so the next startup tries the same
                    ' stored path again.
                    TextBox5.Text = Application.StartupPath & "\Database.mdb"
                    Me.Text = "TORVALIO Negozio - modalità Server"
                End If

            Else
                Dim InputUtente As String = InputBox("", "Inserire la password")

                ' The expected password is built from today's date, so it changes from day to day.
                Dim pwTecnico As String = "27" & Date.Today.Month & "1676" & Date.Today.Day

                If InputUtente = pwTecnico Then

                    OpenFileDialog1.InitialDirectory = "C:\"
                    OpenFileDialog1.Filter = "Text Files (*.mdb)|*.mdb"
                    OpenFileDialog1.ShowDialog()

                    ' The chosen file name must contain "Database", and the match is
                    ' case-sensitive.
                    If OpenFileDialog1.CheckFileExists And OpenFileDialog1.FileName.Contains("Database") Then

                        If MsgBox("ATTENZIONE !!!" & Chr(13) & "Si sta per impostare il percorso di rete del cliente." & Chr(13) & "PROCEDERE?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                            Dim stringa As String = ""
                            TextBox5.Text = OpenFileDialog1.FileName

                            Dim xx As Integer
                            For xx = 0 To OpenFileDialog1.FileName.Length - 1
                                ' Each character is shifted up by 3, the inverse of the decoding
                                ' above; for example, 'C' is stored as 'F'.
                                stringa = stringa & Chr(Asc(OpenFileDialog1.FileName.Substring(xx, 1)) + 3)
                            Next

                            ' INSERIMENTO IN Table19 DEL PERCORSO DEL DATABASE
                            Dim myquery2 As String = "UPDATE Table19 SET note1=? WHERE CODICE='NET'"
                            Dim mycommand2 As New OleDbCommand(myquery2, objConnection)
                            mycommand2.Parameters.AddWithValue("@note1", stringa)
                            Dim myreader2 As OleDbDataAdapter = mycommand2.ExecuteScalar()
                            ' INSERIMENTO IN Table19 DEL PERCORSO DEL DATABASE

                            MsgBox("Client Collegato.", MsgBoxStyle.Information)
                            Me.Text = "TORVALIO Negozio - modalità Client"

                        Else
                            MsgBox("Operazione annullata!" & Chr(13) & "Il software sarà avviato in modalità Server.", MsgBoxStyle.Information)
                            TextBox5.Text = Application.StartupPath & "\Database.mdb"
                            Me.Text = "TORVALIO Negozio - modalità Server"
                        End If

                    Else
                        MsgBox("Operazione Annullata!" & Chr(13) & "Collegamento non effettuato." & Chr(13) & Chr(13) & "Il software sarà avviato in modalità Server.", MsgBoxStyle.Information)
                        TextBox5.Text = Application.StartupPath & "\Database.mdb"
                        Me.Text = "TORVALIO Negozio - modalità Server"
                    End If

                Else
                    MsgBox("Password Errata!" & Chr(13) & "Il software sarà avviato in modalità Server.", MsgBoxStyle.Information)
                    TextBox5.Text = Application.StartupPath & "\Database.mdb"
                    Me.Text = "TORVALIO Negozio - modalità Server"
                End If

            End If
        Else
            TextBox5.Text = Application.StartupPath & "\Database.mdb"
            Me.Text = "TORVALIO Negozio - modalità Server"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Switches this station between server and client, keyed on whether any NET row exists. Going
    ''' to client stores the encoded server path and copies the server's first Operazioni date into
    ''' DataInstall. Going to server deletes the NET rows and copies the local first Operazioni
    ''' date. Both paths then start a fresh instance and close this form.
    ''' </summary>
    Private Sub ServerClientToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerClientToolStripMenuItem.Click

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim myQuery As String = "SELECT count(*) FROM Table19 WHERE CODICE='NET'"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()
        Dim conta As Integer = CInt(myReader.Item(0))
        myReader.Close()

        If conta = 0 Then
            If MsgBox("Questa postazione è attualmente impostata come SERVER." & Chr(13) & "Si desidera modificarla in modalità CLIENT?".ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                OpenFileDialog1.InitialDirectory = "C:\"
                OpenFileDialog1.Filter = "Text Files (*.mdb)|*.mdb"
                OpenFileDialog1.ShowDialog()

                If OpenFileDialog1.CheckFileExists And OpenFileDialog1.FileName.Contains("Database") Then

                    If MsgBox("ATTENZIONE !!!" & Chr(13) & "Si sta per impostare il percorso di rete del cliente." & Chr(13) & "PROCEDERE?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                        Dim stringa As String = ""
                        TextBox5.Text = OpenFileDialog1.FileName

                        ' This separate connection points at the chosen server file and is used
                        ' only to read its Operazioni table.
                        Dim objConnectionSERVER As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

                        Dim xx As Integer
                        For xx = 0 To OpenFileDialog1.FileName.Length - 1
                            stringa = stringa & Chr(Asc(OpenFileDialog1.FileName.Substring(xx, 1)) + 3)
                        Next
                        ' The NET row is inserted before the server is read, so it is stored even
                        ' if reading the server's dates fails afterwards.
                        myQuery = "INSERT INTO Table19 (note1,CODICE) VALUES (?,'NET')"
                        Dim myCommand12 As New OleDbCommand(myQuery, objConnection)
                        myCommand12.Parameters.AddWithValue("@note1", stringa)
                        Dim myReader12 As OleDbDataAdapter = myCommand12.ExecuteScalar()

                        If objConnectionSERVER.State = ConnectionState.Closed Then
                            objConnectionSERVER.Open()
                        End If

                        myQuery = "SELECT Data FROM Operazioni ORDER BY ID"
                        Dim myCommand10 As New OleDbCommand(myQuery, objConnectionSERVER)
                        Dim myReader10 As OleDbDataReader = myCommand10.ExecuteReader()
                        ' haRighe records whether the server's Operazioni has any row. When it is
                        ' empty, DataInstall is left unchanged.
                        Dim haRighe As Boolean = myReader10.Read()

                        Dim dataLast As Date
                        ' Because rows are ordered by ID, dataLast is the date of the lowest-ID
                        ' operation.
                        If haRighe Then dataLast = myReader10.Item(0)
                        myReader10.Close()

                        If objConnectionSERVER.State = ConnectionState.Open Then
                            objConnectionSERVER.Close()
                        End If

                        If haRighe Then
                            ' The date is written month first, so month 2, day 5 of year Y becomes
                            ' '2/5/Y'.
                            myQuery = "UPDATE DatiSoftware SET DataInstall='" & dataLast.Month & "/" & dataLast.Day & "/" & dataLast.Year & "' WHERE ID=0"
                            Dim myCommand11 As New OleDbCommand(myQuery, objConnection)
                            Dim myReader11 As OleDbDataAdapter = myCommand11.ExecuteScalar()
                        End If

                        MsgBox("Postazione impostata come CLIENT." & Chr(13) & "Il software sarà riavviato per rendere effettive le modifiche.", MsgBoxStyle.Information)
                        ' The new mode takes effect in a fresh instance started with the argument
                        ' "open". Me.Close then closes this form, and the rest of the method still
                        ' runs.
                        Process.Start(Application.ExecutablePath, "open")
                        Me.Close()
                    Else
                        MsgBox("Operazione annullata!", MsgBoxStyle.Information)
                    End If
                Else
                    MsgBox("Operazione Annullata!" & Chr(13) & "Collegamento non effettuato.", MsgBoxStyle.Information)
                End If
            Else
                MsgBox("Nessuna modifica apportata.", MsgBoxStyle.Information)
            End If
        Else
            If MsgBox("Questa postazione è attualmente impostata come CLINET." & Chr(13) & "Si desidera modificarla in modalità SERVER?".ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Deletes every NET row, so the next startup takes the server branch of
                ' controlloCLIENT.
                Dim myQuery1 As String = "DELETE FROM Table19 WHERE CODICE='NET'"
                Dim myCommand2 As New OleDbCommand(myQuery1, objConnection)
                Dim myReader2 As OleDbDataAdapter = myCommand2.ExecuteScalar()
                myQuery = "SELECT Data FROM Operazioni ORDER BY ID"
                Dim myCommand3 As New OleDbCommand(myQuery, objConnection)
                Dim myReader3 As OleDbDataReader = myCommand3.ExecuteReader()
                ' Here the first Operazioni date comes from the local database reached through
                ' objConnection.
                myReader3.Read()

                Dim dataLast As Date = myReader3.Item(0)
                myReader3.Close()

                myQuery = "UPDATE DatiSoftware SET DataInstall='" & dataLast.Month & "/" & dataLast.Day & "/" & dataLast.Year & "' WHERE ID=0"
                Dim myCommand14 As New OleDbCommand(myQuery, objConnection)
                Dim myReader14 As OleDbDataAdapter = myCommand14.ExecuteScalar()

                TextBox5.Text = Application.StartupPath & "\Database.mdb"
                MsgBox("Postazione impostata come SERVER." & Chr(13) & "Il software sarà riavviato per rendere effettive le modifiche.", MsgBoxStyle.Information)
                Process.Start(Application.ExecutablePath, "open")
                Me.Close()
            Else
                MsgBox("Nessuna modifica apportata.", MsgBoxStyle.Information)
            End If
        End If

        ' Reached on every branch, including after Me.Close, so the shared connection is closed.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Formats the current time as "HH : MM : SS", padding each part below 10 with a leading zero.
    ''' For example, hour 9, minute 5 and second 30 give "09 : 05 : 30".
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim min, sec, hour As String

        If Date.Now.Hour < 10 Then
            hour = "0"
        Else
            hour = ""
        End If

        If Date.Now.Minute < 10 Then
            min = "0"
        Else
            min = ""
        End If

        If Date.Now.Second < 10 Then
            sec = "0"
        Else
            sec = ""
        End If
        ClockToolStripMenuItem.Text = CStr(hour & System.DateTime.Now.Hour & " : " & min & System.DateTime.Now.Minute & " : " & sec & System.DateTime.Now.Second)
    End Sub

    ''' <summary>
    ''' Starts the clock with a 1000 ms tick when the timer is off. When it is on, it stops the
    ''' timer and restores the "Orario" caption.
    ''' </summary>
    Private Sub ClockToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockToolStripMenuItem.Click
        If Timer1.Enabled = False Then
            Timer1.Interval = 1000
            Timer1.Enabled = True
        Else
            Timer1.Enabled = False
            ClockToolStripMenuItem.Text = "Orario"
        End If
    End Sub

    ''' <summary>
    ''' Lists every Anagrafica person whose stored date in column 5 has today's month and day,
    ''' sorted by Cognome, and shows them in one message box.
    ''' </summary>
    Private Sub compleanni()

        Dim myConnection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TextBox5.Text & ";Persist Security Info=False")

        Dim myDate As Date
        Dim myPass As Date
        Dim dataTest As Date
        Dim mes As String
        Dim ggg As Integer
        Dim mmm As Integer

        myDate = DateTime.Now.Date
        ' The header takes the first 10 characters of the current date-time text, so its content
        ' depends on the culture's date format.
        mes = "Compleanni di oggi " & DateTime.Now.ToString.Substring(0, 10) & " :" & Chr(13) & Chr(13)
        ' The header length is saved so that it can be checked later whether any names were
        ' appended.
        Dim lunghezzaIntestazione As Integer = mes.Length

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim myQuery As Object = "SELECT Count(*) FROM Anagrafica"
        Dim myCommand As New OleDbCommand(myQuery, objConnection)
        Dim myReader As OleDbDataReader = myCommand.ExecuteReader()
        myReader.Read()

        ' Quanti comes from a separate count query and sets how many rows the loop below reads.
        Dim Quanti As Integer = CInt(myReader.Item(0))
        myReader.Close()

        If Quanti > 0 Then
            myQuery = "SELECT * FROM Anagrafica ORDER BY Cognome"
            Dim myCommand5 As New OleDbCommand(myQuery, objConnection)
            Dim myReader5 As OleDbDataReader = myCommand5.ExecuteReader()

            Dim k As Integer
            For k = 0 To Quanti - 1
                myReader5.Read()
                ' Column 5 of Anagrafica is read as the person's date.
                myPass = myReader5.Item(5)

                ' Whether or not the month/day/year text parses under the current culture, the
                ' stored month is compared with today's month and the stored day with today's day.
                If Date.TryParse(myPass.Month.ToString & "/" & myPass.Day.ToString & "/" & myPass.Year.ToString, dataTest) Then
                    mmm = myPass.Month
                    ggg = myPass.Day
                Else
                    mmm = myPass.Month
                    ggg = myPass.Day
                End If

                ' The year is ignored. A stored date with month 3 and day 14 matches whenever
                ' today is 14 March, whatever year it holds.
                If myDate.Month = mmm And myDate.Day = ggg Then
                    ' When column 1 is not blank after trimming trailing spaces, it is shown in
                    ' parentheses before columns 2 and 3.
                    If myReader5.Item(1).ToString.TrimEnd(" ").Length > 0 Then
                        mes = mes & "(" & myReader5.Item(1).ToString & ")" & myReader5.Item(2).ToString & " " & myReader5.Item(3).ToString & Chr(13)
                    Else
                        mes = mes & myReader5.Item(2).ToString & " " & myReader5.Item(3).ToString & Chr(13)
                    End If
                End If

            Next
            ' Checked before the greeting is appended, because the greeting would otherwise always
            ' make the message longer than the header.
            Dim conNomi As Boolean = mes.Length > lunghezzaIntestazione
            mes = mes & Chr(13) & "Tanti Auguri anche da TORVALIO!"

            If conNomi Then
                MsgBox(mes, vbInformation, "Avviso Compleanni")
            End If

            myReader5.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

#Region "Gestione Magazzino"
    ''' <summary>
    ''' Opens the goods history as an MDI child when controlli() returns 0, choosing between two
    ''' forms by TextBoxiMerce. Otherwise it reports a database problem. ReFunControlli is reset to
    ''' 0 afterwards in both cases.
    ''' </summary>
    Private Sub StoricoMerceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StoricoMerceToolStripMenuItem.Click

        If controlli() = 0 Then

            ' A value of exactly "0" opens StoricoMerce; any other text, including empty, opens
            ' zStoricoMerce.
            If TextBoxiMerce.Text = "0" Then
                StoricoMerce.MdiParent = Me
                StoricoMerce.Show()
            Else
                zStoricoMerce.MdiParent = Me
                zStoricoMerce.Show()
            End If

        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If

        ReFunControlli = 0

    End Sub

    ''' <summary>
    ''' Uses the same controlli() gate and ReFunControlli reset as the history handler, but always
    ''' opens StatisticheMerce.
    ''' </summary>
    Private Sub StatisticheMerceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatisticheMerceToolStripMenuItem.Click

        If controlli() = 0 Then
            StatisticheMerce.MdiParent = Me
            StatisticheMerce.Show()
        Else
            MsgBox("Problema al DataBase!", MsgBoxStyle.Exclamation)
        End If

        ReFunControlli = 0

    End Sub
#End Region

End Class
