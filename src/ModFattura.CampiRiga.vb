' Handles the row-entry part of the form. Two lookup lists are filled from the Misura and
' Pagamento tables. The quantity, price and net text boxes accept only digits, backspace and a
' comma, and every change re-evaluates whether Button5 may be pressed. The same enabling rule is
' copied into each TextChanged and selection handler, so any change to it must be made in all of
' them. Button5 adds a row through inserisciriga and calls aggiornatotali only when the row count
' grew; sistemadecimali then pads the decimals of the newest row and of the two summary grids.
' Both database fills share objConnection, opening it when closed and closing it on every exit.
Imports Microsoft.Office.Interop

Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with 0 in ComboBox3_SelectedIndexChanged. While it equals 0, the four extra
    ''' controls are hidden whenever the selection there is not "0".
    ''' </summary>
    Dim ARTIVA As Object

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
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Discards every typed character, so the value can only come from the list items.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Show is modeless, so this form keeps working while ModCliente is open.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ModCliente.Show()

    End Sub
    ''' <summary>
    ''' Refreshes the customer data, then enables Button6 only when the main grid already has rows
    ''' and a payment entry is chosen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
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
    ''' Reloads ComboBox2 with the Nome values of Misura. A count query runs first and the read loop
    ''' takes exactly that many rows, so it relies on the table not changing between the two
    ''' queries. Any runtime error jumps to gestErrore.
    ''' </summary>
    Private Sub riempiMisura()

        On Error GoTo gestErrore


        ' Clearing first keeps repeated calls from duplicating entries.
        ComboBox2.Items.Clear()
        ' The connection is opened only if it is closed, so one already open is reused and then
        ' closed below.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As String = "SELECT count(*) FROM Misura "
        Dim objCmd As New OleDb.OleDbCommand(comando, objConnection)
        Dim dr As OleDb.OleDbDataReader = objCmd.ExecuteReader
        dr.Read()
        ' The count is converted implicitly to Integer. With zero rows the second query is skipped
        ' and the list stays empty.
        Dim i As Integer = dr(0) '>int32
        dr.Close()

        If i > 0 Then
            comando = "SELECT Nome FROM Misura "
            Dim objCmd1 As New OleDb.OleDbCommand(comando, objConnection)
            Dim dr1 As OleDb.OleDbDataReader = objCmd1.ExecuteReader
            Dim indice As Integer
            For indice = 0 To i - 1
                dr1.Read()
                ComboBox2.Items.Add(dr1(0))
            Next

            dr1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Reached both by normal fall-through and by an error jump. The close is repeated so that a
' failure in mid-read still releases the connection.
gestErrore:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        ' With Err.Number at 0 the routine simply exits. Otherwise the error number is shown, and
        ' a line is appended to Error.log in the startup folder. That line holds day/month/year
        ' and hour:minute without zero padding, the number, Err.Erl and the description.
        If Err.Number <> 0 Then MsgBox("Unexpected error " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.") : FileIO.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
      " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine, True) Else Exit Sub


    End Sub
    ''' <summary>
    ''' Same pattern as riempiMisura, filling ComboBox4 from the Nome column of Pagamento. ComboBox4
    ''' must be non-empty before Button6 can be enabled elsewhere in this file.
    ''' </summary>
    Private Sub riempiPagamento()

        On Error GoTo gestErrore


        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As String = "SELECT count(*) FROM Pagamento "
        Dim objCmd As New OleDb.OleDbCommand(comando, objConnection)
        Dim dr As OleDb.OleDbDataReader = objCmd.ExecuteReader
        dr.Read()
        Dim i As Integer = dr(0) '>int32
        dr.Close()

        If i > 0 Then
            comando = "SELECT Nome FROM Pagamento "
            Dim objCmd1 As New OleDb.OleDbCommand(comando, objConnection)
            Dim dr1 As OleDb.OleDbDataReader = objCmd1.ExecuteReader
            Dim indice As Integer
            For indice = 0 To i - 1
                dr1.Read()
                ComboBox4.Items.Add(dr1(0))
            Next

            dr1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
gestErrore:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        If Err.Number <> 0 Then MsgBox("Unexpected error " & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.") : FileIO.FileSystem.WriteAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
      " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine, True) Else Exit Sub


    End Sub
    ''' <summary>
    ''' Lets through only digits, backspace (8) and the comma (44), the comma being the decimal
    ''' separator used throughout these fields.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Splitting on commas gives one element more than the number of commas, so UBound above 1
        ' means two or more commas. For example, "1,2,5" yields three parts and UBound 2, so the
        ' box is cleared.
        Dim arry() As String = Split(TextBox10.Text, ",")
        Dim resultLength As Integer = UBound(arry)
        If resultLength > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the Button5 rule. Resume Next lets a failed string-to-Double conversion, such as
    ''' an empty box, leave the variable at 0 instead of raising an error.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        ' Multiplying the text by 1 forces a numeric conversion under the current culture.
        Dim ARTNETTO As Double = TextBox14.Text * 1
        Dim ARTIMPONIBILE As Double = TextBox12.Text * 1 * TextBox10.Text
        ' Enabled when every field is filled and the net is at most price times quantity, or that
        ' product is negative. Example under a comma-decimal culture: price "10,00" and quantity
        ' "3" give 30, so a net of 25 enables the button and 35 disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (ARTNETTO <= ARTIMPONIBILE Or ARTIMPONIBILE < 0) Then Button5.Enabled = True Else Button5.Enabled = False

    End Sub

    ''' <summary>
    ''' Same rule as the quantity handler; TextBox11 takes part only through its emptiness check.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim ARTNETTO As Double = TextBox14.Text * 1
        Dim ARTIMPONIBILE As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (ARTNETTO <= ARTIMPONIBILE Or ARTIMPONIBILE < 0) Then Button5.Enabled = True Else Button5.Enabled = False

    End Sub

    ''' <summary>
    ''' A minus sign (45) is accepted only while the box is empty, so a negative price can start
    ''' with it but no minus can appear later. Digits, backspace and comma are always allowed.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress

        If TextBox12.Text.Length = 0 Then
            If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 45 And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
                e.Handled = True
            End If
        Else
            If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
                e.Handled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' An empty box falls back to "0,00". Two or more commas also reset it to "0,00", with a
    ''' warning.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim arry() As String = Split(TextBox12.Text, ",")
        Dim resultLength As Integer = UBound(arry)
        If resultLength > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click so typing starts from an empty box, which also
    ''' reopens the leading-minus allowance in TextBox12_KeyPress.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    ''' <summary>
    ''' Besides the Button5 rule, enables Button4 only when a price is present and ComboBox3 holds a
    ''' value other than "Esente".
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim ARTNETTO As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then ARTNETTO = TextBox14.Text
        Dim ARTIMPONIBILE As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (ARTNETTO <= ARTIMPONIBILE Or ARTIMPONIBILE < 0) Then Button5.Enabled = True Else Button5.Enabled = False
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then Button4.Enabled = True Else Button4.Enabled = False
    End Sub

    ''' <summary>
    ''' Same filter as the quantity box. No minus is accepted, so the net cannot be typed negative.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress

        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same empty default and multiple-comma check as TextBox12_Leave.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim arry() As String = Split(TextBox14.Text, ",")
        Dim resultLength As Integer = UBound(arry)
        If resultLength > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Same placeholder clearing as TextBox12_MouseClick.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    ''' <summary>
    ''' Same Button5 rule, re-evaluated when the net changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim ARTNETTO As Double = TextBox14.Text * 1
        Dim ARTIMPONIBILE As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (ARTNETTO <= ARTIMPONIBILE Or ARTIMPONIBILE < 0) Then Button5.Enabled = True Else Button5.Enabled = False


    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim ARTNETTO As Double = TextBox14.Text
        Dim ARTIMPONIBILE As Double = TextBox12.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And ARTNETTO <= ARTIMPONIBILE Then Button5.Enabled = True Else Button5.Enabled = False

    End Sub

    ''' <summary>
    ''' Re-evaluates Button5 and Button4 and toggles the four extra controls.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim ARTNETTO As Double = TextBox14.Text
        Dim ARTIMPONIBILE As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (ARTNETTO <= ARTIMPONIBILE Or ARTIMPONIBILE < 0) Then Button5.Enabled = True Else Button5.Enabled = False


        ' The extra controls appear when the selection is exactly "0". For any other selection
        ' they are hidden only while ARTIVA equals 0; otherwise they keep their current
        ' visibility.
        If ComboBox3.Text = "0" Then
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

        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then Button4.Enabled = True Else Button4.Enabled = False
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' And binds tighter than Or in VB. So Button6 is enabled when Button3 is enabled and a
        ' payment is chosen, or TextBox20 is filled, or both TextBox21 and TextBox19 are filled.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then Button6.Enabled = True Else Button6.Enabled = False
        ' The row count is taken before the insert so that totals are updated only if
        ' inserisciriga actually added a row.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
        ' Runs even when no row was added, reformatting whatever row is last, so the grid needs at
        ' least one row.
        sistemadecimali()
        Button2.Visible = False
    End Sub
    ''' <summary>
    ''' Pads decimal strings to two digits in three places. These are cells 4, 5, 7 and 8 of the
    ''' last DataGridView1 row, columns 0, 2 and 3 of the first four DataGridView2 rows, and the
    ''' first two cells of DataGridView3 row 0. Values stay strings, and longer decimals are not
    ''' shortened.
    ''' </summary>
    Private Sub sistemadecimali()



        'vedi se il valore inserito è uno solo? allora aggiungi decilame
        Dim dec As Object = ""
        ' Exactly one comma: a comma second from the end gets "0" ("12,5" becomes "12,50"), a
        ' trailing comma gets "00" ("12," becomes "12,00"), and two or more digits after it are
        ' left unchanged. With no comma, ",00" is appended, so "12" becomes "12,00".
        Dim arry As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim arry1() As String = Split(arry, ",")
        Dim resultLength1 As Integer = UBound(arry1)
        If resultLength1 = 1 Then

            If arry.LastIndexOf(",") = arry.Length - 2 Then
                dec = "0"
            Else
                If arry.LastIndexOf(",") = arry.Length - 1 Then
                    dec = "00"
                Else
                    dec = ""
                End If
            End If
        Else
            dec = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = arry & dec

        ' Cell 5 goes through the same padding steps as cell 4, as do cells 7 and 8 below.
        Dim arry5 As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        dec = ""
        Dim arry6() As String = Split(arry5, ",")
        Dim resultLength6 As Integer = UBound(arry6)
        If resultLength6 = 1 Then

            If arry5.LastIndexOf(",") = arry5.Length - 2 Then
                dec = "0"
            Else
                If arry5.LastIndexOf(",") = arry5.Length - 1 Then
                    dec = "00"
                Else
                    dec = ""
                End If
            End If
        Else
            dec = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = arry5 & dec


        Dim arry7 As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        dec = ""
        Dim arry8() As String = Split(arry7, ",")
        Dim resultLength7 As Integer = UBound(arry8)
        If resultLength7 = 1 Then

            If arry7.LastIndexOf(",") = arry7.Length - 2 Then
                dec = "0"
            Else
                If arry7.LastIndexOf(",") = arry7.Length - 1 Then
                    dec = "00"
                Else
                    dec = ""
                End If
            End If
        Else
            dec = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = arry7 & dec

        Dim arry9 As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        dec = ""
        Dim arry10() As String = Split(arry9, ",")
        Dim resultLength8 As Integer = UBound(arry10)
        If resultLength8 = 1 Then

            If arry9.LastIndexOf(",") = arry9.Length - 2 Then
                dec = "0"
            Else
                If arry9.LastIndexOf(",") = arry9.Length - 1 Then
                    dec = "00"
                Else
                    dec = ""
                End If
            End If
        Else
            dec = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = arry9 & dec

        Dim tt As String = ""

        ' Needs DataGridView2 to have at least four rows and four columns. Column 1 is skipped and
        ' left as it is.
        For indice As Integer = 0 To 3
            For indice1 As Integer = 0 To 3
                If indice1 <> 1 Then
                    tt = DataGridView2.Rows(indice).Cells(indice1).Value
                    dec = ""
                    Dim arry11() As String = Split(tt, ",")
                    Dim resultLength9 As Integer = UBound(arry11)
                    If resultLength9 = 1 Then

                        If tt.LastIndexOf(",") = tt.Length - 2 Then
                            dec = "0"
                        Else
                            If tt.LastIndexOf(",") = tt.Length - 1 Then
                                dec = "00"
                            Else
                                dec = ""
                            End If
                        End If
                    Else
                        dec = ",00"
                    End If
                    DataGridView2.Rows(indice).Cells(indice1).Value = tt & dec
                End If
            Next
        Next

        tt = ""

        ' DataGridView3 must have a row 0 with at least two cells; both get the same padding.
        For indice1 As Integer = 0 To 1

            tt = DataGridView3.Rows(0).Cells(indice1).Value
            dec = ""
            Dim arry11() As String = Split(tt, ",")
            Dim resultLength9 As Integer = UBound(arry11)
            If resultLength9 = 1 Then

                If tt.LastIndexOf(",") = tt.Length - 2 Then
                    dec = "0"
                Else
                    If tt.LastIndexOf(",") = tt.Length - 1 Then
                        dec = "00"
                    Else
                        dec = ""
                    End If
                End If
            Else
                dec = ",00"
            End If
            DataGridView3.Rows(0).Cells(indice1).Value = tt & dec
        Next
    End Sub

End Class
