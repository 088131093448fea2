' Sets up an edit form: on load it seeds two grids with zero amounts labelled by the four VAT
' rates read from Principale, then fills its combo boxes from MySQL tables, sets default field
' values and adjusts the title and TextBox11 length limit. Each filler opens the shared
' objConnection if it is closed, counts the rows of its table, reads at most that many rows into a
' combo box, and closes the connection again, so the next filler reopens it. Client IDs are kept
' in CLIENTE at the same index as their combo entry, and the four rates are copied into FIVA1 to
' FIVA4.
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog

    ''' <summary>
    ''' Runs the setup in a fixed order under one error handler. An error here, or one raised inside
    ''' a called filler without its own handler (riempiartiva), jumps to errore, so every later
    ''' setup step is skipped for that load.
    ''' </summary>
    Private Sub zModRicevutaFiscale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo errore
        ' Adds four rows, one per VAT rate. Cell 1 of row i shows rate i plus "%", so if IVA2
        ' holds "10", row 1 reads "10%".
        DataGridView2.Rows.Add(4)
        For i = 0 To 3
            ' Amounts are stored as text with a comma decimal separator, the same "0,00" form used
            ' for the text boxes below.
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text + "%"
                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text + "%"
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text + "%"
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text + "%"
            End Select

            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i
        ' A single row holds the two zero totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        ' Passes the raw rate text without "%", so ComboBox3 and FIVA1 to FIVA4 hold plain values,
        ' unlike the grid labels.
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombofatture()
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        ' TextBox10 starts at "1", while the other numeric fields start at "0,00".
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"


        ' Called last, so the title and length limit it sets replace any earlier values.
        controllomoduloPLUS()

        Exit Sub
errore:
        ' Closes the connection left open by the failing step, so the next database call starts by
        ' reopening it.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Scrive l'errore in un log che successivamente sarà utilizzato per risolvere i problemi
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)

        Else

        End If
    End Sub
    ''' <summary>
    ''' Returns the Anagrafica row count. It opens the connection if needed but leaves it open
    ''' afterwards, and it has no handler, so a database error goes to the caller. With no As clause
    ''' the result is returned as Object.
    ''' </summary>
    Function NumeroClienti()
        Dim cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim dataRd As MySql.Data.MySqlClient.MySqlDataReader
        Dim so As String
        Dim RICEVUTEFISCALI As Integer = 0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        so = "SELECT Count(*) FROM Anagrafica"
        cmd = New MySql.Data.MySqlClient.MySqlCommand(so, objConnection)
        dataRd = cmd.ExecuteReader
        dataRd.Read()
        ' The count is converted to Integer on assignment. An empty table gives 0.
        RICEVUTEFISCALI = dataRd(0)
        dataRd.Close()
        Return RICEVUTEFISCALI
    End Function
    ''' <summary>
    ''' "SI" gives TextBox11 a 200-character limit and the "Plus" title, and "NO" gives 36
    ''' characters. Any other value leaves both unchanged.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Me.Text = "Modifica Ricevuta Fiscale Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Me.Text = "Modifica Ricevuta Fiscale"
        End If
    End Sub
    ''' <summary>
    ''' Appends the ARTIVA values to ComboBox6 without clearing it first, so a second call would
    ''' duplicate the entries. An error raised here has no local handler and is caught by the
    ''' caller's handler.
    ''' </summary>
    Private Sub riempiartiva()
        Dim NASER As String
        Dim NUMERO As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As String
        Dim Command As MySql.Data.MySqlClient.MySqlCommand
        Dim DataRd As MySql.Data.MySqlClient.MySqlDataReader
        Dim COMMAND2 As MySql.Data.MySqlClient.MySqlCommand
        Dim DATARD2 As MySql.Data.MySqlClient.MySqlDataReader
        ' The count sets the loop bound for the second query.
        SQL = "SELECT count(*) FROM ARTIVA "
        COMMAND2 = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
        DATARD2 = COMMAND2.ExecuteReader
        DATARD2.Read()
        NUMERO = DATARD2(0)
        DATARD2.Close()

        SQL = "SELECT ARTIVA FROM ARTIVA "
        Command = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
        DataRd = Command.ExecuteReader
        ' Zero rows means nothing is added and the list stays as it was.
        If NUMERO > 0 Then
            ' At most NUMERO rows are read; reading stops early if the second query returns fewer
            ' rows than the count query counted.
            For w As Integer = 0 To NUMERO - 1
                If Not DataRd.Read() Then Exit For
                NASER = DataRd(0).ToString
                ComboBox6.Items.Add(NASER)
            Next
            DataRd.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Only delegates to riempianni.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub
    ''' <summary>
    ''' Lists each distinct Anno from RicevuteFiscali in ComboBox1. When there are none, the box is
    ''' disabled and shows a message instead of a list.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo errore
        Dim SQL As String
        Dim Command3 As New MySql.Data.MySqlClient.MySqlCommand
        Dim Command As MySql.Data.MySqlClient.MySqlCommand
        Dim COMMAND2 As MySql.Data.MySqlClient.MySqlCommand
        Dim DataRd As MySql.Data.MySqlClient.MySqlDataReader
        Dim DATARD2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim NUMERO As Integer
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Command3.Connection = objConnection
        ' Counting over the DISTINCT subquery gives the number of different years, not the number
        ' of receipts. For example, five receipts spread over 2 years gives 2.
        SQL = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM RicevuteFiscali) as T1"
        COMMAND2 = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
        DATARD2 = COMMAND2.ExecuteReader
        DATARD2.Read()
        NUMERO = DATARD2(0)
        DATARD2.Close()
        ' Cleared before either branch, so the empty case shows only the message text, with no
        ' stale years.
        ComboBox1.Items.Clear()
        If NUMERO = 0 Then
            ComboBox1.Text = "Nessuna ric. fisc. emessa"
            ' Disabling keeps the user from opening an empty list. The Else branch enables it
            ' again when years exist.
            ComboBox1.Enabled = False
        Else
            SQL = "SELECT Anno FROM (SELECT DISTINCT Anno FROM RicevuteFiscali) as T1"
            Command = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
            DataRd = Command.ExecuteReader
            ' Reads at most as many rows as the distinct-year count returned.
            For W As Integer = 0 To NUMERO - 1
                If Not DataRd.Read() Then Exit For
                ComboBox1.Items.Add(DataRd(0))
            Next

            DataRd.Close()

            ' Setting Text after the items are added shows a prompt rather than preselecting a
            ' year.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errore:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Scrive l'errore in un log che successivamente sarà utilizzato per risolvere i problemi
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)

        Else

        End If
    End Sub
    ''' <summary>
    ''' Lists every CodInterno of Materiale in ComboBox5. The box is cleared first, so calling this
    ''' again replaces the list rather than duplicating it.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo errore
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As String
        Dim Command As MySql.Data.MySqlClient.MySqlCommand
        Dim DataRd As MySql.Data.MySqlClient.MySqlDataReader
        Dim COMMAND2 As MySql.Data.MySqlClient.MySqlCommand
        Dim DATARD2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim NUMERO As Integer
        SQL = "SELECT count(*) FROM Materiale"
        COMMAND2 = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
        DATARD2 = COMMAND2.ExecuteReader
        DATARD2.Read()
        NUMERO = DATARD2(0)
        DATARD2.Close()
        If NUMERO > 0 Then
            SQL = "SELECT CodInterno FROM Materiale"
            Command = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
            DataRd = Command.ExecuteReader
            ' Stops at whichever comes first: the counted number of rows or the end of the reader.
            For W As Integer = 0 To NUMERO - 1
                If Not DataRd.Read() Then Exit For
                ComboBox5.Items.Add(DataRd(0))
            Next
            DataRd.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errore:
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Scrive l'errore in un log che successivamente sarà utilizzato per risolvere i problemi
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)

        Else

        End If
    End Sub

    ''' <summary>
    ''' The parameters are untyped, so they arrive as Object. The order of the four rates is kept in
    ''' both ComboBox3 and FIVA1 to FIVA4, so combo index 0 matches FIVA1.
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
    ''' <summary>
    ''' Builds one display label per Anagrafica row in ComboBox8 and records the row's ID in CLIENTE
    ''' at the same index. The selected combo index can then be used to look up the client ID.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo errore
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As String
        Dim Command As MySql.Data.MySqlClient.MySqlCommand
        Dim DataRd As MySql.Data.MySqlClient.MySqlDataReader
        Dim COMMAND2 As MySql.Data.MySqlClient.MySqlCommand
        Dim DATARD2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim NUMERO As Integer
        SQL = "SELECT count(*) FROM Anagrafica"
        COMMAND2 = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
        DATARD2 = COMMAND2.ExecuteReader
        DATARD2.Read()
        NUMERO = DATARD2(0)
        DATARD2.Close()
        If NUMERO > 0 Then
            ' The ORDER BY fixes the row order, and that order is what keeps the combo entries and
            ' CLIENTE indexes aligned.
            SQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            Command = New MySql.Data.MySqlClient.MySqlCommand(SQL, objConnection)
            DataRd = Command.ExecuteReader
            For i = 0 To NUMERO - 1
                If Not DataRd.Read() Then Exit For
                ' With company "A", surname "B" and name "C", the label is "A (B C)". With an
                ' empty company it is "B C". With an empty surname it is just "A", or an empty
                ' entry if the company is empty too. And evaluates both tests, which only compare
                ' strings here.
                If DataRd(1).ToString <> "" And DataRd(2).ToString <> "" Then
                    ComboBox8.Items.Add(DataRd(1).ToString & " (" & DataRd(2).ToString & " " & DataRd(3).ToString & ")")
                Else
                    If DataRd(1).ToString = "" And DataRd(2).ToString <> "" Then
                        ComboBox8.Items.Add(DataRd(2).ToString & " " & DataRd(3).ToString)
                    Else
                        ComboBox8.Items.Add(DataRd(1).ToString)
                    End If
                End If
                ' CLIENTE must have at least as many slots as there are rows. An index past its
                ' end raises an error that goes to errore, leaving the list only partly filled.
                CLIENTE(i) = DataRd(0)
            Next
            DataRd.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
errore:
        ' Same recovery as the other handlers: close the connection, show the message, then append
        ' a line to Error.log in the startup folder.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'Scrive l'errore in un log che successivamente sarà utilizzato per risolvere i problemi
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf, True)

        Else

        End If
    End Sub
End Class
