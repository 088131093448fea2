Imports MySql.Data.MySqlClient

Partial Public Class zNoleggio
    Inherits System.Windows.Forms.Form

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' TextBox15 holds the selected rental ID. Empty means no rental is selected, and every
        ' action refuses to run.
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Only a rental that is concluded and not yet paid can be settled.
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

    Private Sub SaldaNoleggio()
        Dim sSQL As String = ""

        ' CInt throws on non-numeric text. Empty text has already been stopped by the button
        ' handler.
        Dim NumeroNoleggio As Integer = CInt(TextBox15.Text)

        'APERTURA DBMS


        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If

        sSQL = "UPDATE Noleggio SET Saldato=1 WHERE ID=" & NumeroNoleggio

        ' Creazione dell'oggetto che invierà il comando al database
        Dim objCommand As New MySqlCommand(sSQL, Me.objConnection)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter As MySqlDataAdapter = objCommand.ExecuteScalar()

        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If

        ' The checkbox is updated only after the UPDATE has run, so a failed write never shows the
        ' rental as paid.
        CheckBox6.Checked = True 'MODIFICA CHECKBOX PER RENDERE ICONA IN SALDATO

        Dim IDTessera As Integer = 0
        ' If several rows match, the last one wins. If none matches, IDTessera stays 0 and the sum
        ' below covers the rows whose column 1 is 0.
        For a = 0 To DataGridView3.RowCount - 1 'CICLO FOR PER RICAVARE IDTESSERA DEL NOLEGGIO SELEZIONATO
            If DataGridView3(0, a).Value = TextBox15.Text Then
                IDTessera = DataGridView3(1, a).Value
            End If
        Next

        Dim TotaleTessera As Double = 0.0 'CICLO FOR PER CALCOLO SALDO TESSERA
        Dim TesseraSaldata As Integer = 1
        For a = 0 To DataGridView3.RowCount - 1
            ' The card total sums column 22 over every grid row with this card's ID. The card
            ' counts as paid only when none of those rows reads "NO" in column 21. For example,
            ' two rows of 10.5 and 4.5 give 15, and one "NO" among them clears CheckBox7.
            If DataGridView3(1, a).Value = IDTessera Then
                TotaleTessera += DataGridView3(22, a).Value
                If DataGridView3(21, a).Value = "NO" AndAlso DataGridView3(0, a).Value <> TextBox15.Text Then
                    TesseraSaldata = 0
                End If
            End If
        Next

        TextBox20.Text = TotaleTessera

        If TesseraSaldata = 1 Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        'RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE
        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If
        ' The logged user name is whatever Principale.TextBox6 holds when the action runs.
        Dim nomeUtente As String = Principale.TextBox6.Text 'VENGONO RECUPERATE LE PRIME INFO SESSIONE

        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"

        Dim objCommand1 As New MySqlCommand(sSQL, Me.objConnection)
        objCommand1.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' Only the hour and minute go into the time, so seconds are dropped: 9:05:42 becomes
        ' "9:5", which is read as 09:05.
        objCommand1.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
        ' The product and client text come from TextBox5 and TextBox2 and are sent as a parameter
        ' value, not spliced into the SQL.
        objCommand1.Parameters.AddWithValue("@Testo", "Saldato il Noleggio ID:" & NumeroNoleggio & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text)
        objCommand1.Parameters.AddWithValue("@Utente", nomeUtente)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter1 As MySqlDataAdapter = objCommand1.ExecuteScalar()
        'FINE RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE E INSERIMENTO OPERAZIONE


        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If
        MsgBox("Noleggio Numero " & NumeroNoleggio & " Saldato!", MsgBoxStyle.Information)

    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Unpaying has no concluded check, so it works on any paid rental.
        If CheckBox6.Checked = False Then
            MsgBox("Il Noleggio Selezionato risulta già NON Saldato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        NONSaldaNoleggio()
        riempilistaNoleggio()
    End Sub

    Private Sub NONSaldaNoleggio()
        Dim sSQL As String = ""

        Dim NumeroNoleggio As Integer = CInt(TextBox15.Text)

        'APERTURA DBMS

        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If

        sSQL = "UPDATE Noleggio SET Saldato=0 WHERE ID=" & NumeroNoleggio

        ' Creazione dell'oggetto che invierà il comando al database
        Dim objCommand As New MySqlCommand(sSQL, Me.objConnection)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter As MySqlDataAdapter = objCommand.ExecuteScalar()

        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If

        ' The checkbox is updated only after the UPDATE has run, so a failed write never shows the
        ' rental as unpaid.
        CheckBox6.Checked = False 'MODIFICA CHECKBOX PER RENDERE ICONA IN NON SALDATO

        Dim IDTessera As Integer = 0
        For a = 0 To DataGridView3.RowCount - 1 'CICLO FOR PER RICAVARE IDTESSERA DEL NOLEGGIO SELEZIONATO
            If DataGridView3(0, a).Value = TextBox15.Text Then
                IDTessera = DataGridView3(1, a).Value
            End If
        Next

        Dim TotaleTessera As Double = 0.0 'CICLO FOR PER CALCOLO SALDO TESSERA
        Dim TesseraSaldata As Integer = 0
        For a = 0 To DataGridView3.RowCount - 1
            If DataGridView3(1, a).Value = IDTessera Then
                TotaleTessera += DataGridView3(22, a).Value
                If DataGridView3(21, a).Value = "NO" Then
                    TesseraSaldata = 0
                End If
            End If
        Next

        TextBox20.Text = TotaleTessera

        If TesseraSaldata = 1 Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        'RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE
        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If
        Dim nomeUtente As String = Principale.TextBox6.Text 'VENGONO RECUPERATE LE PRIME INFO SESSIONE

        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"

        Dim objCommand1 As New MySqlCommand(sSQL, Me.objConnection)
        objCommand1.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        objCommand1.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
        objCommand1.Parameters.AddWithValue("@Testo", "Impostato come NON Saldato il Noleggio ID:" & NumeroNoleggio & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text)
        objCommand1.Parameters.AddWithValue("@Utente", nomeUtente)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter1 As MySqlDataAdapter = objCommand1.ExecuteScalar()
        'FINE RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE E INSERIMENTO OPERAZIONE

        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If
        MsgBox("Noleggio Numero " & NumeroNoleggio & " NON Saldato!", MsgBoxStyle.Information)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' A rental is concluded only once, so the product is moved only once per conclusion.
        If CheckBox5.Checked = True Then
            MsgBox("Il Noleggio Selezionato è già Concluso!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ConclusoNoleggio()
        riempilistaNoleggio()
        ' CercaProdottiNoleggio runs only after conclude and reopen, the two actions that change a
        ' product's IDPunto.
        CercaProdottiNoleggio()
    End Sub

    Private Sub ConclusoNoleggio()
        Dim sSQL As String = ""
        ' DataMySql formats the picked date for the Fine column.
        Dim data As Date = DateTimePicker2.Value.Date
        Dim NumeroNoleggio As Integer = CInt(TextBox15.Text)

        'APERTURA DBMS
        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If

        ' Any failure while moving the product is ignored, including a non-numeric end point in
        ' ComboBox7, and the rental is still marked concluded below.
        Try

            'RIMUOVO PRODOTTO DAL NEGOZIO E DICHIRO CHE IN STORICO DEVE ESSERSI MOSSO AL PUNTO END DESIGNATO
            sSQL = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=" & TextBox15.Text

            ' Creazione dell'oggetto che invierà il comando al database
            Dim objCommand1a As New MySqlCommand(sSQL, Me.objConnection)
            Dim objReader1 As MySqlDataReader = objCommand1a.ExecuteReader
            ' The result of Read is not checked. With no row the next line throws, the Catch below
            ' absorbs it, and the product stays where it was.
            objReader1.Read()

            Dim IDPRODOTTO1 As Integer = CInt(objReader1(1)) 'VIENE RECUPERATO IDPRODOTTO DELLO STORICO NOLEGGIO

            objReader1.Close()

            ' This takes two hops. The rental's IDprodotto points into NoleggioProdottiPerStorico,
            ' whose own IDprodotto is the NoleggioProdotti row that carries the location.
            sSQL = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & IDPRODOTTO1

            Dim objCommand11 As New MySqlCommand(sSQL, Me.objConnection)
            Dim objReader11 As MySqlDataReader = objCommand11.ExecuteReader

            objReader11.Read()  'LEGGO LA RIGA DI ID IDPRODOTTO VENUTO FUORI DALLE INFO DELLO STORICO NOLEGGIO

            Dim IDPRODOTTO2 As Integer = CInt(objReader11(1))   'VIENE RECUPERATO IDPRODOTTO DELLA TABELLA NOLEGGIOPRODOTTIPERSTORICO

            objReader11.Close() 'CHIUSO IL READER DI OBJREADER11

            Dim puntoEND As Integer = CInt(ComboBox7.Text) 'VIENE RECUPERATO IL PUNTO END SELEZIONATO IN CONlCUSIONE

            ' The product's IDPunto becomes the chosen end point. That makes it non-zero, which is
            ' what lets a later reopen pass the check in NONConclusoNoleggio.
            sSQL = "UPDATE NoleggioProdotti SET IDPunto=" & puntoEND & " WHERE ID=" & IDPRODOTTO2

            ' Creazione dell'oggetto che invierà il comando al database
            Dim objCommand12 As New MySqlCommand(sSQL, Me.objConnection)

            ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
            Dim objAdapter12 As MySqlDataAdapter = objCommand12.ExecuteScalar()
            'RIMUOVO PRODOTTO DAL NEGOZIO E DICHIRO CHE IN STORICO DEVE ESSERSI MOSSO AL PUNTO END DESIGNATO

        Catch ex As Exception
        End Try


        sSQL = "UPDATE Noleggio SET Concluso=1, Fine='" & Principale.DataMySql(CDate(data), "D") & "', IDPuntoEND=@IDPuntoEND, Ora2=" & NumericUpDown6.Value & ", Min2=" & NumericUpDown5.Value & " WHERE ID=" & NumeroNoleggio

        ' Creazione dell'oggetto che invierà il comando al database
        Dim objCommand As New MySqlCommand(sSQL, Me.objConnection)
        ' The end point is sent as the combo's raw text, not the integer parsed inside the Try.
        ' This write therefore does not depend on the Try succeeding.
        objCommand.Parameters.AddWithValue("@IDPuntoEND", ComboBox7.Text)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter As MySqlDataAdapter = objCommand.ExecuteScalar()

        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If

        ' The checkbox is updated after the rental UPDATE and before the log entry, so a failure
        ' while logging still leaves the screen showing concluded.
        CheckBox5.Checked = True 'MODIFICA CHECKBOX PER RENDERE ICONA IN CONCLUSO

        'RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE
        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If
        Dim nomeUtente As String = Principale.TextBox6.Text 'VENGONO RECUPERATE LE PRIME INFO SESSIONE

        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"

        Dim objCommand1 As New MySqlCommand(sSQL, Me.objConnection)
        objCommand1.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        objCommand1.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
        objCommand1.Parameters.AddWithValue("@Testo", "Concluso il Noleggio ID:" & NumeroNoleggio & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text)
        objCommand1.Parameters.AddWithValue("@Utente", nomeUtente)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter1 As MySqlDataAdapter = objCommand1.ExecuteScalar()
        'FINE RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE E INSERIMENTO OPERAZIONE


        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If
        MsgBox("Noleggio Numero " & NumeroNoleggio & " Conlcuso!", MsgBoxStyle.Information)

    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' A paid rental is never reopened. Together with the concluded check in Button9_Click,
        ' this keeps every rental paid through these buttons concluded.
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

    Private Sub NONConclusoNoleggio()
        Dim sSQL As String = ""
        Dim NumeroNoleggio As Integer = CInt(TextBox15.Text)

        'APERTURA DBMS
        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If

        sSQL = "SELECT ID,IDprodotto,IDPuntostart FROM Noleggio WHERE ID=" & TextBox15.Text

        ' Creazione dell'oggetto che invierà il comando al database
        Dim objCommand1 As New MySqlCommand(sSQL, Me.objConnection)
        Dim objReader1 As MySqlDataReader = objCommand1.ExecuteReader
        ' The result of Read is not checked. With no row for this ID the next line throws, and the
        ' exception leaves this method before anything is written.
        objReader1.Read()

        Dim IDPRODOTTO1 As Integer = CInt(objReader1(1)) 'VIENE RECUPERATO IDPRODOTTO DELLO STORICO NOLEGGIO

        Dim IDPUNTOSTART1 As Integer = CInt(objReader1(2)) 'VIENE RECUPERATO IDPUNTOSTART DELLO STORICO NOLEGGIO

        objReader1.Close()

        ' This uses the same two hops as concluding, so both actions touch the same
        ' NoleggioProdotti row.
        sSQL = "SELECT ID,IDprodotto FROM NoleggioProdottiPerStorico WHERE ID=" & IDPRODOTTO1

        Dim objCommand11 As New MySqlCommand(sSQL, Me.objConnection)
        Dim objReader11 As MySqlDataReader = objCommand11.ExecuteReader

        objReader11.Read()  'LEGGO LA RIGA DI ID IDPRODOTTO VENUTO FUORI DALLE INFO DELLO STORICO NOLEGGIO

        Dim IDPRODOTTO2 As Integer = CInt(objReader11(1))   'VIENE RECUPERATO IDPRODOTTO DELLA TABELLA NOLEGGIOPRODOTTIPERSTORICO

        objReader11.Close() 'CHIUSO IL READER DI OBJREADER11

        Dim verifica As Integer = 0
        Try

            sSQL = "SELECT IDPunto FROM NoleggioProdotti WHERE ID=" & IDPRODOTTO2

            ' Creazione dell'oggetto che invierà il comando al database
            Dim objCommand11V As New MySqlCommand(sSQL, Me.objConnection)

            Dim objReader11V As MySqlDataReader = objCommand11V.ExecuteReader

            objReader11V.Read()  'LEGGO LA RIGA DEL PRODOTTO

            verifica = CInt(objReader11V(0))   'VIENE RECUPERATO IDPUNTO DEL PRODOTTO

            objReader11V.Close() 'CHIUSO IL READER DI OBJREADER11V

            ' IDPunto 0 marks a product as out on a rental, the same value this method writes
            ' below. Finding it already 0 means another rental holds the product, so reopening
            ' stops here before any rental field changes.
            If verifica = 0 Then
                MsgBox("Impossibile riaprire il noleggio perchè il prodotto risulta impegnato in un altro noleggio!", MsgBoxStyle.Critical)
                Exit Sub
            End If

            sSQL = "UPDATE NoleggioProdotti SET IDPunto=0 WHERE ID=" & IDPRODOTTO2

            ' Creazione dell'oggetto che invierà il comando al database
            Dim objCommand12 As New MySqlCommand(sSQL, Me.objConnection)

            ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
            Dim objAdapter12 As MySqlDataAdapter = objCommand12.ExecuteScalar()

        Catch ex As Exception
            ' Any failure in the product lookup or update ends up here, including a missing
            ' product row, and the reopen still goes ahead below.
            MsgBox("Il noleggio sarà riaperto anche se il prodotto non è più presente nel Database!", MsgBoxStyle.Exclamation)
        End Try

        ' Reopening restores the not-concluded values: Fine goes back to 01/01/1900, and the end
        ' point, hour and minute go back to 0. With day and month both 1, that date reads the same
        ' whichever order CDate expects.
        sSQL = "UPDATE Noleggio SET Concluso=0, Fine='" & Principale.DataMySql(CDate("01/01/1900"), "D") & "', IDPuntoEND=0, Ora2=0, Min2=0 WHERE ID=" & NumeroNoleggio

        ' Creazione dell'oggetto che invierà il comando al database
        Dim objCommand As New MySqlCommand(sSQL, Me.objConnection)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter As MySqlDataAdapter = objCommand.ExecuteScalar()

        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If

        CheckBox5.Checked = False 'MODIFICA CHECKBOX PER RENDERE ICONA IN NON CONCLUSO

        'RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE
        If Me.objConnection.State = ConnectionState.Closed Then
            objConnection.Open()    'Apertura della connessione al DBMS
        End If
        Dim nomeUtente As String = Principale.TextBox6.Text 'VENGONO RECUPERATE LE PRIME INFO SESSIONE

        sSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"

        Dim objCommand1b As New MySqlCommand(sSQL, Me.objConnection)
        objCommand1b.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        objCommand1b.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
        objCommand1b.Parameters.AddWithValue("@Testo", "Impostato come NON Concluso il Noleggio ID:" & NumeroNoleggio & " Prodotto " & TextBox5.Text & " Cliente " & TextBox2.Text)
        objCommand1b.Parameters.AddWithValue("@Utente", nomeUtente)

        ' Creazione dell'oggetto che ci permetterà di leggere i dati restituiti dal database
        Dim objAdapter1 As MySqlDataAdapter = objCommand1b.ExecuteScalar()
        'FINE RECUPERO NOME UTENTE CHE STA ESEGUENDO L'OPERAZIONE E INSERIMENTO OPERAZIONE

        If Me.objConnection.State = ConnectionState.Open Then
            objConnection.Close()   'Chiusura della connessione, buona norma averlo fatto
        End If
        MsgBox("Noleggio Numero " & NumeroNoleggio & " NON Conlcuso!", MsgBoxStyle.Information)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If TextBox15.Text = "" Then
            MsgBox("Nessun Noleggio Selezionato!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Deletion runs only on an explicit Yes. Answering No leaves the rental untouched.
        If MsgBox("Si vuole Procedere ad ELIMINARE il Noleggio ID:" & TextBox15.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            EliminaNoleggio()
            Reset()
        End If
    End Sub

End Class
