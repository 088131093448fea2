' Handles entry of one invoice line on the form: the unit and payment combo boxes are filled from
' the MySQL tables Misura and Pagamento, and the amount boxes accept only digits, backspace and
' comma. Each change to a field re-checks whether Button5 may be enabled. Clicking Button5 calls
' inserisciriga to append the line to DataGridView1. Only if a row was really added does
' aggiornatotali add it into the rate summary in DataGridView2 and the totals in DataGridView3.
' The fill methods share objConnection, opening it when closed and closing it on success or error,
' and they report failures in a message box and in Error.log.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.IO


Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the text boxes
    ''' on Principale. Values changed there later do not reach a form that already exists.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    ''' <summary>
    ''' These controls are declared with WithEvents so that the Handles clauses in this file can
    ''' bind to their events.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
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
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Marking every key press as handled blocks typing, so ComboBox3 can change only by picking an
    ''' item from its list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same as ComboBox3: typing is blocked, so the unit can only be picked from the list that
    ''' riempiMisura loads.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        zModCliente.Show()
    End Sub

    ''' <summary>
    ''' Button6 needs at least one line in DataGridView1 and a payment chosen in ComboBox4. Picking
    ''' a customer re-checks both after the customer data is reloaded.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    ''' <summary>
    ''' Fills ComboBox2 in two queries: a count of Misura rows, then the names. It reads exactly as
    ''' many names as the count returned, so a count of 0 leaves the combo empty.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo ErrorHandler

        ComboBox2.Items.Clear()
        ' The connection is opened only when it is closed. It is closed again at the end of the
        ' normal path and in the error handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim NomeMisura = ""
        Dim Sql As String
        Dim NumEsisteMisura As Integer

        Sql = "SELECT count(*) FROM Misura "
        Dim CmdEsisteMisura As MySqlCommand = New MySqlCommand(Sql, objConnection)
        Dim ReadEsisteMisura As MySqlDataReader = CmdEsisteMisura.ExecuteReader()
        ReadEsisteMisura.Read()
        NumEsisteMisura = ReadEsisteMisura(0)
        ReadEsisteMisura.Close()
        If NumEsisteMisura > 0 Then
            Sql = "SELECT Nome FROM Misura "
            Dim CmdExistAdd As MySqlCommand = New MySqlCommand(Sql, objConnection)
            Dim ReadExistAdd As MySqlDataReader = CmdExistAdd.ExecuteReader()

            For i As Integer = 0 To NumEsisteMisura - 1
                ReadExistAdd.Read()
                ComboBox2.Items.Add(ReadExistAdd(0))
            Next
            ReadExistAdd.Close()

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

' Both the normal path and a jump from On Error reach this label. Err.Number stays 0 on the normal
' path, so the handler runs only after a real error.
ErrorHandler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Dim ErrorMessage As String = "Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(ErrorMessage)
            Dim path = Application.StartupPath & "\Error.log"
            ' Each entry is one line with day/month/year and hour:minute, then the error number,
            ' form name and description. Because File.AppendAllText is used, the log grows across
            ' runs.
            File.AppendAllText(path, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills the payment list in ComboBox4 with the same count-then-read pattern and error handling
    ''' as riempiMisura, using the Pagamento table.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo ErrorHandler

        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim NomePagamento = ""
        Dim Sql As String
        Dim NumEsistePagamento As Integer

        Sql = "SELECT count(*) FROM Pagamento "
        Dim CmdEsistePagamento As MySqlCommand = New MySqlCommand(Sql, objConnection)
        Dim ReadEsistePagamento As MySqlDataReader = CmdEsistePagamento.ExecuteReader()
        ReadEsistePagamento.Read()
        NumEsistePagamento = ReadEsistePagamento(0)
        ReadEsistePagamento.Close()
        If NumEsistePagamento > 0 Then
            Sql = "SELECT Nome FROM Pagamento "
            Dim CmdExistAdd As MySqlCommand = New MySqlCommand(Sql, objConnection)
            Dim ReadExistAdd As MySqlDataReader = CmdExistAdd.ExecuteReader()

            For i As Integer = 0 To NumEsistePagamento - 1
                ReadExistAdd.Read()
                ComboBox4.Items.Add(ReadExistAdd(0))
            Next
            ReadExistAdd.Close()

        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

ErrorHandler:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Dim ErrorMessage As String = "Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(ErrorMessage)
            Dim path = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (8) and comma (44), so the decimal separator typed here
        ' is the comma. Any other key, a period included, is dropped.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Split on the comma gives one more part than there are commas. For "1,5" UBound is 1 and
        ' the text is kept, while "1,2,3" gives UBound 2 and is cleared.
        Dim Available As String() = Split(TextBox10.Text, ",")
        Dim Count As Integer = UBound(Available)
        If Count > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If

    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' With Resume Next, a conversion that fails on empty or non-numeric text does not stop the
        ' handler. The emptiness checks in the condition still apply.
        On Error Resume Next

        Dim Totale = TextBox14.Text * 1
        Dim SubTot = TextBox12.Text * 1 * TextBox10.Text

            ' Button5 is enabled only when all six fields have text and the discount is not above
            ' quantity times price. For example, qty 2, price 10,00 and discount 5,00 gives 5 <=
            ' 20, so the button is enabled. A discount of 25 disables it.
            If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.text <> "" And combobox3.text <> "" And Totale <= SubTot Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next

        Dim Totale = TextBox14.Text * 1
        Dim SubTot = TextBox12.Text * 1 * TextBox10.Text

        ' This repeats the Button5 rule, so editing TextBox11 also re-evaluates it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And combobox3.text <> "" And Totale <= SubTot Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty price becomes the "0,00" placeholder. A price with more than one comma is reset
        ' to it with a warning.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim Available As String() = Split(TextBox12.Text, ",")
        Dim Count As Integer = UBound(Available)
        If Count > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If

    End Sub

    ''' <summary>
    ''' Clicking a box that shows only the placeholder clears it, so the typed digits are not added
    ''' to "0,00".
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next

        Dim Totale = TextBox14.Text * 1
        If TextBox14.Text <> "" Then Totale = TextBox14.Text
        Dim SubTot = TextBox12.Text * 1 * TextBox10.Text

        ' This is the same Button5 rule, re-run whenever the price changes.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And combobox3.text <> "" And Totale <= SubTot Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        ' Discount gets the same placeholder and single-comma check as the price in TextBox12.
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim Available As String() = Split(TextBox14.Text, ",")
        Dim Count As Integer = UBound(Available)
        If Count > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If

    End Sub

    ''' <summary>
    ''' This clears the discount placeholder on click, as TextBox12 does for the price.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next

        Dim Totale = TextBox14.Text * 1
        Dim SubTot = TextBox12.Text * 1 * TextBox10.Text

        ' The discount change re-runs the Button5 rule, so a discount larger than the line
        ' subtotal disables the button at once.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And combobox3.text <> "" And Totale <= SubTot Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next

        ' CDbl parses with the current culture, so "10,50" reads as 10.5 only where the comma is
        ' the decimal separator. The `* 1` form in the other handlers converts with the same
        ' culture rules.
        Dim Totale = CDbl(TextBox14.Text)
        Dim SubTot = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        ' Picking a unit re-runs the same Button5 rule as the text boxes.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And combobox3.text <> "" And Totale <= SubTot Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next

        Dim Totale = CDbl(TextBox14.Text)
        Dim SubTot = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And combobox3.text <> "" And Totale <= SubTot Then Button5.Enabled = True Else Button5.Enabled = False

        ' "Esente" shows ComboBox6, TextBox13 and their labels. Any other rate hides them only
        ' while ARTIVA is 0. Because inserisciriga sets ARTIVA to 1 when an exempt line is added,
        ' they stay visible after that.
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
    ''' Button3 becomes enabled once a customer is picked, so it stands in here for "customer
    ''' chosen" when Button6 is re-checked.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The row count taken before the insert shows whether inserisciriga really added a line.
        ' When it fails it removes the partial row, the count does not rise, and the totals are
        ' left unchanged.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub

    Private Sub aggiornatotali()
        Dim Aliquota As Integer
        Dim Riga = 0
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                Riga = 0
                Aliquota = FIVA1
            Case CStr(FIVA2)
                Riga = 1
                Aliquota = FIVA2
            Case CStr(FIVA3)
                Riga = 2
                Aliquota = FIVA3
            Case CStr(FIVA4)
                Riga = 3
                Aliquota = FIVA4

        End Select
        ' Must run after inserisciriga, because it reads the last row of DataGridView1. Riga picks
        ' the summary row: "Esente" or FIVA1 is 0, FIVA2 is 1, FIVA3 is 2 and FIVA4 is 3 (the form's
        ' rates, as the load and the print use them). Any other text leaves Riga at 0. Cell 0 gets
        ' quantity times price, cell 2 gets the discount and cell 3 gets the total with VAT.
        DataGridView2.Rows(Riga).Cells(0).Value = (DataGridView2.Rows(Riga).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(Riga).Cells(2).Value = DataGridView2.Rows(Riga).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(Riga).Cells(3).Value = (DataGridView2.Rows(Riga).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        ' DataGridView3 row 0 keeps the running totals across all rates: discount in cell 0 and
        ' total with VAT in cell 1.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

    End Sub


    Private Sub inserisciriga()
        On Error GoTo ErrorHandler

        Dim righe As Integer = DataGridView1.Rows.Count
        ' The new row is added first. Every cell below addresses it as the last row. If a later
        ' step fails, the partly filled row is removed again.
        DataGridView1.Rows.Add(1)
        ' pad supplies missing decimals. If the price has exactly one comma it is stored as typed
        ' ("12,5"), otherwise ",00" is appended ("12" becomes "12,00").
        Dim pad
        Dim Available As String() = Split(TextBox12.Text, ",")
        Dim Count As Integer = UBound(Available)
        If Count = 1 Then
            pad = ""
        Else
            pad = ",00"
        End If


        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & pad
        ' Cell 6 is 0 for "Esente", else the rate chosen. The VAT in cell 8 depends on it.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ' Once an exempt line is added, ARTIVA is set to 1 and ComboBox6 is locked.
            ' ComboBox3's handler then keeps the exemption fields visible.
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text <> "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text

        End If

        ' The discount text goes through the same single-comma test as the price to decide whether
        ' ",00" is appended.
        Available = Split(TextBox14.Text, ",")
        Count = UBound(Available)
        If Count = 1 Then
            pad = ""
        Else
            pad = ",00"
        End If

        ' Multiplying by 1 turns the discount text into a number before the suffix is added. "5"
        ' is stored as "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * TextBox14.Text) & pad

        ' Cell 5 is quantity times price. Cells 1 and 4 hold text here, so the product relies on
        ' the same culture-dependent conversion as the handlers above.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim cod As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Cell 8 is (subtotal - discount) * (1 + rate/100). With qty 2, price 10,00, discount 5,00
        ' and rate 22: cell 5 is 20, cod is 15 and cell 8 is 15 + 3.3 = 18.3. An exempt line (rate
        ' 0) stores 15.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = cod + ((cod) * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))

' Unlike the fill methods, this handler has no connection to close. Its extra step is undoing the
' row added at the start.
ErrorHandler:
        If Err.Number <> 0 Then
            Dim ErrorMessage As String = "Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore."
            MsgBox(ErrorMessage)
            Dim path = Application.StartupPath & "\Error.log"
            File.AppendAllText(path, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Empties the six fields that the Button5 rule requires, so the next line has to be filled in
    ''' again before it can be added.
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
