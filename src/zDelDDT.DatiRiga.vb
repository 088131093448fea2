' Handles entry of one document line on this form. riempiMisura and riempiPagamento fill the unit
' and payment lists from the MySQL tables Misura and Pagamento through the shared objConnection,
' opening it when closed and closing it afterwards. Quantity, amount and price boxes accept only
' digits, backspace and commas, and reject values with more than one comma when focus leaves. Each
' text or selection change re-runs the same test, which enables Button5 only when all row fields
' are filled and TextBox14 does not exceed TextBox12 times TextBox10. Button5 then inserts the
' row, and aggiornatotali adds that row into the per-rate and overall totals grids.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zDelDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with 0 when a rate other than "Esente" is chosen; while it is not 0, the exemption
    ''' controls keep whatever visibility they already have.
    ''' </summary>
    Private ARTIVA As Object

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can bind their event handlers to these
    ''' controls.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox

    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Discarding every typed key means the unit can only be picked from the list that
        ' riempiMisura loads, never typed freely.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Same as ComboBox2: swallowing keystrokes limits the combo to its list items.
        e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs
                              ) Handles Button3.Click
        ModCliente.Show()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Button6 is enabled only when the grid already holds at least one row and a payment
        ' (ComboBox4) has been chosen.
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And Me.ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs
                                         ) Handles CheckBox1.CheckedChanged
        riempidaticlienti()

    End Sub

    Private Sub riempiMisura()

        ' Any failure jumps to errhandler, which closes the shared connection before reporting, so
        ' the next caller finds it closed.
        On Error GoTo errhandler

        ComboBox2.Items.Clear()

        ' The connection is shared with other methods, so it is opened only if closed and closed
        ' again at the end.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The row count is read first because the loop below reads exactly that many rows instead
        ' of looping until Read returns False.
        Dim Sql01 As String = "SELECT count(*) " & _
                            "FROM Misura "
        Dim Command01 As New MySqlCommand(Sql01, objConnection)
        Dim dbReader01 As MySqlDataReader = Command01.ExecuteReader

        dbReader01.Read()
        Dim num As Integer = dbReader01.Item(0)
        ' The first reader must be closed before Command02 runs, since a MySQL connection allows
        ' only one open reader at a time.
        dbReader01.Close()

        If num > 0 Then

            Dim Sql02 As String = "SELECT Nome " & _
                                "FROM Misura "

            Dim Command02 As New MySqlCommand(Sql02, objConnection)
            Dim dbReader02 As MySqlDataReader = Command02.ExecuteReader

            ' With 3 rows counted, n runs 0 to 2 and adds three names in query order; with 0 rows
            ' the second query is never run and the list stays empty.
            For n = 0 To num - 1
                dbReader02.Read()



                ComboBox2.Items.Add(dbReader02.Item(0))

            Next
            dbReader02.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub

' Shows a message box, then appends one line to Error.log in the application folder with
' day/month/year, hour:minute, error number, Err.Erl and the error description.
errhandler:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                DateAndTime.Day(Now).ToString & "/" & Month(Now).ToString & "/" & Year(Now).ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " _
                 & Err.Description & vbCrLf)
        Else
            ' no exception occurred, nothing to do
        End If
    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, applied to table Pagamento and ComboBox4.
    ''' </summary>
    Private Sub riempiPagamento()

        On Error GoTo errhandler

        ' Clearing first means a repeated call replaces the list rather than appending duplicates.
        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim Sql01 As String = "SELECT count(*) " & _
                            "FROM Pagamento "

        Dim Command01 As New MySqlCommand(Sql01, objConnection)
        Dim dbReader01 As MySqlDataReader = Command01.ExecuteReader

        dbReader01.Read()
        Dim num As Integer = dbReader01.Item(0)
        dbReader01.Close()

        If num > 0 Then

            Dim Sql02 As String = "SELECT Nome " & _
                                "FROM Pagamento "

            Dim Command02 As New MySqlCommand(Sql02, objConnection)
            Dim dbReader02 As MySqlDataReader = Command02.ExecuteReader

            For n = 0 To num - 1
                dbReader02.Read()



                ComboBox4.Items.Add(dbReader02.Item(0))

            Next
            dbReader02.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub

' Same handling as in riempiMisura: the connection is closed if still open, the user is told, and
' the error is logged to Error.log.
errhandler:
        If Err.Number <> 0 Then
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                DateAndTime.Day(Now).ToString & "/" & Month(Now).ToString & "/" & Year(Now).ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " _
                 & Err.Description & vbCrLf)
        Else
            ' no exception occurred, nothing to do
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs
                                   ) Handles TextBox10.KeyPress
        ' Asc 8 is backspace and 44 is the comma, used as the decimal separator, so only digits,
        ' backspace and commas get through; other keys are swallowed.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs
                                ) Handles TextBox10.Leave
        Dim vymz() As String
        Dim cont As Integer
        If Me.TextBox10.Text = "" Then
            Me.TextBox10.Text = ""
        End If
        ' Split on comma: "1,5" gives two parts (UBound 1) and is kept, while "1,2,3" gives UBound
        ' 2 and is cleared.
        vymz = Split(Me.TextBox10.Text, ",")
        cont = UBound(vymz)
        If cont > 1 Then
            Me.TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        Else

        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs
                                      ) Handles TextBox10.TextChanged
        ' If any Text is empty or not numeric, the failing assignment is skipped and the variable
        ' keeps 0, and the empty-field checks below then leave Button5 disabled.
        On Error Resume Next
        Dim prezza, imponib As Double
        prezza = Me.TextBox14.Text * 1
        ' Example with comma decimals: TextBox12 "2,50" and TextBox10 "3" give imponib 7.5, so a
        ' TextBox14 of 7 enables Button5 and 8 disables it.
        imponib = Me.TextBox12.Text * 1 * Me.TextBox10.Text

        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" _
        And prezza <= imponib Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs
                                      ) Handles TextBox11.TextChanged
        ' Same rule as the TextBox10 handler; it runs again here because TextBox11 is one of the
        ' required fields.
        On Error Resume Next

        Dim prezza, imponib As Double

        prezza = Me.TextBox14.Text * 1
        imponib = Me.TextBox12.Text * 1 * Me.TextBox10.Text

        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" _
        And prezza <= imponib Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs
                                   ) Handles TextBox12.KeyPress
        ' Same key filter as TextBox10: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs
                                ) Handles TextBox12.Leave
        Dim vymz() As String
        Dim cont As Integer
        If Me.TextBox12.Text = "" Then
            ' An empty amount becomes "0,00"; changing Text also raises TextChanged, which
            ' re-evaluates Button5.
            Me.TextBox12.Text = "0,00"
        End If
        vymz = Split(Me.TextBox12.Text, ",")
        cont = UBound(vymz)
        ' More than one comma makes UBound at least 2, so the value is reset to "0,00" and the
        ' user is warned.
        If cont > 1 Then
            Me.TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        Else


        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs
                                     ) Handles TextBox12.MouseClick
        ' Clears the "0,00" left by the Leave handler so the user can type a new amount directly.
        If Me.TextBox12.Text = "0,00" Then
            Me.TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs
                                      ) Handles TextBox12.TextChanged
        ' Same Button5 rule; prezza is taken from TextBox14, and an empty TextBox14 leaves it at
        ' 0.
        On Error Resume Next
        Dim prezza, imponib As Double
        prezza = Me.TextBox14.Text * 1
        If Me.TextBox14.Text <> "" Then
            prezza = Me.TextBox14.Text
        End If
        imponib = Me.TextBox12.Text * 1 * Me.TextBox10.Text


        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" _
        And prezza <= imponib Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs
                                   ) Handles TextBox14.KeyPress
        ' Same key filter as TextBox10 and TextBox12.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs
                                ) Handles TextBox14.Leave
        Dim vymz() As String
        Dim cont As Integer
        ' Mirrors TextBox12_Leave: an empty price becomes "0,00", and a value with two or more
        ' commas is reset.
        If Me.TextBox14.Text = "" Then
            Me.TextBox14.Text = "0,00"
        End If
        vymz = Split(Me.TextBox14.Text, ",")
        cont = UBound(vymz)
        If cont > 1 Then
            Me.TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        Else

        End If

    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs
                                     ) Handles TextBox14.MouseClick
        ' Mirrors TextBox12_MouseClick, removing the "0,00" placeholder on click.
        If Me.TextBox14.Text = "0,00" Then
            Me.TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs
                                      ) Handles TextBox14.TextChanged
        ' Price edits must re-run the test because prezza is compared against TextBox12 times
        ' TextBox10.
        On Error Resume Next
        Dim prezza, imponib As Double
        prezza = Me.TextBox14.Text * 1
        imponib = Me.TextBox12.Text * 1 * Me.TextBox10.Text
        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" _
        And prezza <= imponib Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The bound is TextBox12 times the quantity, as in the TextChanged handlers.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' A change of unit can complete the required fields, so Button5 is re-evaluated here too.
        On Error Resume Next
        Dim prezza, imponib As Double
        prezza = Me.TextBox14.Text * 1
        imponib = Me.TextBox12.Text * 1 * Me.TextBox10.Text
        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" _
        And prezza <= imponib Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The bound is TextBox12 times the quantity, as in the TextChanged handlers.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs
                                               ) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim prezza, imponib As Double
        prezza = Me.TextBox14.Text * 1
        imponib = Me.TextBox12.Text * 1 * Me.TextBox10.Text
        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" _
        And prezza <= imponib Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If
        ' "Esente" shows ComboBox6, TextBox13 and their labels; any other rate hides them only
        ' when ARTIVA is 0.
        If Me.ComboBox3.Text = "Esente" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        Else
            If ARTIVA = 0 Then
                Me.ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs
                              ) Handles Button5.Click

        ' Button6 depends on Button3 being enabled and a payment being chosen, and is updated
        ' before the row is inserted.
        If Button3.Enabled = True And Me.ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' aggiornatotali reads the last row of DataGridView1, so it must run after inserisciriga
        ' adds that row, and only when it did.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()

        If DataGridView1.Rows.Count > righe Then aggiornatotali()

    End Sub

    ''' <summary>
    ''' Adds the last DataGridView1 row into running totals, so each inserted row must be added
    ''' exactly once; Button5_Click guarantees this by comparing row counts.
    ''' </summary>
    Private Sub aggiornatotali()

        On Error GoTo errHandler

        Dim row As Integer
        Dim aliq As Integer
        row = 0

        ' Maps the rate text to a row of DataGridView2: "Esente" to 0, "4" to 1, "10" to 2, "20"
        ' to 3; any other text leaves row 0.
        Select Case Me.ComboBox3.Text
            Case "Esente"
                row = 0
                aliq = 0
            Case "4"
                row = 1
                aliq = 4
            Case "10"
                row = 2
                aliq = 10
            Case "20"
                row = 3
                aliq = 20
        End Select

        ' With rate "10" and a last row whose cells 7 and 8 hold 100 and 10, row 2 of
        ' DataGridView2 grows by 100 in cell 2 and by 10 in cell 3, and cell 0 grows by the row's
        ' cell 5.
        Me.DataGridView2.Rows(row).Cells(0).Value = (Me.DataGridView2.Rows(row).Cells(0).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        Me.DataGridView2.Rows(row).Cells(2).Value = (Me.DataGridView2.Rows(row).Cells(2).Value) + (Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        Me.DataGridView2.Rows(row).Cells(3).Value = (Me.DataGridView2.Rows(row).Cells(3).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        ' DataGridView3 row 0 sums cells 7 and 8 across all rates, so it always equals the total
        ' of the per-rate columns.
        Me.DataGridView3.Rows(0).Cells(0).Value = (Me.DataGridView3.Rows(0).Cells(0).Value) + (Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        Me.DataGridView3.Rows(0).Cells(1).Value = (Me.DataGridView3.Rows(0).Cells(1).Value) + (Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

        Exit Sub

' Only reports and logs; no connection is used here, so none is closed.
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", _
                DateAndTime.Day(Now).ToString & "/" & Month(Now).ToString & "/" & Year(Now).ToString & " Ora:" & Now.Hour & ":" & Now.Minute & _
                " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " _
                 & Err.Description & vbCrLf)
        Else
            ' no exception occurred, nothing to do
        End If
    End Sub


End Class
