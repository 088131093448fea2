' Handles the line-entry part of an invoice form. It fills the unit and payment combos from the
' MySQL Misura and Pagamento tables, limits typing in the amount fields to digits, backspace and
' comma, and re-checks after every edit whether Button5 may be used. Button5 appends a row to
' DataGridView1 through inserisciriga and, only if that row survives, folds it into per-rate
' totals in DataGridView2 and overall totals in DataGridView3 through aggiornatotali. The
' form-level objConnection, ARTIVA and the rates FIVA1 to FIVA4 are shared across these methods,
' and aggiornatotali always reads the last grid row, so it must follow a successful insert.
Imports MySql.Data.MySqlClient
Partial Public Class zDelFatturaR
    Inherits System.Windows.Forms.Form
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox


    'Impedisce la scrittura quantî dei ComboBox
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        ' Marking every key press handled blocks typing, so ComboBox3 only takes a value picked
        ' from its list.
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Same rule for ComboBox2: typed characters are discarded.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()


    End Sub


    ''' <summary>
    ''' Refreshes the customer data and enables Button6 only when DataGridView1 already holds at
    ''' least one line and a payment has been chosen in ComboBox4.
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


    'riempie il combo delle Misure
    Private Sub riempiMisura()

        ' Any runtime error jumps to the handler at the end, which closes the reader and the
        ' shared connection, shows a message and appends a line to Error.log. On success the same
        ' label is reached with Err.Number 0 and nothing more happens.
        On Error GoTo ERR_gest_errori

        Dim iter As Integer

        ComboBox2.Items.Clear()

        ' objConnection belongs to the form, so it is opened only if closed and is closed again
        ' before returning.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strSQL As String
        ' The row count is read first so the loop below calls Read exactly that many times. An
        ' empty table leaves ComboBox2 empty.
        strSQL = "SELECT count(*) FROM Misura "

        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        Dim objReader As MySqlDataReader = Nothing
        objReader = objCommand.ExecuteReader()

        objReader.Read()

        Dim conta As Integer
        conta = objReader(0)

        objReader.Close()

        If conta > 0 Then
            'esegue una query e ne memorizza il risultato nell'oggetto objReader
            strSQL = "SELECT Nome FROM Misura "
            objCommand = New MySqlCommand(strSQL, objConnection)
            objReader = objCommand.ExecuteReader()

            ' Each Read moves to the next Nome row, so conta = 3 adds three items in the order the
            ' query returns them.
            For iter = 0 To conta - 1

                objReader.Read()
                ComboBox2.Items.Add(objReader(0))
            Next

            objReader.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


ERR_gest_errori:
        If Err.Number <> 0 Then
            If Not objReader Is Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Scrive in un file di testo la descrizione dell'errore
            IO.File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    'riempie il combo delle Pagamenti
    Private Sub riempiPagamento()

        ' Same pattern as riempiMisura, filling ComboBox4 from the Pagamento table.
        On Error GoTo ERR_gest_errori

        Dim iter As Integer

        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim strSQL As String
        strSQL = "SELECT count(*) FROM Pagamento "

        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        Dim objReader As MySqlDataReader = Nothing
        objReader = objCommand.ExecuteReader()

        objReader.Read()

        Dim conta As Integer
        conta = objReader(0)

        objReader.Close()

        If conta > 0 Then
            'esegue una query e ne memorizza il risultato nell'oggetto objReader
            strSQL = "SELECT Nome FROM Pagamento "
            objCommand = New MySqlCommand(strSQL, objConnection)
            objReader = objCommand.ExecuteReader()

            For iter = 0 To conta - 1

                objReader.Read()
                ComboBox4.Items.Add(objReader(0))
            Next

            objReader.Close()
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

ERR_gest_errori:
        If Err.Number <> 0 Then
            If Not objReader Is Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Scrive in un file di testo la descrizione dell'errore
            IO.File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub


    ''' <summary>
    ''' Lets through only digits, backspace (code 8) and the comma (code 44), which these fields use
    ''' as the decimal separator. Everything else is dropped.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If

        ' Split gives one more part than there are commas. "12,5" has UBound 1 and is kept, while
        ' "1,2,3" has UBound 2 and is rejected.
        Dim slice() As String = Split(TextBox10.Text, ",")
        Dim limit As Integer

        'Il numero limite contiene il limite della matrice slice
        'e il numero di virgole che contengono nel prezzo
        limit = UBound(slice)

        If limit > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta", vbOKOnly)
        End If

    End Sub
    ''' <summary>
    ''' Recomputes whether Button5 may be enabled each time the quantity changes. The same check is
    ''' repeated in the TextBox11, TextBox12, TextBox14, ComboBox2 and ComboBox3 handlers, so any
    ''' edit keeps it current.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' With Resume Next, a CDbl that fails on empty or partial text leaves the variable at 0,
        ' and the check below still runs.
        On Error Resume Next
        Dim Totale_iva As Double
        Totale_iva = CDbl((TextBox14.Text)) * 1

        Dim totaleNon_iva As Double
        totaleNon_iva = CDbl((TextBox12.Text)) * 1 * CDbl((TextBox10.Text))

        ' Button5 needs every line field filled and the amount in TextBox14 no larger than
        ' TextBox12 times TextBox10. With quantity 2 and price 10,50 the limit is 21, so 4,62
        ' enables it and 25 disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Totale_iva <= totaleNon_iva Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If


    End Sub
    ''' <summary>
    ''' Same check when TextBox11 changes. TextBox11 only has to be non-empty and takes no part in
    ''' the arithmetic.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim Totale_iva As Double
        Totale_iva = CDbl((TextBox14.Text)) * 1

        Dim Totale_non_iva As Double
        Totale_non_iva = CDbl((TextBox12.Text)) * 1 * CDbl((TextBox10.Text))

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Totale_iva <= Totale_non_iva Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Same key filter as TextBox10, for the price.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty price becomes "0,00", and a value with more than one comma is reset to "0,00" with
    ''' a message.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If

        Dim slice() As String = Split(TextBox12.Text, ",")
        Dim limit As Integer

        'Il numero limite contiene il limite della matrice slice
        'e il numero di virgole che contengono nel prezzo
        limit = UBound(slice)

        If limit > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta", vbOKOnly)
        End If

    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click so the user types into an empty box. Any other value
    ''' is left alone.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Same enable rule. With TextBox14 empty the first CDbl fails, the If skips the second read,
    ''' and impost_iva stays 0.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next

        Dim impost_iva As Double
        impost_iva = CDbl((TextBox14.Text)) * 1
        If TextBox14.Text <> "" Then
            impost_iva = CDbl((TextBox14.Text))
        End If

        Dim Totale_non_iva As Double
        Totale_non_iva = CDbl((TextBox12.Text)) * 1 * CDbl((TextBox10.Text))

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And impost_iva <= Totale_non_iva Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same key filter for the amount compared against price times quantity.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress

        If Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Same normalisation as TextBox12_Leave: an empty value becomes "0,00", and two or more commas
    ''' reset it with a message.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If

        Dim slice() As String = Split(TextBox14.Text, ",")
        Dim limit As Integer

        'Il numero limite contiene il limite della matrice slice
        'e il numero di virgole che contengono nel prezzo
        limit = UBound(slice)

        If limit > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta", vbOKOnly)
        End If


    End Sub
    ''' <summary>
    ''' Placeholder cleared on click, as for TextBox12.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick

        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' Same enable rule, triggered by edits of the TextBox14 amount.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim impostaIva As Double
        impostaIva = CDbl((TextBox14.Text)) * 1

        Dim Totale_non_iva As Double
        Totale_non_iva = CDbl((TextBox12.Text)) * 1 * CDbl((TextBox10.Text))

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And impostaIva <= Totale_non_iva Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Picking a unit reruns the Button5 check, since ComboBox2 must be non-empty.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim impostaIva As Double
        ' As in the TextBox handlers, the tax is compared with price times quantity.
        impostaIva = CDbl((TextBox14.Text))
        Dim Totale_non_iva As Double
        Totale_non_iva = CDbl((TextBox12.Text)) * 1 * CDbl((TextBox10.Text))

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And impostaIva <= Totale_non_iva Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Reruns the Button5 check, then shows or hides the controls ComboBox6, TextBox13, Label17 and
    ''' Label18 according to the chosen rate.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged

        On Error Resume Next
        Dim impostaIva As Double
        impostaIva = CDbl((TextBox14.Text))
        Dim Totale_non_iva As Double
        Totale_non_iva = CDbl((TextBox12.Text)) * 1 * CDbl((TextBox10.Text))

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And impostaIva <= Totale_non_iva Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If


        ' Choosing "Esente" always shows them. The else branch hides them only while ARTIVA is 0.
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        Else
            ' ARTIVA starts as Nothing, which equals 0 here, so the exempt fields hide until a "0"
            ' or "Esente" rate line has been inserted.
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If


        End If


    End Sub

    ''' <summary>
    ''' Button6 is enabled when Button3 is enabled and a payment is chosen in ComboBox4.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Totals are added only if inserisciriga really left a new row. On error it removes the
        ' row it added, so the count is unchanged and aggiornatotali is skipped; otherwise the
        ' previous last row would be counted a second time.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub
    ''' <summary>
    ''' Adds the last row of DataGridView1 into the per-rate row of DataGridView2 and into the
    ''' single row of DataGridView3, so it must run right after a row is appended. DataGridView2
    ''' needs at least four rows and DataGridView3 at least one.
    ''' </summary>
    Private Sub aggiornatotali()
        Dim IVA As Integer

        Dim Indice As Integer = 0
        ' "Esente" or the form's rates FIVA1 to FIVA4 pick rows 0 to 3, as the load and the print
        ' use them. Other text leaves Indice and IVA at 0, so the line is added to row 0.
        Select Case ComboBox3.Text
            Case Is = "Esente", CStr(FIVA1)
                Indice = 0
                IVA = FIVA1
            Case Is = CStr(FIVA2)
                Indice = 1
                IVA = FIVA2
            Case Is = CStr(FIVA3)
                Indice = 2
                IVA = FIVA3
            Case Is = CStr(FIVA4)
                Indice = 3
                IVA = FIVA4

        End Select
        ' Column 5 (quantity times price) goes to cell 0, column 7 (the TextBox14 amount) to cell
        ' 2 and column 8 to cell 3 of the chosen rate row.
        DataGridView2.Rows(Indice).Cells(0).Value = (DataGridView2.Rows(Indice).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Column 7 holds text such as "4,62". Multiplying by 1 turns it into a number, so + adds
        ' instead of joining strings.
        DataGridView2.Rows(Indice).Cells(2).Value = DataGridView2.Rows(Indice).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(Indice).Cells(3).Value = (DataGridView2.Rows(Indice).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1


        ' Running totals over every inserted line, whatever its rate.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1) 'Totale Imposta IVA
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1) 'Totale Imposta 2)


    End Sub

    ''' <summary>
    ''' Appends one row to DataGridView1 from the entry fields. Columns 0 to 4 hold the unit from
    ''' ComboBox2, the quantity, ComboBox5, TextBox11 and the price. Columns 5 to 8 hold quantity
    ''' times price, the rate, the TextBox14 amount and the derived total.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ERR_gest_errori
        ' Remembered so the error handler knows whether a row was added and must be removed.
        Dim righePrima As Integer = DataGridView1.Rows.Count

        'Prepara le Colonne nella Grid Principale
        DataGridView1.Rows.Add(1)


        'Verifica se va aggiunto "00" centesimi
        Dim ex As Object
        ' A price with exactly one comma is stored as typed. Otherwise ",00" is appended, so "10"
        ' becomes "10,00" and "10,5" stays "10,5".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            ex = ""
        Else
            ex = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & ex
        ' A rate of "0" or "Esente" stores 0 and sets ARTIVA to 1. After that, choosing a rate other than
        ' "Esente" no longer hides the exempt fields.
        If ComboBox3.Text = "0" Or ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        'Verifica se va aggiunto "00" centesimi
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            ex = ""
        Else
            ex = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (TextBox14.Text * 1) & ex

        ' Cell values are combined by late binding, so quantity "2" times price "10,50" gives the
        ' number 21.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim totalenoniva As Double = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
        ' Worked through: 21 minus 4,62 is 16,38, and a rate of 22 adds 22 percent of that, giving
        ' about 19,98 in column 8. A rate of 0, including "Esente", keeps 16,38.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = totalenoniva + (totalenoniva * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))


ERR_gest_errori:
        If Err.Number <> 0 Then
            ' Drops a partly filled row so DataGridView1 holds only complete lines and
            ' Button5_Click sees no row gained.
            If DataGridView1.Rows.Count > righePrima Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Scrive in un file di testo la descrizione dell'errore
            IO.File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Empties the line fields. Each TextBox whose text actually changes raises its TextChanged
    ''' handler, which finds empty fields and disables Button5.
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
