' Builds the form for deleting a registered invoice by loading reference data from an OLE DB
' database into its controls. On load it seeds a four-row VAT grid and a one-row totals grid with
' zero amounts, then fills the supplier, material code, VAT, ARTIVA, numbering and year combo
' boxes, and finally shows or hides controls according to the PLUS flag on Principale. The list
' loaders share the form-wide objConnection: each opens it if it is closed and closes it when
' done, so they run one after another rather than nested. Most loaders run a count query first and
' then read exactly that many rows from a second query.
Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

    Private Sub DelFatturaR_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Adds one row per VAT rate configured on Principale. Cells 0, 2 and 3 start at the
        ' comma-decimal string "0,00", and cell 1 shows the rate with a percent sign, so a rate
        ' text of "22" becomes "22%".
        DataGridView2.Rows.Add(4)
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            Select Case i
                Case 0
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(i).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next i

        ' The totals grid holds a single row whose two amount cells start at "0,00".
        DataGridView3.Rows.Add(1)
            DataGridView3.Rows(0).Cells(0).Value = "0,00"
            DataGridView3.Rows(0).Cells(1).Value = "0,00"

        ' Each database loader opens and closes the connection itself, so the order of these calls
        ' does not depend on connection state.
        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        riempicombonumerazione()
        riempicombofatture()

        ' The amount boxes start at the comma-decimal string "0,00", while TextBox10 starts at
        ' "1".
        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"

        ' Runs after ComboBox10 has been filled, and only changes visibility, length limits and
        ' the title.
        controllomoduloPLUS()

    End Sub

    ''' <summary>
    ''' Offers a blank entry plus series A to D, and index 0 selects the blank entry.
    ''' </summary>
    Private Sub riempicombonumerazione()
        ComboBox10.Items.Clear()
        ComboBox10.Items.Add(" ")
        ComboBox10.Items.Add("A")
        ComboBox10.Items.Add("B")
        ComboBox10.Items.Add("C")
        ComboBox10.Items.Add("D")
        ComboBox10.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Counts the rows in Fornitori. It opens the connection if it is closed but does not close it
    ''' afterwards. There is no As clause, so the count comes back as an Object holding the Integer.
    ''' </summary>
    Function NumeroClienti()
        Dim objComand As OleDb.OleDbCommand
        Dim objReader As OleDb.OleDbDataReader
        Dim Count As Integer = 0
        Dim Sql As Object
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Sql = "SELECT Count(*) FROM Fornitori"
        objComand = New OleDb.OleDbCommand(Sql, objConnection)
        objReader = objComand.ExecuteReader
        objReader.Read()
        Count = objReader.Item(0)
        objReader.Close()
        Return (Count)
    End Function

    ''' <summary>
    ''' Reads the mode from Principale.TextBox7. "SI" allows up to 200 characters in TextBox11 and
    ''' shows the numbering selector, while "NO" limits the text to 36 characters and hides it. Any
    ''' other value leaves the controls as they are.
    ''' </summary>
    Private Sub controllomoduloPLUS()
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Visible = True
            Me.Text = "Elimina Fattura Registrata Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Visible = False
            Me.Text = "Elimina Fattura Registrata"
        End If
    End Sub

    ''' <summary>
    ''' Appends every ARTIVA value to ComboBox6 without clearing it first, so calling it twice would
    ''' list each value twice.
    ''' </summary>
    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() : End If
        Dim strdescvalo As String


        Dim objreaderARTIVA As OleDb.OleDbDataReader
        Dim objCommandARTIVA As OleDb.OleDbCommand
        Dim comboARTIVA As Integer
        Dim sql As Object

        sql = "SELECT count(*) FROM ARTIVA "
        objcommandARTIVA = New OleDb.OleDbCommand(sql, objConnection)
        objreaderARTIVA = objcommandARTIVA.ExecuteReader()

        objreaderARTIVA.Read()
        comboARTIVA = objreaderARTIVA.Item(0)
        objreaderARTIVA.Close()


        sql = "SELECT ARTIVA FROM ARTIVA "
        objcommandARTIVA = New OleDb.OleDbCommand(sql, objConnection)
        objreaderARTIVA = objcommandARTIVA.ExecuteReader()

        ' The loop reads exactly the counted number of rows. When the count is zero, the second
        ' reader is never read.
        If comboARTIVA > 0 Then
            For i = 0 To comboARTIVA - 1
                objreaderARTIVA.Read()
                strdescvalo = objreaderARTIVA.Item(0).ToString
                ComboBox6.Items.Add(strdescvalo)
            Next
            objreaderARTIVA.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close() : End If

    End Sub


    ''' <summary>
    ''' Delegates to riempianni, which builds the year list.
    ''' </summary>
    Private Sub riempicombofatture()
        riempianni()
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with the distinct Anno values from FattureR, restricted to rows whose
    ''' Numerazione is an empty string. The inner DISTINCT query is used twice: once wrapped in
    ''' count(*) to size the loop, and once to read the years themselves.
    ''' </summary>
    Private Sub riempianni()
        On Error GoTo Errore
        Dim objReader As OleDb.OleDbDataReader
        Dim objReader1 As OleDb.OleDbDataReader
        Dim objCommand As OleDb.OleDbCommand
        Dim NumFatture As Integer
        Dim objCmd As New OleDb.OleDbCommand()
        Dim sql As String

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() : End If
        objCmd.Connection = objConnection
        sql = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='')"
        objCommand = New OleDb.OleDbCommand(sql, objConnection)
        objReader = objCommand.ExecuteReader

        objReader.Read()
        NumFatture = objReader.Item(0)
        objReader.Close()

        ' Clearing before the count check means a reload with no matching invoices leaves only the
        ' message text in the combo.
        ComboBox1.Items.Clear()

        ' ComboBox1, ComboBox9 and ComboBox7 are enabled or disabled together. With zero years,
        ' the combo shows a message instead of a prompt and all three stay disabled.
        If NumFatture <> 0 Then

            sql = "SELECT Anno FROM (SELECT DISTINCT Anno FROM FattureR WHERE Numerazione='')"
            Dim objCommand1 As New OleDb.OleDbCommand(sql, objConnection)
            objReader1 = objCommand1.ExecuteReader

            For i = 0 To NumFatture - 1
                objReader1.Read()
                ComboBox1.Items.Add(objReader1.Item(0))
            Next i
            objReader1.Close()

            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
            ComboBox9.Enabled = True
            ComboBox7.Enabled = True
        Else
            ComboBox1.Text = "Nessuna fattura registrata"
            ComboBox1.Enabled = False
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close() : End If

        Exit Sub
' Closes any open reader and the shared connection before reporting, so a failure partway through
' a read does not leave the connection open for the next loader.
Errore:
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The message shows the error number and form name. The log line appended to Error.log in
        ' the startup folder records day/month/year, hour:minute, the error number, Erl, the form
        ' name and the description.
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' Clears ComboBox5 and fills it with CodEsterno from Materiale, sized by a prior count so the
    ''' loop reads exactly NumMateriali rows. Its error handler only reports and logs, without
    ''' closing readers or the connection.
    ''' </summary>
    Private Sub riempicodici()
        On Error GoTo Errore
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() : End If

        Dim objReader As oledb.oledbDataReader
        Dim objCommand As oledb.oledbCommand
        Dim NumMateriali As Integer
        Dim sql As String

        sql = "SELECT count(*) FROM Materiale"
        objCommand = New oledb.oledbCommand(sql, objConnection)
        objReader = objCommand.ExecuteReader

        objReader.Read()
        NumMateriali = objReader.Item(0)
        objReader.Close()

        If NumMateriali > 0 Then
            sql = "SELECT CodEsterno FROM Materiale"
            Dim objCommand1 As New oledb.oledbCommand(Sql, objConnection)
            Dim objReader1 As oledb.oledbDataReader = objCommand1.ExecuteReader

            For i = 0 To NumMateriali - 1
                objReader1.Read()
                ComboBox5.Items.Add(objReader1.Item(0))
            Next i
            objReader1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close() : End If

        Exit Sub
Errore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub

    ''' <summary>
    ''' Adds the four rates to ComboBox3 in the order they are passed and copies them into FIVA1 to
    ''' FIVA4. The parameters have no type, so they arrive as Object holding the Principale text
    ''' values.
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
    ''' Fills ComboBox8 with suppliers sorted by RagioneSociale, Cognome and Nome. It builds CLIENTE
    ''' as a parallel array, so combo index i holds the display text and CLIENTE(i) holds the ID of
    ''' the same record.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo Errore
        ComboBox8.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() : End If

        Dim objReader As oledb.oledbDataReader
        Dim objCommand As oledb.oledbCommand
        Dim NumClienti As Integer
        Dim sql As String

        sql = "SELECT count(*) FROM Fornitori"
        objCommand = New oledb.oledbCommand(Sql, objConnection)
        objReader = objCommand.ExecuteReader

        objReader.Read()
        NumClienti = objReader.Item(0)
        objReader.Close()

        If NumClienti > 0 Then

            sql = "SELECT ID,RagioneSociale,Cognome,Nome FROM Fornitori ORDER BY RagioneSociale, Cognome, Nome"
            Dim objcommand1 As New oledb.oledbCommand(Sql, objConnection)
            Dim objreader1 As oledb.oledbDataReader = objcommand1.ExecuteReader


            ' ReDim with NumClienti creates indices 0 to NumClienti, one more than the loop fills.
            ' With 3 suppliers, CLIENTE has slots 0 to 3, slots 0 to 2 receive IDs, and slot 3
            ' stays empty.
            ReDim CLIENTE(NumClienti)
            For i = 0 To NumClienti - 1
                objReader1.Read()
                ' When the company name X is not empty, the item reads "X (Y Z)" using Cognome Y
                ' and Nome Z. Otherwise it reads just "Y Z".
                If objReader1.Item(1).ToString <> "" Then
                    ComboBox8.Items.Add(objReader1.Item(1).ToString & " (" & objReader1.Item(2).ToString & " " & objReader1.Item(3).ToString & ")")
                Else
                    ComboBox8.Items.Add(objReader1.Item(2).ToString & " " & objReader1.Item(3).ToString)
                End If
                ' The ID is stored at the same index as the item just added, which keeps the combo
                ' and CLIENTE aligned.
                CLIENTE(i) = objReader1.Item(0)
            Next i
            objReader1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close() : End If

        Exit Sub
Errore:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
    End Sub

End Class
