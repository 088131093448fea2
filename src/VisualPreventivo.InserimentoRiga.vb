' Handles the line-entry part of a quote form. It fills the unit and payment combo boxes from the
' Misura and Pagamento tables and checks the quantity, price and TextBox14 amount fields. The add
' button is enabled only when every field is filled and the TextBox14 amount is not more than
' price times quantity. Clicking it appends a row to DataGridView1 through inserisciriga; only if
' that row survives does aggiornatotali add its amounts to the per-rate totals in DataGridView2
' and the overall totals in DataGridView3. The shared ARTIVA flag is set when an exempt line is
' added and keeps the exemption controls visible afterwards.
Imports System.IO
Imports MySql.Data.MySqlClient.MySqlConnection
Imports MySql.Data.MySqlClient.MySqlException


Partial Public Class VisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComboBox2 receives units from Misura and ComboBox4 payment names from Pagamento. Button5
    ''' adds a line, and Button6 depends on the grid having lines and a payment being chosen.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Marking every key press as handled makes the combo boxes selection-only, so their text can
    ''' only be a list item; later checks compare ComboBox3.Text against fixed values.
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
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub
    ''' <summary>
    ''' Selecting a client enables Button3 and reloads client data. Button6 follows the same rule
    ''' used after adding a line: at least one grid row and a chosen payment.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Works in two steps: the first query counts the Misura rows, and the second reads exactly
    ''' that many Nome values into ComboBox2. The box is cleared first so repeated calls do not
    ''' duplicate entries.
    ''' </summary>
    Private Sub riempiMisura()

        On Error GoTo L0

        Dim strsql As String

        ComboBox2.Items.Clear()
        ' The shared connection is opened only if it is closed, and it is closed again at the end
        ' of the normal path.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strsql = "SELECT count(*) FROM Misura "
        Dim objCommand As New OleDb.OleDbCommand(strsql, objConnection)
        Dim Objreaderdatalista As OleDb.OleDbDataReader = objCommand.ExecuteReader()
        Objreaderdatalista.Read()
        Dim i As Integer
        ' The count is converted late-bound; with zero rows the second query is skipped and
        ' ComboBox2 stays empty.
        i = Objreaderdatalista(0)
        Objreaderdatalista.Close()

        If i > 0 Then
            strsql = "SELECT Nome FROM Misura "
            Dim objCommand1 As New OleDb.OleDbCommand(strsql, objConnection)
            Dim Objreaderdatalista2 As OleDb.OleDbDataReader = objCommand1.ExecuteReader()
            Dim i1 As Integer
            For i1 = 0 To i - 1
                Objreaderdatalista2.Read()
                ComboBox2.Items.Add(Objreaderdatalista2(0))
            Next
            Objreaderdatalista2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' This label is reached both by falling through and by the error jump. Err.Number is 0 on the
' normal path, so the message and log entry appear only after an error; the entry records
' day/month/year, hour:minute, error number and description.
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " + Me.Name.ToString + ChrW(13) + ChrW(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathstr As String
            pathstr = System.Windows.Forms.Application.StartupPath
            pathstr = pathstr & "\" & "Error.log"
            File.AppendAllText(pathstr, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + ChrW(13) + ChrW(10))
        Else

        End If
    End Sub
    ''' <summary>
    ''' Follows the same count-then-read pattern as riempiMisura, filling ComboBox4 from the
    ''' Pagamento table.
    ''' </summary>
    Private Sub riempiPagamento()

        On Error GoTo L0

        Dim strsql As String

        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strsql = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New OleDb.OleDbCommand(strsql, objConnection)
        Dim Objreaderdatalista As OleDb.OleDbDataReader = objCommand.ExecuteReader()
        Objreaderdatalista.Read()
        Dim i As Integer
        i = Objreaderdatalista(0)
        Objreaderdatalista.Close()

        If i > 0 Then
            strsql = "SELECT Nome FROM Pagamento "
            Dim objCommand1 As New OleDb.OleDbCommand(strsql, objConnection)
            Dim Objreaderdatalista2 As OleDb.OleDbDataReader = objCommand1.ExecuteReader()
            Dim i1 As Integer
            For i1 = 0 To i - 1
                Objreaderdatalista2.Read()
                ComboBox4.Items.Add(Objreaderdatalista2(0))
            Next
            Objreaderdatalista2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " + Me.Name.ToString + ChrW(13) + ChrW(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathstr As String
            pathstr = System.Windows.Forms.Application.StartupPath
            pathstr = pathstr & "\" & "Error.log"
            File.AppendAllText(pathstr, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + ChrW(13) + ChrW(10))
        Else

        End If
    End Sub

    ''' <summary>
    ''' Lets through digits, Backspace (code 8) and the comma (code 44), which is the decimal
    ''' separator the form uses. A second comma is caught only on Leave.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Splitting on commas gives UBound 1 for a single comma, so "1,5" passes, while "1,2,3"
    ''' (UBound 2) clears the field and warns.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim temp() As String = Split(TextBox10.Text, ",")
        Dim ubtemp As Integer = UBound(temp)
        If ubtemp > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The numbers are read under On Error Resume Next, so a failing conversion skips its
    ''' assignment and leaves the variable at 0. Button5 is enabled only when all six inputs are
    ''' filled and TextBox14 does not exceed price × quantity: price 10,00 and quantity 3 give a3 =
    ''' 30, so 5 enables the button and 40 disables it.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim v2 As Double
        Dim a3 As Double
        Dim p2 As Double
        v2 = TextBox14.Text * 1
        p2 = TextBox12.Text * 1
        a3 = (p2) * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And v2 <= a3 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reruns the same enabling rule when TextBox11 changes. Each input involved applies this rule
    ''' in its own change event, so the button reflects the latest edit.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim v2 As Double
        Dim a3 As Double
        Dim p2 As Double
        v2 = TextBox14.Text * 1
        p2 = TextBox12.Text * 1
        a3 = p2 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And v2 <= a3 Then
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
    ''' Empty input becomes the placeholder "0,00", and text with more than one comma is reset to it
    ''' with a warning.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim temp() As String = Split(TextBox12.Text, ",")
        Dim ubtemp As Integer = UBound(temp)
        If ubtemp > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Clicking clears the placeholder so the user starts typing in an empty field.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    ''' <summary>
    ''' Applies the same enabling rule as the other change handlers, rerun when the price changes.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim v2 As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then
            v2 = TextBox14.Text
        End If
        Dim a3 As Double
        Dim p2 As Double
        p2 = TextBox12.Text * 1
        a3 = (p2) * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And v2 <= a3 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the same placeholder and single-comma rule as TextBox12_Leave.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim temp() As String = Split(TextBox14.Text, ",")
        Dim ubtemp As Integer = UBound(temp)
        If ubtemp > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim v2 As Double
        Dim a3 As Double
        Dim p2 As Double
        v2 = TextBox14.Text * 1
        p2 = TextBox12.Text * 1
        a3 = (p2) * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And v2 <= a3 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same enabling rule, here computing price × quantity in one expression.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

        On Error Resume Next
        Dim v2 As Double
        Dim p2 As Double
        v2 = TextBox14.Text
        p2 = TextBox12.Text * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And v2 <= p2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim v2 As Double
        Dim p2 As Double
        v2 = TextBox14.Text
        p2 = TextBox12.Text * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And v2 <= p2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" shows the exemption controls. Other rates hide them only while ARTIVA is 0;
        ' once inserisciriga has added an exempt line it sets ARTIVA to 1, so the controls stay
        ' visible.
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
    ''' Button6 needs a client selection, which is what enables Button3, plus a payment. Comparing
    ''' the row count before and after inserisciriga shows whether the row was kept: its error
    ''' handler removes a half-filled row, so totals are updated only for a completed line.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        Dim nrighe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > nrighe Then aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the newest DataGridView1 row to the running totals. Column 5 (quantity × price) goes
    ''' into cell 0, column 7 (the subtracted amount) into cell 2, and column 8 (the line total)
    ''' into cell 3 of the chosen rate row, while columns 7 and 8 also go into DataGridView3's first
    ''' row. It must run right after inserisciriga, while ComboBox3 still holds that line's rate,
    ''' and it needs DataGridView2 rows 0–3 to exist.
    ''' </summary>
    Private Sub aggiornatotali()

        On Error GoTo L0
        Dim r As Integer
        Dim perce As Integer = 0
        ' The VAT text picks the DataGridView2 row: Esente or FIVA1→0, FIVA2→1, FIVA3→2, FIVA4→3
        ' (the form's rates, as the load and the print use them). Any other text leaves r at 0,
        ' so the line is counted in the first row.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                r = 0
                perce = FIVA1
            Case CStr(FIVA2)
                r = 1
                perce = FIVA2
            Case CStr(FIVA3)
                r = 2
                perce = FIVA3
            Case CStr(FIVA4)
                r = 3
                perce = FIVA4
        End Select
        DataGridView2.Rows(r).Cells(0).Value = (DataGridView2.Rows(r).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Column 7 holds text such as "5,00"; multiplying it by 1 makes it a Double, so + adds
        ' instead of joining strings.
        DataGridView2.Rows(r).Cells(2).Value = DataGridView2.Rows(r).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * 1
        DataGridView2.Rows(r).Cells(3).Value = (DataGridView2.Rows(r).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + ((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value) * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + ((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1)
L0:     If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " + Me.Name.ToString + ChrW(13) + ChrW(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathstr As String
            pathstr = System.Windows.Forms.Application.StartupPath
            pathstr = pathstr & "\" & "Error.log"
            File.AppendAllText(pathstr, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + ChrW(13) + ChrW(10))
        Else

        End If

    End Sub
    ''' <summary>
    ''' Builds a new last row of DataGridView1 from the input controls. Column 0 is the unit, 1 the
    ''' quantity, 2 ComboBox5, 3 TextBox11, 4 the price, 5 quantity × price, 6 the rate, 7 the
    ''' subtracted amount, and 8 column 5 minus column 7 plus the rate's percentage of that
    ''' difference.
    ''' </summary>
    Private Sub inserisciriga()

        On Error GoTo L0
        ' The row count before adding lets the error handler remove only a row that this call
        ' added.
        Dim nprima As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim peco
        ' Price text with exactly one comma is kept as typed; otherwise ",00" is appended, so "12"
        ' becomes "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            peco = ""
        Else
            peco = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & peco
        ' An exempt line stores rate 0, sets ARTIVA so the exemption controls stay visible, and
        ' disables ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = CStr(FIVA1) Or ComboBox3.Text = CStr(FIVA2) Or ComboBox3.Text = CStr(FIVA3) Or ComboBox3.Text = CStr(FIVA4) Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            peco = ""
        Else
            peco = ",00"
        End If
        ' The amount is converted to a number and back to text, with ",00" appended when the typed
        ' text had no comma, so "5" becomes "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (TextBox14.Text * 1) & peco
        ' The quantity and price cells hold text, and the late-bound multiplication converts them
        ' to numbers.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim a1 As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Worked example: quantity 2 and price 10,00 give 20; subtracting 5 gives 15; at rate 10
        ' the total is 15 + 1,5 = 16,5.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = a1 + (a1 * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))
L0:     If Err.Number <> 0 Then
            ' Removing the partial row leaves DataGridView1 as it was, which Button5_Click detects
            ' through the unchanged count before it would call aggiornatotali.
            If DataGridView1.Rows.Count > nprima Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " + Me.Name.ToString + ChrW(13) + ChrW(10) + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathstr As String
            pathstr = System.Windows.Forms.Application.StartupPath
            pathstr = pathstr & "\" & "Error.log"
            File.AppendAllText(pathstr, System.DateTime.Now.Day.ToString + "/" + System.DateTime.Now.Month.ToString + "/" + System.DateTime.Now.Year.ToString + " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString & " - Descrizione Tecnica: " + Err.Description + ChrW(13) + ChrW(10))
        Else

        End If

    End Sub


End Class
