' Handles the line-item part of a receipt form. It fills the measure combo (ComboBox2) and the
' payment combo (ComboBox4) from the Misura and Pagamento tables of a Jet database, opening and
' closing the shared connection on each load. It limits the quantity, price and discount boxes to
' digits, comma and backspace, and keeps Button5 enabled only while a complete row is entered
' whose discount does not exceed price times quantity. Button5 runs inserisciriga to append the
' row to DataGridView1, then aggiornatotali to add it to the per-rate grid DataGridView2 and the
' overall grid DataGridView3. Failures while loading or inserting show a message and append a line
' to Error.log in the startup folder.
Imports System.IO

Partial Public Class DelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form is constructed, from the path then in
    ''' Principale.TextBox5, so a later change to that box does not reach this form.
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Dim CLIENTE(NumeroClienti() + 1) As Integer
    ''' <summary>
    ''' Stays unset until inserisciriga adds an exempt row and sets it to 1;
    ''' ComboBox3_SelectedIndexChanged reads it to decide whether the exemption fields may be hidden
    ''' again.
    ''' </summary>
    Dim ARTIVA As Object
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Swallowing every key means the rate can change only by picking from the list; ComboBox2
    ''' below does the same for the measure.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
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
    ''' Enables Button3, reloads the client data, then re-checks Button6, which needs at least one
    ''' line in DataGridView1 and a chosen payment.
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
    ''' Counts the Misura rows first, then reads exactly that many names into ComboBox2.
    ''' </summary>
    Private Sub riempiMisura()

        On Error GoTo L0

        ComboBox2.Items.Clear() ' azzera le descrizioni delle misure

        ' Open is called only on a closed connection, because opening one that is already open
        ' throws.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' apre la connessione
        End If
        Dim SQL As String, cmd As OleDb.OleDbCommand, dr As OleDb.OleDbDataReader
        Dim RecordCount As Integer
        SQL = "SELECT count(*) FROM Misura "
        cmd = New OleDb.OleDbCommand(SQL, objConnection)
        dr = cmd.ExecuteReader()
        dr.Read()
        RecordCount = CInt(dr.Item(0))
        dr.Close()

        If RecordCount > 0 Then
            ' ci sono Misure
            SQL = "SELECT Nome FROM Misura "
            Dim cmd1 As OleDb.OleDbCommand, dr1 As OleDb.OleDbDataReader
            cmd1 = New OleDb.OleDbCommand(SQL, objConnection)
            dr1 = cmd1.ExecuteReader()
            ' The loop bound comes from the count query, so it assumes the second query returns
            ' the same number of rows.
            For i = 0 To RecordCount - 1 ' legge tutto il file e le inserisce nella combo 
                dr1.Read()
                ComboBox2.Items.Add(dr1.Item(0))
            Next i
            dr1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Reached on success too; Err.Number is then zero and the block is skipped.
L0:
        If Err.Number Then
            ' The reader is closed before the connection, and only if it was created before the
            ' failure.
            If Not dr Is Nothing Then dr.Close()
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) + " in Form " & Me.Name.ToString() & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim logFilePath As String = Application.StartupPath & "\Error.log"
            ' Each entry is written as day/month/year and hour:minute without zero padding,
            ' followed by the error number, the form name and the description.
            File.AppendAllText(logFilePath, System.DateTime.Now.Day.ToString() & "/" & System.DateTime.Now.Month.ToString() & "/" & System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, but it reads Pagamento names into ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo L0

        ComboBox4.Items.Clear() ' azzera le descrizioni dei Pagamenti
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open() ' apre la connessione
        End If
        Dim SQL As String, cmd As OleDb.OleDbCommand, dr As OleDb.OleDbDataReader
        Dim RecordCount As Integer

        SQL = "SELECT count(*) FROM Pagamento "
        cmd = New OleDb.OleDbCommand(SQL, objConnection)
        dr = cmd.ExecuteReader()
        dr.Read()
        RecordCount = CInt(dr.Item(0))
        dr.Close()

        If RecordCount > 0 Then
            ' ci sono pagamenti
            SQL = "SELECT Nome FROM Pagamento "
            Dim cmd1 As OleDb.OleDbCommand, dr1 As OleDb.OleDbDataReader
            cmd1 = New OleDb.OleDbCommand(SQL, objConnection)
            dr1 = cmd1.ExecuteReader()
            For i = 0 To RecordCount - 1 ' legge tutto il file e le inserisce nella combo 
                dr1.Read()
                ComboBox4.Items.Add(dr1.Item(0))
            Next i
            dr1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


L0:
        If Err.Number Then
            If Not dr Is Nothing Then dr.Close()
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) + " in Form " & Me.Name.ToString() & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFilePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(logFilePath, System.DateTime.Now.Day.ToString() & "/" & System.DateTime.Now.Month.ToString() & "/" & System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        End If
        Exit Sub
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        ' Character 8 is backspace and 44 is the comma, the only decimal separator this form
        ' accepts; every other non-digit key is dropped.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Splitting on the comma gives one more part than there are commas, so UBound is the comma
    ''' count.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim a() As String ' conta le virgole
        Dim nv As Integer
        a = Split(TextBox10.Text, ",")
        nv = UBound(a)
        ' For example, "1,5" gives UBound 1 and is kept, while "1,5,2" gives 2 and is cleared.
        If nv > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' When a box is empty or not a number, the failing conversion is skipped and the variable
        ' keeps 0. The If below then still runs.
        On Error Resume Next
        Dim tot, cfr As Double
        tot = TextBox14.Text * 1
        cfr = TextBox12.Text * 1 * TextBox10.Text

        ' Example: price 10,50, quantity 2 and discount 5 give 5 <= 21, so the row can be added. A
        ' discount of 25 would leave Button5 disabled.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And _
        TextBox12.Text <> "" And TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And ComboBox3.Text <> "" And _
        tot <= cfr Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    ''' <summary>
    ''' TextBox11 is one of the required fields, so its changes re-run the same check as the
    ''' quantity box.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim tot, cfr As Double
        tot = TextBox14.Text * 1
        cfr = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And _
        TextBox12.Text <> "" And TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And ComboBox3.Text <> "" And tot <= cfr Then Button5.Enabled = True _
        Else Button5.Enabled = False


    End Sub

    ''' <summary>
    ''' Same key filter as the quantity box, applied to the price.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If


    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty price becomes the placeholder "0,00"; a price with two or more commas is reset
        ' to the same value.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim a() As String ' conta le virgole
        Dim nv As Integer
        a = Split(TextBox12.Text, ",")
        nv = UBound(a)
        If nv > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking clears the placeholder so the user can type over it without deleting it first; any
    ''' other text is left as it is.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Re-checks Button5 with the new price, using the same rule as the quantity handler.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim aa As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then aa = TextBox14.Text
        Dim bb As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And _
        TextBox12.Text <> "" And TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And ComboBox3.Text <> "" And aa <= bb Then Button5.Enabled = True _
        Else Button5.Enabled = False
    End Sub

    ''' <summary>
    ''' Same key filter, applied to the discount box.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        ' The discount follows the same placeholder and comma rules as the price.
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim a() As String ' conta le virgole
        Dim nv As Integer
        a = Split(TextBox14.Text, ",")
        nv = UBound(a)
        If nv > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The discount change re-runs the check, so raising it above price times quantity disables
    ''' Button5 at once.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next

        Dim aa As Double = TextBox14.Text * 1

        Dim bb As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And _
        TextBox12.Text <> "" And TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And ComboBox3.Text <> "" And aa <= bb Then Button5.Enabled = True _
        Else Button5.Enabled = False
    End Sub

    ''' <summary>
    ''' Choosing a measure completes one of the required fields, so the check runs again.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

        On Error Resume Next

        Dim aa As Double = TextBox14.Text
        Dim bb As Double = TextBox12.Text * 1 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And _
        TextBox12.Text <> "" And TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And ComboBox3.Text <> "" And aa <= bb Then Button5.Enabled = True _
        Else Button5.Enabled = False

    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next


        ' Here, as in the text box handlers, the discount is bounded by price times quantity.
        Dim aa As Double = TextBox14.Text
        Dim bb As Double = TextBox12.Text * 1 * TextBox10.Text


        If TextBox10.Text <> "" And TextBox11.Text <> "" And _
        TextBox12.Text <> "" And TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And ComboBox3.Text <> "" And aa <= bb Then Button5.Enabled = True _
        Else Button5.Enabled = False


        ' Choosing "Esente" shows the exemption controls (ComboBox6, TextBox13 and their labels).
        If ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True

        Else
            ' The controls are hidden only while no exempt row has been added. After inserisciriga
            ' sets ARTIVA to 1, they stay visible for any rate.
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button3 is enabled once a client is chosen, so Button6 needs a client and a payment.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
        Dim nr As Integer = DataGridView1.Rows.Count
        inserisciriga()
        ' inserisciriga removes its row on failure, so comparing counts keeps a failed row out of
        ' the totals.
        If DataGridView1.Rows.Count > nr Then aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the last row of DataGridView1 to the totals. It reads ComboBox3.Text at call time, so
    ''' it must run right after inserisciriga and before the rate changes.
    ''' </summary>
    Private Sub aggiornatotali()
        Dim j As Integer
        Dim jj As Integer
        j = 0
        ' This maps the rate to its row in the VAT summary grid: Esente or FIVA1 to row 0, FIVA2
        ' to row 1, FIVA3 to row 2 and FIVA4 to row 3 (the form's rates, as the load and the print
        ' use them), so that grid must already hold four rows. Any other text falls to row 0.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                j = 0
                jj = FIVA1
            Case CStr(FIVA2)
                j = 1
                jj = FIVA2
            Case CStr(FIVA3)
                j = 2
                jj = FIVA3
            Case CStr(FIVA4)
                j = 3
                jj = FIVA4
        End Select
        'aggiornato imponibile 
        DataGridView2.Rows(j).Cells(0).Value = (DataGridView2.Rows(j).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1

        'aggiorna lo sconto
        DataGridView2.Rows(j).Cells(2).Value = DataGridView2.Rows(j).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1

        'aggiornare il totale         
        DataGridView2.Rows(j).Cells(3).Value = (DataGridView2.Rows(j).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        ' devo aggiornare la terza griglia con la somma dello sconto e del totale

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1

        ' DataGridView3 keeps one row with the running discount in column 0 and the running total
        ' with VAT in column 1, across all rates.
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

    End Sub
    Private Sub inserisciriga()
        On Error GoTo L0

        ' The count before the add lets the error path tell whether the new row exists and must be
        ' removed.
        Dim nr As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim sval As Object
        Dim a() As String
        Dim nv As Integer
        a = Split(TextBox12.Text, ",")
        nv = UBound(a)
        ' Exactly one comma means the price already has decimals; otherwise ",00" is appended, so
        ' "12" is shown as "12,00" and "12,5" stays as it is.
        If nv = 1 Then
            sval = ""
        Else
            sval = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & sval
        ' An exempt row stores rate 0, so its total equals the taxable amount. It also sets ARTIVA
        ' and disables ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text <> "Esente" Then DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text

        a = Split(TextBox14.Text, ",")
        nv = UBound(a)
        If nv = 1 Then
            sval = ""
        Else
            sval = ",00"
        End If
        ' The discount is converted to a number and then joined to the suffix, so "5" becomes
        ' "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & sval

        ' Cell 5 is quantity times price, for example 2 × 10,00 = 20.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        ' calcola l'imponibile sottraendo lo sconto
        Dim k As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' The taxable amount k is cell 5 minus the discount, and the total adds k times the rate
        ' percent. For example, 20 − 5 = 15 and, at rate 22, 15 + 3.3 = 18.3.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = k + k * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)
L0:
        If Err.Number Then
            ' Drops the half-filled row so the grid never keeps a line without its computed
            ' values.
            If DataGridView1.Rows.Count > nr Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Str(Err.Number) + " in Form " & Me.Name.ToString() & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFilePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(logFilePath, System.DateTime.Now.Day.ToString() & "/" & System.DateTime.Now.Month.ToString() & "/" & System.DateTime.Now.Year.ToString() & " Ora:" & System.DateTime.Now.Hour & ":" & System.DateTime.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Clearing these texts fires the TextChanged handlers above, which leave Button5 disabled
    ''' because the fields are now empty.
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
