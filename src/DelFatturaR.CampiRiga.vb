' Handles line entry on the DelFatturaR form. It fills the unit list ComboBox2 and the payment
' list ComboBox4 from the Misura and Pagamento tables over the shared objConnection, limits the
' quantity and amount boxes to digits and commas, and enables Button5 only while a complete,
' consistent line is typed. Button5 runs inserisciriga, which writes the inputs and the computed
' amounts into a new last row of DataGridView1, and then aggiornatotali, which adds that row into
' DataGridView2 and DataGridView3. Amounts are kept as comma-decimal text and turned into numbers
' by late-bound operators, so the arithmetic follows the current culture. ARTIVA is set by
' inserisciriga and read when the rate changes.
Imports System.Data.OleDb
Partial Public Class DelFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as Nothing, which the late-bound test ARTIVA = 0 treats as zero. inserisciriga sets
    ''' it to 1 once a line with rate "0" is added; after that, picking a non-exempt rate no longer
    ''' hides the exemption controls.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses in this file attach to these controls.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Swallowing every key means ComboBox3 can only show a list item, which the rate tests here
    ''' and in aggiornatotali compare against.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Likewise, the unit can only be one of the names riempiMisura loaded.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub


    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub


    ''' <summary>
    ''' Button6 needs lines already in DataGridView1 and a payment in ComboBox4; Button5_Click
    ''' applies its own version of this test after adding a line.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub


    ''' <summary>
    ''' A count query sizes the read loop first, then a second reader fetches that many names. The
    ''' shared objConnection is opened here if it is closed, and it is closed again at the end of
    ''' the normal path.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo Err_Handler
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If
        Dim strSQL As String
        strSQL = "SELECT count(*) FROM Misura "
        Dim objcmd As New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
        Dim objDr As System.Data.OleDb.OleDbDataReader
        objDr = objcmd.ExecuteReader
        objDr.Read()
        Dim dimensione As Integer
        dimensione = CType(objDr.Item(0), Integer)
        objDr.Close()
        If dimensione > 0 Then

            strSQL = "SELECT Nome FROM Misura "


            Dim objcmd2 As New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
            Dim objDr2 As System.Data.OleDb.OleDbDataReader
            objDr2 = objcmd2.ExecuteReader
            Dim appoggio As Integer


            ' One Read per counted row, so the loop runs exactly as many times as the first query
            ' reported.
            For appoggio = 0 To dimensione - 1
                objDr2.Read()

                ComboBox2.Items.Add(objDr2.Item(0))

            Next
            objDr2.Close()


        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Handler:

        ' Normal flow also falls into this label, so a zero Err.Number means success. Only a real
        ' failure shows the message and appends a line to Error.log in the startup folder.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Call System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If

    End Sub

    ''' <summary>
    ''' Same steps as riempiMisura for the payment list; ComboBox1_SelectedIndexChanged and
    ''' Button5_Click read this list's text before enabling Button6.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo Err_Handler
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If
        Dim strSQL As String
        strSQL = "SELECT count(*) FROM Pagamento "
        Dim objcmd As New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
        Dim objDr As System.Data.OleDb.OleDbDataReader
        objDr = objcmd.ExecuteReader
        objDr.Read()
        Dim dimensione As Integer
        dimensione = CType(objDr.Item(0), Integer)
        objDr.Close()
        If dimensione > 0 Then

            strSQL = "SELECT Nome FROM Pagamento "


            Dim objcmd2 As New System.Data.OleDb.OleDbCommand(strSQL, objConnection)
            Dim objDr2 As System.Data.OleDb.OleDbDataReader
            objDr2 = objcmd2.ExecuteReader
            Dim appoggio As Integer


            For appoggio = 0 To dimensione - 1
                objDr2.Read()

                ComboBox4.Items.Add(objDr2.Item(0))

            Next
            objDr2.Close()


        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Handler:

        ' As in riempiMisura, zero here means the normal path fell through.
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Call System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If

    End Sub

    ''' <summary>
    ''' Lets through digits, backspace (code 8) and the comma (code 44) used as the decimal
    ''' separator. Pasted text skips KeyPress, so the Leave handler checks the text again.
    ''' </summary>
    Private Sub TextBox10_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then e.Handled = True
    End Sub

    Private Sub TextBox10_Leave(sender As Object, e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        ' Split gives one more part than there are commas, so an upper bound above 1 means two or
        ' more commas. "1,5" gives bound 1 and stays; "1,5,2" gives bound 2 and is cleared.
        Dim waMatrix() As String = Split(TextBox10.Text, ",", , vbBinaryCompare)
        Dim speiche As Integer = UBound(waMatrix, 1)
        If speiche > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Button5 needs every input filled and the TextBox14 amount no larger than unit price times
    ''' quantity. Under On Error Resume Next a failed conversion skips its assignment and leaves
    ''' that local at 0. With quantity 3 and price 10 the limit is 30, so an amount of 5 passes and
    ''' 40 disables the button.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim totale, prezzo As Double
        prezzo = CType(TextBox14.Text, Double) * 1

        totale = CType(TextBox12.Text, Double) * 1 * CType(TextBox10.Text, Double)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= totale Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Same check, rerun because TextBox11 is one of the required fields.
    ''' </summary>
    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim totale, prezzo As Double
        prezzo = CType(TextBox14.Text, Double) * 1

        totale = CType(TextBox12.Text, Double) * 1 * CType(TextBox10.Text, Double)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= totale Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' An empty price becomes "0,00" on leaving, so the checks and inserisciriga get convertible
    ''' text. Two or more commas reset it the same way.
    ''' </summary>
    Private Sub TextBox12_Leave(sender As Object, e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim waMatrix() As String = Split(TextBox12.Text, ",", , vbBinaryCompare)
        Dim speiche As Integer = UBound(waMatrix, 1)
        If speiche > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click so a new price can be typed without deleting it
    ''' first.
    ''' </summary>
    Private Sub TextBox12_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Same check as TextBox10_TextChanged, rerun when the unit price changes.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim totale, prezzo As Double
        prezzo = CType(TextBox14.Text, Double) * 1
        If TextBox14.Text <> "" Then
            prezzo = CType(TextBox14.Text, Double)
        End If
        totale = CType(TextBox12.Text, Double) * 1 * CType(TextBox10.Text, Double)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= totale Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub


    Private Sub TextBox14_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same rule as TextBox12_Leave, applied to the amount that inserisciriga stores in cell 7.
    ''' </summary>
    Private Sub TextBox14_Leave(sender As Object, e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim waMatrix() As String = Split(TextBox14.Text, ",", , vbBinaryCompare)
        Dim speiche As Integer = UBound(waMatrix, 1)
        If speiche > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the placeholder, as for the price box.
    ''' </summary>
    Private Sub TextBox14_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Same check, rerun when the amount itself changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim totale, prezzo As Double
        prezzo = CType(TextBox14.Text, Double) * 1

        totale = CType(TextBox12.Text, Double) * 1 * CType(TextBox10.Text, Double)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= totale Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim totale, prezzo As Double
        ' Here the limit is the unit price alone, not price times quantity. With quantity 3 and
        ' price 10, an amount of 20 leaves Button5 disabled until a text handler runs again.
        prezzo = CType(TextBox14.Text, Double)

        totale = CType(TextBox12.Text, Double)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= totale Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub


    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim totale, prezzo As Double
        prezzo = CType(TextBox14.Text, Double)

        totale = CType(TextBox12.Text, Double)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= totale Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' "Esente" shows ComboBox6, TextBox13 and their labels; other rates hide them only while
        ' ARTIVA is still 0.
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

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click

        ' Button3 is enabled by ComboBox1_SelectedIndexChanged, so this asks for a customer choice
        ' and a payment choice together.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' aggiornatotali reads the last grid row, so inserisciriga must run first. If
        ' inserisciriga stops partway, it takes the row out again and nothing is totalled.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub

    Private Sub aggiornatotali()

        Dim indicetotale As Integer
        Dim aliquota As Integer
        ' The form's rates FIVA1 to FIVA4 pick rows 0 to 3, as the load and the print use them.
        ' Any other text leaves indicetotale at 0 and adds the line to the first totals row.
        ' DataGridView2 needs at least four rows and DataGridView3 at least one, and this method
        ' has no error handler.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                indicetotale = 0
                aliquota = FIVA1
            Case CStr(FIVA2)
                indicetotale = 1
                aliquota = FIVA2
            Case CStr(FIVA3)
                indicetotale = 2
                aliquota = FIVA3

            Case CStr(FIVA4)
                indicetotale = 3
                aliquota = FIVA4
        End Select

        ' Cell 5 of the new line, quantity times unit price before the TextBox14 amount is taken
        ' off, goes into cell 0 of the rate row. The trailing * 1 keeps the stored sum numeric.
        DataGridView2.Rows(indicetotale).Cells(0).Value = (DataGridView2.Rows(indicetotale).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1 ' imponibile

        ' Cell 7 holds text such as "5,00", and * 1 turns it into a number. Without it, + on two
        ' text values would join them instead of adding.
        DataGridView2.Rows(indicetotale).Cells(2).Value = DataGridView2.Rows(indicetotale).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)  ' iva

        ' Cell 8, the line's final amount, is added to cell 3 of the same rate row.
        DataGridView2.Rows(indicetotale).Cells(3).Value = (DataGridView2.Rows(indicetotale).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1 'totale
        'Qua inseriamo la riga degli imponibili delle fatture fine mese
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)  ' fine mese imponibile
        ' DataGridView3 row 0 gets the same cell 7 and cell 8 values, so it accumulates over every
        ' line whatever its rate.
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)  ' fine mese imposta




    End Sub
    ''' <summary>
    ''' Fills cells 0 to 8 of a new last row in this order: unit, quantity, ComboBox5, TextBox11,
    ''' unit price, line total, rate, TextBox14 amount and final amount. righe holds the count
    ''' before the add, so the handler removes only a row that this call created.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo Err_Handler
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim appoggiostringa
        ' Exactly one comma means decimals were typed; otherwise ",00" is appended, so "10" is
        ' stored as "10,00".
        If UBound(Split(TextBox12.Text, ",", , vbBinaryCompare), 1) = 1 Then
            appoggiostringa = ""
        Else
            appoggiostringa = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & appoggiostringa
        ' Rate "0" is stored as the number 0, sets ARTIVA and disables ComboBox6; any other rate
        ' is stored as the combo text.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",", , vbBinaryCompare), 1) = 1 Then
            appoggiostringa = ""
        Else
            appoggiostringa = ",00"
        End If
        ' The amount goes to Double and back to text before the suffix is added, so "5" is stored
        ' as "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = CType(TextBox14.Text, Double) * 1 & appoggiostringa
        ' Cells 1 and 4 hold text, and the late-bound * converts both by the current culture. "3"
        ' times "10,00" gives 30 under a comma-decimal culture.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value ' totale riga
        Dim appoggio As Double
        appoggio = CType(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, Double)

        ' Traced: 30 minus 5 gives 25, and with rate 22 the result is 25 + 25 × 22 / 100 = 30,5.
        ' If the rate text is not numeric, the division raises an error and the handler drops the
        ' row.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = appoggio + appoggio * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)
Err_Handler:

        If Err.Number Then
            ' Taking the row out leaves the row count unchanged, so Button5_Click skips
            ' aggiornatotali.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Call System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else

        End If

    End Sub

    ''' <summary>
    ''' Empties the line inputs. When TextBox10 held text, clearing it runs its TextChanged check,
    ''' which fails on the empty fields and disables Button5.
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
