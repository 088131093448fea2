' Manages the line-entry part of an invoice form: it fills the unit and payment combo boxes from
' the Misura and Pagamento tables, restricts typing in the combos and numeric boxes, and keeps
' Button5 enabled only while every line field is filled and the amount in TextBox14 does not
' exceed TextBox12 times TextBox10. Clicking Button5 runs inserisciriga, which appends a computed
' row to DataGridView1, and then aggiornatotali, which adds that row into the per-rate totals in
' DataGridView2 and the grand totals in DataGridView3. The queries share objConnection, opening it
' when closed and closing it after reading. ARTIVA is set to 1 when an "Esente" row is inserted,
' and from then on the ComboBox3 handler no longer hides the exempt-related controls.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.IO

Partial Public Class VisualFatturaR
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' TextBox13, Label17 and Label18 are shown with ComboBox6 when ComboBox3 is "Esente";
    ''' ComboBox4 receives the Pagamento names; Button6 is enabled only when ComboBox4 has text and
    ''' either grid rows exist or Button3 is enabled.
    ''' </summary>
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button


    ''' <summary>
    ''' Marking every key press handled blocks typing, so ComboBox3, ComboBox2 and ComboBox1 can
    ''' change only by picking an item from their lists.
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
    ''' Picking a customer enables Button3 and reloads data through riempidaticlienti; Button6 then
    ''' needs both at least one line in DataGridView1 and a payment choice in ComboBox4.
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
    ''' Fills ComboBox2 from Misura in two queries: a count(*) first, then exactly that many reads
    ''' of Nome. Any error jumps to Err_control, which shows a message box and appends to Error.log
    ''' in the startup folder a line with day/month/year, hour:minute, Err.Number, the Erl value and
    ''' the description.
    ''' </summary>
    Private Sub riempiMisura()
        'controllo degli errori
        On Error GoTo Err_control


        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim NRecord As Integer
        Dim SQLstring As String

        ' Clearing first keeps repeated calls from duplicating items.
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SQLstring = "SELECT count(*) FROM Misura "
        objCommand = New OleDbCommand(SQLstring, objConnection)
        objReader = objCommand.ExecuteReader()
        ' count(*) returns a single row, so one Read gives the total, which is converted to
        ' Integer.
        objReader.Read()
        NRecord = objReader(0)
        objReader.Close()
        If NRecord > 0 Then
            SQLstring = "SELECT Nome FROM Misura "
            Dim objcommand1 As New OleDbCommand(SQLstring, objConnection)
            Dim objReader1 As OleDbDataReader = objcommand1.ExecuteReader 'definisco l'oggetto DataReader (numero cifre)
            Dim i As Integer
            For i = 0 To NRecord - 1 Step 1
                objReader1.Read()
                ComboBox2.Items.Add(objReader1(0))
            Next
            objReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Execution also falls through to this label on success; Err.Number is then 0 and nothing is
' reported.
Err_control:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", , )
            File.AppendAllText(Application.StartupPath & "\Error.log", _
            "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)   'scrive in un file
        Else

        End If
    End Sub
    ''' <summary>
    ''' Same two-query pattern as riempiMisura, reading Nome from Pagamento into ComboBox4 with the
    ''' same message box and Error.log handling.
    ''' </summary>
    Private Sub riempiPagamento()
        'controllo degli errori
        On Error GoTo Err_control


        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim NRecord As Integer
        Dim SQLstring As String

        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        SQLstring = "SELECT count(*) FROM Pagamento "
        objCommand = New OleDbCommand(SQLstring, objConnection)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        NRecord = objReader(0)
        objReader.Close()
        If NRecord > 0 Then
            SQLstring = "SELECT Nome FROM Pagamento "
            Dim objcommand1 As New OleDbCommand(SQLstring, objConnection)
            Dim objReader1 As OleDbDataReader = objcommand1.ExecuteReader 'definisco l'oggetto DataReader (numero cifre)
            Dim i As Integer
            For i = 0 To NRecord - 1 Step 1
                objReader1.Read()
                ComboBox4.Items.Add(objReader1(0))
            Next
            objReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_control:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", , )
            File.AppendAllText(Application.StartupPath & "\Error.log", _
            "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)   'scrive in un file
        Else

        End If
    End Sub


    ''' <summary>
    ''' Accepts digits, backspace (8) and comma (44), the decimal separator used across these boxes;
    ''' a period, for example, is rejected.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Split on the comma gives UBound 1 for one comma and 0 for none; "1,2,3" splits into three
    ''' parts, UBound 2, so the box is cleared and a warning shown.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim c() As String
        Dim ub1 As Integer
        c = Split(TextBox10.Text, ",")
        ub1 = UBound(c)
        If ub1 > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If

    End Sub
    ''' <summary>
    ''' Enable rule for Button5, shared by every line-field handler: all four text boxes and
    ''' ComboBox2 and ComboBox3 non-empty, and d &lt;= u. With TextBox12 "10,50" and TextBox10 "2",
    ''' u is 21, so a TextBox14 of "5" enables the button and "25" disables it. Converting empty or
    ''' non-numeric text raises an error, which jumps to err_control and leaves Button5 as it was.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        'controllo degli errori
        On Error GoTo err_control

        Dim d As Double = TextBox14.Text * 1
        Dim u As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (d <= u) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
err_control:
    End Sub
    ''' <summary>
    ''' TextBox11 is only checked for being non-empty; it is not part of the d and u arithmetic.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        'controllo degli errori
        On Error GoTo err_control

        Dim d As Double = TextBox14.Text * 1
        Dim u As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (d <= u) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
err_control:
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty price becomes "0,00", and text with two or more commas is reset to "0,00" with a
    ''' warning.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim c() As String
        Dim ub1 As Integer
        c = Split(TextBox12.Text, ",")
        ub1 = UBound(c)
        If ub1 > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' Clicking clears the "0,00" placeholder so typed digits don't append to it; any other value
    ''' is kept.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        'controllo degli errori
        On Error GoTo Err_Control

        ' The assignment inside the If gives the same number as the *1 conversion; with TextBox14
        ' empty the conversion has already raised an error and jumped to Err_Control.
        Dim d As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then
            d = TextBox14.Text
        End If
        Dim u As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (d <= u) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
Err_Control:

    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same normalisation as TextBox12_Leave: empty or multi-comma text becomes "0,00".
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim c() As String
        Dim ub1 As Integer
        c = Split(TextBox14.Text, ",")
        ub1 = UBound(c)
        If ub1 > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' Same placeholder clearing as for TextBox12.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        'controllo degli errori
        On Error GoTo Err_Control

        Dim d As Double = TextBox14.Text * 1
        Dim u As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (d <= u) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
Err_Control:

    End Sub

    ''' <summary>
    ''' The conversions here have no *1, but Double assignment converts the text the same way, so
    ''' the enable rule matches the text box handlers.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        'controllo degli errori
        On Error GoTo Err_Control

        Dim d As Double = TextBox14.Text
        Dim u As Double = TextBox12.Text * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (d <= u) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
Err_Control:
    End Sub

    ''' <summary>
    ''' Besides the enable rule, "Esente" shows ComboBox6, TextBox13 and both labels; other rates
    ''' hide them only while ARTIVA is 0, so after an exempt row has been inserted they stay
    ''' visible.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        'controllo degli errori
        On Error GoTo Err_Control

        Dim d As Double = TextBox14.Text
        Dim u As Double = TextBox12.Text * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (d <= u) Then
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
Err_Control:
    End Sub

    ''' <summary>
    ''' The row count is taken before inserting because inserisciriga removes its new row on error;
    ''' totals are updated only when a row was really added, so they never count a failed line.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the last DataGridView1 row into the totals. The ComboBox3 text, still the one used for
    ''' that row, selects the DataGridView2 row: "Esente" 0, "4" 1, "10" 2, "20" 3, and 0 if none
    ''' matches. Cells 5, 7 and 8 go to DataGridView2 cells 0, 2 and 3, and cells 7 and 8 go to
    ''' DataGridView3 row 0 cells 0 and 1.
    ''' </summary>
    Private Sub aggiornatotali()
        'controllo degli errori
        On Error GoTo Err_control

        Dim imposta As Integer
        Dim Riga As Integer = 0
        Select Case ComboBox3.Text
            Case "Esente"
                Riga = 0
                imposta = 0
            Case "4"
                Riga = 1
                imposta = 4
            Case "10"
                Riga = 2
                imposta = 10
            Case "20"
                Riga = 3
                imposta = 20
        End Select
        ' Multiplying the cell value by 1 turns stored text such as "5,00" into a number, so +
        ' adds instead of joining strings.
        DataGridView2.Rows.Item(Riga).Cells(0).Value = DataGridView2.Rows.Item(Riga).Cells(0).Value + (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value * 1)
        DataGridView2.Rows.Item(Riga).Cells(2).Value = DataGridView2.Rows.Item(Riga).Cells(2).Value + (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows.Item(Riga).Cells(3).Value = DataGridView2.Rows.Item(Riga).Cells(3).Value + (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
        DataGridView3.Rows.Item(0).Cells(0).Value = DataGridView3.Rows.Item(0).Cells(0).Value + (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows.Item(0).Cells(1).Value = DataGridView3.Rows.Item(0).Cells(1).Value + (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
Err_control:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", , )
            File.AppendAllText(Application.StartupPath & "\Error.log", _
            "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)   'scrive in un file
        Else

        End If
    End Sub

    ''' <summary>
    ''' Appends one row built from the entry fields: cell 0 ComboBox2, 1 TextBox10, 2 ComboBox5, 3
    ''' TextBox11, 4 the price, 6 the rate, 7 the TextBox14 amount. It then computes cell 5 = cell 1
    ''' × cell 4 and cell 8 = (cell 5 − cell 7) × (1 + rate/100). For example, 2 × 10,00 gives 20;
    ''' minus 5,00 gives 15; at rate 20 cell 8 is 18.
    ''' </summary>
    Private Sub inserisciriga()
        'controllo degli errori
        On Error GoTo err_control

        Dim decimali2
        ' The count before adding lets the error handler tell whether the new row exists and must
        ' be removed.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        ' Text with no comma gets ",00" appended, so "12" is stored as "12,00" while "12,5" is
        ' kept as typed.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimali2 = ""
        Else
            decimali2 = ",00"
        End If
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & decimali2
        ' An exempt row stores rate 0, so cell 8 equals the subtotal; it also sets ARTIVA and
        ' disables ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimali2 = ""
        Else
            decimali2 = ",00"
        End If
        ' 1 * converts the text to a number before the suffix is concatenated, so "5" is stored as
        ' "5,00".
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & decimali2
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim SUBTOTALE As Double = CDbl(DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(7).Value)
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(8).Value = SUBTOTALE + _
                        SUBTOTALE * (DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)
Err_control:
        If Err.Number <> 0 Then
            ' Removes the half-filled row so DataGridView1 never keeps a line whose totals were
            ' not computed, and Button5_Click then skips aggiornatotali.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", , )
            File.AppendAllText(Application.StartupPath & "\Error.log", _
            "" & Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)   'scrive in un file
        Else

        End If
    End Sub

End Class
