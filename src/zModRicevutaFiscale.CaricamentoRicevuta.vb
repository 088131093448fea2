' Lists the rows stored in the MySQL table RicevuteFiscali for a chosen year and month, then loads
' the chosen row and the records linked to it into the form's controls. Picking a month in
' ComboBox9 runs riempinumeri, which fills ComboBox7 with the Numero values for ComboBox1's year
' and that month; picking a number runs riempifattura through caricadatifattura. riempifattura
' first finds the row's ID from Numero and Anno, and that ID keys every later lookup: rates, extra
' fields, customer, lines and notes. All methods share objConnection, opening it when closed; the
' two On Error loaders show a message and append to Error.log.
Imports MySql.Data.MySqlClient
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Integer copy of the Giorno column for the loaded row, set in riempifattura alongside the
    ''' text shown in TextBox1.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' Fallback VAT rates that RiempicomboIVA shows and passes to riempiiva when reading IvaRicFisc
    ''' throws.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Counts the rows for the year and month first, then reads exactly that many Numero values
    ''' into ComboBox7; for example, a count of 3 reads three rows and adds three items.
    ''' </summary>
    Private Sub riempinumeri()
        ' Any failure jumps to fine, which skips the connection close further down.
        On Error GoTo fine
        Dim commando As New MySqlCommand
        ' State 0 is ConnectionState.Closed, so the shared connection is opened only when needed.
        If objConnection.State = 0 Then objConnection.Open()
        commando.Connection = objConnection
        Dim str As String
        str = "SELECT count(*) FROM RicevuteFiscali WHERE Anno=@Anno AND Mese=@Mese"
        Dim objCommand As MySqlCommand = New MySqlCommand(str, objConnection)
        objCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader()
        objReader.Read()
        Dim righe As Integer = objReader.Item(0)

        objReader.Close()
        ' Cleared before either branch so numbers from a previously chosen month never remain in
        ' the list.
        ComboBox7.Items.Clear()
        If righe <> 0 Then

            str = "SELECT Numero FROM RicevuteFiscali WHERE Anno=@Anno AND Mese=@Mese"
            Dim objCommand2 As MySqlCommand = New MySqlCommand(str, objConnection)
            objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            objCommand2.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            Dim objReader2 As MySqlDataReader = objCommand2.ExecuteReader()
            Dim i As Integer
            For i = 0 To righe - 1
                objReader2.Read()
                ComboBox7.Items.Add(objReader2.Item(0))
            Next
            objReader2.Close()
            ' Selecting index 0 raises ComboBox7_SelectedIndexChanged, which loads the first row
            ' at once; otherwise only the placeholder text is set.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ' With no rows the number list is disabled, so no load can be started for this month.
            ComboBox7.Text = "Nessuna Ricevuta Fiscale"
            ComboBox7.Enabled = False
        End If

        ' State 1 is ConnectionState.Open.
        If objConnection.State = 1 Then objConnection.Close()
fine:
        ' Err.Number is non-zero only when the code arrived here through the error jump; the
        ' normal path ends at Exit Sub. The log line holds day/month/year, hour:minute, error
        ' number, form name and description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Marking every key as handled blocks typing, so the month can only come from the list items.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' When a row is already shown it is cleared first; the placeholder "Selezionare" stops there,
    ''' while a real month clears again and refills the number list.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If

        If ComboBox9.Text = "Selezionare" Then
        Else
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub

    ''' <summary>
    ''' Blocks typing so ComboBox7.Text always matches a listed Numero used by the queries in
    ''' riempifattura.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Loads the selected row, then enables the customer list and calls controlloradiobutton after
    ''' the data is in place.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages of 20 rows: 20 rows gives Int(1.99) = 1, 21 rows gives Int(2.04) = 2, and 0 rows
        ' gives Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads four rates for the given ID, shows each with a "%" suffix in column 1 of
    ''' DataGridView2's first four rows and passes them to riempiiva. If no row exists, reading an
    ''' item throws, and the catch shows FIVA1 to FIVA4 instead.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = 0 Then objConnection.Open()
        Try
            Dim Stringa = "SELECT iva1,iva2,iva3,iva4 FROM IvaRicFisc WHERE IDfattura=" & IDF & ""
            Dim objCommand As MySqlCommand = New MySqlCommand(Stringa, objConnection)
            Dim objReader As MySqlDataReader = objCommand.ExecuteReader
            objReader.Read()
            DataGridView2.Rows.Item(0).Cells(1).Value = objReader.Item(0) & "%"
            DataGridView2.Rows.Item(1).Cells(1).Value = objReader.Item(1) & "%"
            DataGridView2.Rows.Item(2).Cells(1).Value = objReader.Item(2) & "%"
            DataGridView2.Rows.Item(3).Cells(1).Value = objReader.Item(3) & "%"
            riempiiva(objReader.Item(0), objReader.Item(1), objReader.Item(2), objReader.Item(3))
            objReader.Close()
        Catch ex As Exception
            DataGridView2.Rows.Item(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows.Item(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows.Item(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows.Item(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the form, then loads the header, rates, optional extra fields, day, customer, lines
    ''' and notes in that order; each step after the ID lookup depends on IdRicFisc.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo fine
        cancellafattura()
        Dim commando As New MySqlCommand
        If objConnection.State = 0 Then objConnection.Open()
        commando.Connection = objConnection
        ComboBox1.Enabled = True
        Dim Stringa As String
        'dati testa fattura
        Stringa = "SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        objCommand.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader()
        objReader.Read()
        ComboBox4.Text = objReader.Item(0).ToString
        TextBox15.Text = objReader.Item(1).ToString
        TextBox16.Text = objReader.Item(2).ToString
        TextBox17.Text = objReader.Item(3).ToString
        ' A non-empty ARTIVA is what makes the Table03RF lookup and its two controls appear below.
        ARTIVA = objReader.Item(4).ToString
        objReader.Close()

        Stringa = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand2 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        objCommand2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader2 As MySqlDataReader = objCommand2.ExecuteReader()
        objReader2.Read()
        ' This ID is the key for IvaRicFisc, Table03RF (Codice, compared as text),
        ' ClienteRicevutaFiscale (Fattura) and Table01 (CampoA7).
        Dim IdRicFisc As Integer = objReader2.Item(0)
        objReader2.Close()

        RiempicomboIVA(IdRicFisc)

        If ARTIVA <> "" Then
            Stringa = "SELECT CampoA1,Note1 FROM Table03RF WHERE Codice='" & IdRicFisc & "'"
            Dim objCommandS As MySqlCommand = New MySqlCommand(Stringa, objConnection)
            Dim objReaderS As MySqlDataReader = objCommandS.ExecuteReader()
            objReaderS.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = objReaderS.Item(1).ToString
            ComboBox6.Text = objReaderS.Item(0).ToString
            objReaderS.Close()
        End If

        ' Reopens the shared connection if a call above has left it closed.
        If objConnection.State = 0 Then objConnection.Open()
        Stringa = "SELECT Giorno FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand3 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        objCommand3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReader3 As MySqlDataReader = objCommand3.ExecuteReader()
        objReader3.Read()
        TextBox1.Text = objReader3.Item(0).ToString
        objReader3.Close()

        Stringa = "SELECT Giorno FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim objCommand4 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        objCommand4.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand4.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim objReaderG As MySqlDataReader = objCommand4.ExecuteReader()
        objReaderG.Read()
        GIORNO = objReaderG.Item(0)
        objReaderG.Close()

        'dati cliente fattura
        Dim contatori As Integer = 0
        ' Counts customer rows for this ID to choose between selecting the entry in ComboBox8 and
        ' creating a default row.
        Stringa = "SELECT count(*) FROM ClienteRicevutaFiscale WHERE Fattura = " & IdRicFisc & ""
        Dim objCommand7 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        Dim objReader7 As MySqlDataReader = objCommand7.ExecuteReader()
        objReader7.Read()
        Dim quantecifre As Integer = objReader7.Item(0)
        objReader7.Close()
        If quantecifre > 0 Then
            Stringa = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IdRicFisc & ""
            Dim objCommandc3 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
            Dim objReaderc3 As MySqlDataReader = objCommandc3.ExecuteReader()
            objReaderc3.Read()


            ' ComboBox8 shows "RagSociale (Cognome Nome)" when both company and surname are set,
            ' "Cognome Nome" when only the surname is set, and otherwise the company name alone.
            ' The text must match an existing list item to be selected.
            If objReaderc3.Item(0).ToString <> "" And objReaderc3.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = objReaderc3.Item(0).ToString & " (" & objReaderc3.Item(1).ToString & " " & objReaderc3.Item(2).ToString & ")"
            ElseIf objReaderc3.Item(0).ToString = "" And objReaderc3.Item(1).ToString <> "" Then
                ComboBox8.SelectedItem = objReaderc3.Item(1).ToString & " " & objReaderc3.Item(2).ToString
            Else
                ComboBox8.SelectedItem = objReaderc3.Item(0).ToString
            End If
            objReaderc3.Close()
        Else
            ' Inserts a default customer row ('Nessun Dato' as RagSociale, 'R' as Intestazione) so
            ' the read below always finds a row.
            Stringa = "INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IdRicFisc & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim objCommandc4 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
            Dim objAdapterc4 As MySqlDataAdapter = objCommandc4.ExecuteScalar
        End If
        If objConnection.State = 0 Then objConnection.Open()
        ' Reads the customer row, whether existing or just inserted, into the text boxes; the
        ' column order differs from the control order, e.g. Città (index 6) goes to TextBox3, and
        ' Intestazione (index 11) is not read here.
        Stringa = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IdRicFisc & ""
        Dim objCommandc As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        Dim objReaderc As MySqlDataReader = objCommandc.ExecuteReader
        objReaderc.Read()
        TextBox20.Text = objReaderc.Item(0).ToString
        TextBox19.Text = objReaderc.Item(1).ToString
        TextBox21.Text = objReaderc.Item(2).ToString
        TextBox3.Text = objReaderc.Item(6).ToString
        TextBox4.Text = objReaderc.Item(3).ToString
        TextBox5.Text = objReaderc.Item(4).ToString
        TextBox7.Text = objReaderc.Item(5).ToString
        TextBox18.Text = objReaderc.Item(9).ToString
        TextBox8.Text = objReaderc.Item(7).ToString
        TextBox9.Text = objReaderc.Item(8).ToString
        TextBox22.Text = objReaderc.Item(10).ToString
        objReaderc.Close()
        ' contatori is set to 1 just before the test, so riempicampicliente runs every time this
        ' point is reached, after the customer text boxes are filled.
        contatori = 1
        If contatori = 1 Then
            riempicampicliente()
        End If


        ' The row data is loaded after the customer fields and before the notes.
        riempirighefattura()

        'note clienti ricevuta fiscale
        If objConnection.State = 0 Then objConnection.Open()
        ' Counts non-null CampoA8 values for this ID; only when there is at least one is the first
        ' value shown in TextBox23, otherwise this method leaves TextBox23 untouched.
        Stringa = "SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & IdRicFisc & "'"
        Dim objCommand6 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
        Dim objReader6 As MySqlDataReader = objCommand6.ExecuteReader()
        objReader6.Read()
        Dim conteggio As Integer = objReader6.Item(0)
        objReader6.Close()

        If conteggio > 0 Then
            Stringa = "SELECT CampoA8 FROM Table01 WHERE CampoA7='" & IdRicFisc & "'"
            Dim objCommand5 As MySqlCommand = New MySqlCommand(Stringa, objConnection)
            Dim objReader5 As MySqlDataReader = objCommand5.ExecuteReader()
            objReader5.Read()
            TextBox23.Text = objReader5.Item(0).ToString
            objReader5.Close()
        End If

        If objConnection.State = 1 Then objConnection.Close()
fine:
        ' Same handling as in riempinumeri: a message, then one appended line in Error.log in the
        ' startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(percorso, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number.ToString & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else Exit Sub

        End If
    End Sub

End Class
