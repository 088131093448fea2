' Manages entry of invoice lines on this form. It fills the unit-of-measure and payment lists from
' the Misura and Pagamento tables, and limits the quantity, price and discount boxes to digits,
' backspace and commas. Button5 stays enabled only while every line field is filled and the
' discount does not exceed price × quantity. Button5 appends a row to DataGridView1 through
' inserisciriga and, only if that row survives, adds it to the per-rate totals in DataGridView2
' and the overall totals in DataGridView3 through aggiornatotali. ARTIVA is shared between
' inserisciriga and the rate handler: once an exempt line is added, the exempt-related controls
' stay visible. Errors in the loading and insertion routines are shown in a message box and
' appended to Error.log in the application folder.
Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as Nothing, which compares equal to 0 in the ComboBox3 handler. inserisciriga sets it
    ''' to 1 after adding an exempt line, and nothing here resets it.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to these controls. ComboBox2 lists
    ''' measures, ComboBox4 payments and ComboBox3 the rate; TextBox10, TextBox12 and TextBox14 hold
    ''' quantity, unit price and discount.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button


    ''' <summary>
    ''' Discarding every typed character means the rate normally changes only by picking a list
    ''' item. The text then matches one of the cases tested in aggiornatotali and inserisciriga.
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
    ''' Button6 is enabled only when at least one line exists and a payment has been chosen. The
    ''' same rule is applied again in Button5_Click.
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
    ''' Counts the rows first and then reads exactly that many names, so the loop never calls Read
    ''' past the count. The connection is opened here if closed and closed again on the normal path.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errHandler
        ComboBox2.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim sql As String
        sql = "SELECT count(*) FROM Misura "
        Dim command As New OleDb.OleDbCommand(sql, objConnection)
        Dim reader As OleDb.OleDbDataReader
        reader = command.ExecuteReader()
        Dim contarighe As Integer
        reader.Read()
        contarighe = reader(0)

        reader.Close()
        ' With a count of zero the second query is skipped and the list stays empty, since it was
        ' cleared above.
        If contarighe > 0 Then
            sql = "SELECT Nome FROM Misura "
            Dim command1 As New OleDb.OleDbCommand(sql, objConnection)
            Dim reader1 As OleDb.OleDbDataReader
            reader1 = command1.ExecuteReader()

            Dim x As Integer
            For x = 0 To contarighe - 1
                reader1.Read()
                ComboBox2.Items.Add(reader1(0))
            Next
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Execution also falls into this label on success. In that case Err.Number is 0 and nothing is
' shown or logged.
errHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            ' Each log line holds day/month/year and hour:minute without zero padding, then the
            ' error number, the form name and the error description.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from Pagamento. An empty
    ''' table leaves no payment to choose, so Button6 can never be enabled.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errHandler
        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim sql As String
        sql = "SELECT count(*) FROM Pagamento "
        Dim command As New OleDb.OleDbCommand(sql, objConnection)
        Dim reader As OleDb.OleDbDataReader
        reader = command.ExecuteReader()
        Dim contarighe As Integer
        reader.Read()
        contarighe = reader(0)

        reader.Close()
        If contarighe > 0 Then
            sql = "SELECT Nome FROM Pagamento "
            Dim command1 As New OleDb.OleDbCommand(sql, objConnection)
            Dim reader1 As OleDb.OleDbDataReader
            reader1 = command1.ExecuteReader()

            Dim x As Integer
            For x = 0 To contarighe - 1
                reader1.Read()
                ComboBox4.Items.Add(reader1(0))
            Next
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        ' Keeps digits, backspace (code 8) and comma (code 44) and drops everything else,
        ' including dots and minus signs. A negative value or a dot decimal separator therefore
        ' cannot be typed.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Unlike price and discount, an empty quantity is left empty rather than given a default.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim a_Riga As String()
        Dim a_Riga0 As String = TextBox10.Text

        Dim uboundriga As Integer
        a_Riga = Split(a_Riga0, ",")

        uboundriga = UBound(a_Riga)

        ' Splitting on commas finds more than one separator. "2,5" gives UBound 1 and is kept,
        ' while "1,2,3" gives UBound 2 and is cleared.
        If uboundriga > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Under Resume Next a failed conversion, such as from empty text, leaves cifra or ctotale at
    ''' 0. Example: price 10 and quantity 3 give ctotale 30. A discount of 35 disables Button5,
    ''' while a discount of 30 enables it because equality is allowed.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim cifra As Double = TextBox14.Text * 1
        Dim ctotale As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (cifra > ctotale) = False Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' The description box is only tested for being non-empty; its value takes no part in the
    ''' discount comparison.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim cifra As Double = TextBox14.Text * 1
        Dim ctotale As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (cifra > ctotale) = False Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress

        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' An empty price becomes the placeholder "0,00", and text with two or more commas is reset to
    ''' it.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim a_Riga As String()
        Dim a_Riga0 As String = TextBox12.Text

        Dim uboundriga As Integer
        a_Riga = Split(a_Riga0, ",")

        uboundriga = UBound(a_Riga)

        If uboundriga > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the placeholder so typing starts from an empty box. The Leave handler restores it if
    ''' the box is left empty.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    ''' <summary>
    ''' The extra assignment re-reads the discount directly when present; the enable rule is the
    ''' same as in the other handlers.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim cifra As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then cifra = TextBox14.Text
        Dim ctotale As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (cifra > ctotale) = False Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress

        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Same placeholder and single-comma rule as the price box, applied to the discount.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim a_Riga As String()
        Dim a_Riga0 As String = TextBox14.Text

        Dim uboundriga As Integer
        a_Riga = Split(a_Riga0, ",")

        uboundriga = UBound(a_Riga)

        If uboundriga > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""

    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim cifra As Double = TextBox14.Text * 1
        Dim ctotale As Double = TextBox12.Text * 1 * TextBox10.Text


        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (cifra > ctotale) = False Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        ' Same check as in the text handlers: the discount is compared against price × quantity.
        Dim cifra As Double = TextBox14.Text * 1
        Dim ctotale As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (cifra > ctotale) = False Then
            Button5.Enabled = True

        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        ' Same check as in the text handlers: the discount is compared against price × quantity.
        Dim cifra As Double = TextBox14.Text * 1
        Dim ctotale As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (cifra > ctotale) = False Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' Choosing the exempt rate always shows ComboBox6, TextBox13 and their labels.
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True


        Else
            ' They are hidden again only while no exempt line has been inserted. After the first
            ' one, ARTIVA is 1 and they stay visible whatever rate is picked.
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False

            End If


        End If

    End Sub

    ''' <summary>
    ''' Button3 counts as selected only after the ComboBox1 handler has enabled it. Together with a
    ''' chosen payment, that enables Button6.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' inserisciriga removes its own row on failure. Comparing counts therefore ensures totals
        ' are updated only for a row that was really added.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub

    ''' <summary>
    ''' Adds the last row of DataGridView1 into running totals. It depends on ComboBox3 still
    ''' holding the rate used by inserisciriga, so it must run straight after that call.
    ''' </summary>
    Private Sub aggiornatotali()

        On Error GoTo errHandler
        Dim indice As Integer
        Dim imposta As Integer = 0
        ' Rate text picks the DataGridView2 row: Esente 0, 4 row 1, 10 row 2, 20 row 3. Any other
        ' text leaves indice at 0.
        Select Case ComboBox3.Text
            Case "Esente"
                indice = 0
                imposta = 0
            Case "4"
                indice = 1
                imposta = 4
            Case "10"
                indice = 2
                imposta = 10
            Case "20"
                indice = 3
                imposta = 20

        End Select

        ' Cell 5 of the line, quantity × price, is added to cell 0 of the rate row. Cell 2
        ' receives the discount (cell 7) and cell 3 the line total (cell 8).
        DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1

        ' Multiplication binds before +, so the discount text stored in cell 7 is converted to a
        ' number and added rather than joined as a string.
        DataGridView2.Rows(indice).Cells(2).Value = DataGridView2.Rows(indice).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1

        DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 keeps a single row: cell 0 accumulates all discounts and cell 1 all line
        ' totals.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

errHandler:
        If Err.Number Then
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills a new DataGridView1 row from the input controls. Cells 0–4 take unit, quantity,
    ''' ComboBox5, description and price, then the rate, discount, gross amount and total are
    ''' derived. On any error the row is removed again.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errHandler

        ' The count before Rows.Add lets the error handler tell whether a row has to be removed.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim s As Object
        ' Splitting with a limit of the text length finds exactly one comma when UBound is 1, and
        ' then no suffix is added. "12" becomes "12,00", while "12,5" stays as it is.
        If UBound(Split(TextBox12.Text, ",", Len(TextBox12.Text))) = 1 Then s = "" Else s = ",00"

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & s


        ' An exempt line stores rate 0, marks ARTIVA and disables ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        If UBound(Split(TextBox14.Text, ",", Len(TextBox14.Text))) = 1 Then s = "" Else s = ",00"
        ' Multiplication binds before &, so the discount is converted to a number and turned back
        ' into text before the suffix is appended. "5" is stored as "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & s


        ' Gross amount is quantity × price. Quantity 3 and price "12,50" give 37,5, converted
        ' using the current culture.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim TotaleRiga As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value


        ' The total applies the rate after the discount. 37,5 − 5 = 32,5; at rate 10 that gives
        ' 32,5 + 3,25 = 35,75.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = TotaleRiga + (TotaleRiga * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))

errHandler:
        If Err.Number Then
            ' Removing the partly filled row keeps DataGridView1 unchanged. Button5_Click then
            ' sees no new row and skips aggiornatotali.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & " " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " " & "Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

End Class
