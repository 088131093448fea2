' Fills ComboBox2 and ComboBox4 from the Nome column of the Misura and Pagamento tables, limits
' and checks what can be typed into the quantity and amount boxes, and keeps the line's buttons
' enabled or disabled as the fields change. The add button Button5 is enabled only when every
' field is filled and TextBox14 is not greater than TextBox12 times TextBox10. Its click calls
' inserisciriga and then aggiornatotali, which adds the new row of DataGridView1 into the per-rate
' row of DataGridView2 and the running totals in DataGridView3. Both fill routines share
' objConnection: each opens it only if it is closed and closes it again before returning.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zInsDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once, when the form instance is created, from the text in Principale's boxes at that
    ''' moment; later edits to those boxes do not change this connection.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Declared without a type, so it is Object; in this file it is only read, where ComboBox3's
    ''' handler compares it with 0.
    ''' </summary>
    Dim ARTIVA

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can bind their events.
    ''' </summary>
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Runs on both checking and unchecking, so the data is refilled on every toggle.
        Call riempidaticlienti()
    End Sub

    Private Sub riempiMisura()
        On Error GoTo ErrHandler
        Dim NUM As Integer
        ' Cleared first so that calling the routine again does not duplicate entries.
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQL As String
        SQL = "SELECT count(*) FROM Misura "
        Dim objCommand As New MySqlCommand(SQL, objConnection)
        Dim objReader As MySqlDataReader
        ' The row count is read first so that the second query's reader is advanced exactly NUM
        ' times.
        objReader = objCommand.ExecuteReader
        objReader.Read()
        NUM = objReader.Item(0)
        objReader.Close()
        ' With an empty table nothing is added and the combo stays empty.
        If NUM > 0 Then
            SQL = "SELECT Nome FROM Misura "
            Dim objCommand1 As New MySqlCommand(SQL, objConnection)
            Dim objReader1 As MySqlDataReader
            objReader1 = objCommand1.ExecuteReader
            Dim i As Integer
            For i = 0 To NUM - 1
                objReader1.Read()
                ComboBox2.Items.Add(objReader1.Item(0))
            Next
            objReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ErrHandler:
        ' Closing here keeps the shared connection from staying open after a failed query, so the
        ' next fill routine can open it again.
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
        ' Appends one line per error to Error.log in the program folder, with the date as
        ' day/month/year, the time, the error number and Erl, the form name and the description.
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
    End Sub

    Private Sub riempiPagamento()
        On Error GoTo ErrHandler
        Dim NUM As Integer
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim SQL As String
        SQL = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New MySqlCommand(SQL, objConnection)
        Dim objReader As MySqlDataReader
        objReader = objCommand.ExecuteReader
        objReader.Read()
        NUM = objReader.Item(0)
        objReader.Close()
        If NUM > 0 Then
            SQL = "SELECT Nome FROM Pagamento "
            Dim objCommand1 As New MySqlCommand(SQL, objConnection)
            Dim objReader1 As MySqlDataReader
            objReader1 = objCommand1.ExecuteReader
            Dim i As Integer
            For i = 0 To NUM - 1
                objReader1.Read()
                ComboBox4.Items.Add(objReader1.Item(0))
            Next
            objReader1.Close()
            ' Set only when the table has rows; with an empty table ComboBox4 keeps its text.
            ComboBox4.Text = "XXX"
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
ErrHandler:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (code 8) and the comma (code 44), which is the decimal
        ' separator these boxes expect; every other key is dropped.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        Dim AR() As String
        Dim n As Integer
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Splitting on the comma checks for at most one decimal separator: "1,5" gives two parts
        ' and is kept, while "1,2,3" gives three parts (UBound 2) and is cleared.
        AR = Split(TextBox10.Text, ",")
        n = UBound(AR)
        If n > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' A failed conversion skips only its own statement, so an empty or invalid box leaves
        ' Totale or Totale1 at 0 and the enable test still runs.
        On Error Resume Next
        Dim Totale As Double
        Dim Totale1 As Double
        ' Text times 1 forces a numeric conversion with the current culture. Example: TextBox12
        ' "2,50" and TextBox10 "4" give Totale1 10, so a TextBox14 of "12" is greater and keeps
        ' Button5 disabled.
        Totale = TextBox14.Text * 1
        Totale1 = TextBox12.Text * 1 * TextBox10.Text
        ' The same test is repeated in each handler of TextBox10, TextBox11, TextBox12, TextBox14,
        ' ComboBox2 and ComboBox3, so that a change to any one of them refreshes Button5.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not (Totale > Totale1) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim Totale1 As Double
        Totale = TextBox14.Text * 1
        Totale1 = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not (Totale > Totale1) Then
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

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        Dim AR() As String
        Dim n As Integer
        ' An empty box is given "0,00" on leaving, and MouseClick clears that value again so the
        ' user can type without deleting it first.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        AR = Split(TextBox12.Text, ",")
        n = UBound(AR)
        If n > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim Totale1 As Double
        Totale = TextBox14.Text * 1
        If TextBox14.Text <> "" Then Totale = TextBox14.Text
        Totale1 = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not (Totale > Totale1) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' Button4 needs an amount in TextBox12 and a rate chosen in ComboBox3, and stays disabled
        ' for "Esente".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        Dim AR() As String
        Dim n As Integer
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        AR = Split(TextBox14.Text, ",")
        n = UBound(AR)
        If n > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim Totale1 As Double
        Totale = TextBox14.Text * 1
        Totale1 = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not (Totale > Totale1) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' As in InsFattura: a discount above 0 and up to 100 enables "Sconto %" again, which its
        ' click leaves disabled.
        If TextBox14.Text > 0 And TextBox14.Text < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim Totale As Double
        Dim Totale1 As Double
        Totale = TextBox14.Text * 1
        Totale1 = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not (Totale > Totale1) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim Totale As Double
        Dim Totale1 As Double
        Totale = TextBox14.Text * 1
        Totale1 = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not (Totale > Totale1) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" leaves the extra controls as they are; any other rate hides ComboBox6,
        ' TextBox13, Label17 and Label18 when ARTIVA is 0.
        If ComboBox3.Text = "Esente" Then
        Else
            If ARTIVA = 0 Then
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        End If
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 follows Button3 and the payment in ComboBox4, and this is checked before the
        ' line is added.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The row count taken before the insert is what lets the next lines tell whether
        ' inserisciriga actually added a row.
        Dim righe As Integer = DataGridView1.Rows.Count
        Call inserisciriga()
        ' This must run after inserisciriga, because aggiornatotali reads the last row of
        ' DataGridView1 to get the new line's amounts, and only when it did add that row.
        If DataGridView1.Rows.Count > righe Then Call aggiornatotali()
    End Sub

    Private Sub aggiornatotali(Optional riga As Integer = -1)
        On Error GoTo ErrHandler
        ' The line added last, or the line given (Modifica Riga passes the changed one).
        If riga < 0 Then riga = DataGridView1.Rows.Count - 1
        Dim NUM As Integer
        Dim j As Integer = 0
        ' Maps the rate text to a row of DataGridView2: "Esente" is row 0, "4" row 1, "10" row 2
        ' and "20" row 3. Any other text leaves j at 0, so the line's amounts go into row 0.
        Select Case ComboBox3.Text
            Case "Esente"
                j = 0
                NUM = 0
            Case "4"
                j = 1
                NUM = 4
            Case "10"
                j = 2
                NUM = 10
            Case "20"
                j = 3
                NUM = 20
        End Select
        'metto su righiera inferiore iva
        DataGridView2.Rows(j).Cells(0).Value = (DataGridView2.Rows(j).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1 'imponibile
        DataGridView2.Rows(j).Cells(2).Value = DataGridView2.Rows(j).Cells(2).Value + DataGridView1.Rows(riga).Cells(7).Value * 1 'iva
        DataGridView2.Rows(j).Cells(3).Value = (DataGridView2.Rows(j).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1 'totale
        'mettoi su datagridview3
        DataGridView3.Rows(0).Cells(0).Value += DataGridView1.Rows(riga).Cells(7).Value * 1 'iva
        DataGridView3.Rows(0).Cells(1).Value += DataGridView1.Rows(riga).Cells(8).Value * 1 'totale
        Exit Sub
ErrHandler:
        ' Unlike the fill routines, this handler does not touch the connection, because this
        ' routine only works on the grids.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitori del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Exit Sub
    End Sub

End Class
