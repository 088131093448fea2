' Lets the user build an order line by line: quantity, price and an amount subtracted from the
' line (TextBox10, TextBox12, TextBox14) are filtered as they are typed and checked when the user
' leaves each box. Button5 is enabled only while every line field is filled and TextBox14 does not
' exceed quantity times price. Clicking Button5 appends a row to DataGridView1 through
' inserisciriga and, only if a row was really added, adds that row into the per-rate summary in
' DataGridView2 and the grand totals in DataGridView3 through aggiornatotali. riempiMisura and
' riempiPagamento fill the unit and payment combos from the database, opening and closing
' objConnection on each call. Errors are shown in a message box and appended to Error.log in the
' application folder.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection strings are assembled once, when the form instance is created, from
    ''' Principale's text boxes, so later edits there do not reach this instance.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Dim CLIENTE() As Integer
    Dim GIORNO As Integer
    ''' <summary>
    ''' Compared as text (CStr) against ComboBox3.Text in aggiornatotali to choose a summary row; as
    ''' Integer fields they hold 0 until assigned.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer
    ''' <summary>
    ''' Starts as Nothing, which the late-bound comparison with 0 treats as equal; inserisciriga
    ''' sets it to 1 after an Esente line, and from then on ComboBox3 no longer hides the exemption
    ''' controls.
    ''' </summary>
    Dim ARTIVA As Object

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach to these controls.
    ''' </summary>
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Swallows every typed character, so the value can only be chosen from the list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub


    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub


    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Show opens ModCliente non-modally, so this form stays usable while it is open.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Button3.Enabled = True

        riempidaticlienti()

        ' Button6 needs at least one line in DataGridView1 and a payment chosen in ComboBox4.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Toggling CheckBox1 reloads the client data through the same routine the client selection
    ''' uses.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged


        riempidaticlienti()

    End Sub



    ''' <summary>
    ''' Reloads ComboBox2 with the Nome of every Misura row: it first counts the rows, then reads
    ''' exactly that many rows from the second query.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errore
        ComboBox2.Items.Clear()
        ' Opens only when closed, so the call works whether or not the connection was left open,
        ' and it closes the connection again before leaving.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim sSQL As String
        Dim iNumFields As Integer
        sSQL = "SELECT count(*) FROM Misura "
        objCommand = New MySqlCommand(sSQL, objConnection)
        objDataReader = objCommand.ExecuteReader
        objDataReader.Read()
        iNumFields = objDataReader.Item(0)
        objDataReader.Close()
        ' With zero rows the second query is skipped and the combo is left empty after the Clear.
        If iNumFields > 0 Then
            sSQL = "SELECT Nome FROM Misura "
            objCommand = New MySqlCommand(sSQL, objConnection)
            objDataReader = objCommand.ExecuteReader
            For i As Integer = 0 To iNumFields - 1
                objDataReader.Read()
                ComboBox2.Items.Add(objDataReader.Item(0))
            Next

            objDataReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

errore:
        If Err.Number <> 0 Then
            ' The reader is closed before the connection, because a connection with an open reader
            ' cannot run the next command on a later call.
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFilePath As String = Application.StartupPath & "\Error.log"
            ' Each entry is one line: day/month/year, then Ora: hour:minute without zero padding,
            ' then the error number, Erl, the form name and the description.
            IO.File.AppendAllText(sFilePath, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
            ' Non esiste errore
        End If
    End Sub


    ''' <summary>
    ''' Uses the same count-then-read pattern as riempiMisura to fill ComboBox4 from Pagamento;
    ''' ComboBox4's text is what the Button6 checks look at.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errore
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim sSQL As String
        Dim iNumFields As Integer
        sSQL = "SELECT count(*) FROM Pagamento "
        objCommand = New MySqlCommand(sSQL, objConnection)
        objDataReader = objCommand.ExecuteReader
        objDataReader.Read()
        iNumFields = objDataReader.Item(0)
        objDataReader.Close()
        If iNumFields > 0 Then
            sSQL = "SELECT Nome FROM Pagamento "
            objCommand = New MySqlCommand(sSQL, objConnection)
            objDataReader = objCommand.ExecuteReader
            For i As Integer = 0 To iNumFields - 1
                objDataReader.Read()
                ComboBox4.Items.Add(objDataReader.Item(0))
            Next

            objDataReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' As in riempiMisura, the normal path also reaches this label, so only a nonzero Err.Number leads
' to the cleanup and the log.
errore:
        If Err.Number <> 0 Then
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFilePath As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(sFilePath, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
            ' Non esiste errore
        End If
    End Sub


    ''' <summary>
    ''' Rejects every key except digits, Backspace (code 8) and the comma (code 44); the comma is
    ''' the only decimal separator the ',00' formatting elsewhere expects.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' KeyPress still allows several commas, so they are caught here: "1,2,3" splits into three
    ''' parts, UBound is 2 and the box is cleared, while "1,5" gives UBound 1 and is kept.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        Dim strAccount() As String
        Dim intAccount As Integer
        If TextBox10.Text = "" Then TextBox10.Text = ""
        strAccount = Split(TextBox10.Text, ",")
        intAccount = UBound(strAccount)
        If intAccount > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Decides whether Button5 may add the line. Under On Error Resume Next, a CDbl on empty or
    ''' unparsable text skips the assignment and leaves the variable at 0.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        Dim PrezzoRif As Double
        Dim PrezzoInserito As Double
        On Error Resume Next
        PrezzoInserito = CDbl(TextBox14.Text) * 1
        PrezzoRif = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' With a comma-decimal culture, TextBox10 "3" and TextBox12 "2,50" give PrezzoRif 7.5, so
        ' TextBox14 "1" enables Button5 and "8" disables it; all six fields must also be
        ' non-empty.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And PrezzoInserito <= PrezzoRif Then
            Button5.Enabled = True
            Exit Sub
        Else
            Button5.Enabled = False
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Repeats the check from TextBox10_TextChanged, so editing any of the inputs gives the same
    ''' verdict on Button5.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        Dim PrezzoRif As Double
        Dim PrezzoInserito As Double
        On Error Resume Next
        PrezzoInserito = CDbl(TextBox14.Text) * 1
        PrezzoRif = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And PrezzoInserito <= PrezzoRif Then
            Button5.Enabled = True
            Exit Sub
        Else
            Button5.Enabled = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox10: digits, Backspace and comma only.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike TextBox10, an empty price becomes "0,00", and a value with more than one comma is
    ''' reset to "0,00", so the field never stays blank.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        Dim strAccount() As String
        Dim intAccount As Integer
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        strAccount = Split(TextBox12.Text, ",")
        intAccount = UBound(strAccount)
        If intAccount > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click so typing starts on an empty box; any other value is
    ''' left as it is.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    ''' <summary>
    ''' Same Button5 check as the other inputs; the second assignment to PrezzoInserito gives the
    ''' same value as the first.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        Dim PrezzoRif As Double
        Dim PrezzoInserito As Double
        On Error Resume Next
        PrezzoInserito = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then PrezzoInserito = CDbl(TextBox14.Text)
        PrezzoRif = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And PrezzoInserito <= PrezzoRif Then
            Button5.Enabled = True
            Exit Sub
        Else
            Button5.Enabled = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox10 and TextBox12.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same comma check as TextBox12: empty or with several commas becomes "0,00".
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        Dim strAccount() As String
        Dim intAccount As Integer
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        strAccount = Split(TextBox14.Text, ",")
        intAccount = UBound(strAccount)
        If intAccount > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click, as TextBox12 does.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub


    ''' <summary>
    ''' Same Button5 check; the comparison PrezzoInserito &lt;= PrezzoRif is what keeps this amount
    ''' from exceeding quantity times price.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        Dim PrezzoRif As Double
        Dim PrezzoInserito As Double
        On Error Resume Next
        PrezzoInserito = CDbl(TextBox14.Text) * 1
        PrezzoRif = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And PrezzoInserito <= PrezzoRif Then
            Button5.Enabled = True
            Exit Sub
        Else
            Button5.Enabled = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Choosing a unit re-runs the same Button5 check, since ComboBox2 is one of the required
    ''' fields.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim PrezzoRif As Double
        Dim PrezzoInserito As Double
        On Error Resume Next
        PrezzoInserito = CDbl(TextBox14.Text)
        PrezzoRif = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And PrezzoInserito <= PrezzoRif Then
            Button5.Enabled = True
            Exit Sub
        Else
            Button5.Enabled = False
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Choosing a rate runs the Button5 check and also decides whether the exemption controls are
    ''' shown.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged

        Dim PrezzoRif As Double
        Dim PrezzoInserito As Double
        On Error Resume Next
        PrezzoInserito = CDbl(TextBox14.Text)
        PrezzoRif = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And PrezzoInserito <= PrezzoRif Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" always shows the four controls; any other rate hides them only while no Esente
        ' line has been inserted (ARTIVA still 0).
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        Else
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If

        End If


    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button3 is enabled by the client selection handler, so Button6 needs both a client and a
        ' payment.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' inserisciriga removes its row on error, so comparing the counts tells whether a line was
        ' really added; without this check aggiornatotali would add the previous last row a second
        ' time.
        Dim righePrima As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righePrima Then aggiornatotali()

    End Sub

    ''' <summary>
    ''' Adds only the last grid row to the running totals, so it must run once per added line and
    ''' after inserisciriga. The rate picks the summary row: Esente or FIVA1 is 0, FIVA2 is 1, FIVA3
    ''' is 2, FIVA4 is 3 (the form's rates, as the load and the print use them). Any other text falls
    ''' into row 0.
    ''' </summary>
    Private Sub aggiornatotali()
        Dim ordinata As Integer
        Dim Iva As Integer = 0
        ' Select Case takes the first Case that matches, so if two rates hold the same value, the
        ' lower summary row gets the line.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                Iva = 0
                ordinata = FIVA1
            Case CStr(FIVA2)
                Iva = 1
                ordinata = FIVA2
            Case CStr(FIVA3)
                Iva = 2
                ordinata = FIVA3
            Case CStr(FIVA4)
                Iva = 3
                ordinata = FIVA4
        End Select


        ' Summary cells 0, 2 and 3 accumulate the line's cells 5, 7 and 8; a cell that starts as
        ' Nothing counts as 0 in the late-bound addition.
        DataGridView2.Rows(Iva).Cells(0).Value = (DataGridView2.Rows(Iva).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying by 1 turns the string in cell 7 into a number, so + adds instead of joining
        ' two strings.
        DataGridView2.Rows(Iva).Cells(2).Value = (DataGridView2.Rows(Iva).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1))
        DataGridView2.Rows(Iva).Cells(3).Value = ((DataGridView2.Rows(Iva).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1)

        ' DataGridView3 row 0 holds the totals of cells 7 and 8 across all rates.
        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1))
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1))

    End Sub


    ''' <summary>
    ''' Fills a new last row from the entry controls and computes cells 5 and 8; on any error it
    ''' removes that row, so the grid never keeps a half-filled line.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errore
        ' The row count before the Add lets the error handler remove only a row this call created.
        Dim nRighe As Integer = DataGridView1.Rows.Count

        Me.DataGridView1.Rows.Add(1)

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text

        ' Appends ",00" only when the text has no comma: "2" becomes "2,00", while "2,5" is stored
        ' unchanged.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & (IIf((UBound(Split(TextBox12.Text, ","))) = 1, "", ",00"))
        ' An Esente line stores rate 0, sets ARTIVA so the exemption controls stay visible, and
        ' locks ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False

        End If
        If ComboBox3.Text <> "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If


        ' TextBox14 passes through CDbl first, so with a comma-decimal culture "1" is stored as
        ' "1,00" and "1,50" as "1,5".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * CDbl(TextBox14.Text)) & (IIf((UBound(Split(TextBox14.Text, ","))) = 1, "", ",00"))
        ' The late-bound multiply converts both strings to numbers: quantity "3" times price
        ' "2,50" gives 7.5.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim A As Double
        ' Example: 7.5 minus cell 7's 1 gives A = 6.5; with rate 10, cell 8 is 6.5 + 0.65 = 7.15,
        ' and with Esente's 0 it stays 6.5.
        A = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = (A) + (A * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))



errore:
        If Err.Number <> 0 Then
            ' Removing the partial row leaves the count unchanged, so Button5_Click skips
            ' aggiornatotali for this failed line.
            If DataGridView1.Rows.Count > nRighe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFilePath As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(sFilePath, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Else
            ' Non esiste errore
        End If

    End Sub




    ''' <summary>
    ''' Clears the line entry controls; each change fires the TextChanged and selection handlers,
    ''' which disable Button5 because the fields are now empty.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub



End Class
