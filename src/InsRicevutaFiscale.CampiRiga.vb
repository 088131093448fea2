' Handles the line-entry fields of a receipt form. riempiMisura and riempiPagamento fill ComboBox2
' and ComboBox4 from the Misura and Pagamento tables through the shared objConnection, opening and
' closing it around each load. Key handlers limit the amount boxes to digits, backspace and a
' comma, and each change re-checks whether Button5 (insert line), Button4 and Button9 may be
' enabled. Button5_Click calls inserisciriga, then aggiornatotali, and finally sistemadecimali,
' which pads every comma-decimal string it touches in the three grids to two decimals.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with 0 in ComboBox3_SelectedIndexChanged: ComboBox6, TextBox13 and their labels are
    ''' hidden only when it equals 0. Because it is an Object, the comparison is late-bound.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses in this class can bind to these controls.
    ''' </summary>
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Marks every typed character as handled, so ComboBox3 can change only by picking a listed
    ''' item. The later checks against "0" and "Esente" depend on that.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Blocks typing in the same way, so ComboBox2 only ever holds a unit name loaded by
    ''' riempiMisura.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub
    ''' <summary>
    ''' Show opens ModCliente modelessly and returns at once, so the client list is not refreshed
    ''' here.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click '------------------------------inseriscinuovocliente
        ModCliente.Show()
    End Sub
    ''' <summary>
    ''' Button5_Click later reads Button3 being enabled as the sign that a client was picked.
    ''' Button6 also needs at least one grid line and a payment choice; And evaluates both sides.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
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
    ''' Counts the rows first, then reads exactly that many names; for example, a count of 3 runs
    ''' the loop for i = 0 to 2. With a count of 0 the combo stays empty. Any error jumps to
    ''' fineriempimisura.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo fineriempimisura
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strQuery As String
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim num As Integer
        strQuery = "SELECT count(*) FROM Misura "
        objCommand = New OleDbCommand(strQuery, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        num = objReader.Item(0)
        objReader.Close()
        If num > 0 Then 'PER ASPETTARE DATO
            strQuery = "SELECT Nome FROM Misura "
            Dim objcommand2 As OleDbCommand
            objcommand2 = New OleDbCommand(strQuery, objConnection)
            Dim objreader2 As OleDbDataReader
            objreader2 = objcommand2.ExecuteReader
            For i As Integer = 0 To num - 1
                objreader2.Read()
                ComboBox2.Items.Add(objreader2.Item(0))
            Next
            objreader2.Close()
        End If
        ' On success the code falls through to the label as well. There Err.Number is 0, so only
        ' the close check runs.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
fineriempimisura:
        If objConnection.State <> ConnectionState.Closed Then
            objConnection.Close()
        End If
        ' The log line uses unpadded day, month, hour and minute. AppendAllText creates Error.log
        ' in the startup folder if it is not there yet.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PathFileMessaggioErrore As String
            PathFileMessaggioErrore = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(PathFileMessaggioErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Follows the same count-then-read pattern as riempiMisura, for ComboBox4. Button6 needs
    ''' ComboBox4's text to be non-empty.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo fineriempipagamento
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strQuery As String
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim num As Integer
        strQuery = "SELECT count(*) FROM Pagamento "
        objCommand = New OleDbCommand(strQuery, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        num = objReader.Item(0)
        objReader.Close()
        If num > 0 Then 'PER ASPETTARE DATO
            strQuery = "SELECT Nome FROM Pagamento "
            Dim objcommand2 As OleDbCommand
            objcommand2 = New OleDbCommand(strQuery, objConnection)
            Dim objreader2 As OleDbDataReader
            objreader2 = objcommand2.ExecuteReader
            For i As Integer = 0 To num - 1
                objreader2.Read()
                ComboBox4.Items.Add(objreader2.Item(0))
            Next
            objreader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
fineriempipagamento:
        If objConnection.State <> ConnectionState.Closed Then
            objConnection.Close()
        End If
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
             "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PathFileMessaggioErrore As String
            PathFileMessaggioErrore = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(PathFileMessaggioErrore, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (code 8) and the comma (code 44). A period is refused, so
        ' the comma is the only decimal separator that can be typed.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'se non è numerico non inserisce
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Split on the comma gives UBound above 1 only with two or more commas. For example, "1,2,3"
    ''' gives UBound 2, so the quantity is cleared.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        Dim c As String()
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        c = Split(TextBox10.Text, ",")
        Dim r As Integer : r = UBound(c)
        If r > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Under On Error Resume Next, a failed CDbl (for example, on empty text) skips the assignment
    ''' and leaves the variable at 0. CDbl parses with the current culture, so "10,50" is read as
    ''' ten and a half only where the comma is the decimal separator. Example: price 10,00 and
    ''' quantity 2 give TOTALE 20; TextBox14 at 5,00 passes 5 &lt;= 20.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim DISPONIBILE As Double
        DISPONIBILE = CDbl(TextBox14.Text) * 1
        Dim TOTALE As Double
        TOTALE = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And DISPONIBILE <= TOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' TextBox11 is only checked for non-empty text; its value takes no part in the calculation.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim DISPONIBILE As Double
        DISPONIBILE = CDbl(TextBox14.Text) * 1
        Dim TOTALE As Double
        TOTALE = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And DISPONIBILE <= TOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'se non è numerico non inserisce
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Empty text falls back to the placeholder "0,00". Two or more commas reset the box to the
    ''' placeholder and exit.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        Dim c As String()
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        c = Split(TextBox12.Text, ",")
        Dim r As Integer : r = UBound(c)
        If r > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Clears the placeholder on click, so typing does not append to "0,00".
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim DISPONIBILE As Double
        DISPONIBILE = CDbl(TextBox14.Text) * 1
        ' Converts the same text again through implicit conversion, giving the same value CDbl
        ' produced.
        If Not TextBox14.Text = "" Then DISPONIBILE = TextBox14.Text
        Dim TOTALE As Double
        TOTALE = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And DISPONIBILE <= TOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        'aggiorna bottone completa se tipo iva e prezzo
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then 'se non è numerico non inserisce
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Uses the same empty-to-"0,00" and single-comma rule as TextBox12.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        Dim c As String()
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        c = Split(TextBox14.Text, ",")
        Dim r As Integer : r = UBound(c)
        If r > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim DISPONIBILE As Double
        DISPONIBILE = CDbl(TextBox14.Text) * 1
        Dim TOTALE As Double
        TOTALE = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And DISPONIBILE <= TOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' The converted value DISPONIBILE is used for both comparisons. Button9 is on only for values
        ' above 0 and below 100.01.
        If DISPONIBILE > 0 And DISPONIBILE < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the Button5 check because the check requires a unit in ComboBox2.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim DISPONIBILE As Double
        DISPONIBILE = CDbl(TextBox14.Text)
        Dim TOTALE As Double
        TOTALE = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' Here too the limit is the price in TextBox12 times the quantity in TextBox10, as in the
        ' text-box handlers.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And DISPONIBILE <= TOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim DISPONIBILE As Double
        DISPONIBILE = CDbl(TextBox14.Text)
        Dim TOTALE As Double
        TOTALE = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And DISPONIBILE <= TOTALE Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Selecting "0" shows the extra fields. Any other item hides them only when ARTIVA = 0;
        ' otherwise their visibility is left as it was.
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
        ' Re-evaluates Button4 with the same rule as TextBox12_TextChanged, because either control
        ' can change its inputs.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click 'INSERISCI
        ' Button3 being enabled stands in for a chosen client here.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Counts rows before the insert, so an unchanged count shows that no line was added.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        ' A line that inserisciriga could not fill is taken out again, and nothing is totalled.
        If DataGridView1.Rows.Count = righe Then Exit Sub
        aggiornatotali()
        ' sistemadecimali reads the last row of DataGridView1, so it runs only after a row was
        ' really added.
        sistemadecimali()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads a comma-decimal string to two decimals. Examples: "12,5" has its comma at length minus
    ''' 2, so it becomes "12,50"; "12," becomes "12,00"; "12" has no comma (UBound 0), so it becomes
    ''' "12,00". "12,345" is left unchanged, and "1,2,3" (UBound 2) gets ",00" appended.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim y As Object : y = ""
        ' Reads cells 4, 5, 7 and 8 of the last row. An empty cell splits to a single empty
        ' string, so it ends up as ",00".
        Dim val As String : val = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim r As String() : r = Split(val, ",")
        Dim b1 As Integer : b1 = UBound(r)
        If b1 = 1 Then  'ovvero se trovati e vuoti
            If val.LastIndexOf(",") = val.Length - 2 Then y = "0" Else If val.LastIndexOf(",") = val.Length - 1 Then y = "00" Else y = ""
        Else
            y = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = val & y
        Dim viva As String : viva = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        Dim r0 As String() : r0 = Split(viva, ",")
        Dim b0 As Integer : b0 = UBound(r0)
        y = ""
        If b0 = 1 Then  'ovvero se trovati e vuoti
            If viva.LastIndexOf(",") = viva.Length - 2 Then y = "0" Else If viva.LastIndexOf(",") = viva.Length - 1 Then y = "00" Else y = ""
        Else
            y = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = viva & y
        Dim totprima As String : totprima = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        Dim rtp As String() : rtp = Split(totprima, ",")
        Dim btp As Integer : btp = UBound(rtp)
        y = ""
        If btp = 1 Then  'ovvero se trovati e vuoti
            If totprima.LastIndexOf(",") = totprima.Length - 2 Then y = "0" Else If totprima.LastIndexOf(",") = totprima.Length - 1 Then y = "00" Else y = ""
        Else
            y = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = totprima & y
        Dim totale As String : totale = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        Dim rt As String() : rt = Split(totale, ",")
        Dim bt As Integer : bt = UBound(rt)
        y = ""
        If bt = 1 Then  'ovvero se trovati e vuoti
            If totale.LastIndexOf(",") = totale.Length - 2 Then y = "0" Else If totale.LastIndexOf(",") = totale.Length - 1 Then y = "00" Else y = ""
        Else
            y = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = totale & y
        'caselle in basso
        Dim z As String : z = ""
        ' Works through rows 0 to 3 and columns 0, 2 and 3 of DataGridView2, leaving column 1
        ' untouched. The grid must have at least four rows and four columns, or the indexing
        ' fails.
        For j As Integer = 0 To 3
            For i As Integer = 0 To 3
                If Not i = 1 Then
                    z = DataGridView2.Rows(j).Cells(i).Value
                    y = ""
                    Dim rs As String() : rs = Split(z, ",")
                    Dim bs As Integer : bs = UBound(rs)
                    If bs = 1 Then  'ovvero se trovati e vuoti
                        If z.LastIndexOf(",") = z.Length - 2 Then y = "0" Else If z.LastIndexOf(",") = z.Length - 1 Then y = "00" Else y = ""
                    Else
                        y = ",00"
                    End If
                    DataGridView2.Rows(j).Cells(i).Value = z & y
                End If
            Next
        Next
        'fila del totale
        z = ""
        ' Pads the first two cells of row 0 of DataGridView3 with the same rule.
        For k As Integer = 0 To 1
            z = DataGridView3.Rows(0).Cells(k).Value
            y = ""
            Dim rs As String() : rs = Split(z, ",")
            Dim bs As Integer : bs = UBound(rs)
            If bs = 1 Then  'ovvero se trovati e vuoti
                If z.LastIndexOf(",") = z.Length - 2 Then y = "0" Else If z.LastIndexOf(",") = z.Length - 1 Then y = "00" Else y = ""
            Else
                y = ",00"
            End If
            DataGridView3.Rows(0).Cells(k).Value = z & y
        Next
    End Sub
End Class 'end parziale
