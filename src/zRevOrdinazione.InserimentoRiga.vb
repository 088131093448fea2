' Handles the row-entry part of the order revision form. It fills the unit and payment combos from
' MySQL, keeps the combos read-only, and limits the amount boxes to digits, backspace and comma.
' It also re-checks after each edit whether Button5 (insert row) may be enabled. That button needs
' quantity (TextBox10), TextBox11, price (TextBox12), TextBox14, ComboBox2 and ComboBox3 all
' filled in, and TextBox14 minus price times quantity must be zero or less. Clicking Button5 runs
' inserisciriga, aggiornatotali and sistemadecimali in that order, and the last of these pads the
' grid amounts to two decimals as text. Each fill routine opens and closes the shared
' objConnection itself.
Imports Principale.EPSON
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Late-bound value that ComboBox3_SelectedIndexChanged compares with 0; the extra
    ''' ComboBox6/TextBox13 controls are hidden again only while it equals 0.
    ''' </summary>
    Dim ARTIVA As Object

    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button


    'impedisce che qualunque carattere venga inserito nella ComboBox
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        ' Discarding every typed character means the value can only come from the list; arrow keys
        ' and the mouse still change the selection, since they raise no KeyPress.
        e.Handled = True

    End Sub

    'impedisce che qualunque carattere venga inserito nella ComboBox
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    'impedisce che qualunque carattere venga inserito nella ComboBox
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    'crea nuovo cliente
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Show is non-modal, so this form stays usable while the client form is open.
        ModCliente.Show()

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call riempidaticlienti()
        ' Both conditions are evaluated (And, not AndAlso); Button6 is enabled only when
        ' DataGridView1 already has rows and a payment has been chosen.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Toggling the check box reloads the client data through the same routine used by the
        ' ComboBox1 handler.
        Call riempidaticlienti()
    End Sub

    'riempe combo
    Private Sub riempiMisura()
        ' Any runtime error jumps to Fine, which reports it, logs it and closes the connection;
        ' Fine is also reached normally on success, with Err.Number 0.
        On Error GoTo Fine
        ComboBox2.Items.Clear()
        Dim kount, i As Integer
        ' Opens only if closed and closes at the end only if open, so the shared connection is
        ' left closed for the next routine that checks its state.
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        Dim sql As String = ""
        ' The row count is read first so the second loop calls Read exactly kount times; it relies
        ' on the second query returning at least that many rows.
        sql = "SELECT count(*) FROM Misura "
        Dim cmd As New MySqlCommand(sql, objConnection)
        Dim dr As MySqlDataReader = cmd.ExecuteReader
        dr.Read()
        kount = CInt(dr.Item(0))
        dr.Close()

        If kount > 0 Then
            sql = "SELECT Nome FROM Misura "
            Dim cmdAdd As New MySqlCommand(sql, objConnection)
            Dim drAdd As MySqlDataReader = cmdAdd.ExecuteReader
            ' Adds one combo item per Misura row, in the order the server returns them.
            For i = 0 To kount - 1
                drAdd.Read()
                ComboBox2.Items.Add(drAdd.Item(0))
            Next

            drAdd.Close()

        End If
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
Fine:
        If Err.Number = 0 Then
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log beside the executable: day/month/year and
            ' hour:minute without zero padding, then the error number, Erl, form name and
            ' description.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Closes the connection if the error left it open, so the next Closed check reopens it
            ' cleanly.
            If (objConnection.State <> ConnectionState.Closed) Then
                objConnection.Close()
            End If
        End If

    End Sub


    'riempe combo
    Private Sub riempiPagamento()
        On Error GoTo Fine
        ' Same count-then-read pattern as riempiMisura, applied to the Pagamento table and
        ' ComboBox4; the list is cleared first so repeated calls do not duplicate entries.
        ComboBox4.Items.Clear()
        Dim kount, i As Integer
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If

        Dim sql As String = ""
        sql = "SELECT count(*) FROM Pagamento "
        Dim cmd As New MySqlCommand(sql, objConnection)
        Dim dr As MySqlDataReader = cmd.ExecuteReader
        dr.Read()
        kount = CInt(dr.Item(0))
        dr.Close()

        If kount > 0 Then
            sql = "SELECT Nome FROM Pagamento "
            Dim cmdAdd As New MySqlCommand(sql, objConnection)
            Dim drAdd As MySqlDataReader = cmdAdd.ExecuteReader
            For i = 0 To kount - 1
                drAdd.Read()
                ComboBox4.Items.Add(drAdd.Item(0))
            Next

            drAdd.Close()

        End If
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
Fine:
        If Err.Number = 0 Then
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            If (objConnection.State <> ConnectionState.Closed) Then
                objConnection.Close()
            End If
        End If

    End Sub

    'permette di inserire solo caratteri numerici nella Textbox
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (code 8) and comma (code 44); the dot is blocked, so
        ' comma is the only decimal separator that can be typed.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        Dim A() As String
        Dim B As Integer
        If TextBox10.Text = "" Then
            TextBox10.Text = ""

        End If
        ' Split gives one more part than there are commas: "1,5" gives UBound 1 and is kept, while
        ' "1,2,3" gives UBound 2 and clears the field; an empty text gives UBound 0 and shows no
        ' message.
        A = Split(TextBox10.Text, ",")
        B = UBound(A)
        If B > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")

        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' While a box is empty, CDbl fails and the assignment is skipped, leaving diffCumuloTotale
        ' at 0; the non-empty checks below then keep the button disabled.
        On Error Resume Next
        ' Example with a comma-decimal culture: TextBox14 "10,00", price "2,50", quantity "4"
        ' gives 10 - 10 = 0, so Button5 is enabled; quantity "3" gives 2,5 and disables it.
        Dim diffCumuloTotale As Double = CDbl(TextBox14.Text) * 1 - (CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text))
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And diffCumuloTotale <= 0 Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False
        End If

    End Sub


    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        ' Same enable rule as the quantity handler, re-run because TextBox11 is part of the
        ' required set.
        Dim diffCumuloTotale As Double = CDbl(TextBox14.Text) * 1 - (CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text))
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And diffCumuloTotale <= 0 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    'permette di inserire solo caratteri numerici nella Textbox
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        ' Same key filter as the quantity box: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub


    'esegue il controllo del formato del prezzo
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        Dim A() As String
        Dim B As Integer
        ' An empty price becomes the placeholder "0,00", so the later CDbl conversions get a
        ' number instead of an empty string.
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"

        End If
        A = Split(TextBox12.Text, ",")
        B = UBound(A)
        ' More than one comma, e.g. "1,2,3", resets the price to "0,00".
        If B > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clears the placeholder on click so the user types over an empty box instead of after
        ' "0,00".
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim xImporto As Double = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then
            xImporto = CDbl(TextBox14.Text)
        End If
        ' Same difference as in the other handlers: TextBox14 minus price times quantity, which
        ' must not be positive for Button5 to be enabled.
        Dim diffCumuloTotale As Double = xImporto - (CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text))
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And diffCumuloTotale <= 0 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 depends only on the price and on ComboBox3 having a value other than "Esente".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    'permette di inserire solo caratteri numerici nella Textbox
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    'esegue il controllo del formato del cumulo
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        Dim A() As String
        Dim B As Integer
        If TextBox14.Text = "" Then
            ' Same placeholder rule as the price box, so the enable checks always see a number in
            ' TextBox14 after focus leaves it.
            TextBox14.Text = "0,00"

        End If
        A = Split(TextBox14.Text, ",")
        B = UBound(A)
        If B > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        ' Removes the "0,00" placeholder on click, as for the price box.
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        ' TextBox14 takes part in the difference, so every edit to it re-evaluates the Button5
        ' rule.
        Dim diffCumuloTotale As Double = CDbl(TextBox14.Text) * 1 - (CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text))
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And diffCumuloTotale <= 0 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        ' Identical enable check, triggered because the unit choice is one of the required fields.
        Dim numCumulo As Double = CDbl(TextBox14.Text)
        Dim denoTotale As Double = CDbl(TextBox12.Text)
        Dim diffCumuloTotale As Double = (numCumulo - denoTotale * CDbl(TextBox10.Text))
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And diffCumuloTotale <= 0 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim numCumulo As Double = CDbl(TextBox14.Text)
        Dim denoTotale As Double = CDbl(TextBox12.Text)
        Dim diffCumuloTotale As Double = (numCumulo - denoTotale * CDbl(TextBox10.Text))
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And diffCumuloTotale <= 0 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Choosing "0" shows ComboBox6, TextBox13 and their labels; any other choice hides them
        ' only when ARTIVA is 0, otherwise their visibility is left as it was.
        If ComboBox3.Text = "0" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        ' Repeats the Button4 rule from the price handler, because changing ComboBox3 to or from
        ' "Esente" changes the outcome.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub


    'esegue inserimento della riga e calcola i totali
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 is enabled when Button3 is enabled and a payment is chosen, or when TextBox20 is
        ' filled, or when both TextBox21 and TextBox19 are filled.
        If (((Button3.Enabled = True And ComboBox4.Text <> "")) Or ((TextBox20.Text <> "") Or ((TextBox21.Text <> "") And (TextBox19.Text <> "")))) Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The order matters: the row goes in first, the totals are recomputed from it, and only
        ' then does sistemadecimali pad the values those two steps wrote.
        Call inserisciriga()
        Call aggiornatotali()
        Call sistemadecimali()
        Button2.Visible = False

    End Sub

    ''' <summary>
    ''' Pads comma-decimal text to two digits. "12" has no comma (UBound 0) and becomes "12,00";
    ''' "12,5" has its comma at Length-2 and becomes "12,50"; "12," becomes "12,00"; "12,345" is
    ''' left as is.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim strDecimale As Object = ""
        ' Only the last row of DataGridView1 is touched, in columns 4, 5, 7 and 8; other columns
        ' and earlier rows keep their text.
        Dim strTotale As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim xVirgola() As String = Split(strTotale, ",")
        If UBound(xVirgola) = 1 Then
            If strTotale.LastIndexOf(",") = strTotale.Length - 2 Then
                strDecimale = "0"
            ElseIf strTotale.LastIndexOf(",") = strTotale.Length - 1 Then
                strDecimale = "00"
            Else
                strDecimale = ""
            End If
        Else
            strDecimale = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = strTotale & strDecimale

        Dim strDiffImponibile As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        ' strDecimale is reset before each cell so a suffix from the previous column is never
        ' carried over.
        strDecimale = ""

        xVirgola = Split(strDiffImponibile, ",")
        If UBound(xVirgola) = 1 Then
            If strDiffImponibile.LastIndexOf(",") = strDiffImponibile.Length - 2 Then
                strDecimale = "0"
            ElseIf strDiffImponibile.LastIndexOf(",") = strDiffImponibile.Length - 1 Then
                strDecimale = "00"
            Else
                strDecimale = ""
            End If
        Else
            strDecimale = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = strDiffImponibile & strDecimale

        Dim strSpesaByRiga As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        strDecimale = ""

        xVirgola = Split(strSpesaByRiga, ",")
        If UBound(xVirgola) = 1 Then
            If strSpesaByRiga.LastIndexOf(",") = strSpesaByRiga.Length - 2 Then
                strDecimale = "0"
            ElseIf strSpesaByRiga.LastIndexOf(",") = strSpesaByRiga.Length - 1 Then
                strDecimale = "00"
            Else
                strDecimale = ""
            End If
        Else
            strDecimale = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = strSpesaByRiga & strDecimale

        Dim strSpesaByRigaTotale As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        strDecimale = ""

        xVirgola = Split(strSpesaByRigaTotale, ",")
        If UBound(xVirgola) = 1 Then
            If strSpesaByRigaTotale.LastIndexOf(",") = strSpesaByRigaTotale.Length - 2 Then
                strDecimale = "0"
            ElseIf strSpesaByRigaTotale.LastIndexOf(",") = strSpesaByRigaTotale.Length - 1 Then
                strDecimale = "00"
            Else
                strDecimale = ""
            End If
        Else
            strDecimale = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = strSpesaByRigaTotale & strDecimale


        Dim strVal As String = ""
        ' Walks the first four rows of DataGridView2 in columns 0, 2 and 3, skipping column 1; the
        ' grid must already hold at least four rows or the row index fails.
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                If j <> 1 Then
                    strVal = DataGridView2.Rows(i).Cells(j).Value
                    strDecimale = ""
                    xVirgola = Split(strVal, ",")
                    If UBound(xVirgola) = 1 Then
                        If strVal.LastIndexOf(",") = strVal.Length - 2 Then
                            strDecimale = "0"
                        ElseIf strVal.LastIndexOf(",") = strVal.Length - 1 Then
                            strDecimale = "00"
                        Else
                            strDecimale = ""
                        End If
                    Else
                        strDecimale = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(j).Value = strVal & strDecimale
                End If
            Next
        Next
        strVal = ""
        ' Applies the same padding to columns 0 and 1 of the single totals row in DataGridView3.
        For j As Integer = 0 To 1
            strVal = DataGridView3.Rows(0).Cells(j).Value
            strDecimale = ""
            xVirgola = Split(strVal, ",")
            If UBound(xVirgola) = 1 Then
                If strVal.LastIndexOf(",") = strVal.Length - 2 Then
                    strDecimale = "0"
                ElseIf strVal.LastIndexOf(",") = strVal.Length - 1 Then
                    strDecimale = "00"
                Else
                    strDecimale = ""
                End If
            Else
                strDecimale = ",00"
            End If
            DataGridView3.Rows(0).Cells(j).Value = strVal & strDecimale
        Next

    End Sub

End Class
