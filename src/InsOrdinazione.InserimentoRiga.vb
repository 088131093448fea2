' Handles adding one line to DataGridView1: it fills ComboBox2 and ComboBox4 from the Misura and
' Pagamento tables, limits the quantity (TextBox10), amount (TextBox12) and discount (TextBox14)
' boxes to digits, backspace and comma, and re-evaluates after each change whether Button5 may be
' enabled. The same enable test is repeated in every text and selection handler so the button
' reflects all fields whichever one changed last. Clicking Button5 runs numerofattura,
' inserisciriga, aggiornatotali and sistemadecimali in that order. Both list-fill methods share
' the form's objConnection, opening it only if closed and closing it when done.
Imports System.IO

Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button6 is switched on only when DataGridView1 already has lines and a ComboBox4 entry
    ''' (filled from the Pagamento table) is chosen, or right after Button5 adds a line while
    ''' Button3 is enabled.
    ''' </summary>
    Friend WithEvents Button6 As System.Windows.Forms.Button
    ''' <summary>
    ''' Button5 adds the line; the handlers below enable it only when every required field is filled
    ''' and the discount does not exceed amount times quantity.
    ''' </summary>
    Friend WithEvents Button5 As System.Windows.Forms.Button
    ''' <summary>
    ''' In the enable tests TextBox11 only has to be non-empty; its value is never converted.
    ''' </summary>
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Marking every key as handled keeps typed characters out, so ComboBox3 changes only by
    ''' picking a list item, which matters for the literal "Esente" test below.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same as ComboBox3: ComboBox2 can only be changed by choosing one of the Misura names loaded
    ''' by riempiMisura.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub
    ''' <summary>
    ''' Any selection in ComboBox1 enables Button3, and that enabled state is what Button5_Click
    ''' later checks before turning on Button6.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        ' Example: with an empty grid Button6 stays off even after a selection; with one line and
        ' a ComboBox4 choice it turns on.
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
    ''' Reloads ComboBox2 with the Nome column of Misura: it counts the rows first, then reads
    ''' exactly that many names.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo Errore_riempimisura
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The count decides how many Read calls the loop makes and skips the second query entirely
        ' when the table is empty.
        Dim strselect As String = "SELECT count(*) FROM Misura "
        Dim cmdselect As New OleDb.OleDbCommand(strselect, objConnection)
        Dim myReader As OleDb.OleDbDataReader
        myReader = cmdselect.ExecuteReader()
        myReader.Read()
        Dim Rec As Integer
        Rec = myReader(0)
        ' The first reader is closed before the second command runs, because an OleDb connection
        ' serves one open reader at a time.
        myReader.Close()
        If Rec > 0 Then
            strselect = "SELECT Nome FROM Misura "
            Dim cmdselect2 As New OleDb.OleDbCommand(strselect, objConnection)
            Dim myReader2 As OleDb.OleDbDataReader
            myReader2 = cmdselect2.ExecuteReader()
            For i As Integer = 0 To Rec - 1
                myReader2.Read()
                ComboBox2.Items.Add(myReader2(0))
            Next i
            myReader2.Close()
        End If
        ' Closing here returns the connection to the closed state that riempiPagamento and other
        ' callers test for before opening.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The label is also reached on the normal path; Err.Number is 0 then, so nothing is shown or
' logged.
Errore_riempimisura:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line uses unpadded day/month/year and hour:minute, e.g. minute 7 is written
            ' as "7", followed by the error number, Err.Erl, form name and description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from the Nome column of
    ''' Pagamento.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo Errore_Pagamento
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim strselect As String = "SELECT count(*) FROM Pagamento "
        Dim cmdselect As New OleDb.OleDbCommand(strselect, objConnection)
        Dim myReader As OleDb.OleDbDataReader
        myReader = cmdselect.ExecuteReader()
        myReader.Read()
        Dim Rec As Integer
        Rec = myReader(0)
        myReader.Close()
        If Rec > 0 Then
            strselect = "SELECT Nome FROM Pagamento "
            Dim cmdselect2 As New OleDb.OleDbCommand(strselect, objConnection)
            Dim myReader2 As OleDb.OleDbDataReader
            myReader2 = cmdselect2.ExecuteReader()
            For i As Integer = 0 To Rec - 1
                myReader2.Read()
                ComboBox4.Items.Add(myReader2(0))
            Next i
            myReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore_Pagamento:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & CStr(Err.Number) & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' IsNumeric accepts digits; code 8 is backspace and 44 is the comma, so the comma is the
        ' only decimal separator that can be typed.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        ' Split on commas: "1,5" gives two parts (UBound 1) and is kept, while "1,5,2" gives
        ' UBound 2 and the box is cleared with a message.
        Dim arr As Array = Split(TextBox10.Text, ",")
        Dim size As Integer = UBound(arr)
        If size > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        ' Multiplying the text by 1.0 forces VB's string-to-Double conversion under the current
        ' culture; On Error Resume Next lets the handler carry on when a box is empty or not
        ' numeric.
        Dim sommasconto As Double = TextBox14.Text * 1.0
        Dim totalenetto As Double = TextBox12.Text * 1.0 * TextBox10.Text
        ' Example: amount "10,5" and quantity "2" give 21; a discount of "5" passes (5 <= 21)
        ' while "25" keeps Button5 off.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sommasconto <= totalenetto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' TextBox11 runs the same test so the button also follows edits to that box.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim sommasconto As Double = TextBox14.Text * 1.0
        Dim totalenetto As Double = TextBox12.Text * 1.0 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sommasconto <= totalenetto Then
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
    ''' Leaving the amount empty restores "0,00"; text with more than one comma is reset to "0,00"
    ''' with a message.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim arr As Array = Split(TextBox12.Text, ",")
        Dim size As Integer = UBound(arr)
        If size > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' A click on the untouched "0,00" clears it so the user types a fresh amount instead of
    ''' editing the default.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim sconto As Double = TextBox14.Text * 1.0
        If TextBox14.Text <> "" Then
            sconto = CDbl(TextBox14.Text)
        End If
        Dim totalenetto As Double = TextBox12.Text * 1.0 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sconto <= totalenetto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 depends only on a non-empty amount and a ComboBox3 choice other than the literal
        ' "Esente".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same rules as TextBox12_Leave, applied to the discount box.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim arr As Array = Split(TextBox14.Text, ",")
        Dim size As Integer = UBound(arr)
        If size > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    ''' <summary>
    ''' Clears the "0,00" default on click, as for TextBox12.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim sommasconto As Double = TextBox14.Text * 1.0
        Dim totalenetto As Double = TextBox12.Text * 1.0 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sommasconto <= totalenetto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' Button9 is on only for a discount above 0 and below 100.01, e.g. 15 enables it, while 0
        ' or 150 disables it.
        If sommasconto > 0 And sommasconto < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        ' CDbl of an empty box raises; Resume Next lets the handler continue to the enable test.
        Dim sommasconto As Double = CDbl(TextBox14.Text)
        Dim totalenetto As Double = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        ' Here the discount is compared with price times quantity, as in the text handlers.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sommasconto <= totalenetto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' ComboBox3 appears in both the Button5 and the Button4 conditions, so both are recomputed
    ''' here.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim sommasconto As Double = CDbl(TextBox14.Text)
        Dim totalenetto As Double = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sommasconto <= totalenetto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Order matters: the line must be inserted before sistemadecimali, which formats whatever is
    ''' now the last row of DataGridView1.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        numerofattura()
        ' Button3 is enabled by a ComboBox1 selection, so Button6 turns on here only when that
        ' selection exists and a ComboBox4 entry is chosen.
        If Button3.Enabled And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        inserisciriga()
        aggiornatotali()
        sistemadecimali()
        ' Button10 is hidden once any line has been added through this button.
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads decimal text to two digits after a comma: "12,5" becomes "12,50", "12," becomes "12,00"
    ''' and "12" becomes "12,00"; a value that already has two decimals, such as "3,45", is left
    ''' unchanged.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim aggiunta As Object = ""
        ' Only the last row is touched, so this must run right after a row is appended; cells 4,
        ' 5, 7 and 8 each get the same treatment.
        Dim variabile As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim arr As Array = Split(variabile, ",")
        Dim size As Integer = UBound(arr)
        ' UBound 1 means exactly one comma; the comma's position then shows whether one or two
        ' digits are missing after it.
        If size = 1 Then
            ' For "12,5" the comma sits at index 2 and the length is 4, so 2 = 4 - 2 and one zero
            ' is appended.
            If variabile.LastIndexOf(",") = variabile.Length - 2 Then
                aggiunta = "0"
            ElseIf variabile.LastIndexOf(",") = variabile.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            ' With no comma (UBound 0), ",00" is appended, so "7" becomes "7,00".
            aggiunta = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = variabile & aggiunta
        variabile = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        aggiunta = ""
        Dim arr1 As Array = Split(variabile, ",")
        Dim size1 As Integer = UBound(arr1)
        If size1 = 1 Then
            If variabile.LastIndexOf(",") = variabile.Length - 2 Then
                aggiunta = "0"
            ElseIf variabile.LastIndexOf(",") = variabile.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = variabile & aggiunta
        variabile = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        aggiunta = ""
        Dim arr2 As Array = Split(variabile, ",")
        Dim size2 As Integer = UBound(arr2)
        If size2 = 1 Then
            If variabile.LastIndexOf(",") = variabile.Length - 2 Then
                aggiunta = "0"
            ElseIf variabile.LastIndexOf(",") = variabile.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = variabile & aggiunta
        variabile = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        aggiunta = ""
        Dim arr3 As Array = Split(variabile, ",")
        Dim size3 As Integer = UBound(arr3)
        If size3 = 1 Then
            If variabile.LastIndexOf(",") = variabile.Length - 2 Then
                aggiunta = "0"
            ElseIf variabile.LastIndexOf(",") = variabile.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = variabile & aggiunta
        Dim variabile1 As String = ""
        ' Rows 0 to 3 of DataGridView2 are formatted, so that grid needs at least four rows or
        ' indexing fails; column 1 is skipped by the jj <> 1 test.
        For ii As Integer = 0 To 3
            For jj As Integer = 0 To 3
                If jj <> 1 Then
                    variabile1 = DataGridView2.Rows(ii).Cells(jj).Value
                    aggiunta = ""
                    Dim arra As Array = Split(variabile1, ",")
                    Dim sizea As Integer = UBound(arra)
                    If sizea = 1 Then
                        If variabile1.LastIndexOf(",") = variabile1.Length - 2 Then
                            aggiunta = "0"
                        ElseIf variabile1.LastIndexOf(",") = variabile1.Length - 1 Then
                            aggiunta = "00"
                        Else
                            aggiunta = ""
                        End If
                    Else
                        aggiunta = ",00"
                    End If
                    DataGridView2.Rows(ii).Cells(jj).Value = variabile1 & aggiunta
                End If
            Next
        Next
        variabile1 = ""
        ' Only row 0 of DataGridView3 is formatted, in its first two cells.
        For j1 As Integer = 0 To 1
            variabile1 = DataGridView3.Rows(0).Cells(j1).Value
            aggiunta = ""
            Dim arra1 As Array = Split(variabile1, ",")
            Dim sizea1 As Integer = UBound(arra1)
            If sizea1 = 1 Then
                If variabile1.LastIndexOf(",") = variabile1.Length - 2 Then
                    aggiunta = "0"
                ElseIf variabile1.LastIndexOf(",") = variabile1.Length - 1 Then
                    aggiunta = "00"
                Else
                    aggiunta = ""
                End If
            Else
                aggiunta = ",00"
            End If
            DataGridView3.Rows(0).Cells(j1).Value = variabile1 & aggiunta
        Next
    End Sub

End Class
