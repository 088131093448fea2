' Loads the lookup data for a Windows form that deletes an invoice, from a MySQL database through
' the shared connection objConnection. The Load handler seeds the totals grids and text boxes,
' then calls the fill routines that populate the customer, material, unit, payment, VAT,
' VAT-article, numbering and year combo boxes. Most fill routines open objConnection only if it is
' closed and close it again when they finish. riempianni reads ComboBox10.Text, so the numbering
' combo must be filled before the years are loaded. When the form closes, an online invoice is
' unlocked unless the insert or modify invoice form is still visible.
Imports MySql.Data.MySqlClient
Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' DataGridView2 gets four rows in Load, one per VAT rate from Principale. Column 1 holds the
    ''' rate text and the other three cells start at "0,00".
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' Principale.TextBoxFOL.Text is compared with the number 0, so the text is converted to a
    ''' number before the test.
    ''' </summary>
    Private Sub zDelFattura_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'SE SONO SU UNA FATTURA ONLINE...
        If Principale.TextBoxFOL.Text <> 0 Then
            ' The online invoice is released only when neither zModFattura nor zInsFattura is
            ' visible, so another form that still has it open keeps the lock.
            If zModFattura.Visible = False And zInsFattura.Visible = False Then
                'SBLOCCO LA FATTURA ONLINE
                SbloccaFattureOnline()
            End If
        End If
    End Sub

    Private Sub zDelFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'AGGIUNGO LE ROWS: 
        DataGridView2.Rows.Add(4)
        Dim a As Integer
        ' Row a takes the rate from IVA1 to IVA4 in turn. For example, if IVA2 reads "10", row 1
        ' shows "10%" in column 1.
        For a = 0 To 3
            DataGridView2.Rows(a).Cells(0).Value = "0,00"
            Select Case a
                Case 0
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(a).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(a).Cells(2).Value = "0,00"
            DataGridView2.Rows(a).Cells(3).Value = "0,00"
        Next
        ' DataGridView3 gets a single row with two zero amounts.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        'inizio le funzioni 
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' The four rates passed here are the same ones used for the DataGridView2 rows above, so
        ' the VAT combo and the totals grid share the same rates.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        ' This call must come before riempicombofatture, because the year query filters on
        ' ComboBox10.Text and that text is empty until the numbering items are loaded and index 0
        ' is selected.
        riempicombonumerazione()
        riempicombofatture()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' This runs last so that it can enable or disable ComboBox10 after that combo has been
        ' filled.
        controllomoduloPLUS()
    End Sub

    Private Sub riempicombonumerazione()
        ComboBox10.Items.Clear()
        ' The first item is a single space, which is selected by default, so the initial year
        ' query filters on Numerazione = " ".
        ComboBox10.Items.Add(" ")
        ComboBox10.Items.Add("A")
        ComboBox10.Items.Add("B")
        ComboBox10.Items.Add("C")
        ComboBox10.Items.Add("D")
        ComboBox10.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The function has no As clause, so it returns an Object that holds the row count of
    ''' Anagrafica. It opens objConnection if needed but leaves it open afterwards.
    ''' </summary>
    Public Function NumeroClienti()
        Dim numero As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim txtSql As Object
        txtSql = "SELECT Count(*) FROM Anagrafica"
        Dim command As New MySqlCommand(txtSql, objConnection)
        Dim reader As MySqlDataReader = command.ExecuteReader()
        reader.Read()
        numero = reader(0)
        reader.Close()
        Return numero
    End Function

    Private Sub controllomoduloPLUS()
        ' When the text is "SI", the description can be up to 200 characters, the numbering
        ' letters become selectable and the title shows the Plus variant. Any text other than "SI"
        ' or "NO" leaves all four settings as they were.
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Enabled = True
            Me.Text = "iNet - Elimina Fattura Plus"
        End If

        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Enabled = False
            Me.Text = "iNet - Elimina Fattura"
        End If

    End Sub

    'ARTICOLI IVA
    Private Sub riempiartiva()
        'se il database è chiuso lo apro
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Quest1 As Object
        Dim Comando1 As MySqlCommand
        'Definisco il Comando Sql
        Quest1 = "SELECT count(*) FROM ARTIVA "
        'recupero le informazioni necessarie per popolare il reader
        Dim Quest As Object
        Dim command As MySqlCommand
        Quest = "SELECT ARTIVA FROM ARTIVA "
        Comando1 = New MySqlCommand(Quest1, objConnection)
        'Definisco il reader che conterrà le informazioni ottenute dal comando SQL
        Dim reader1 As MySqlDataReader
        reader1 = Comando1.ExecuteReader
        Dim reader As MySqlDataReader
        Dim iva As String
        Dim a, b As Integer
        ' The row count is read first and decides exactly how many rows are read from the second
        ' query into ComboBox6. Items are added without clearing the combo first.
        reader1.Read()
        a = reader1(0)
        reader1.Close()
        command = New MySqlCommand(Quest, objConnection)
        ' The second reader is opened even when the count is zero, and it is closed below in both
        ' cases.
        reader = command.ExecuteReader

        If a > 0 Then
            'inserisco dentro la Combo
            For b = 0 To a - 1
                reader.Read()
                iva = reader(0).ToString
                ComboBox6.Items.Add(iva)
            Next
        End If
        reader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the invoice year combo by calling riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    Private Sub riempianni()
        ' On any runtime error, control jumps to the errorhandler label. On success, execution
        ' simply falls through to that label with Err.Number still 0.
        On Error GoTo errorhandler
        Dim comando As New MySqlCommand
        Dim count As Integer
        Dim Quest As Object
        Dim Comando1 As MySqlCommand
        Dim Reader As MySqlDataReader
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comando.Connection = objConnection
        ' This counts the distinct invoice years for the selected numbering. For example, three
        ' invoices spread over two different years give a count of 2, so two items are added
        ' below.
        Quest = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=@Numerazione) as T1"
        'recupero le informazioni necessarie per popolare il reader
        Comando1 = New MySqlCommand(Quest, objConnection)
        Comando1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        'Definisco il reader che conterrà le informazioni ottenute dal comando SQL
        Reader = Comando1.ExecuteReader
        Reader.Read()
        count = Reader(0)
        Reader.Close()
        ' The year list is cleared before refilling, so changing the numbering and calling this
        ' again does not duplicate years.
        ComboBox1.Items.Clear()
        If count <> 0 Then
            Quest = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=@Numerazione) as T1"
            Dim command As New MySqlCommand(Quest, objConnection)
            command.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            Dim reader1 As MySqlDataReader = command.ExecuteReader()
            Dim a As Integer
            For a = 0 To count - 1
                reader1.Read()
                ComboBox1.Items.Add(reader1(0))
            Next
            reader1.Close()
            ' With years available, the combo shows a prompt, and ComboBox9 and ComboBox7 are
            ' enabled together with it.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ' With no invoices for this numbering, the year combo and the two dependent combos are
            ' disabled.
            ComboBox1.Text = "Nessuna fattura emessa"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Nothing converts to 0 for a number, so this branch runs only after an error. It closes open
' resources, shows the error number and appends a line with the time, error number, Erl and
' description to Error.log in the application folder.
errorhandler:   If Err.Number <> Nothing Then
            If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            ' On the error-free path, the routine leaves here without showing or logging anything.
            Exit Sub
        End If
    End Sub

    'RIEMPIE I CODICI DEI MATERIALI
    Private Sub riempicodici()
        On Error GoTo errorhandler
        ' The materials combo is cleared first, so each call reloads the internal codes from
        ' scratch.
        ComboBox5.Items.Clear()
        'se il database è chiuso lo apro
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Quest1 As Object
        Dim Comando1 As MySqlCommand
        'Definisco il Comando Sql
        Quest1 = "SELECT count(*) FROM Materiale"
        'recupero le informazioni necessarie per popolare il reader
        Dim Quest As Object
        Dim command As MySqlCommand
        Quest = "SELECT CodInterno FROM Materiale"
        Comando1 = New MySqlCommand(Quest1, objConnection)
        'Definisco il reader che conterrà le informazioni ottenute dal comando SQL
        Dim reader1 As MySqlDataReader
        reader1 = Comando1.ExecuteReader
        Dim reader As MySqlDataReader
        Dim a, b As Integer
        reader1.Read()
        a = reader1(0)
        reader1.Close()
        ' The code query runs only when the count is positive, and exactly a rows are read into
        ' ComboBox5.
        If a > 0 Then
            Quest = "SELECT CodInterno FROM Materiale"
            command = New MySqlCommand(Quest, objConnection)
            reader = command.ExecuteReader
            'inserisco dentro la Combo
            For b = 0 To a - 1
                reader.Read()
                ComboBox5.Items.Add(reader(0))
            Next
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorhandler:   If Err.Number <> Nothing Then
            ' Both readers are closed if they are still open, so a failure in either query does
            ' not leave a reader attached to the shared connection.
            If reader1 IsNot Nothing AndAlso Not reader1.IsClosed Then reader1.Close()
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The parameters have no type, so they are Objects. The same four values fill ComboBox3 in
    ''' order and are stored in FIVA1 to FIVA4.
    ''' </summary>
    Private Sub riempiiva(ByVal iva1, ByVal iva2, ByVal iva3, ByVal iva4)
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add(iva1)
        ComboBox3.Items.Add(iva2)
        ComboBox3.Items.Add(iva3)
        ComboBox3.Items.Add(iva4)
        FIVA1 = iva1
        FIVA2 = iva2
        FIVA3 = iva3
        FIVA4 = iva4
    End Sub

    Private Sub riempicomboclienti()
        On Error GoTo errorhandler
        ' The customer combo is cleared so that its item indexes start at 0 and line up with the
        ' CLIENTE array that is rebuilt below.
        ComboBox8.Items.Clear()
        'se il database è chiuso lo apro
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Quest1 As Object
        Dim Comando1 As MySqlCommand
        'Definisco il Comando Sql
        Quest1 = "SELECT count(*) FROM Anagrafica"
        'recupero le informazioni necessarie per popolare il reader
        Dim Quest As Object
        Dim command As MySqlCommand
        ' The rows are sorted by business name, then surname, then first name, and that order
        ' decides both the combo order and the CLIENTE order.
        Quest = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
        Comando1 = New MySqlCommand(Quest1, objConnection)
        'Definisco il reader che conterrà le informazioni ottenute dal comando SQL
        Dim reader1 As MySqlDataReader
        reader1 = Comando1.ExecuteReader
        Dim reader As MySqlDataReader
        Dim a, b As Integer
        reader1.Read()
        a = reader1(0)
        reader1.Close()
        If a > 0 Then
            ' CLIENTE is resized to the row count, so position b in the combo holds the ID of the
            ' same customer at CLIENTE(b).
            ReDim CLIENTE(0 To a - 1)
            command = New MySqlCommand(Quest, objConnection)
            reader = command.ExecuteReader
            For b = 0 To a - 1
                reader.Read()
                ' A customer with business name "Alfa", surname "Beta" and first name "Gamma" is
                ' shown as "Alfa (Beta Gamma)". With an empty business name, it is shown as "Beta
                ' Gamma".
                If reader(1).ToString <> "" Then
                    ComboBox8.Items.Add(reader(1).ToString & " (" & reader(2).ToString & " " & reader(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(reader(2).ToString & " " & reader(3).ToString)
                End If
                CLIENTE(b) = reader(0)
            Next
            reader.Close()
        End If
        'se il database è aperto lo chiudo
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' This handler is the same as the one in riempicodici. It closes both readers and the connection,
' shows the message and appends the entry to Error.log.
errorhandler:   If Err.Number <> Nothing Then
            If reader1 IsNot Nothing AndAlso Not reader1.IsClosed Then reader1.Close()
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

End Class
