' Handles row entry on the VisualOrdinazione form. It fills the Misura and Pagamento lists from
' the database, limits what the user can type, and enables Button5 only when every required field
' is set and the TextBox14 amount does not exceed quantity times price. Clicking Button5 runs
' inserisciriga, which appends a computed row to DataGridView1. Only if that row survived does it
' then run aggiornatotali, which adds the row's figures to the per-rate totals in DataGridView2
' and the grand totals in DataGridView3. The ARTIVA field is shared state between row insertion
' and the rate combo. The methods using On Error GoTo report failures in a message box and append
' a line to Error.log in the startup folder.
Imports System.Data.OleDb

Partial Public Class VisualOrdinazione
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Untyped, so it starts as Nothing, which compares equal to 0. inserisciriga sets it to 1 once
    ''' an exempt row is added, and ComboBox3_SelectedIndexChanged then stops hiding the
    ''' exempt-related controls.
    ''' </summary>
    Dim ARTIVA
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Discarding every key press makes these combos selection-only, so the rate and unit checks
    ''' elsewhere only ever see list choices or empty text from the user.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Button6 needs at least one row in DataGridView1 and a choice in ComboBox4.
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

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Loads every Nome from Misura into ComboBox2, clearing it first so repeated calls do not
    ''' duplicate entries. It counts the rows first, then reads exactly that many records from a
    ''' second query. With zero rows the second query is skipped and the list stays empty.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errHandler
        ComboBox2.Items.Clear()
        ' objConnection is shared by the form. It is opened here only when closed and closed again
        ' before leaving, on both the success and the error path.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim StrSQL As String
        StrSQL = "SELECT count(*) FROM Misura "
        Dim objCommand As New OleDbCommand(StrSQL, objConnection)
        ' The count reader is closed before the second command executes, because an OleDb
        ' connection serves one open data reader at a time.
        Dim myreader As OleDbDataReader = objCommand.ExecuteReader()
        myreader.Read()
        Dim CLIENTI As Integer = myreader(0)
        myreader.Close()
        If CLIENTI > 0 Then
            StrSQL = "SELECT Nome FROM Misura "
            Dim objCommand2 As New OleDb.OleDbCommand(StrSQL, objConnection)
            Dim myreader2 As OleDbDataReader = objCommand2.ExecuteReader()
            Dim X As Integer
            ' The loop relies on the earlier count; each Read advances one record and column 0 is
            ' Nome.
            For X = 0 To CLIENTI - 1
                myreader2.Read()
                ComboBox2.Items.Add(myreader2(0))
            Next
            myreader2.Close()
        End If
        ' The connection is closed here on success; the error path closes it as well.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
' Shows the error number to the user, then appends day/month/year, hour:minute, Err.Number,
' Err.Erl and the description to Error.log beside the executable. It then closes the reader and
' connection so the next call starts from a closed state.
errHandler:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString &
               vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
                                            DateTime.Now.Day.ToString & "/" & _
                                            DateTime.Now.Month.ToString & "/" & _
                                            DateTime.Now.Year.ToString & " Ora:" & _
                                            DateTime.Now.Hour & ":" & _
                                            DateTime.Now.Minute & _
                                            " - Error Number: " & Err.Number & _
                                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                                            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        ' myreader is still Nothing when the failure happened before the first ExecuteReader
        ' returned.
        If Not myreader Is Nothing Then myreader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 with Nome values from
    ''' Pagamento. ComboBox4 must be non-empty before Button6 can be enabled.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errHandler
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim StrSQL As String
        StrSQL = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New OleDbCommand(StrSQL, objConnection)
        Dim myreader As OleDbDataReader = objCommand.ExecuteReader()
        myreader.Read()
        Dim CLIENTI As Integer = myreader(0)
        myreader.Close()
        If CLIENTI > 0 Then
            StrSQL = "SELECT Nome FROM Pagamento "
            Dim objCommand2 As New OleDb.OleDbCommand(StrSQL, objConnection)
            Dim myreader2 As OleDbDataReader = objCommand2.ExecuteReader()
            Dim X As Integer
            For X = 0 To CLIENTI - 1
                myreader2.Read()
                ComboBox4.Items.Add(myreader2(0))
            Next
            myreader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
' Same reporting and cleanup as the handler in riempiMisura.
errHandler:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString &
               vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
                                            DateTime.Now.Day.ToString & "/" & _
                                            DateTime.Now.Month.ToString & "/" & _
                                            DateTime.Now.Year.ToString & " Ora:" & _
                                            DateTime.Now.Hour & ":" & _
                                            DateTime.Now.Minute & _
                                            " - Error Number: " & Err.Number & _
                                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                                            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        If Not myreader Is Nothing Then myreader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Lets through digits, Backspace (code 8) and the comma (code 44), which these fields use as
    ''' decimal separator; every other typed character is discarded.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Rejects a value with two or more commas: "1,5,2" splits into three parts, UBound is 2, so
    ''' the box is cleared and a warning shown. "1,5" gives UBound 1 and is kept.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim arrStringhe() = Split(TextBox10.Text, ",")
        If UBound(arrStringhe) > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' Recomputes whether Button5 may be enabled. The TextBox14 value must not exceed TextBox12
    ''' times TextBox10: quantity 2 and price 5,00 give 10, so 3,00 enables the button and 12,00
    ''' disables it. CDbl parses with the current culture, so the comma acts as decimal point only
    ''' where the culture uses it.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' A failing CDbl, for example on empty text, is skipped and leaves the variable at 0. The
        ' non-empty tests below still disable the button in that case.
        On Error Resume Next
        Dim prezzoacquisto As Double = CDbl(TextBox14.Text) * 1
        Dim prezzovendita As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' And evaluates every operand without short-circuiting, so each text test and the
        ' comparison are computed every time.
        If TextBox10.Text <> "" And
                TextBox11.Text <> "" And
                TextBox12.Text <> "" And
                TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                ComboBox3.Text <> "" And
                prezzoacquisto <= prezzovendita Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same enablement rule as TextBox10_TextChanged; each control feeding the rule repeats it, so
    ''' the button follows whichever field changed last.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim prezzoacquisto As Double = CDbl(TextBox14.Text) * 1
        Dim prezzovendita As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And
                TextBox11.Text <> "" And
                TextBox12.Text <> "" And
                TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                ComboBox3.Text <> "" And
                prezzoacquisto <= prezzovendita Then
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
    ''' An emptied price box falls back to "0,00". A value with more than one comma is reset to
    ''' "0,00" with a warning, mirroring the quantity check but keeping a numeric default.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim arrStringhe() = Split(TextBox12.Text, ",")
        If UBound(arrStringhe) > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' Clears the "0,00" placeholder on click so that typing starts from an empty box instead of
    ''' appending to it.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    ''' <summary>
    ''' Same enablement rule as the other TextChanged handlers.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim prezzoacquisto As Double = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then prezzoacquisto = CDbl(TextBox14.Text)
        Dim prezzovendita As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And
                TextBox11.Text <> "" And
                TextBox12.Text <> "" And
                TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                ComboBox3.Text <> "" And
                prezzoacquisto <= prezzovendita Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox10: digits, Backspace and comma only.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same empty and multiple-comma handling as TextBox12_Leave.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim arrStringhe() = Split(TextBox14.Text, ",")
        If UBound(arrStringhe) > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub
    ''' <summary>
    ''' Same rule; editing TextBox14 flips the button when its value crosses TextBox12 × TextBox10.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim prezzoacquisto As Double = CDbl(TextBox14.Text) * 1
        Dim prezzovendita As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And
                TextBox11.Text <> "" And
                TextBox12.Text <> "" And
                TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                ComboBox3.Text <> "" And
                prezzoacquisto <= prezzovendita Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule; the unit chosen in ComboBox2 is one of the required fields.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim prezzoacquisto As Double = CDbl(TextBox14.Text)
        Dim prezzovendita As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And
                TextBox11.Text <> "" And
                TextBox12.Text <> "" And
                TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                ComboBox3.Text <> "" And
                prezzoacquisto <= prezzovendita Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Besides the enablement rule, choosing "Esente" shows ComboBox6, TextBox13 and their labels.
    ''' Choosing another rate hides them only while ARTIVA is still 0, so they stay visible after an
    ''' exempt row has been added.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim prezzoacquisto As Double = CDbl(TextBox14.Text)
        Dim prezzovendita As Double = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And
                TextBox11.Text <> "" And
                TextBox12.Text <> "" And
                TextBox14.Text <> "" And
                ComboBox2.Text <> "" And
                ComboBox3.Text <> "" And
                prezzoacquisto <= prezzovendita Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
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
    ''' Button6 needs Button3 enabled, which happens on a ComboBox1 selection, and a choice in
    ''' ComboBox4.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The count is taken before inserting because inserisciriga removes its row on failure.
        ' Totals are updated only when the grid actually grew, since aggiornatotali reads the last
        ' row and would otherwise add an older row's figures a second time.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the last row of DataGridView1 to the running totals. DataGridView2 must hold at least
    ''' four rows, one per rate, and DataGridView3 at least one row.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo errHandler
        Dim ik As Integer
        Dim ID As Integer = 0
        ' Maps the rate text to a DataGridView2 row: Esente to 0, 4 to 1, 10 to 2, 20 to 3. Any
        ' other text leaves ID at 0.
        Select Case ComboBox3.Text
            Case Is = "Esente"
                ID = 0
                ik = 0
            Case Is = "4"
                ID = 1
                ik = 4
            Case Is = "10"
                ID = 2
                ik = 10
            Case Is = "20"
                ID = 3
                ik = 20
        End Select
        ' Cells 5, 7 and 8 of the new row go into columns 0, 2 and 3 of the rate row. Cell 7 is
        ' stored as text, so multiplying it by 1 first makes + add numbers rather than join
        ' strings. With quantity 2, price 5,00, TextBox14 3 and rate 10, row 2 receives 10, 3 and
        ' 7,7.
        DataGridView2.Rows(ID).Cells(0).Value = (DataGridView2.Rows(ID).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(ID).Cells(2).Value = DataGridView2.Rows(ID).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * 1
        DataGridView2.Rows(ID).Cells(3).Value = (DataGridView2.Rows(ID).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 holds grand totals across all rates: cell 0 sums the cell 7 amounts and
        ' cell 1 the cell 8 amounts. In the example above it gains 3 and 7,7.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + ((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1


        Exit Sub
' Reported and logged the same way as in riempiMisura.
errHandler:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString &
               vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
                                            DateTime.Now.Day.ToString & "/" & _
                                            DateTime.Now.Month.ToString & "/" & _
                                            DateTime.Now.Year.ToString & " Ora:" & _
                                            DateTime.Now.Hour & ":" & _
                                            DateTime.Now.Minute & _
                                            " - Error Number: " & Err.Number & _
                                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                                            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Appends one row to DataGridView1 from the entry fields and computes its derived cells. On
    ''' any error the row is removed, so callers detect failure by comparing row counts before and
    ''' after.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errHandler
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        ' Suffix for amounts typed without a comma: "5" becomes "5,00". "5,5" has one comma
        ' (UBound 1) and is stored as typed.
        Dim sporli
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            sporli = ""
        Else
            sporli = ",00"
        End If
        ' Columns 0 to 4 receive the ComboBox2 unit, the TextBox10 quantity, the ComboBox5 text,
        ' the TextBox11 text and the suffixed price.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & sporli
        ' An exempt row gets rate 0, sets ARTIVA so the exempt-related controls stay visible on
        ' later rate changes, and disables ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            sporli = ""
        Else
            sporli = ",00"
        End If
        ' Multiplying by 1 turns the text into a number before it is turned back into text. "03"
        ' is stored as "3,00", while "3,50" becomes 3.5 and, with no suffix, is stored as its
        ' culture-formatted text.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = TextBox14.Text * 1 & sporli
        ' Cell 5 is quantity times price. Both are text cells, converted to numbers by late
        ' binding for the multiplication.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value)
        ' Amount before rate: cell 5 minus cell 7; for 2 × 5,00 with 3,00 this gives 7.
        Dim appotoT As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Applies the percentage from cell 6: 7 + 7 × 10/100 = 7,7. An exempt row has rate 0, so
        ' cell 8 equals appotoT.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = appotoT + (appotoT * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))

        Exit Sub
' After logging, the partly filled row is dropped if it was added, so Button5_Click sees no growth
' and skips aggiornatotali.
errHandler:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString &
               vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log",
                                            DateTime.Now.Day.ToString & "/" & _
                                            DateTime.Now.Month.ToString & "/" & _
                                            DateTime.Now.Year.ToString & " Ora:" & _
                                            DateTime.Now.Hour & ":" & _
                                            DateTime.Now.Minute & _
                                            " - Error Number: " & Err.Number & _
                                            " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
                                            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        If DataGridView1.Rows.Count > righe Then
            DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        End If
        Exit Sub
    End Sub
End Class
