' Runs the line-entry part of an order form. Measure units and payment terms are loaded into combo
' boxes from a Jet/Access database through one shared OleDb connection. Quantity and amount boxes
' accept only digits, backspace and comma, and each change re-checks whether the add button
' (Button5) may be enabled. Pressing it makes inserisciriga append a computed row to
' DataGridView1; then aggiornatotali adds that last row into the per-rate summary (DataGridView2)
' and the grand totals (DataGridView3). Fill and insert errors are shown to the user and appended
' to Error.log in the startup folder.
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports Microsoft.Office.Interop


Partial Public Class DelOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form instance is created,
    ''' so a later change to that box does not affect this connection.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private CLIENTE() As Integer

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
    ''' Typing is blocked so the VAT rate can only be a list entry, one of the form's rates FIVA1 to
    ''' FIVA4 that aggiornatotali and inserisciriga recognise.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        'Disabilita la digitazione nella textbox
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Blocks typing so the unit can only be a list entry loaded by riempiMisura.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        'Disabilita la digitazione nella textbox
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'Disabilita la digitazione nella textbox
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Opens ModCliente without waiting for it to close.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()


    End Sub

    ''' <summary>
    ''' After refreshing the customer data, Button6 is enabled only when the order already has at
    ''' least one line and a payment term is chosen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
       
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Fills ComboBox2 from Misura in two passes: it first counts the rows, then reads exactly that
    ''' many names. When the count is zero the combo stays empty and no second query runs.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo ErrorHandler
        ComboBox2.Items.Clear()
        ' Opens only if closed, but the connection is closed at the end either way, so it is never
        ' left open after a successful fill.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ricerca1 As String = "SELECT count(*) FROM Misura "
        Dim cmd1 As OleDbCommand = New OleDbCommand(ricerca1, objConnection)
        Dim r1 As OleDbDataReader = cmd1.ExecuteReader
        r1.Read()
        Dim nrighe1 As Integer = CInt(r1(0))
        r1.Close()
        If nrighe1 > 0 Then

            Dim sql As String = "SELECT Nome FROM Misura "
            Dim cmd As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            Dim cont As Integer
            For cont = 0 To nrighe1 - 1 Step 1
                dr.Read()
                ComboBox2.Items.Add(dr(0))
            Next
            dr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Shows the error number, then appends one line to Error.log with day/month/year, hour:minute, the
' error number and its description.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileLog As String = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(fileLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString _
                                                  & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute _
                                                  & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString _
                                                  & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same two-pass pattern as riempiMisura, for payment terms in ComboBox4, whose text is one of
    ''' the conditions for enabling Button6.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo ErrorHandler
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim ricerca1 As String = "SELECT count(*) FROM Pagamento "
        Dim cmd1 As OleDbCommand = New OleDbCommand(ricerca1, objConnection)
        Dim r1 As OleDbDataReader = cmd1.ExecuteReader
        r1.Read()
        Dim nrighe1 As Integer = CInt(r1(0))
        r1.Close()
        If nrighe1 > 0 Then

            Dim sql As String = "SELECT Nome FROM Pagamento "
            Dim cmd As OleDbCommand = New OleDbCommand(sql, objConnection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            Dim cont As Integer
            For cont = 0 To nrighe1 - 1 Step 1
                dr.Read()
                ComboBox4.Items.Add(dr(0))
            Next
            dr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileLog As String = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(fileLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString _
                                                  & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute _
                                                  & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString _
                                                  & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' 8 is backspace and 44 is the comma, which these boxes use as the decimal separator; any
        ' other non-digit key is discarded.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A value with more than one comma is rejected: "1,2,3" splits into three parts, UBound is 2,
    ''' and the box is cleared.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If

        Dim stringa As String
        Dim n As Integer
        stringa = TextBox10.Text
        Dim words As String() = Split(stringa, ",")
        n = UBound(words, 1)
        If n > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' Resume Next lets CDbl fail on empty or partial text. The failed assignment is skipped,
        ' so the variable keeps 0, and the emptiness checks below still keep the button disabled.
        On Error Resume Next

        Dim PREZZO_UNITARIO As Double = CDbl(TextBox14.Text) * 1.0
        Dim PREZZO_EURO As Double = CDbl(TextBox12.Text) * 1.0 * CDbl(TextBox10.Text)

        ' Button5 is enabled only when all six inputs are filled and TextBox14 does not exceed
        ' TextBox12 × TextBox10. For example, quantity 2 at 5,00 with 12 in TextBox14 gives 12 >
        ' 10, so the button stays disabled. Each handler below repeats this same check.
        If TextBox10.Text <> "" And _
           TextBox11.Text <> "" And _
           TextBox12.Text <> "" And _
           TextBox14.Text <> "" And _
           ComboBox2.Text <> "" And _
           ComboBox3.Text <> "" And _
           PREZZO_UNITARIO <= PREZZO_EURO _
           Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next

        Dim PREZZO_UNITARIO As Double = CDbl(TextBox14.Text) * 1.0
        Dim PREZZO_EURO As Double = CDbl(TextBox12.Text) * 1.0 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And _
           TextBox11.Text <> "" And _
           TextBox12.Text <> "" And _
           TextBox14.Text <> "" And _
           ComboBox2.Text <> "" And _
           ComboBox3.Text <> "" And _
           PREZZO_UNITARIO <= PREZZO_EURO _
           Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty amount becomes "0,00", and the MouseClick handler clears that placeholder again so
    ''' the user can type over it.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If

        Dim stringa As String
        Dim n As Integer
        stringa = TextBox12.Text
        Dim words As String() = Split(stringa, ",")
        n = UBound(words, 1)
        If n > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim PREZZO_UNITARIO As Double = CDbl(TextBox14.Text) * 1.0
        If TextBox14.Text <> "" Then PREZZO_UNITARIO = TextBox14.Text

        Dim PREZZO_EURO As Double = CDbl(TextBox12.Text) * 1.0 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And _
           TextBox11.Text <> "" And _
           TextBox12.Text <> "" And _
           TextBox14.Text <> "" And _
           ComboBox2.Text <> "" And _
           ComboBox3.Text <> "" And _
           PREZZO_UNITARIO <= PREZZO_EURO _
           Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If

        Dim stringa As String
        Dim n As Integer
        stringa = TextBox14.Text
        Dim words As String() = Split(stringa, ",")
        n = UBound(words, 1)
        If n > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next

        Dim PREZZO_UNITARIO As Double = CDbl(TextBox14.Text) * 1.0
        Dim PREZZO_EURO As Double = CDbl(TextBox12.Text) * 1.0 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And _
           TextBox11.Text <> "" And _
           TextBox12.Text <> "" And _
           TextBox14.Text <> "" And _
           ComboBox2.Text <> "" And _
           ComboBox3.Text <> "" And _
           PREZZO_UNITARIO <= PREZZO_EURO _
           Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the Button5 check when the unit changes, since the unit is one of the required
    ''' fields.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next

        Dim PREZZO_UNITARIO As Double = CDbl(TextBox14.Text)
        Dim PREZZO_EURO As Double = CDbl(TextBox12.Text) * 1.0 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And _
           TextBox11.Text <> "" And _
           TextBox12.Text <> "" And _
           TextBox14.Text <> "" And _
           ComboBox2.Text <> "" And _
           ComboBox3.Text <> "" And _
           PREZZO_UNITARIO <= PREZZO_EURO _
           Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next

        Dim PREZZO_UNITARIO As Double = CDbl(TextBox14.Text)
        Dim PREZZO_EURO As Double = CDbl(TextBox12.Text) * 1.0 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And _
           TextBox11.Text <> "" And _
           TextBox12.Text <> "" And _
           TextBox14.Text <> "" And _
           ComboBox2.Text <> "" And _
           ComboBox3.Text <> "" And _
           PREZZO_UNITARIO <= PREZZO_EURO _
           Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' "Esente" shows the exemption fields. They are hidden again only while ARTIVA is 0;
        ' inserisciriga sets ARTIVA to 1 once an exempt line is inserted, so after that they stay
        ' visible.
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

    ''' <summary>
    ''' Button3 is enabled once a customer is chosen, so Button6 requires both a customer and a
    ''' payment term.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' Totals are added only if a row really appeared. On failure, inserisciriga removes its
        ' half-filled row, the count does not grow, and the summaries stay in step with the grid.
        Dim righePrima As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righePrima Then aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the last row of DataGridView1 into the summaries, so it must run right after
    ''' inserisciriga and only once per inserted row.
    ''' </summary>
    Private Sub aggiornatotali()
        Dim RIGA As Integer
        Dim IVA As Integer = 0
        ' The rows map as Esente or FIVA1→0, FIVA2→1, FIVA3→2, FIVA4→3 (the form's rates, as the
        ' load and the print use them). Any other text leaves RIGA at 0, so the line is added to
        ' the first row.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                RIGA = 0
                IVA = FIVA1
            Case CStr(FIVA2)
                RIGA = 1
                IVA = FIVA2
            Case CStr(FIVA3)
                RIGA = 2
                IVA = FIVA3
            Case CStr(FIVA4)
                RIGA = 3
                IVA = FIVA4
        End Select

        ' Column 0 of the rate row collects the line amounts (cell 5), column 2 the amounts
        ' deducted (cell 7), and column 3 the totals with VAT (cell 8).
        DataGridView2.Rows(RIGA).Cells(0).Value = (DataGridView2.Rows(RIGA).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Cell 7 holds text such as "5,00"; multiplying by 1 turns it into a number first, so +
        ' adds rather than joins strings.
        DataGridView2.Rows(RIGA).Cells(2).Value = DataGridView2.Rows(RIGA).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(RIGA).Cells(3).Value = (DataGridView2.Rows(RIGA).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 has a single row: column 0 is the running sum of deductions and column 1
        ' the running sum of totals with VAT, across all rates.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

    End Sub

    ''' <summary>
    ''' Appends one row built from the entry fields. The row is added before its cells are filled,
    ''' so any conversion error jumps to the handler, which removes it again.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ErrorHandler
        Dim VALORE As Object
        Dim nRighe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        ' Exactly one comma keeps the text as typed; otherwise ",00" is appended, so "5" is stored
        ' as "5,00" and "5,5" stays unchanged.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            VALORE = ""
        Else
            VALORE = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & VALORE
        ' An exempt line stores a rate of 0 for the VAT step below, records in ARTIVA that an
        ' exempt line exists, and locks ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text <> "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            VALORE = ""
        Else
            VALORE = ",00"
        End If
        ' CDbl follows the current culture, so under a comma-decimal culture "3" becomes 3 & ",00"
        ' = "3,00", and "2,5" stays "2,5".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1.0 * CDbl(TextBox14.Text) & VALORE
        ' Quantity × unit price. Both cells hold text, and the late-bound multiplication converts
        ' them to numbers.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' Worked example: quantity 2 at 10,00 with 5,00 deducted and rate 22 gives cell 5 = 20 and
        ' ORIG = 15, so cell 8 = 15 + 15 × 0.22 = 18.3.
        Dim ORIG As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = ORIG + ORIG * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)
        Exit Sub

ErrorHandler:
        If Err.Number <> 0 Then
            ' Removes the new row only if it was actually added (count above nRighe), so a failure
            ' before Rows.Add leaves existing rows alone.
            If DataGridView1.Rows.Count > nRighe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileLog As String = Application.StartupPath & "\" & "Error.log"
            System.IO.File.AppendAllText(fileLog, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString _
                                                  & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute _
                                                  & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString _
                                                  & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Clears the entry fields. The TextChanged handlers then find empty inputs and disable
    ''' Button5.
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
