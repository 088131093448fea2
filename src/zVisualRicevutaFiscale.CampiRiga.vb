' Manages row entry on the form. It fills two lists from the MySQL tables Misura and Pagamento,
' and it filters and checks the numeric boxes as the user types. The add-row button is enabled
' only when every field is filled and TextBox14 is not greater than TextBox12 times TextBox10.
' Clicking that button calls inserisciriga to add a row to DataGridView1. It then calls
' aggiornatotali, which adds that newest row's amounts into the per-rate totals in DataGridView2
' and the overall totals in DataGridView3. Errors in the longer routines are shown in a message
' box and appended to Error.log in the application folder.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zVisualRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with 0 when ComboBox3 changes; when it is not 0, the exemption controls stay
    ''' visible even after a rate other than "Esente" is chosen.
    ''' </summary>
    Dim ARTIVA As Object

    ''' <summary>
    ''' These controls are declared WithEvents so that the Handles clauses below can attach their
    ''' event handlers.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button

#Region "chiusura_con_escape_da_tastiera"
    ''' <summary>
    ''' Setting Handled for every key discards all typed characters, so the value can only be picked
    ''' from the list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
#End Region

#Region "Button_modifica_aggiungi+Riempiimento_Combo"


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub


    ''' <summary>
    ''' Selecting an entry enables Button3 and reloads the related data. Button6 is enabled only if
    ''' the grid already has at least one row and a payment is chosen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Button3.Enabled = True
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' The data is reloaded whenever the checkbox changes, so what is shown follows its current
    ''' state.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub


    ''' <summary>
    ''' The row count is read first and used as the loop bound for the second query. With zero rows
    ''' the second query is skipped, and the list stays empty after the Clear.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo Err_

        ComboBox2.Items.Clear()
        ' The connection is shared by the form, so it is opened only if it is closed and closed
        ' again on both the normal path and the error path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Comando As String
        Comando = "SELECT count(*) FROM Misura "
        Dim command As New MySqlCommand(Comando, objConnection)
        Dim reader As MySqlDataReader
        reader = command.ExecuteReader()
        Dim numero As Integer
        reader.Read()
        numero = CInt(reader.Item(0))
        reader.Close()
        If numero > 0 Then
            Comando = "SELECT Nome FROM Misura "
            Dim command1 As New MySqlCommand(Comando, objConnection)
            Dim reader1 As MySqlDataReader
            reader1 = command1.ExecuteReader()
            Dim i As Integer
            ' Each pass reads one row and adds its first column, so exactly numero rows are read.
            For i = 0 To numero - 1
                reader1.Read()
                ComboBox2.Items.Add(reader1.Item(0))
            Next
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
' Closes the shared connection, shows the error number, and appends one line to Error.log with
' day/month/year, hour:minute, the error number, Err.Erl, the form name and the description.
Err_:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'LOG
            Dim logPath As String
            logPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(logPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            'LOG
        Else
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as riempiMisura: it counts the rows of Pagamento and then loads that many
    ''' names into ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo Err_

        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim Comando As String
        Comando = "SELECT count(*) FROM Pagamento "
        Dim command As New MySqlCommand(Comando, objConnection)
        Dim reader As MySqlDataReader
        reader = command.ExecuteReader()
        Dim numero As Integer
        reader.Read()
        numero = CInt(reader.Item(0))
        reader.Close()
        If numero > 0 Then
            Comando = "SELECT Nome FROM Pagamento "
            Dim command1 As New MySqlCommand(Comando, objConnection)
            Dim reader1 As MySqlDataReader
            reader1 = command1.ExecuteReader()
            Dim i As Integer
            For i = 0 To numero - 1
                reader1.Read()
                ComboBox4.Items.Add(reader1.Item(0))
            Next
            reader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
Err_:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'LOG
            Dim logPath As String
            logPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(logPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            'LOG
        Else
        End If
    End Sub

#End Region

#Region "tbquantit_prezzo_codicecliente"

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Allows digits, backspace (code 8) and the comma (code 44), which is the decimal
        ' separator used here, as in "0,00". Every other key is dropped.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim prezzo() As String
        ' Splitting on the comma counts the separators. "12,5" gives UBound 1 and is kept, while
        ' "1,2,3" gives UBound 2, so the box is cleared and a message is shown.
        prezzo = Split(TextBox10.Text, ",")
        Dim num As Integer
        num = UBound(prezzo)
        If num > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        Else
        End If
    End Sub
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' With Resume Next, a failed CDbl (for example on an empty box) skips its assignment and
        ' leaves that variable at 0. The emptiness checks in the condition still keep Button5 off
        ' in that case.
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        suma = CDbl(TextBox14.Text)
        ' Button5 is enabled only if all four boxes and both combos have text and TextBox14 is at
        ' most TextBox12 times TextBox10. For example, 10,00 × 3 = 30, so 25 enables the button
        ' and 35 disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    ''' <summary>
    ''' Repeats the same enable check for Button5, so that a change in any one input updates the
    ''' button.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        suma = CDbl(TextBox14.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' An empty box is restored to "0,00" on leaving, and the click handler clears that
        ' placeholder again before typing.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim prezzo() As String
        prezzo = Split(TextBox12.Text, ",")
        Dim num As Integer
        num = UBound(prezzo)
        ' More than one comma makes the amount invalid, so the box is reset to "0,00".
        If num > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        Else
        End If
    End Sub
    ''' <summary>
    ''' Clearing the "0,00" placeholder on click lets the user type a new amount without deleting it
    ''' first.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then suma = TextBox14.Text
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Validates TextBox14 in the same way as TextBox12, with the same "0,00" default and reset.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim prezzo() As String
        prezzo = Split(TextBox14.Text, ",")
        Dim num As Integer
        num = UBound(prezzo)
        If num > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        Else
        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub
    ''' <summary>
    ''' TextBox14 is the value that is compared against the product, so editing it can turn Button5
    ''' on or off.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim Totale As Double
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text) * 1
        suma1 = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        Totale = suma1
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= Totale Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text)
        suma1 = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        ' Here the cap is compared with the unit price times the quantity.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= suma1 Then Button5.Enabled = True Else Button5.Enabled = False
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim suma As Double
        Dim suma1 As Double
        suma = CDbl(TextBox14.Text)
        suma1 = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And suma <= suma1 Then Button5.Enabled = True Else Button5.Enabled = False
        ' "Esente" shows ComboBox6, TextBox13 and their labels. Any other rate hides them only
        ' when ARTIVA is 0.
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


#End Region

    ''' <summary>
    ''' Button6 needs Button3 to be enabled (set when an entry is selected in ComboBox1) and a
    ''' payment in ComboBox4. inserisciriga must run before aggiornatotali, because the totals read
    ''' the last row of DataGridView1.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
        inserisciriga()
        aggiornatotali()
    End Sub

    Private Sub aggiornatotali()
        On Error GoTo Err_
        Dim riga As Integer = 0
        Dim Aliquota As Integer
        ' Maps the rate text to a row of DataGridView2: "Esente" goes to 0, "4" to 1, "10" to 2
        ' and "20" to 3. Any other text keeps riga at its initial value of 0, so the amounts are
        ' added to the first row.
        Select Case ComboBox3.Text
            Case "Esente"
                riga = 0
                Aliquota = 0
            Case "4"
                riga = 1
                Aliquota = 4
            Case "10"
                riga = 2
                Aliquota = 10
            Case "20"
                riga = 3
                Aliquota = 20
        End Select

        ' Adds cells 5, 7 and 8 of the newest DataGridView1 row into cells 0, 2 and 3 of the
        ' chosen rate row. Because only the last row is read, each added line is counted once,
        ' when it is inserted.
        DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying the new row's value by 1 makes it a number, so the late-bound + adds the
        ' values instead of joining them as text.
        DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(riga).Cells(3).Value = (DataGridView2.Rows(riga).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' Also adds cells 7 and 8 of the newest row into the single overall row of DataGridView3,
        ' which keeps totals across all rates.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

        Exit Sub
' Shows the error number to the user and appends the same formatted line to Error.log as the
' list-filling routines.
Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            'LOG
            Dim logPath As String
            logPath = Application.StartupPath & "\Error.log"
            File.AppendAllText(logPath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            'LOG
        Else
        End If
    End Sub
End Class
