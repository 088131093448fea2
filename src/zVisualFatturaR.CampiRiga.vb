' Handles the line-entry part of the form. Unit and payment lists are loaded into ComboBox2 and
' ComboBox4 from the MySQL tables Misura and Pagamento through the shared objConnection, which
' each loader opens only if it is closed and closes again afterwards. The numeric boxes TextBox10,
' TextBox12 and TextBox14 accept digits with a comma decimal separator. Every change to the line
' fields re-checks whether Button5 may be enabled. Button5 then adds a row to DataGridView1
' through inserisciriga, and only after a row was really added does aggiornatotali add that last
' row into the per-rate totals in DataGridView2 and the overall totals in DataGridView3.
Imports System
Imports System.Data
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zVisualFatturaR
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Marking every key press as handled drops typed characters, so this combo's text can only
    ''' change by picking an item; the same holds for ComboBox2 and ComboBox1 below.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub Button3_Click(sender As Object, e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

   
    ''' <summary>
    ''' A customer choice enables Button3, which opens ModCliente, and reloads the customer data.
    ''' Button6 is enabled only when the grid already holds at least one line and a payment has been
    ''' chosen in ComboBox4.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)
        Button3.Enabled = True

        riempidaticlienti()

        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        riempidaticlienti()


    End Sub
    ''' <summary>
    ''' Counts the rows of Misura first, then reads exactly that many names into ComboBox2. A zero
    ''' count skips the second query and leaves the combo empty.
    ''' </summary>
    Private Sub riempiMisura()
        ' Control also falls into the ERRORE label on success, with Err.Number 0, and that branch
        ' just exits.
        On Error GoTo ERRORE
        Dim Count As Integer

        ComboBox2.Items.Clear()
        ' The connection is shared with other methods, so it is opened only when closed and closed
        ' again before leaving.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String = "SELECT count(*) FROM Misura "
        Dim objCommand As New MySqlCommand(sSQL, objConnection)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader()
        objReader.Read()
        Count = objReader.Item(0)
        objReader.Close()

        If Count > 0 Then
            sSQL = "SELECT Nome FROM Misura "
            Dim objCommand2 As New MySqlCommand(sSQL, objConnection)
            Dim objReader2 As MySqlDataReader = objCommand2.ExecuteReader

            For i As Integer = 0 To Count - 1
                objReader2.Read()
                ComboBox2.Items.Add(objReader2.Item(0))
            Next
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ERRORE:
        ' On failure the connection is closed, a message is shown and a line is appended to
        ' Error.log in the startup folder, holding day/month/year, hour:minute, the error number,
        ' Err.Erl and the description.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same two-step load as riempiMisura, from the Pagamento table into ComboBox4, with the same
    ''' error logging.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo ERRORE
        Dim Count As Integer

        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sSQL As String = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New MySqlCommand(sSQL, objConnection)
        Dim objReader As MySqlDataReader = objCommand.ExecuteReader()
        objReader.Read()
        Count = objReader.Item(0)
        objReader.Close()

        If Count > 0 Then
            sSQL = "SELECT Nome FROM Pagamento "
            Dim objCommand2 As New MySqlCommand(sSQL, objConnection)
            Dim objReader2 As MySqlDataReader = objCommand2.ExecuteReader

            For i As Integer = 0 To Count - 1
                objReader2.Read()
                ComboBox4.Items.Add(objReader2.Item(0))
            Next
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ERRORE:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
   
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' IsNumeric on the single typed character lets digits through; 8 (backspace) and 44 (the
        ' comma used as decimal separator) are also allowed, and every other key is discarded.
        If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim strTemp() As String
        Dim strResult As Integer

        ' Split on commas gives one more part than there are commas. "2,5" yields UBound 1 and is
        ' kept, while "2,5,1" yields UBound 2 and the quantity is cleared.
        strTemp = Split(TextBox10.Text, ",")
        strResult = UBound(strTemp)

        If strResult > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")

        End If
    End Sub

    ''' <summary>
    ''' Button5 is enabled only when TextBox10, TextBox11, TextBox12, TextBox14, ComboBox2 and
    ''' ComboBox3 all have text and TextBox14 is not more than TextBox12 × TextBox10. For example,
    ''' 10,00 against 2,50 × 4 gives 10 &lt;= 10, so the button is enabled.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged
        ' A failed conversion, for example of an empty box, skips that assignment and the variable
        ' keeps 0. The emptiness tests in the condition still decide in that case.
        On Error Resume Next
        Dim Prezzo As Double, PrezzoPagato As Double, Totale As Double, Quantita As Double
        ' Multiplying the text by 1 forces a numeric conversion of the string, using the current
        ' culture's decimal separator.
        Prezzo = TextBox14.Text * 1
        Quantita = TextBox10.Text
        PrezzoPagato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= PrezzoPagato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Button5 check from TextBox10_TextChanged so that editing TextBox11 re-evaluates
    ''' it too.
    ''' </summary>
    Private Sub TextBox11_TextChanged(sender As Object, e As EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim Prezzo As Double, PrezzoPagato As Double, Totale As Double, Quantita As Double
        Prezzo = TextBox14.Text * 1
        Quantita = TextBox10.Text
        PrezzoPagato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= PrezzoPagato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub TextBox12_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty amount is reset to the placeholder "0,00". The comma count check then works as for
    ''' the quantity: more than one comma resets the text and warns the user.
    ''' </summary>
    Private Sub TextBox12_Leave(sender As Object, e As EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim strTemp() As String
        Dim strResult As Integer

        strTemp = Split(TextBox12.Text, ",")
        strResult = UBound(strTemp)

        If strResult > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking into the box clears the "0,00" placeholder so that typing starts from an empty
    ''' field.
    ''' </summary>
    Private Sub TextBox12_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same enable rule as the other TextChanged handlers. The extra assignment inside the If only
    ''' repeats the conversion when TextBox14 is not empty.
    ''' </summary>
    Private Sub TextBox12_TextChanged(sender As Object, e As EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim Prezzo As Double, PrezzoPagato As Double, Totale As Double, Quantita As Double
        Prezzo = TextBox14.Text * 1 
        If TextBox14.Text <> "" Then
            Prezzo = TextBox14.Text
        End If
        Quantita = TextBox10.Text
        PrezzoPagato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= PrezzoPagato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not (IsNumeric(e.KeyChar)) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors TextBox12_Leave: an empty box or a box with two or more commas falls back to "0,00".
    ''' </summary>
    Private Sub TextBox14_Leave(sender As Object, e As EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim strTemp() As String
        Dim strResult As Integer

        strTemp = Split(TextBox14.Text, ",")
        strResult = UBound(strTemp)

        If strResult > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub

    Private Sub TextBox14_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the Button5 enable rule when TextBox14 changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(sender As Object, e As EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim Prezzo As Double, PrezzoPagato As Double, Totale As Double, Quantita As Double
        Prezzo = TextBox14.Text * 1
        Quantita = TextBox10.Text
        PrezzoPagato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= PrezzoPagato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Selecting a unit can complete the required fields, so the Button5 rule is evaluated again
    ''' here.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim Prezzo As Double, PrezzoPagato As Double, Totale As Double, Quantita As Double
        Prezzo = TextBox14.Text
        Quantita = TextBox10.Text
        PrezzoPagato = TextBox12.Text * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= PrezzoPagato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Besides the Button5 rule, the "Esente" choice shows ComboBox6, TextBox13, Label17 and
    ''' Label18.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim Prezzo As Double, PrezzoPagato As Double, Totale As Double, Quantita As Double
        Prezzo = TextBox14.Text
        Quantita = TextBox10.Text
        PrezzoPagato = TextBox12.Text * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Prezzo <= PrezzoPagato Then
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
            ' For any other choice these controls are hidden only while ARTIVA is 0; otherwise
            ' their visibility is left as it was.
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False

            End If
        End If
    End Sub

   
    ''' <summary>
    ''' Button6 becomes available only once Button3 is enabled, which happens after a customer is
    ''' selected, and a payment is chosen.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The row count is taken before inserisciriga so that totals are updated only if a row was
        ' actually added; aggiornatotali always reads the last row of DataGridView1.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub
    ''' <summary>
    ''' Picks the DataGridView2 row from ComboBox3: "Esente" gives 0, "4" gives 1, "10" gives 2 and
    ''' "20" gives 3, and any other text leaves row 0. Cells 5, 7 and 8 of the newest DataGridView1
    ''' row are added into cells 0, 2 and 3 of that row. Cells 7 and 8 are also added into cells 0
    ''' and 1 of the single DataGridView3 row.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo ERRORE
        Dim indice As New Integer
        indice = 0
        Dim imposta As New Integer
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
        ' Example: with rate "10" and a new row holding 3, 30 and 3 in cells 5, 7 and 8,
        ' DataGridView2 row 2 grows by 3, 30 and 3, and DataGridView3 row 0 grows by 30 and 3.
        DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(indice).Cells(2).Value = (DataGridView2.Rows(indice).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1))
        DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value)) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

ERRORE:
        ' No database connection is used here, so the error path only shows the message and
        ' appends the same Error.log line as the loaders.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & System.DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
End Class
