' Handles settling and closing of the selected rental. Each button checks the rental's flags
' (CheckBox5 concluded, CheckBox6 settled, id in TextBox15) and calls a worker that updates the
' Noleggio table through the shared objConnection, shows the new flag on the form and appends a
' line to the Operazioni log. Each worker opens the connection only when it is closed and closes
' it after each block of statements. After the worker returns, the handler reloads the list with
' riempilistaNoleggio, and the conclude and reopen buttons also rerun CercaProdottiNoleggio.
' Concluding and reopening also move the rented product in NoleggioProdotti between a point id and
' the busy value 0, and a fifth button deletes a rental after confirmation.
Imports System.Data.OleDb 'import OLE DB Class to the page for use SQL Access Database

Partial Public Class Noleggio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Guards run in order: a rental must be selected, it must already be concluded, and it must
    ''' not be settled yet. Only then is it marked settled and the list reloaded. Only empty text is
    ''' rejected here; the id is converted with CInt inside SaldaNoleggio.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CheckBox5.Checked = False Then
            MsgBox("Il Noleggio Selezionato non può essere Saldato perchè non è Concluso!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CheckBox6.Checked = True Then
            MsgBox("Il Noleggio Selezionato è già stato Saldato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        SaldaNoleggio()
        riempilistaNoleggio()
    End Sub
    ''' <summary>
    ''' Sets Saldato=1 for the selected rental and logs the action. It then recomputes the customer
    ''' totals on the form from the grid rows that riempilistaNoleggio loaded before this change.
    ''' </summary>
    Private Sub SaldaNoleggio()
        Dim strSQL As String = ""
        Dim IDNoleggio As Integer
        IDNoleggio = CInt(TextBox15.Text)

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        '### PROCEDO AD AGGIORNARE IL PRODOTTO NEL NOLEGGIO::
        strSQL = "UPDATE Noleggio SET Saldato=1 WHERE ID=" & IDNoleggio
        'RICERCA DATABASE
        Dim commandDB1 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim drDB1 As OleDb.OleDbDataAdapter = commandDB1.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' CheckBox6 is set by hand because the grid is not reloaded until the caller runs
        ' riempilistaNoleggio after this method returns.
        CheckBox6.Checked = True

        Dim IDcliente As Integer = 0
        ' Finds the customer id (column 1) of the grid row whose column 0 equals the selected
        ' rental id. If several rows match, the last one wins. If none matches, IDcliente stays 0
        ' and the next loop sums the rows whose customer id is 0.
        For i As Integer = 0 To DataGridView3.RowCount - 1
            If DataGridView3.Item(0, i).Value = TextBox15.Text Then
                IDcliente = DataGridView3.Item(1, i).Value
            End If
        Next
        Dim tempimporto As Double = 0
        Dim tempsaldato As Integer = 1
        ' Sums column 22 over every row of that customer into TextBox20. It clears tempsaldato if
        ' any other rental of the customer still shows "NO" in column 21. The current rental is
        ' skipped in that test because its grid row still shows the state from before the update.
        ' Example: rows 7 (current, NO, 30) and 8 (not NO, 20) give 50 with CheckBox7 checked; if
        ' row 8 showed NO, CheckBox7 would be cleared.
        For i As Integer = 0 To DataGridView3.RowCount - 1
            If DataGridView3.Item(1, i).Value = IDcliente Then
                tempimporto += DataGridView3.Item(22, i).Value
                If DataGridView3.Item(21, i).Value = "NO" AndAlso DataGridView3.Item(0, i).Value <> TextBox15.Text Then
                    tempsaldato = 0
                End If
            End If
        Next
        TextBox20.Text = tempimporto
        If tempsaldato = 1 Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        '########################################
        '### INSERIMENTO OPERAZIONE UTENTE:

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'RECUPERO NOME UTENTE
        Dim user As String = Principale.TextBox6.Text
        ' The log row stores the date and the time as hour and minute joined without padding, so
        ' 9:05 is written as 9:5. User, product and customer text have single quotes doubled so
        ' they stay inside the SQL string literals.
        user = user.Replace("'", "''") 'PROTEZIONE APICI
        'INSERIMENTO VALORI DIRETTAMENTE NEL DATABASE
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Saldato il Noleggio ID:" & IDNoleggio & " Prodotto " & TextBox5.Text.Replace("'", "''") & " Cliente " & TextBox2.Text.Replace("'", "''") & "','" & user & "');"
        'RICERCA DATABASE
        Dim commandDB As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim drDB As OleDb.OleDbDataAdapter = commandDB.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        MsgBox("Noleggio Numero " & IDNoleggio & " Saldato!", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Reverts settlement. It needs a selected rental that is currently settled and does not look
    ''' at the concluded flag.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CheckBox6.Checked = False Then
            MsgBox("Il Noleggio Selezionato risulta già NON Saldato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        NONSaldaNoleggio()
        riempilistaNoleggio()
    End Sub
    ''' <summary>
    ''' Mirror of SaldaNoleggio that writes Saldato=0. It uses the same grid recomputation and a
    ''' different log text.
    ''' </summary>
    Private Sub NONSaldaNoleggio()
        Dim strSQL As String = ""
        Dim IDNoleggio As Integer
        IDNoleggio = CInt(TextBox15.Text)

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        '### PROCEDO AD AGGIORNARE IL PRODOTTO NEL NOLEGGIO::
        strSQL = "UPDATE Noleggio SET Saldato=0 WHERE ID=" & IDNoleggio
        'RICERCA DATABASE
        Dim commandDB1 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim drDB1 As OleDb.OleDbDataAdapter = commandDB1.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        CheckBox6.Checked = False


        Dim IDcliente As Integer = 0
        For i As Integer = 0 To DataGridView3.RowCount - 1
            If DataGridView3.Item(0, i).Value = TextBox15.Text Then
                IDcliente = DataGridView3.Item(1, i).Value
            End If
        Next
        Dim tempimporto As Double = 0
        ' tempsaldato starts at 0 and nothing in the loop sets it to 1, so CheckBox7 always ends
        ' unchecked here, matching a customer who now has this rental unsettled.
        Dim tempsaldato As Integer = 0
        For i As Integer = 0 To DataGridView3.RowCount - 1
            If DataGridView3.Item(1, i).Value = IDcliente Then
                tempimporto += DataGridView3.Item(22, i).Value
                If DataGridView3.Item(21, i).Value = "NO" Then
                    tempsaldato = 0
                End If
            End If
        Next
        TextBox20.Text = tempimporto
        If tempsaldato = 1 Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        '########################################
        '### INSERIMENTO OPERAZIONE UTENTE:

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'RECUPERO NOME UTENTE
        Dim user As String = Principale.TextBox6.Text
        user = user.Replace("'", "''") 'PROTEZIONE APICI
        'INSERIMENTO VALORI DIRETTAMENTE NEL DATABASE
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Impostato come NON Saldato il Noleggio ID:" & IDNoleggio & " Prodotto " & TextBox5.Text.Replace("'", "''") & " Cliente " & TextBox2.Text.Replace("'", "''") & "','" & user & "');"
        'RICERCA DATABASE
        Dim commandDB As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim drDB As OleDb.OleDbDataAdapter = commandDB.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        MsgBox("Noleggio Numero " & IDNoleggio & " NON Saldato!", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Concludes the selected rental only if it is not concluded yet. It then reloads the list and
    ''' reruns CercaProdottiNoleggio after the product's point has changed.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CheckBox5.Checked = True Then
            MsgBox("Il Noleggio Selezionato è già Concluso!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ConclusoNoleggio()
        riempilistaNoleggio()

        CercaProdottiNoleggio()

    End Sub
    ''' <summary>
    ''' Records the end date, end point and end time of the rental, puts its product at the chosen
    ''' end point, then logs the action.
    ''' </summary>
    Private Sub ConclusoNoleggio()
        Dim strSQL As String = ""
        Dim IDNoleggio As Integer
        IDNoleggio = CInt(TextBox15.Text)

        ' Access reads dates between # month first, so the picker is formatted as month/day/year;
        ' day 5 of month 3 becomes 3/5/ followed by the year.
        Dim Fine As String = (DateTimePicker2.Value.Month) & "/" & (DateTimePicker2.Value.Day) & "/" & (DateTimePicker2.Value.Year)

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The product move is best effort. The Noleggio row gives a NoleggioProdottiPerStorico id,
        ' that row gives the NoleggioProdotti id, and that product's IDPunto is set to the
        ' ComboBox7 point. A missing row (Read returns False, so indexing the reader fails) or
        ' non-numeric ComboBox7 text throws; the empty Catch swallows it and the rental is still
        ' concluded below.
        Try
            '### PROCEDO A RECUPERARE LE INFO NOLEGGIO::
            strSQL = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=?"
            Dim command01 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            command01.Parameters.AddWithValue("@ID", IDNoleggio)
            Dim dr01 As OleDb.OleDbDataReader = command01.ExecuteReader
            dr01.Read()
            Dim NOLprodID As Integer = CInt(dr01(1))
            dr01.Close()
            '#
            strSQL = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & NOLprodID
            '### PROCEDO AL RECUPERO DELLE INFO SUL PRODOTTO NEL NOLEGGIO::
            Dim command02 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            Dim dr02 As OleDb.OleDbDataReader = command02.ExecuteReader
            'CONTROLLO
            dr02.Read()
            Dim Prodotto01 As Integer = CInt(dr02(1))
            dr02.Close()
            '#
            Dim PuntoCheck01 As Integer = CInt(ComboBox7.Text)
            '#
            strSQL = "UPDATE NoleggioProdotti SET IDPunto=" & PuntoCheck01 & " WHERE ID=" & Prodotto01
            'RICERCA DATABASE
            Dim commandDB2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            Dim drDB2 As OleDb.OleDbDataAdapter = commandDB2.ExecuteScalar
        Catch ex As Exception
        End Try

        '### PROCEDO AD AGGIORNARE IL PRODOTTO NEL NOLEGGIO::
        strSQL = "UPDATE Noleggio SET Concluso=1, Fine=#" & Fine & "#, IDPuntoEND=?, Ora2=" & NumericUpDown6.Value & ", Min2=" & NumericUpDown5.Value & " WHERE ID=" & IDNoleggio
        'RICERCA DATABASE
        Dim commandDB1 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        ' OleDb binds parameters by position, so this value fills the single ? for IDPuntoEND
        ' whatever its name. The end hour and minute come from NumericUpDown6 and NumericUpDown5.
        commandDB1.Parameters.AddWithValue("@IDPuntoEND", ComboBox7.Text)
        Dim drDB1 As OleDb.OleDbDataAdapter = commandDB1.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Set by hand for the same reason as in SaldaNoleggio, because the grid reload happens in
        ' the caller.
        CheckBox5.Checked = True


        '### INSERIMENTO OPERAZIONE UTENTE:

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'RECUPERO NOME UTENTE
        Dim user As String = Principale.TextBox6.Text
        user = user.Replace("'", "''") 'PROTEZIONE APICI
        'INSERIMENTO VALORI DIRETTAMENTE NEL DATABASE
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Concluso il Noleggio ID:" & IDNoleggio & " Prodotto " & TextBox5.Text.Replace("'", "''") & " Cliente " & TextBox2.Text.Replace("'", "''") & "','" & user & "');"
        'RICERCA DATABASE
        Dim commandDB As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim drDB As OleDb.OleDbDataAdapter = commandDB.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        MsgBox("Noleggio Numero " & IDNoleggio & " Conlcuso!", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Reopening is refused for settled rentals and for rentals that are not concluded, checked in
    ''' that order.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CheckBox6.Checked = True Then
            MsgBox("Il Noleggio Selezionato risulta già Saldato e quindi non può essere riaperto!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CheckBox5.Checked = False Then
            MsgBox("Il Noleggio Selezionato risulta già NON Concluso!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        NONConclusoNoleggio()
        riempilistaNoleggio()
        CercaProdottiNoleggio()
    End Sub
    ''' <summary>
    ''' Reverses ConclusoNoleggio. It marks the product busy again (IDPunto=0), clears the end
    ''' fields of the rental and logs the action.
    ''' </summary>
    Private Sub NONConclusoNoleggio()
        Dim strSQL As String = ""
        Dim IDNoleggio As Integer
        IDNoleggio = CInt(TextBox15.Text)

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        '### PROCEDO A RECUPERARE LE INFO NOLEGGIO::
        strSQL = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=?"
        ' These first two lookups sit outside any Try, so a missing Noleggio or history row throws
        ' out of the method before anything is written.
        Dim command01 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        command01.Parameters.AddWithValue("@ID", IDNoleggio)
        Dim dr01 As OleDb.OleDbDataReader = command01.ExecuteReader
        dr01.Read()
        Dim NOLprodID As Integer = CInt(dr01(1))
        Dim newPunto As Integer = CInt(dr01(2))
        dr01.Close()
        '#
        strSQL = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & NOLprodID
        '### PROCEDO AL RECUPERO DELLE INFO SUL PRODOTTO NEL NOLEGGIO::
        Dim command02 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim dr02 As OleDb.OleDbDataReader = command02.ExecuteReader
        'CONTROLLO
        dr02.Read()
        Dim Prodotto01 As Integer = CInt(dr02(1))
        dr02.Close()
        '#
        Dim PuntoCheck01 As Integer = 0
        ' Only the NoleggioProdotti step is guarded. If it fails, the Catch warns that the product
        ' is no longer in the database and the rental is reopened anyway.
        Try
            'se riesce a recuperare il prodotto
            '#
            strSQL = "SELECT IDPunto FROM NoleggioProdotti WHERE ID=" & Prodotto01
            Dim command02B As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            Dim dr02B As OleDb.OleDbDataReader = command02B.ExecuteReader
            'CONTROLLO
            dr02B.Read()
            ' An IDPunto of 0 means the product is already out on another rental; any other value
            ' is the point where it is waiting.
            PuntoCheck01 = CInt(dr02B(0))
            dr02B.Close()

            If PuntoCheck01 = 0 Then 'la quantità presente è impegnata in un'altro noleggio
                'plausibile nelle altre 3 condizioni in cui: 1° Il punto di partenza è SEMPRE DIVERSO da 0 poichè non viene calcolata l'occupazione in questo frangente, 2° il cliente può concludere un noleggio non con l'ultimo prodotto assegnatoli con l'assegnazione automatica ma con un'altro inserito in automatico ,3° Il cliente modifica direttamente il noleggio cambiando il prodotto assegnato
                MsgBox("Impossibile riaprire il noleggio perchè il prodotto risulta impegnato in un altro noleggio!", MsgBoxStyle.Critical)
                ' Exit Sub here leaves the rental concluded and writes no log entry, though the
                ' caller still reloads the list.
                Exit Sub
            End If

            ' Setting IDPunto to 0 takes the product back for the reopened rental, reversing the
            ' point stored by ConclusoNoleggio.
            strSQL = "UPDATE NoleggioProdotti SET IDPunto=0 WHERE ID=" & Prodotto01
            'RICERCA DATABASE
            Dim commandDB2 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
            Dim drDB2 As OleDb.OleDbDataAdapter = commandDB2.ExecuteScalar


        Catch ex As Exception
            'se NON riesce a recuperare il prodotto
            'PRODOTTO NON PIU REPERIBILE::
            'MSGBOX -> NOLEGGIO RIAPERTO MA PRODOTTO NON PIU PRESENTE NEL DATABASE!
            MsgBox("Il noleggio sarà riaperto anche se il prodotto non è più presente nel Database!", MsgBoxStyle.Exclamation)
        End Try

        '### PROCEDO AD AGGIORNARE IL PRODOTTO NEL NOLEGGIO::
        strSQL = "UPDATE Noleggio SET Concluso=0, Fine=#01/01/1900#, IDPuntoEND=" & 0 & ", Ora2=" & 0 & ", Min2=" & 0 & " WHERE ID=" & IDNoleggio
        'RICERCA DATABASE
        Dim commandDB As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        ' Concluso=0 with a fixed placeholder end date and zero end point, hour and minute is the
        ' not-concluded state this method writes back.
        Dim drDB As OleDb.OleDbDataAdapter = commandDB.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        CheckBox5.Checked = False


        '########################################
        '### INSERIMENTO OPERAZIONE UTENTE:

        'apertura connessione al database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        'RECUPERO NOME UTENTE
        Dim user As String = Principale.TextBox6.Text
        user = user.Replace("'", "''") 'PROTEZIONE APICI
        'INSERIMENTO VALORI DIRETTAMENTE NEL DATABASE
        strSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Impostato come NON Concluso il Noleggio ID:" & IDNoleggio & " Prodotto " & TextBox5.Text.Replace("'", "''") & " Cliente " & TextBox2.Text.Replace("'", "''") & "','" & user & "');"
        'RICERCA DATABASE
        Dim commandDB3 As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        Dim drDB3 As OleDb.OleDbDataAdapter = commandDB3.ExecuteScalar
        'chiusura connessione
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        MsgBox("Noleggio Numero " & IDNoleggio & " NON Conlcuso!", MsgBoxStyle.Information)


    End Sub

    ''' <summary>
    ''' Deletes the selected rental only after a Yes to the confirmation. EliminaNoleggio does the
    ''' removal and Reset runs afterwards.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim answ As MsgBoxResult = MsgBox("Si vuole Procedere ad ELIMINARE il Noleggio ID:" & TextBox15.Text & "?", MsgBoxStyle.YesNo)
        If answ = MsgBoxResult.Yes Then
            EliminaNoleggio()
            Reset()
        End If
    End Sub

End Class
