' Handles the line-entry part of the VisualDDT form: it fills the unit and payment drop-downs from
' the Misura and Pagamento tables, checks the typed quantity and amounts, and appends priced lines
' to DataGridView1. Every edit to the quantity, unit-price or TextBox14 field, or to
' ComboBox2/ComboBox3, reruns the same check that turns Button5 on or off. Button5 calls
' inserisciriga to add the row and then aggiornatotali, which reads that last row and adds it into
' the per-rate totals in DataGridView2 and the overall totals in DataGridView3. The ARTIVA flag is
' shared between inserisciriga and the ComboBox3 handler.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class VisualDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Untyped flag set to 1 by inserisciriga once an "Esente" line is added; after that the
    ''' ComboBox3 handler stops hiding the exemption controls.
    ''' </summary>
    Dim ARTIVA

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach to these controls.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Enables Button6 only when the grid already holds at least one line and ComboBox4 has a
    ''' value, after refreshing data through riempidaticlienti.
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
    ''' Reloads ComboBox2 with every Nome in Misura: a count query runs first, then exactly that
    ''' many rows are read from the second query.
    ''' </summary>
    Private Sub riempiMisura()
        ' Dichiarazione delle variabili
        On Error GoTo ErrorHandler
        Dim objCmd As OleDbCommand
        Dim objCmd2 As OleDbCommand
        Dim watchReader As OleDbDataReader
        Dim watchReader2 As OleDbDataReader

        Dim numeroregistrazioni As Integer
        Dim strSQL As String
        Dim i As Integer

        ComboBox2.Items.Clear()


        'apro connessione database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        strSQL = "SELECT count(*) FROM Misura "
        objCmd = New OleDbCommand(strSQL, objConnection)
        watchReader = objCmd.ExecuteReader

        watchReader.Read()
        numeroregistrazioni = Integer.Parse(watchReader(0).ToString)
        watchReader.Close()

        If numeroregistrazioni > 0 Then
            strSQL = "SELECT Nome FROM Misura "
            objCmd2 = New OleDbCommand(strSQL, objConnection)
            watchReader2 = objCmd2.ExecuteReader

            ' The loop runs to the earlier count rather than until Read returns False, so both
            ' queries must see the same rows.
            For i = 0 To numeroregistrazioni - 1
                watchReader2.Read()
                ComboBox2.Items.Add(watchReader2(0))
            Next

            watchReader2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'chiudo connessione


        'in caso di errore
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the program folder, stamped with
            ' day/month/year and hour:minute.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & " / " & Date.Now.Month.ToString() & " / " & Date.Now.Year.ToString() & _
                               " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If


    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from the Nome column of
    ''' Pagamento.
    ''' </summary>
    Private Sub riempiPagamento()
        ' Dichiarazione delle variabili
        On Error GoTo ErrorHandler
        Dim objCmd As OleDbCommand
        Dim objCmd2 As OleDbCommand
        Dim watchReader As OleDbDataReader
        Dim watchReader2 As OleDbDataReader

        Dim numeroregistrazioni As Integer
        Dim strSQL As String
        Dim i As Integer

        ComboBox4.Items.Clear()


        'apro connessione database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        strSQL = "SELECT count(*) FROM Pagamento "
        objCmd = New OleDbCommand(strSQL, objConnection)
        watchReader = objCmd.ExecuteReader

        watchReader.Read()
        numeroregistrazioni = Integer.Parse(watchReader(0).ToString)
        watchReader.Close()

        If numeroregistrazioni > 0 Then
            strSQL = "SELECT Nome FROM Pagamento "
            objCmd2 = New OleDbCommand(strSQL, objConnection)
            watchReader2 = objCmd2.ExecuteReader

            For i = 0 To numeroregistrazioni - 1
                watchReader2.Read()
                ComboBox4.Items.Add(watchReader2(0))
            Next

            watchReader2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close() 'chiudo connessione

        'in caso di errore
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & " / " & Date.Now.Month.ToString() & " / " & Date.Now.Year.ToString() & _
                               " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Lets through only digits, backspace (code 8) and the comma (code 44), the only decimal
    ''' separator the entry fields accept.
    ''' </summary>
    Private Sub TextBox10_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox10.Leave

        If TextBox10.Text = "" Then TextBox10.Text = ""

        Dim parti() As String
        Dim conteggio As Integer

        ' UBound of the split equals the number of commas, so "2,5" gives 1 and passes, while
        ' "2,5,1" gives 2 and clears the quantity.
        parti = Split(TextBox10.Text, ",") 'Split sulla stringa
        conteggio = UBound(parti) 'numero di parole nella frase
        If conteggio > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If


    End Sub

    ''' <summary>
    ''' On Error Resume Next lets CDbl fail on empty or partial text; a failed assignment is skipped
    ''' and the variable stays 0, and the emptiness tests still keep the button off.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged

        On Error Resume Next

        Dim prezzototale As Double
        Dim Importo As Double

        prezzototale = CDbl(TextBox14.Text) * 1

        Importo = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        ' Button5 needs every entry field filled and the TextBox14 amount no larger than unit
        ' price times quantity: price 10, quantity 3 allows up to 30, so 35 disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= Importo Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same enabling check as the quantity handler, rerun when TextBox11 changes.
    ''' </summary>
    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next

        Dim prezzototale As Double
        Dim Importo As Double

        prezzototale = CDbl(TextBox14.Text) * 1

        Importo = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= Importo Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' An emptied unit-price box falls back to "0,00", and text with more than one comma is reset
    ''' to it.
    ''' </summary>
    Private Sub TextBox12_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"

        Dim parti() As String
        Dim conteggio As Integer

        parti = Split(TextBox12.Text, ",") 'Split sulla stringa
        conteggio = UBound(parti) 'numero di parole nella frase
        If conteggio > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' Clears the "0,00" placeholder on click so the user can type straight away.
    ''' </summary>
    Private Sub TextBox12_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    ''' <summary>
    ''' Same enabling check, rerun when the unit price changes.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next


        Dim prezzototale As Double
        Dim Importo As Double

        prezzototale = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then prezzototale = CDbl(TextBox14.Text)

        Importo = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= Importo Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as the quantity box: digits, backspace and comma only.
    ''' </summary>
    Private Sub TextBox14_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same empty and multiple-comma handling as the unit-price box.
    ''' </summary>
    Private Sub TextBox14_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"

        Dim parti() As String
        Dim conteggio As Integer

        parti = Split(TextBox14.Text, ",") 'Split sulla stringa
        conteggio = UBound(parti) 'numero di parole nella frase
        If conteggio > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    ''' <summary>
    ''' Same enabling check, rerun when the TextBox14 amount changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged

        On Error Resume Next

        Dim prezzototale As Double
        Dim Importo As Double

        prezzototale = CDbl(TextBox14.Text) * 1

        Importo = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= Importo Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same enabling check, rerun when the ComboBox2 selection changes.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next


        Dim prezzototale As Double
        Dim prezzoriga As Double

        prezzototale = CDbl(TextBox14.Text)

        prezzoriga = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= prezzoriga Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reruns the enabling check and also shows or hides the exemption controls, which depend on
    ''' the chosen rate.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next


        Dim prezzototale As Double
        Dim prezzoriga As Double

        prezzototale = CDbl(TextBox14.Text)

        prezzoriga = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And _
            ComboBox3.Text <> "" And prezzototale <= prezzoriga Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If


        ' Choosing "Esente" always shows the exemption controls; other rates hide them only while
        ' ARTIVA is still 0, so once an exempt line has been added they stay visible.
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
        ' Button6 is enabled only when Button3 has been enabled by a selection in ComboBox1 and
        ' ComboBox4 has a value.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' inserisciriga removes its row on error, so the row count rises only on success, and only
        ' then are totals updated.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub
    ''' <summary>
    ''' Adds the last DataGridView1 row into the running totals; it must run right after
    ''' inserisciriga because it reads the row at Count - 1.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo ErrorHandler

        Dim tasso As Integer, iva As Integer

        tasso = 0

        ' Maps the rate text to a DataGridView2 row: Esente 0, 4 to 1, 10 to 2, 20 to 3; any other
        ' text keeps tasso at 0 and adds to the Esente row.
        Select Case ComboBox3.Text
            Case "Esente"
                tasso = 0
                iva = 0
            Case "4"
                tasso = 1
                iva = 4
            Case "10"
                tasso = 2
                iva = 10
            Case "20"
                tasso = 3
                iva = 20
        End Select

        ' Per-rate row: cell 0 collects line amounts (cell 5), cell 2 the TextBox14 amounts (cell
        ' 7), cell 3 the rate-applied totals (cell 8).
        DataGridView2.Rows(tasso).Cells(0).Value = (DataGridView2.Rows(tasso).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(tasso).Cells(2).Value = DataGridView2.Rows(tasso).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(tasso).Cells(3).Value = (DataGridView2.Rows(tasso).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 row 0 keeps form-wide sums of cell 7 and cell 8 regardless of rate.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

        'in caso di errore
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & " / " & Date.Now.Month.ToString() & " / " & Date.Now.Year.ToString() & _
                               " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Appends one grid row from the entry fields and computes its amounts; aggiunta records that
    ''' the row was added so the handler can remove it on error.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ErrorHandler
        Dim aggiunta As Boolean = False
        DataGridView1.Rows.Add(1)
        aggiunta = True


        Dim virgola

        ' An amount with exactly one comma is kept as typed; otherwise ",00" is appended, so "10"
        ' is stored as "10,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then virgola = "" Else virgola = ",00"
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & virgola

        ' Exempt lines store a rate of 0, so cell 8 equals cell 5 minus cell 7, and ARTIVA is set
        ' to keep the exemption controls visible.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then virgola = "" Else virgola = ",00"
        ' The TextBox14 amount goes through CDbl before being stored in cell 7, with the same
        ' ",00" suffix rule.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * CDbl(TextBox14.Text) & virgola

        ' Line amount is quantity times unit price, converted from the cell strings at run time: 3
        ' times "10,00" gives 30.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        'importo senza iva * (tasso iva / 100)
        Dim flatrate As Double
        ' The cell 7 amount is subtracted before the rate is applied: 30 minus 5 gives 25, and at
        ' rate 20 cell 8 becomes 25 + 25 × 0.2 = 30.
        flatrate = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = flatrate + ((flatrate * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)))

        'in caso di errore
ErrorHandler:
        If Err.Number <> 0 Then
            ' Removes the half-filled row so a failed insert leaves the grid as before and
            ' Button5_Click skips the totals.
            If aggiunta Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & " / " & Date.Now.Month.ToString() & " / " & Date.Now.Year.ToString() & _
                               " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                               " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Empties the entry fields and both combo boxes; the TextChanged handlers then disable Button5
    ''' because the fields are empty.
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
