' Handles the line-entry part of an invoice form. It fills ComboBox2 and ComboBox4 from the Misura
' and Pagamento tables over the shared objConnection, and it filters keystrokes in the quantity
' and amount text boxes. After every edit it re-checks whether Button5 may be enabled. Button5
' then runs numerofattura, inserisciriga and aggiornatotali in that order, and finally
' sistemadecimali pads the comma-decimal strings in the grids to two decimals. Numbers are kept as
' strings with a comma as decimal separator and converted by late-bound arithmetic.
Imports System.Data.OleDb

Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Late-bound value compared with 0 in ComboBox3_SelectedIndexChanged to decide whether
    ''' ComboBox6, TextBox13, Label17 and Label18 are hidden.
    ''' </summary>
    Dim ARTIVA As Object

    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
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


    ''' <summary>
    ''' Swallowing every keystroke (here and in ComboBox2) means the value can only be picked from
    ''' the list, never typed.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub
    ''' <summary>
    ''' Button6 needs both at least one row in DataGridView1 and a non-empty ComboBox4;
    ''' Button5_Click applies a similar check after adding a line.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        Call riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Call riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Reads the row count first, then reads exactly that many Nome values into ComboBox2. Items
    ''' are cleared at the start so repeated calls do not duplicate entries. The connection is
    ''' opened only if closed and is closed again at the end.
    ''' </summary>
    Private Sub riempiMisura()
        Try
            ComboBox2.Items.Clear()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim strSQL As String = "SELECT count(*) FROM Misura "
            Dim cmdQuery As New OleDbCommand(strSQL, objConnection)

            Dim TR As OleDbDataReader

            TR = cmdQuery.ExecuteReader()

            TR.Read()
            Dim nn As Integer = TR(0)
            Dim px As Integer
            ' The first reader is closed before the second command runs on the same connection.
            TR.Close()
            If nn > 0 Then
                strSQL = "SELECT Nome FROM Misura "
                Dim cmdQuery2 As New OleDbCommand(strSQL, objConnection)

                Dim TR2 As OleDbDataReader


                TR2 = cmdQuery2.ExecuteReader()


                For px = 0 To nn - 1
                    TR2.Read()


                    ComboBox2.Items.Add(TR2(0))


                Next
                TR2.Close()
            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If


        Catch ex As Exception
            ' On any failure the user gets a message and one line is appended to Error.log in the
            ' startup folder. The line has day/month/year and hour:minute without zero padding,
            ' for example 9:07 logged as "9:7", plus Err.Number and Err.Erl.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Try

    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from Pagamento.
    ''' </summary>
    Private Sub riempiPagamento()
        Try
            ComboBox4.Items.Clear()
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim strSQL As String = "SELECT count(*) FROM Pagamento "
            Dim cmdQuery As New OleDbCommand(strSQL, objConnection)

            Dim TR As OleDbDataReader

            TR = cmdQuery.ExecuteReader()

            TR.Read()
            Dim nn As Integer = TR(0)
            Dim px As Integer
            TR.Close()
            If nn > 0 Then
                strSQL = "SELECT Nome FROM Pagamento "
                Dim cmdQuery2 As New OleDbCommand(strSQL, objConnection)

                Dim TR2 As OleDbDataReader


                TR2 = cmdQuery2.ExecuteReader()


                For px = 0 To nn - 1
                    TR2.Read()


                    ComboBox4.Items.Add(TR2(0))


                Next
                TR2.Close()
            End If

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' If Pagamento has no rows, setting index 0 on an empty list throws, and the Catch
            ' block reports and logs it.
            ComboBox4.SelectedIndex = 0


        Catch ex As Exception
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Try
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Only digits, backspace (8) and comma (44) get through. No minus sign is allowed, so the
        ' quantity cannot be typed negative.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' An empty quantity stays empty, unlike TextBox12 and TextBox14, which fall back to "0,00".
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim teStRIGHE() As String
        Dim mmRIGHE As Integer
        teStRIGHE = Split(TextBox10.Text, ",")
        mmRIGHE = UBound(teStRIGHE)

        ' UBound above 1 means two or more commas. For example "1,2,3" splits into 3 parts (UBound
        ' 2) and is cleared, while "1,5" (UBound 1) is kept.
        If mmRIGHE > 1 Then
            Me.TextBox10.Text = ""
            MsgBox("Quantità NON corretta")

        End If
    End Sub
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' Empty or non-numeric text makes the conversions raise. Execution resumes with the
        ' variable left at 0, and the string checks in the If still decide.
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        ' Multiplying a string by 1 forces a numeric conversion with the current culture. For
        ' example TextBox12 "10,00" and TextBox10 "3" give varlordo 30.
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        ' Button5 is enabled only when all six fields are filled and TextBox14 does not exceed
        ' TextBox12 × TextBox10. For example 25 ≤ 30 passes and 35 fails. A negative product skips
        ' that bound entirely.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The same enable rule appears in the TextBox10, TextBox12, TextBox14, ComboBox2 and ComboBox3
    ''' handlers, so a change to it must be made in all of them.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' While the box is empty, a leading minus (45) is also accepted, so the amount can be
    ''' negative. Once any text exists, minus is rejected like any other non-digit.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If TextBox12.Text.Length = 0 Then
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 45 And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

                e.Handled = True
            End If
        Else
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

                e.Handled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Empty text falls back to "0,00". More than one comma resets it to "0,00" with a message, by
    ''' the same split test as TextBox10_Leave.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim teStRIGHE() As String
        Dim mmRIGHE As Integer
        teStRIGHE = Split(TextBox12.Text, ",")
        mmRIGHE = UBound(teStRIGHE)

        If mmRIGHE > 1 Then
            Me.TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub
    ''' <summary>
    ''' Clears the "0,00" placeholder on click so typing starts from nothing. This fires
    ''' TextChanged, which disables Button5 until a value is entered.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            Me.TextBox12.Text = ""
        End If

    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        If TextBox14.Text <> "" Then
            varnetto = CDbl(TextBox14.Text)
        End If
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 depends only on an amount in TextBox12 and a ComboBox3 choice other than
        ' "Esente".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Unlike TextBox12, no minus is accepted here, so this value cannot be typed negative.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then

            e.Handled = True
        End If

    End Sub
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim teStRIGHE() As String
        Dim mmRIGHE As Integer
        teStRIGHE = Split(TextBox14.Text, ",")
        mmRIGHE = UBound(teStRIGHE)

        If mmRIGHE > 1 Then
            Me.TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            Me.TextBox14.Text = ""
        End If

    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text * 1)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        Dim inRange As Boolean = False
        ' String-to-number comparisons convert the text. "50" gives True; "0,00" and "100,01" give
        ' False because the upper test is strictly below 100.01. Empty text raises, the assignment
        ' is skipped, and inRange stays False.
        inRange = (TextBox14.Text > 0 And TextBox14.Text < 100.01)
        If inRange Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        ' Without the *1 used in the TextChanged handlers, CDbl converts the text directly. An
        ' empty box still raises and leaves varnetto at 0.
        Dim varnetto As Double = CDbl(TextBox14.Text)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        ' Like the TextChanged handlers, this check compares TextBox14 with
        ' TextBox12 × TextBox10.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False

        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim varnetto As Double = CDbl(TextBox14.Text)
        Dim varlordo As Double = (TextBox12.Text * 1) * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (varnetto <= varlordo Or varlordo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' When ComboBox3 shows "0", nothing changes. Otherwise the four extra controls are hidden
        ' only when ARTIVA equals 0, and visibility is never restored here.
        If ComboBox3.Text = "0" Then
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The order matters: sistemadecimali reads the last row of DataGridView1 and the totals grids,
    ''' so it must run after inserisciriga and aggiornatotali have written them.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call numerofattura()
        If ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        Call inserisciriga()
        Call aggiornatotali()
        Call sistemadecimali()
        ' Button10 is hidden once a line has been added through this button.
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads comma-decimal strings to two decimals in cells 4, 5, 7 and 8 of the last DataGridView1
    ''' row, columns 0, 2 and 3 of rows 0–3 of DataGridView2, and cells 0–1 of row 0 of
    ''' DataGridView3. All those rows must exist, or indexing throws, because there is no error
    ''' handler here.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim dd
        dd = ""
        Dim teSTDECsCONTO As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' With exactly one comma, the digits after it decide the padding. "12,5" has the comma at
        ' Length-2 and gets "0" giving "12,50"; "12," gets "00"; "12,50" is unchanged. With no
        ' comma, "12" becomes "12,00". Two or more commas also fall to the Else branch and get
        ' ",00".
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = teSTDECsCONTO & dd
        ' The same padding test is repeated for each cell, with dd reset before each one.
        teSTDECsCONTO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        dd = ""
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        dd = ""
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        dd = ""
        If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
            If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                dd = "0"
            ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                dd = "00"
            Else
                dd = ""
            End If
        Else
            dd = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = teSTDECsCONTO & dd
        teSTDECsCONTO = ""
        Dim ir As Integer = 0
        Dim ic As Integer
        Do
            ' Column 1 is skipped in every one of the four rows. Only columns 0, 2 and 3 are
            ' padded.
            For ic = 0 To 3
                If ic = 1 Then
                Else
                    teSTDECsCONTO = DataGridView2.Rows(ir).Cells(ic).Value
                    dd = ""
                    If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
                        If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                            dd = "0"
                        ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                            dd = "00"
                        Else
                            dd = ""
                        End If
                    Else
                        dd = ",00"
                    End If
                    DataGridView2.Rows(ir).Cells(ic).Value = teSTDECsCONTO & dd
                End If
            Next
            ir = ir + 1
        Loop Until ir > 3


        teSTDECsCONTO = ""
        Dim ig As Integer = 0
        ' Pads the two cells of the single row in DataGridView3, stopping after index 1.
        Do
            teSTDECsCONTO = DataGridView3.Rows(0).Cells(ig).Value
            dd = ""
            If UBound(Split(teSTDECsCONTO, ",")) = 1 Then
                If teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 2 Then
                    dd = "0"
                ElseIf teSTDECsCONTO.LastIndexOf(",") = teSTDECsCONTO.Length - 1 Then
                    dd = "00"
                Else
                    dd = ""
                End If
            Else
                dd = ",00"
            End If
            DataGridView3.Rows(0).Cells(ig).Value = teSTDECsCONTO & dd
            ig = ig + 1

        Loop Until ig > 1
    End Sub

End Class
