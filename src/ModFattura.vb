' A form for editing an invoice: on load it seeds the VAT and totals grids with zero amounts, then
' fills its combo boxes from the shared OleDb connection objConnection and from the four VAT rates
' held on Principale. Each database helper opens objConnection if it is closed and reads a row
' count before reading the rows themselves, so that count bounds the read loop. The fill routines
' run in a fixed order because the year list is filtered by the numbering series that
' riempicombonumerazione selects first. On closing, SbloccaFattureOnline runs only when the
' online-invoice field on Principale is nonzero and neither InsFattura nor DelFattura is visible.
Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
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
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' The unlock is skipped while the insert or delete invoice form is still visible, so closing
    ''' this form alone leaves the shared state to whichever of those forms is still open.
    ''' </summary>
    Private Sub ModFattura_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Principale.TextBoxFOL.Text <> 0 Then
            If InsFattura.Visible = False And DelFattura.Visible = False Then
                'ABILITO GLI ALTRI FORMS INTERESSATI
                SbloccaFattureOnline()
            End If
        End If

    End Sub

    Private Sub ModFattura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any error jumps straight to errorhandler and skips the remaining fill calls. A normal
        ' run also falls into the label, but there Err.Number is 0, so nothing is shown or logged.
        On Error GoTo errorhandler
        ' Rows.Add(4) adds four rows, one per VAT rate, at indices 0 to 3. Amounts are strings
        ' with a comma as the decimal separator.
        DataGridView2.Rows.Add(4)
        For Rigiva = 0 To 3
            DataGridView2.Rows(Rigiva).Cells(0).Value = "0,00"
            ' The row index picks the matching rate field, so if IVA1 holds "22", row 0 shows
            ' "22%" with zero amounts on either side.
            Select Case Rigiva
                Case 0
                    DataGridView2.Rows(Rigiva).Cells(1).Value = Principale.IVA1.Text & "%"
                Case 1
                    DataGridView2.Rows(Rigiva).Cells(1).Value = Principale.IVA2.Text & "%"
                Case 2
                    DataGridView2.Rows(Rigiva).Cells(1).Value = Principale.IVA3.Text & "%"
                Case 3
                    DataGridView2.Rows(Rigiva).Cells(1).Value = Principale.IVA4.Text & "%"
            End Select
            DataGridView2.Rows(Rigiva).Cells(2).Value = "0,00"
            DataGridView2.Rows(Rigiva).Cells(3).Value = "0,00"
        Next
        ' A single row of zero totals.
        DataGridView3.Rows.Add(1)
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"


        riempicomboclienti()
        riempicodici()
        riempiMisura()
        riempiPagamento()
        riempiiva(Principale.IVA1.Text, Principale.IVA2.Text, Principale.IVA3.Text, Principale.IVA4.Text)
        riempiartiva()
        ' This must stay before riempicombofatture, because riempianni filters years by
        ' ComboBox10.Text, which is set here to the blank first entry.
        riempicombonumerazione()
        riempicombofatture()

        TextBox12.Text = "0,00"
        TextBox14.Text = "0,00"
        TextBox10.Text = "1"
        TextBox15.Text = "0,00"
        TextBox16.Text = "0,00"
        TextBox17.Text = "0,00"
        ' This runs after the fills and only switches visibility, length and caption. It does not
        ' reload data.
        controllomoduloPLUS()
' Err.Erl is 0 unless the failing statement carries a numeric line label. The log date is built
' from separate day, month and year parts, so it comes out as d/m/yyyy without zero padding.
errorhandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub riempicombonumerazione()
        ' Clearing first lets a second call rebuild the list without duplicates. Index 0 selects
        ' the blank series, which is the filter riempianni sees at load.
        ComboBox10.Items.Clear()
        ComboBox10.Items.Add(" ")
        ComboBox10.Items.Add("A")
        ComboBox10.Items.Add("B")
        ComboBox10.Items.Add("C")
        ComboBox10.Items.Add("D")
        ComboBox10.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The function opens the connection if needed but leaves it open on return. Its untyped
    ''' signature returns the count as Object.
    ''' </summary>
    Function NumeroClienti()
        Dim r As Integer = 0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sQuery As Object
        sQuery = "SELECT Count(*) FROM Anagrafica"
        Dim objCmdSelect = New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
        'eseguo la query
        Dim objDR = objCmdSelect.ExecuteReader()
        objDR.Read()
        r = objDR(0)
        objDR.Close()
        Return r
    End Function

    Private Sub controllomoduloPLUS()
        ' Only the exact texts "SI" and "NO" change the layout, and any other value leaves the
        ' designer settings. Plus mode allows 200 characters in TextBox11 instead of 36 and shows
        ' the numbering series picker.
        If Principale.TextBox7.Text = "SI" Then
            TextBox11.MaxLength = 200
            Label33.Visible = True
            ComboBox10.Visible = True
            Me.Text = "Modifica Fattura Plus"
        End If
        If Principale.TextBox7.Text = "NO" Then
            TextBox11.MaxLength = 36
            Label33.Visible = False
            ComboBox10.Visible = False
            Me.Text = "Modifica Fattura"
        End If
    End Sub

    Private Sub riempiartiva()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim numerorecord As Integer
        Dim sQuery As Object
        Dim objCmdSelect As System.Data.OleDb.OleDbCommand
        Dim objDR As System.Data.OleDb.OleDbDataReader
        Dim stringa As String
        ' The first pass only counts rows, and the second pass reads exactly that many rows, so
        ' the loop never calls Read past the count.
        sQuery = "SELECT count(*) FROM ARTIVA "
        objCmdSelect = New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
        objDR = objCmdSelect.ExecuteReader()
        objDR.Read()
        numerorecord = objDR(0)
        objDR.Close()

        sQuery = "SELECT ARTIVA FROM ARTIVA "
        objCmdSelect = New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
        objDR = objCmdSelect.ExecuteReader()
        ' ComboBox6 is not cleared here, so each call appends the VAT article codes after any
        ' existing items.
        If numerorecord > 0 Then
            For count = 0 To numerorecord - 1
                objDR.Read()
                stringa = objDR(0).ToString
                ComboBox6.Items.Add(stringa)
            Next
            objDR.Close()
        End If
        ' Closing here means the next helper must reopen the connection, which each helper does
        ' through its own state check.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub riempicombofatture()
        ' This delegates entirely to riempianni, so the invoice year list depends only on the
        ' current numbering series.
        riempianni()

    End Sub

    Private Sub riempianni()
        On Error GoTo errorhandler
        Dim my_command As New System.Data.OleDb.OleDbCommand()
        Dim sQuery As String
        Dim objCmdSelect As System.Data.OleDb.OleDbCommand
        Dim objDR As System.Data.OleDb.OleDbDataReader
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        my_command.Connection = objConnection
        Dim intNumerodiRecord As Integer
        ' The count runs over a DISTINCT subquery. For example, three invoices in series "A"
        ' spread over two years give 2, so the loop below reads two rows. The "?" parameters are
        ' positional in OleDb and bind to ComboBox10.Text.
        sQuery = "SELECT count(*) FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=?)"
        objCmdSelect = New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
        objCmdSelect.Parameters.AddWithValue("?", ComboBox10.Text)
        objDR = objCmdSelect.ExecuteReader()
        objDR.Read()
        intNumerodiRecord = objDR(0)
        objDR.Close()
        ' The items are cleared before the count is tested, so an empty result leaves the list
        ' empty rather than stale.
        ComboBox1.Items.Clear()
        If intNumerodiRecord <> 0 Then
            sQuery = "SELECT Anno FROM (SELECT DISTINCT Anno FROM Fatture WHERE Numerazione=?)"
            Dim objCmdSelect1 As New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
            objCmdSelect1.Parameters.AddWithValue("?", ComboBox10.Text)
            Dim objDR1 As System.Data.OleDb.OleDbDataReader = objCmdSelect1.ExecuteReader()
            ' objDR is pointed at the open reader so that errorhandler can close it if a Read
            ' fails mid-loop.
            objDR = objDR1
            For i = 0 To intNumerodiRecord - 1
                objDR1.Read()
                ComboBox1.Items.Add(objDR1(0))
            Next
            objDR1.Close()
            ' The text is a prompt, not an item. With no matching years the combo is disabled, and
            ' the user cannot pick a year.
            ComboBox1.Text = "Selezionare un Anno."
            ComboBox1.Enabled = True
        Else
            ComboBox1.Text = "Nessuna fattura emessa"
            ComboBox1.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorhandler:
        If Err.Number <> 0 Then
            ' On error the reader and connection are closed before reporting, so later helpers
            ' find the connection closed and can reopen it cleanly.
            If objDR IsNot Nothing AndAlso Not objDR.IsClosed Then objDR.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

    Private Sub riempicodici()
        On Error GoTo errorhandler
        ComboBox5.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sQuery As String
        Dim objCmdSelect As System.Data.OleDb.OleDbCommand
        Dim objDR As System.Data.OleDb.OleDbDataReader
        Dim intNumerodiRecord As Integer
        ' This uses the same count-then-read pattern as riempianni, filling ComboBox5 with every
        ' internal material code in reader order, with no sort applied.
        sQuery = "SELECT count(*) FROM Materiale"
        objCmdSelect = New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
        objDR = objCmdSelect.ExecuteReader()
        objDR.Read()
        intNumerodiRecord = objDR(0)
        objDR.Close()
        If intNumerodiRecord > 0 Then
            sQuery = "SELECT CodInterno FROM Materiale"
            Dim objCmdSelect1 As New System.Data.OleDb.OleDbCommand(sQuery, objConnection)
            Dim objDR1 As System.Data.OleDb.OleDbDataReader = objCmdSelect1.ExecuteReader()
            ' This keeps errorhandler able to close the second reader as well as the first.
            objDR = objDR1
            For i = 0 To intNumerodiRecord - 1
                objDR1.Read()
                ComboBox5.Items.Add(objDR1(0))
            Next
            objDR1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errorhandler:
        If Err.Number <> 0 Then
            If objDR IsNot Nothing AndAlso Not objDR.IsClosed Then objDR.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub

    ''' <summary>
    ''' The untyped parameters arrive as Object. The combo order matches the FIVA fields, so combo
    ''' index 0 corresponds to FIVA1 and index 3 to FIVA4.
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


End Class
