' Handles the line-entry part of the InsDDT form. It fills the measure and payment dropdowns from
' the Misura and Pagamento tables, filters keystrokes in the quantity and price boxes, and reruns
' the same enable rules for the add-line buttons whenever a field changes. Button5 inserts a line
' into DataGridView1 and then adds that line's amounts to the per-rate totals in DataGridView2 and
' the overall totals in DataGridView3. Both fill methods share the form's objConnection: they open
' it only when closed and close it when done, also on error. Amounts use the comma as decimal
' separator, and "0,00" is the default for an empty price.
Imports System.Data.OleDb
Partial Public Class InsDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without a type, so it holds an Object and every comparison with it is late-bound;
    ''' ComboBox3's handler reads it to decide whether to hide the rate-related controls.
    ''' </summary>
    Dim ARTIVA

    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Refills ComboBox2 from the Nome column of Misura in two queries: a count first, then a read
    ''' of that many rows.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo UserError
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        sql = "SELECT count(*) FROM Misura "
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim oReader As OleDbDataReader
        oReader = cmd.ExecuteReader()
        oReader.Read()
        Dim i As Integer

        ' The count arrives as an Object and is converted to Integer by late binding; a count of 0
        ' skips the second query and leaves ComboBox2 empty.
        i = oReader(0)
        oReader.Close()
        If i > 0 Then
            sql = "SELECT Nome FROM Misura "
            Dim cmd2 As New OleDbCommand(sql, objConnection)
            Dim oReader2 As OleDbDataReader
            oReader2 = cmd2.ExecuteReader()
            Dim p As Integer

            ' Reads exactly i rows, one Read per item added.
            For p = 0 To i - 1
                oReader2.Read()
                Me.ComboBox2.Items.Add(oReader2(0))
            Next
            oReader2.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached on success too, by falling through, so Err.Number of 0 separates success from a real
' error; only a real error shows the message and writes the log.
UserError:
        If Err.Number = 0 Then
            'ok
        Else
            ' Closing here lets the next call find the connection closed and open it again.
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the program folder, creating the file if
            ' it is missing: unpadded day/month/year and hour:minute, the error number, the form
            ' name and the description.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as riempiMisura, filling ComboBox4 from Pagamento.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo UserError
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim sql As String
        sql = "SELECT count(*) FROM Pagamento "
        Dim cmd As New OleDbCommand(sql, objConnection)
        Dim oReader As OleDbDataReader
        oReader = cmd.ExecuteReader()
        oReader.Read()
        Dim i As Integer

        i = oReader(0)
        oReader.Close()
        If i > 0 Then
            sql = "SELECT Nome FROM Pagamento "
            Dim cmd2 As New OleDbCommand(sql, objConnection)
            Dim oReader2 As OleDbDataReader
            oReader2 = cmd2.ExecuteReader()
            Dim p As Integer

            For p = 0 To i - 1
                oReader2.Read()
                Me.ComboBox4.Items.Add(oReader2(0))
            Next
            oReader2.Close()
            ' Set only when at least one payment was loaded; Button5_Click enables Button6 only
            ' while ComboBox4's text is non-empty, so this fixed text already counts as filled
            ' there.
            ComboBox4.Text = "XXX"
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

UserError:
        If Err.Number = 0 Then
            'ok
        Else
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If


    End Sub

    ''' <summary>
    ''' Lets through digits, backspace (code 8) and the comma (code 44); any other key is marked
    ''' handled and never reaches the box.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""
        Dim arrValore() As String
        Dim intValUb As Integer
        ' UBound of the split equals the number of commas: "1,5" gives 1 and is kept, while
        ' "1,2,3" gives 2 and is cleared with a message.
        arrValore = Split(Me.TextBox10.Text, ",")
        intValUb = UBound(arrValore)
        If intValUb > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Button5 rule: enabled only when TextBox10, TextBox11, TextBox12, TextBox14, ComboBox2 and
    ''' ComboBox3 all have text and TextBox14 is not above TextBox12 × TextBox10. Example: "2,50" ×
    ''' "4" = 10, so TextBox14 "5" enables and "12" disables.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' An empty or non-numeric box makes the conversion fail; execution resumes with the
        ' variable still 0, and the empty-text checks then keep Button5 off.
        On Error Resume Next
        Dim dblPrezzoUnitarioIvato As Double
        Dim dblPrezzoTotaleIvato As Double
        dblPrezzoUnitarioIvato = TextBox14.Text * 1
        ' The string-to-Double conversion follows the current culture, so "2,50" is read as 2.5
        ' only where the comma is the decimal separator.
        dblPrezzoTotaleIvato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not dblPrezzoUnitarioIvato > dblPrezzoTotaleIvato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Reruns the Button5 rule when TextBox11 changes, so its result does not depend on which field
    ''' was filled last.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim dblPrezzoUnitarioIvato As Double
        Dim dblPrezzoTotaleIvato As Double
        dblPrezzoUnitarioIvato = TextBox14.Text * 1
        dblPrezzoTotaleIvato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not dblPrezzoUnitarioIvato > dblPrezzoTotaleIvato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same keystroke filter as TextBox10.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        ' "0,00" is non-empty, so a price left blank still passes the empty-text test of the
        ' Button5 rule.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"
        Dim arrValore() As String
        Dim intValUb As Integer
        arrValore = Split(Me.TextBox12.Text, ",")
        intValUb = UBound(arrValore)
        If intValUb > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clears the default on click so typed digits do not land beside "0,00".
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub

    ''' <summary>
    ''' Besides the Button5 rule, sets Button4, which needs a price in TextBox12.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim dblPrezzoUnitarioIvato As Double
        Dim dblPrezzoTotaleIvato As Double
        dblPrezzoUnitarioIvato = TextBox14.Text * 1
        If TextBox14.Text <> "" Then dblPrezzoUnitarioIvato = TextBox14.Text
        dblPrezzoTotaleIvato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not dblPrezzoUnitarioIvato > dblPrezzoTotaleIvato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 needs a price and a rate chosen in ComboBox3 other than "Esente".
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

    ''' <summary>
    ''' Same blank and comma checks as TextBox12_Leave.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        Dim arrValore() As String
        Dim intValUb As Integer
        arrValore = Split(Me.TextBox14.Text, ",")
        intValUb = UBound(arrValore)
        If intValUb > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub

    ''' <summary>
    ''' Besides the Button5 rule, enables Button9 from the value in TextBox14.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim dblPrezzoUnitarioIvato As Double
        Dim dblPrezzoTotaleIvato As Double
        dblPrezzoUnitarioIvato = TextBox14.Text * 1
        dblPrezzoTotaleIvato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not dblPrezzoUnitarioIvato > dblPrezzoTotaleIvato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' As in InsFattura: a discount above 0 and up to 100 enables "Sconto %" again, which its
        ' click leaves disabled.
        If dblPrezzoUnitarioIvato > 0 And dblPrezzoUnitarioIvato < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim dblPrezzoUnitarioIvato As Double
        Dim dblPrezzoTotaleIvato As Double
        ' Here TextBox14 is compared with TextBox12 times the quantity factor, as the text
        ' box handlers do. So the button state does not depend on which control changed last.
        dblPrezzoUnitarioIvato = TextBox14.Text * 1
        dblPrezzoTotaleIvato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not dblPrezzoUnitarioIvato > dblPrezzoTotaleIvato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reruns both the Button5 and the Button4 rules, since the chosen rate takes part in each.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim dblPrezzoUnitarioIvato As Double
        Dim dblPrezzoTotaleIvato As Double
        dblPrezzoUnitarioIvato = TextBox14.Text * 1
        dblPrezzoTotaleIvato = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And Not dblPrezzoUnitarioIvato > dblPrezzoTotaleIvato Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" leaves visibility as it is; any other rate with ARTIVA equal to 0 hides
        ' ComboBox6, TextBox13 and both labels, and nothing in this handler shows them again.
        If ComboBox3.Text = "Esente" Then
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

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Button6 follows Button3 and the payment choice in ComboBox4 at the time a line is added.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' inserisciriga must run first, because aggiornatotali reads the last row of DataGridView1
        ' as the new line, and only when it did add one.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
    End Sub

    ''' <summary>
    ''' Adds the newest line (or the line riga) into the DataGridView2 row for its VAT rate and into
    ''' the note total in DataGridView3. DataGridView2 needs at least four rows and DataGridView3 at
    ''' least one, otherwise the error is shown and logged.
    ''' </summary>
    Private Sub aggiornatotali(Optional riga As Integer = -1)
        ' The rate row is chosen from ComboBox3's current text, not from DataGridView1, so the
        ' combo must still show the rate of the line being totalled.
        On Error GoTo UserError
        ' The line added last, or the line given (Modifica Riga passes the changed one).
        If riga < 0 Then riga = DataGridView1.Rows.Count - 1
        Dim vatcosto As Integer
        Dim row As Integer = 0
        ' Maps the rate to a DataGridView2 row: "Esente" to 0, "4" to 1, "10" to 2, "20" to 3; any
        ' other text keeps the starting value 0 and so lands in the "Esente" row.
        Select Case ComboBox3.Text
            Case Is = "Esente"
                row = 0
                vatcosto = 0
            Case Is = "4"
                row = 1
                vatcosto = 4
            Case Is = "10"
                row = 2
                vatcosto = 10
            Case Is = "20"
                row = 3
                vatcosto = 20
        End Select
        DataGridView2.Rows(row).Cells(0).Value = (DataGridView2.Rows(row).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1
        ' Multiplying the cell value by 1 turns it into a number, so the late-bound + adds instead
        ' of joining text.
        DataGridView2.Rows(row).Cells(2).Value = DataGridView2.Rows(row).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
        DataGridView2.Rows(row).Cells(3).Value = (DataGridView2.Rows(row).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1
        ' The first row of DataGridView3 collects the same two amounts as DataGridView2, but
        ' across all rates together.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riga).Cells(8).Value * 1)
' As in riempiMisura, success falls through to here with Err.Number 0; this method uses no
' connection, so nothing is closed on error.
UserError:
        If Err.Number = 0 Then
            'ok
        Else
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitori del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
End Class
