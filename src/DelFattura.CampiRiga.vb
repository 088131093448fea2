' Handles entry of invoice lines on the DelFattura form. The unit and payment lists are loaded
' from the Misura and Pagamento tables over the shared objConnection, and key and focus handlers
' keep the quantity, price and TextBox14 amounts to digits with at most one comma. Each change to
' a line field re-checks whether Button5 may add the line. Button5 calls inserisciriga to append a
' computed row to DataGridView1, then aggiornatotali folds that row into the per-rate totals of
' DataGridView2 and the overall totals of DataGridView3. ARTIVA, set once an exempt line is added,
' keeps the exemption fields visible afterwards.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds Nothing until inserisciriga adds an exempt line and sets it to 1.
    ''' ComboBox3_SelectedIndexChanged compares it with 0, and Nothing compares equal to 0 under
    ''' late binding, so the exemption fields are hidden only while no exempt line exists.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' Per-rate totals: aggiornatotali addresses rows 0 to 3, one per VAT choice, and adds into
    ''' columns 0, 2 and 3.
    ''' </summary>
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Running totals over all lines: row 0 accumulates the TextBox14 amounts in cell 0 and the
    ''' VAT-inclusive amounts in cell 1.
    ''' </summary>
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Swallowing every typed character makes the combo accept only choices from its list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Choosing a customer enables Button3 and reloads the customer data. Button6 becomes available
    ''' only once the grid has at least one line and a payment method is chosen; Button5_Click
    ''' applies a similar rule.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And Not ComboBox4.Text = ("") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    ''' <summary>
    ''' Fills ComboBox2 in two passes over objConnection. A count query sizes the loop, then the
    ''' Nome column is read that many times. Zero rows skip the second query and leave the list
    ''' empty. The connection is opened only if closed and closed again at the end.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errore
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim icount As OleDbCommand
        Dim QueryCount As String
        Dim MyDataReader As OleDbDataReader
        Dim count As Integer
        QueryCount = "SELECT count(*) FROM Misura "
        icount = New OleDbCommand(QueryCount, objConnection)
        MyDataReader = icount.ExecuteReader()
        ' count(*) always yields exactly one row, so a single Read is enough before taking column
        ' 0.
        MyDataReader.Read()
        count = MyDataReader(0)
        MyDataReader.Close()
        If count > 0 Then
            QueryCount = "SELECT Nome FROM Misura "
            Dim ContaOrdini As New OleDbCommand(QueryCount, objConnection)
            Dim MyDataReader1 As OleDbDataReader = ContaOrdini.ExecuteReader()
            Dim Readerposition As Integer
            For Readerposition = 0 To count - 1
                MyDataReader1.Read()
                ComboBox2.Items.Add(MyDataReader1(0))
            Next
            MyDataReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
' Any runtime error shows a message, appends a dated line with the error number and description to
' Error.log in the startup folder, and leaves the list as filled so far.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString() + "/" + System.DateTime.Now.Month.ToString() + "/" + System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same two-pass load as riempiMisura, for the payment methods shown in ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errore
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim icount As OleDbCommand
        Dim QueryCount As String
        Dim MyDataReader As OleDbDataReader
        Dim count As Integer
        QueryCount = "SELECT count(*) FROM Pagamento "
        icount = New OleDbCommand(QueryCount, objConnection)
        MyDataReader = icount.ExecuteReader()
        MyDataReader.Read()
        count = MyDataReader(0)
        MyDataReader.Close()
        If count > 0 Then
            QueryCount = "SELECT Nome FROM Pagamento "
            Dim ContaOrdini As New OleDbCommand(QueryCount, objConnection)
            Dim MyDataReader1 As OleDbDataReader = ContaOrdini.ExecuteReader()
            Dim Readerposition As Integer
            For Readerposition = 0 To count - 1
                MyDataReader1.Read()
                ComboBox4.Items.Add(MyDataReader1(0))
            Next
            MyDataReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString() + "/" + System.DateTime.Now.Month.ToString() + "/" + System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    Private Sub TextBox10_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digit characters, backspace (8) and comma (44), the decimal separator the
        ' form uses. The other keys are dropped.
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(sender As Object, e As EventArgs) Handles TextBox10.Leave
        Dim sQta() As String, iQta As Integer
        If TextBox10.Text = ("") Then
            TextBox10.Text = ""
        End If
        ' Split on the comma: "12,5" gives two parts, so UBound is 1 and the value is kept.
        ' "1,2,3" gives UBound 2 and the box is cleared.
        sQta = Split(TextBox10.Text, ",")
        iQta = UBound(sQta)
        If iQta > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Button5 is enabled only when all six line fields are filled and the TextBox14 amount does
    ''' not exceed price × quantity. For example, with price 10 and quantity 3, the limit is 30, so
    ''' 5 passes and 35 does not. With Resume Next, a conversion of empty or invalid text is skipped
    ''' and the variable keeps 0.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim totaleimp, preventivoimp As Double
        ' Multiplying by 1 forces the text to be converted to a number under the current culture,
        ' so "5,5" becomes 5.5 when the comma is the decimal separator.
        totaleimp = 1 * TextBox14.Text
        preventivoimp = 1 * TextBox12.Text * TextBox10.Text
        If Not TextBox10.Text = ("") And Not TextBox11.Text = ("") And Not TextBox12.Text = ("") And Not TextBox14.Text = ("") And Not ComboBox2.Text = ("") And Not ComboBox3.Text = ("") And (totaleimp <= preventivoimp) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same enabling rule as for TextBox10. It runs again here so that filling or clearing
    ''' TextBox11 alone updates Button5.
    ''' </summary>
    Private Sub TextBox11_TextChanged(sender As Object, e As EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim totaleimp, preventivoimp As Double
        totaleimp = 1 * TextBox14.Text
        preventivoimp = 1 * TextBox12.Text * TextBox10.Text
        If Not TextBox10.Text = ("") And Not TextBox11.Text = ("") And Not TextBox12.Text = ("") And Not TextBox14.Text = ("") And Not ComboBox2.Text = ("") And Not ComboBox3.Text = ("") And (totaleimp <= preventivoimp) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(sender As Object, e As EventArgs) Handles TextBox12.Leave
        Dim sQta() As String, iQta As Integer
        If TextBox12.Text = ("") Then
            ' An emptied price falls back to the "0,00" placeholder. TextBox12_MouseClick clears
            ' it again on click.
            TextBox12.Text = "0,00"
        End If
        sQta = Split(TextBox12.Text, ",")
        iQta = UBound(sQta)
        If iQta > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = ("0,00") Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the other line fields. The extra assignment gives totaleimp the same value as
    ''' the line before it.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As Object, e As EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim totaleimp, preventivoimp As Double
        totaleimp = 1 * TextBox14.Text
        If TextBox14.Text <> ("") Then
            totaleimp = TextBox14.Text
        End If
        preventivoimp = 1 * TextBox12.Text * TextBox10.Text
        If Not TextBox10.Text = ("") And Not TextBox11.Text = ("") And Not TextBox12.Text = ("") And Not TextBox14.Text = ("") And Not ComboBox2.Text = ("") And Not ComboBox3.Text = ("") And (totaleimp <= preventivoimp) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 44) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(sender As Object, e As EventArgs) Handles TextBox14.Leave
        Dim sQta() As String, iQta As Integer
        If TextBox14.Text = ("") Then
            TextBox14.Text = "0,00"
        End If
        sQta = Split(TextBox14.Text, ",")
        iQta = UBound(sQta)
        If iQta > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = ("0,00") Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(sender As Object, e As EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim totaleimp, preventivoimp As Double
        totaleimp = 1 * TextBox14.Text
        preventivoimp = 1 * TextBox12.Text * TextBox10.Text
        If Not TextBox10.Text = ("") And Not TextBox11.Text = ("") And Not TextBox12.Text = ("") And Not TextBox14.Text = ("") And Not ComboBox2.Text = ("") And Not ComboBox3.Text = ("") And (totaleimp <= preventivoimp) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Relies on implicit conversion of the text instead of multiplying by 1. The numbers and the
    ''' enabling rule come out the same.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim totaleimp, preventivoimp As Double
        totaleimp = TextBox14.Text
        preventivoimp = TextBox12.Text * TextBox10.Text
        If Not TextBox10.Text = ("") And Not TextBox11.Text = ("") And Not TextBox12.Text = ("") And Not TextBox14.Text = ("") And Not ComboBox2.Text = ("") And Not ComboBox3.Text = ("") And (totaleimp <= preventivoimp) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim totaleimp, preventivoimp As Double
        totaleimp = 1 * TextBox14.Text
        preventivoimp = 1 * TextBox12.Text * TextBox10.Text
        If Not TextBox10.Text = ("") And Not TextBox11.Text = ("") And Not TextBox12.Text = ("") And Not TextBox14.Text = ("") And Not ComboBox2.Text = ("") And Not ComboBox3.Text = ("") And (totaleimp <= preventivoimp) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Choosing "Esente" shows the exemption fields. Other rates hide them only while ARTIVA is
        ' still 0, so after an exempt line they stay visible.
        If ComboBox3.Text = ("Esente") Then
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
    ''' The Button6 state is computed from Button3 (a customer chosen) and ComboBox4 before the line
    ''' is inserted. The row count taken before inserisciriga lets totals be updated only when a row
    ''' really remained, because inserisciriga removes its row on error.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If Button3.Enabled = True And Not ComboBox4.Text = ("") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        Dim righe As Integer = DataGridView1.Rows.Count
        Call inserisciriga()
        If DataGridView1.Rows.Count > righe Then Call aggiornatotali()
    End Sub

    Private Sub aggiornatotali()
        Dim indice, art As Integer
        ' VAT choices map to rows of DataGridView2: Esente or FIVA1 → 0, FIVA2 → 1, FIVA3 → 2,
        ' FIVA4 → 3 (the form's rates, as the load and the print use them). Any other text leaves
        ' indice at 0.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                indice = 0
                art = FIVA1
            Case CStr(FIVA2)
                indice = 1
                art = FIVA2
            Case CStr(FIVA3)
                indice = 2
                art = FIVA3
            Case CStr(FIVA4)
                indice = 3
                art = FIVA4
        End Select
        ' Always reads the last row of DataGridView1, so this must run right after inserisciriga
        ' has appended it. Cell 5 (quantity × price) goes to column 0, cell 7 to column 2 and cell
        ' 8 to column 3.
        DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Cell 7 holds text such as "5,00". Multiplying by 1 makes it numeric, so + adds instead
        ' of concatenating strings.
        DataGridView2.Rows(indice).Cells(2).Value = DataGridView2.Rows(indice).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        ' DataGridView3 sums over every rate, so its cells equal the sums of columns 2 and 3
        ' across all rows of DataGridView2.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
    End Sub


    Private Sub inserisciriga()
        On Error GoTo errore
        Dim decimale As Object
        Dim nuovovalore As Double
        Dim righe As Integer = DataGridView1.Rows.Count
        ' A row is added before any cell is filled. If a later step fails, the partly filled row
        ' is removed again.
        DataGridView1.Rows.Add(1)
        ' A price with exactly one comma is kept as typed ("12,5"). Otherwise ",00" is appended,
        ' so "12" is stored as "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimale = ""
        Else
            decimale = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & decimale
        ' An exempt line gets rate 0 in cell 6. It also sets ARTIVA and locks ComboBox6, so the
        ' exemption choice stays fixed for later lines.
        If ComboBox3.Text = ("Esente") Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text <> ("Esente") Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimale = ""
        Else
            decimale = ",00"
        End If
        ' The text is converted to a number and back to text before the suffix is added. "5"
        ' becomes "5,00", and "5,5" stays "5,5" under a comma culture.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & decimale
        ' Late-bound multiplication of the quantity and price texts gives a Double. For example,
        ' "3" × "10,00" gives 30.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' Line amount minus the TextBox14 amount: 30 − 5,00 gives 25.
        nuovovalore = CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
        ' Adds VAT at the rate in cell 6. At rate 20, 25 + 25 × 20/100 gives 30, and an exempt
        ' line (rate 0) keeps 25.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = nuovovalore + nuovovalore * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)
        Exit Sub
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString() + "/" + System.DateTime.Now.Month.ToString() + "/" + System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' A row is removed only if this call added one, so an error before Rows.Add leaves the
            ' existing lines untouched.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Empties the six fields the Button5 rule checks. The text-changed handlers then see empty
    ''' fields and keep Button5 disabled until a new line is entered.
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
