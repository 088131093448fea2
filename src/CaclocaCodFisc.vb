Imports System.Data.OleDb

Public Class CaclocaCodFisc
    ''' <summary>
    ''' The database path in Principale.TextBox5 is read only once, when this form is constructed.
    ''' </summary>
    Dim objConnection As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text _
      & ";Persist Security Info=False")

    Private Sub cmdCalcolaCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalcolaCF.Click
        ' Must run first: it fills txtCodCatastale from the municipality selected in ComboBox4,
        ' which the check below needs.
        Call assegnacodice()
        txtDataNascita.Text = ComboBox1.Text + "-" + ComboBox2.Text + "-" + ComboBox3.Text
        Dim Sesso As String
        Dim CodiceFiscale As CodiceFiscale
        Dim CodiceFiscaleGenerato As String
        If opzM.Checked Then
            Sesso = "M"
        ElseIf opzF.Checked Then
            Sesso = "F"
        Else
            Sesso = "non indicato"
        End If
        ' Sex is not checked here, so "non indicato" is passed on as is. A cadastral code must
        ' have exactly 4 characters.
        If txtCognome.Text <> "" And txtNome.Text <> "" And txtDataNascita.Text <> "" And IsDate(txtDataNascita.Text) And txtCodCatastale.Text <> "" And Len(txtCodCatastale.Text) = 4 Then
            ' calcolaCF takes sex before the cadastral code, the reverse of the constructor's
            ' order.
            CodiceFiscale = New CodiceFiscale(txtCognome.Text, txtNome.Text, DateValue(txtDataNascita.Text), txtCodCatastale.Text, Sesso)
            CodiceFiscaleGenerato = CodiceFiscale.calcolaCF(txtCognome.Text, txtNome.Text, DateValue(txtDataNascita.Text), Sesso, txtCodCatastale.Text)
            txtCF.Text = CodiceFiscaleGenerato
            txtCF.BackColor = Color.White
            txtCF.ForeColor = Color.Black
        Else
            ' FormClosing compares against this exact text to skip copying, so change both
            ' together.
            txtCF.Text = "Dati mancanti"
            txtCF.BackColor = Color.White
            txtCF.ForeColor = Color.Red
        End If
    End Sub

    Private Sub cmdAzzeraDati_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAzzeraDati.Click
        txtCognome.Text = ""
        txtNome.Text = ""
        txtDataNascita.Text = ""
        txtCodCatastale.Text = ""
        opzM.Checked = False
        opzF.Checked = False
        txtCF.Text = ""
        txtCF.BackColor = Color.White
    End Sub

    Private Sub CaclocaCodFisc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Codice da inserire nella text box del modulo Clientela

        If txtCF.Text <> "" And txtCF.Text <> "Dati mancanti" Then
            ' The code is copied into all eight record forms at once, whichever form opened this
            ' one.
            InsCliente.TextBox4.Text = txtCF.Text
            ModCliente.TextBox4.Text = txtCF.Text
            InsDipendente.TextBox4.Text = txtCF.Text
            ModDipendente.TextBox4.Text = txtCF.Text
            InsFornitore.TextBox4.Text = txtCF.Text
            ModFornitore.TextBox4.Text = txtCF.Text
            InsRappresentante.TextBox4.Text = txtCF.Text
            ModRappresentante.TextBox4.Text = txtCF.Text
        Else
            ' The form still closes; nothing is copied.
            MsgBox("Nessun Codice Fiscale inserito", MsgBoxStyle.Exclamation)
        End If
    End Sub


    Private Sub CaclocaCodFisc_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        riempicombo()
    End Sub
    Private Sub assegnacodice()
        On Error GoTo L0
        txtCodCatastale.Text = ""

        ' The State check lets a call reuse a connection left open when an error skipped the Close
        ' below.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Dichiaro l'oggetto command e reader
        Dim objCommand As System.Data.OleDb.OleDbCommand
        Dim objDataReader As System.Data.OleDb.OleDbDataReader

        'creo la stringa della query
        Dim strSQL As String = "SELECT Codice FROM " & "Comuni" & _
          " WHERE Descrizione='" & ComboBox4.SelectedItem.ToString.Replace("'", "''") & "'"

        ' Creo l'oggetto Command
        objCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()

        ' If no row matches, Item(0) raises and the handler at L0 runs, so txtCodCatastale stays
        ' empty.
        objDataReader.Read()

        'Assegno alla textbox il valore del campo codice corrispondente alla selezione della combobox
        txtCodCatastale.Text = objDataReader.Item(0)

        objDataReader.Close() ' Chiudo l'oggetto reader

        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'chiudo la connessione al DB

' Reached both after an error and after normal completion; Err.Number 0 tells them apart.
L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim objWriter As New System.IO.StreamWriter(Application.StartupPath & "\Error.log", True)
            objWriter.WriteLine("" & System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description)
            objWriter.Close()
        Else
        End If
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Blocks typing, so values come only from the list items.
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub


    Private Sub riempicombo()
        On Error GoTo L0

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Dichiaro l'oggetto command e reader
        Dim objCommand As System.Data.OleDb.OleDbCommand
        Dim objDataReader As System.Data.OleDb.OleDbDataReader

        'dichiaro variabile
        Dim mystring As String

        'creo la stringa della query
        Dim strSQL As String = "SELECT Descrizione FROM " & "Comuni" & " ORDER BY Descrizione"

        ' Creo l'oggetto Command
        objCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()

        ' Reads every row in Comuni, whatever the number of rows.
        While objDataReader.Read()

            'Adds an item to the List portion of the combo box.
            ComboBox4.Items.Add(objDataReader.Item(0))
        End While

        'Selects item 0 in the combobox
        objDataReader.Close() ' Chiudo l'oggetto reader
        ComboBox4.SelectedIndex = 0

        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'chiudo la connessione al DB

        'Ciclo per riempire la combobox dei giorni
        For i = 1 To 31
            mystring = CStr(i)
            If i < 10 Then
                mystring = "0" & mystring
            End If
            'Adds an item to the List portion of the combo box.

            ComboBox1.Items.Add(mystring)
            ComboBox1.SelectedIndex = 0

        Next

        'Ciclo per riempire la combobox dei mesi
        For i = 1 To 12
            mystring = CStr(i)
            If i < 10 Then
                mystring = "0" & mystring
            End If
            'Adds an item to the List portion of the combo box.

            ComboBox2.Items.Add(mystring)
            ComboBox2.SelectedIndex = 0

        Next

        'Ciclo per riempire la combobox dell'anno
        For i = 0 To 99
            ' Years run from 100 down to 1, with 100 shown as "00". For example, i=0 gives "00",
            ' i=1 gives "99" and i=99 gives "01".
            mystring = CStr(100 - i)
            If (100 - i) < 10 Then
                mystring = "0" & mystring
            End If
            'Adds an item to the end of the List portion of the combo box.
            If mystring = 100 Then
                ComboBox3.Items.Add("00")   'Se il numero è 100 aggiungo all'anno 00 (del 2000)
            Else
                ComboBox3.Items.Add(mystring)
            End If

            ComboBox3.SelectedIndex = 0

        Next

L0:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim objWriter As New System.IO.StreamWriter(Application.StartupPath & "\Error.log", True)
            objWriter.WriteLine("" & System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description)
            objWriter.Close()
        Else
        End If
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
    End Sub

    Private Sub adeguacombo()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        'Svuota il contenuto di ComboBox4.
        ComboBox4.Items.Clear()

        ' Dichiaro l'oggetto command e reader
        Dim objCommand As System.Data.OleDb.OleDbCommand
        Dim objDataReader As System.Data.OleDb.OleDbDataReader
        Dim rec_count As Integer

        'creo la stringa della query con lo scopo di conoscere il numero di record
        Dim strSQL As String = "SELECT count(*) FROM " & "Comuni" & _
          " WHERE Descrizione LIKE ? "

        ' Creo l'oggetto Command
        objCommand = New OleDb.OleDbCommand(strSQL, objConnection)
        ' OLE DB binds "?" by position, so the name is only a label. An empty TextBox1 gives "%",
        ' which matches every municipality.
        objCommand.Parameters.AddWithValue("@Descrizione", TextBox1.Text & "%")
        objDataReader = objCommand.ExecuteReader()

        objDataReader.Read()

        'assegno il valore resituito dalla query al contatore del numero di record (che mi servirà da limite superiore del ciclo che mi serve a riempire la combobox)
        rec_count = objDataReader.Item(0)
        objDataReader.Close()

        'effettuo la query e valorizzo la combobox con i soli record corrispondenti alle iniziali
        If rec_count > 0 Then
            strSQL = "SELECT Descrizione FROM " & "Comuni" & _
              " WHERE Descrizione LIKE ? ORDER BY Descrizione"

            ' Creo l'oggetto Command
            Dim objCommand2 As New OleDb.OleDbCommand(strSQL, objConnection)
            objCommand2.Parameters.AddWithValue("@Descrizione", TextBox1.Text & "%")
            Dim objDataReader2 As System.Data.OleDb.OleDbDataReader

            objDataReader2 = objCommand2.ExecuteReader()

            Dim i As Integer
            Dim j As Integer
            ' The count from the first query bounds this loop, so Read never runs past the last
            ' row.
            j = rec_count - 1
            For i = 0 To j
                objDataReader2.Read()
                'Adds an item to the List portion of the combo box.
                ComboBox4.Items.Add(objDataReader2.Item(0))
            Next i

            'Selects item 0 in the combobox
            objDataReader2.Close() ' Chiudo l'oggetto reader
            ComboBox4.SelectedIndex = 0
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'chiudo la connessione al DB

    End Sub

    Private Sub ComboBox4_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox4.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.TextChanged
        ' Runs on every keystroke and reloads the whole list each time.
        Call adeguacombo()
    End Sub

End Class
