' Handles the fields used to enter a single line on this form. riempiMisura fills ComboBox2 from
' the Misura table and riempiPagamento fills ComboBox4 from the Pagamento table; both use the
' shared objConnection, opening it only when it is closed and closing it before they return. Key
' filters and Leave handlers keep the numeric text boxes to digits and at most one decimal comma.
' Every TextChanged or selection handler re-checks whether Button5 may be enabled. Button5_Click
' adds the row through inserisciriga, refreshes totals only if a row was really added, and then
' calls sistemadecimali to pad the new values to two decimals.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button4 is enabled by the TextBox12 and ComboBox3 handlers, ComboBox2 is filled by
    ''' riempiMisura, and DataGridView2 and DataGridView3 are padded by sistemadecimali.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' ComboBox6, TextBox13, Label17 and Label18 are shown and hidden together by
    ''' ComboBox3_SelectedIndexChanged.
    ''' </summary>
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Swallows every typed character, so ComboBox3 can only take a value picked from its list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Carries no Handles clause, so it swallows ComboBox2 keystrokes only once attached with
    ''' AddHandler.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        'aggiungi cliente
        zModCliente.Show()
    End Sub

    ''' <summary>
    ''' Button6 is enabled only when the grid already has at least one row and a payment choice is
    ''' present in ComboBox4. Plain And evaluates both sides.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        riempidaticlienti()

        If (DataGridView1.RowCount > 0) And (ComboBox4.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub

    ''' <summary>
    ''' Runs a count query first and then reads exactly that many Nome rows into ComboBox2, so the
    ''' loop does not test Read's return value.
    ''' </summary>
    Private Sub riempiMisura()
        ' Any failure jumps to gestioneErrore, which closes the connection, shows a message and
        ' appends a line to Error.log.
        On Error GoTo gestioneErrore

        ' Clearing first means repeated calls do not duplicate entries.
        ComboBox2.Items.Clear()
        ' Opens the shared connection only when it is closed; it is closed again before the method
        ' exits on both the normal path and the error path.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQLquery As String
        Dim objComando As MySqlCommand
        Dim result As MySqlDataReader
        Dim count As Integer
        SQLquery = "SELECT count(*) FROM Misura "
        objComando = New MySqlCommand(SQLquery, objConnection)
        result = objComando.ExecuteReader
        result.Read()
        count = result.Item(0)
        ' The count reader must be closed before the second command runs, because a
        ' MySqlConnection allows only one open reader at a time.
        result.Close()

        ' With an empty table the second query is skipped and ComboBox2 stays empty.
        If count > 0 Then
            SQLquery = "SELECT Nome FROM Misura "
            Dim comando As New MySqlCommand(SQLquery, objConnection)
            Dim dr As MySqlDataReader
            dr = comando.ExecuteReader
            For a = 0 To count - 1
                dr.Read()
                ComboBox2.Items.Add(dr.Item(0))
            Next
            dr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Stops the success path from falling through into the error handler.
Exit Sub
gestioneErrore:
        ' Closes the connection first so the error path does not leave it open for other methods.
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        'Cattura le condizioni di errore
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileTXT As String = Application.StartupPath & "\Error.log"
            ' The timestamp parts are not zero padded, so 9:05 is written as "Ora:9:5". Each call
            ' appends one line, and File.AppendAllText creates the file if it is missing.
            Dim testo() As String = {"" & DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf}
            File.AppendAllText(fileTXT, testo(0))
        Else
            'Nessun errore
        End If
    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from Pagamento. The choice
    ''' made in ComboBox4 later gates Button6.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo gestioneErrore

        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQLquery As String
        Dim objComando As MySqlCommand
        Dim result As MySqlDataReader
        Dim count As Integer
        SQLquery = "SELECT count(*) FROM Pagamento "
        objComando = New MySqlCommand(SQLquery, objConnection)
        result = objComando.ExecuteReader
        result.Read()
        count = result.Item(0)
        result.Close()

        If count > 0 Then
            SQLquery = "SELECT Nome FROM Pagamento "
            Dim comando As New MySqlCommand(SQLquery, objConnection)
            Dim dr As MySqlDataReader
            dr = comando.ExecuteReader
            For a = 0 To count - 1
                dr.Read()
                ComboBox4.Items.Add(dr.Item(0))
            Next
            dr.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Exit Sub
gestioneErrore:
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        'Cattura le condizioni di errore
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fileTXT As String = Application.StartupPath & "\Error.log"
            Dim testo() As String = {"" & DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf}
            File.AppendAllText(fileTXT, testo(0))
        Else
            'Nessun errore
        End If
    End Sub

    ''' <summary>
    ''' Accepts digits, backspace (8) and comma (44) only. The comma is the decimal separator used
    ''' throughout this form.
    ''' </summary>
    Private Sub TextBox10_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rejects text with more than one comma. For example, "1,2,3" splits into three parts, UBound
    ''' is 2, and the box is cleared.
    ''' </summary>
    Private Sub TextBox10_Leave(sender As Object, e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim usc As Integer
        Dim arrCm() As String
        arrCm = (Split(TextBox10.Text, ","))
        usc = UBound(arrCm) ' From is zero based
        If usc > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' With Resume Next, a failed conversion (for example empty text) leaves the Double at 0 and
    ''' execution continues. Conversions follow the current culture, so "10,50" reads as 10.5 only
    ''' where the comma is the decimal separator.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next

        Dim Tot2 As Double = (TextBox14.Text) * 1
        ' Tot4 is TextBox12 times TextBox10. For example, "10,50" and "2" give 21.
        Dim Tot4 As Double = ((TextBox12.Text) * 1) * (TextBox10.Text)


        ' All six fields must be filled. Then Button5 is enabled when TextBox14 does not exceed
        ' Tot4, or when Tot4 is negative. With Tot4 = 21, a TextBox14 of 5 enables it and 25
        ' disables it.
        If (TextBox10.Text <> "") And (TextBox11.Text <> "") And (TextBox12.Text <> "") And (TextBox14.Text <> "") And (ComboBox2.Text <> "") And (ComboBox3.Text <> "") Then
            If Not (Tot2 > Tot4) Or Tot4 < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' TextBox11 only has to be non-empty; its value takes no part in the comparison.
    ''' </summary>
    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next

        Dim Tot2 As Double = (TextBox14.Text) * 1
        Dim Tot4 As Double = ((TextBox12.Text) * 1) * (TextBox10.Text)

        If (TextBox10.Text <> "") And (TextBox11.Text <> "") And (TextBox12.Text <> "") And (TextBox14.Text <> "") And (ComboBox2.Text <> "") And (ComboBox3.Text <> "") Then
            If Not (Tot2 > Tot4) Or Tot4 < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' A minus sign (45) is accepted only while the box is empty, so a negative value can only be
    ''' started from a blank field. Digits, backspace and comma are always allowed.
    ''' </summary>
    Private Sub TextBox12_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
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
    ''' An empty field falls back to "0,00", and a value with two or more commas is reset to it.
    ''' </summary>
    Private Sub TextBox12_Leave(sender As Object, e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim usc As Integer
        Dim arrCm() As String
        arrCm = (Split(TextBox12.Text, ","))
        usc = UBound(arrCm) ' From is zero based
        If usc > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Clears the "0,00" default on click so typing does not append to it.
    ''' </summary>
    Private Sub TextBox12_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next

        Dim Tot2 As Double = (TextBox14.Text) * 1
        If TextBox14.Text <> "" Then
            Tot2 = (TextBox14.Text)
        End If
        Dim Tot4 As Double = ((TextBox12.Text) * 1) * (TextBox10.Text)

        If (TextBox10.Text <> "") And (TextBox11.Text <> "") And (TextBox12.Text <> "") And (TextBox14.Text <> "") And (ComboBox2.Text <> "") And (ComboBox3.Text <> "") Then
            If Not (Tot2 > Tot4) Or Tot4 < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If

        ' Button4 is enabled when TextBox12 has text and ComboBox3 holds any choice other than
        ' "Esente".
        If (TextBox12.Text <> "") And (ComboBox3.Text <> "") And (ComboBox3.Text <> "Esente") Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' TextBox14 accepts no minus sign, unlike TextBox12.
    ''' </summary>
    Private Sub TextBox14_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same one-comma rule as TextBox12, with "0,00" as the fallback.
    ''' </summary>
    Private Sub TextBox14_Leave(sender As Object, e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim usc As Integer
        Dim arrCm() As String
        arrCm = (Split(TextBox14.Text, ","))
        usc = UBound(arrCm) ' From is zero based
        If usc > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Removes the default text on click, as TextBox12 does.
    ''' </summary>
    Private Sub TextBox14_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next

        Dim Tot2 As Double = (TextBox14.Text) * 1
        Dim Tot4 As Double = ((TextBox12.Text) * 1) * (TextBox10.Text)

        If (TextBox10.Text <> "") And (TextBox11.Text <> "") And (TextBox12.Text <> "") And (TextBox14.Text <> "") And (ComboBox2.Text <> "") And (ComboBox3.Text <> "") Then
            If Not (Tot2 > Tot4) Or Tot4 < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Compares TextBox14 with TextBox12 alone, with no multiplication by TextBox10 and no negative
    ''' exception. It carries no Handles clause here.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        On Error Resume Next

        Dim Tot2 As Double = TextBox14.Text
        Dim Tot4 As Double = TextBox12.Text

        If (TextBox10.Text <> "") And (TextBox11.Text <> "") And (TextBox12.Text <> "") And (TextBox14.Text <> "") And (ComboBox2.Text <> "") And (ComboBox3.Text <> "") Then
            If Tot2 > Tot4 Then
                Button5.Enabled = False
            Else
                Button5.Enabled = True
            End If
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Re-runs the Button5 rule, then toggles the four extra controls and Button4 from the
    ''' ComboBox3 choice.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next

        Dim Tot2 As Double = TextBox14.Text
        Dim Tot4 As Double = TextBox12.Text * 1 * TextBox10.Text

        If (TextBox10.Text <> "") And (TextBox11.Text <> "") And (TextBox12.Text <> "") And (TextBox14.Text <> "") And (ComboBox2.Text <> "") And (ComboBox3.Text <> "") Then
            If Not (Tot2 > Tot4) Or Tot4 < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If


        ' A choice of "0" shows the four extra controls. They are hidden only when ARTIVA is 0;
        ' otherwise their visibility is left as it was.
        If ComboBox3.Text = "0" Then
            ComboBox6.Visible = True
            TextBox13.Visible = True
            Label17.Visible = True
            Label18.Visible = True
        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If


        If (TextBox12.Text <> "") And (ComboBox3.Text <> "") And (ComboBox3.Text <> "Esente") Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' And binds tighter than Or, so the second group reads TextBox20 filled, or both TextBox21 and
    ''' TextBox19 filled.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        If (Button3.Enabled = True And ComboBox4.Text <> "") Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The row count is taken before insertion so aggiornatotali runs only when inserisciriga
        ' actually added a row.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()

        ' Runs whether or not a row was added, so it pads the last existing row of DataGridView1
        ' in either case.
        sistemadecimali()
        Button2.Visible = False

    End Sub

    ''' <summary>
    ''' Pads comma-decimal text to two decimals. "12,5" has its comma at Length-2 and gets "0",
    ''' giving "12,50". "12," gets "00". "12" has no comma and gets ",00". "12,345" is left
    ''' unchanged.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim aggdecimali
        aggdecimali = ""
        ' Works on the last row of DataGridView1, so at least one row must exist. Columns 4, 5, 7
        ' and 8 are padded with the same rule.
        Dim temp As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim usc As Integer
        Dim arrCm() As String
        arrCm = (Split(temp, ","))
        usc = UBound(arrCm) ' From is zero based
        ' One comma yields two Split parts, so UBound is 1. Any other count takes the Else branch
        ' and appends ",00".
        If usc = 1 Then

            If temp.LastIndexOf(",") = temp.Length - 2 Then
                aggdecimali = "0"
            ElseIf temp.LastIndexOf(",") = temp.Length - 1 Then
                aggdecimali = "00"
            Else
                aggdecimali = ""
            End If

        Else
            aggdecimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = temp & aggdecimali

        temp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        aggdecimali = ""
        arrCm = (Split(temp, ","))
        usc = UBound(arrCm) ' From is zero based
        If usc = 1 Then

            If temp.LastIndexOf(",") = temp.Length - 2 Then
                aggdecimali = "0"
            ElseIf temp.LastIndexOf(",") = temp.Length - 1 Then
                aggdecimali = "00"
            Else
                aggdecimali = ""
            End If

        Else
            aggdecimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = temp & aggdecimali

        temp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        aggdecimali = ""
        arrCm = (Split(temp, ","))
        usc = UBound(arrCm) ' From is zero based
        If usc = 1 Then

            If temp.LastIndexOf(",") = temp.Length - 2 Then
                aggdecimali = "0"
            ElseIf temp.LastIndexOf(",") = temp.Length - 1 Then
                aggdecimali = "00"
            Else
                aggdecimali = ""
            End If

        Else
            aggdecimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = temp & aggdecimali

        temp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        aggdecimali = ""
        arrCm = (Split(temp, ","))
        usc = UBound(arrCm) ' From is zero based
        If usc = 1 Then

            If temp.LastIndexOf(",") = temp.Length - 2 Then
                aggdecimali = "0"
            ElseIf temp.LastIndexOf(",") = temp.Length - 1 Then
                aggdecimali = "00"
            Else
                aggdecimali = ""
            End If

        Else
            aggdecimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = temp & aggdecimali

        ' Walks rows 0 to 3 and columns 0, 2 and 3 of DataGridView2, skipping column 1, so that
        ' grid must have at least four rows and four columns.
        Dim temp1 = ""
        Dim temp2 = ""
        For r = 0 To 3
            For c = 0 To 3
                If c <> 1 Then
                    temp1 = DataGridView2.Rows(r).Cells(c).Value
                    aggdecimali = ""
                    arrCm = (Split(temp1, ","))
                    usc = UBound(arrCm) ' From is zero based
                    If usc = 1 Then

                        If temp1.LastIndexOf(",") = temp1.Length - 2 Then
                            aggdecimali = "0"
                        ElseIf temp1.LastIndexOf(",") = temp1.Length - 1 Then
                            aggdecimali = "00"
                        Else
                            aggdecimali = ""
                        End If

                    Else
                        aggdecimali = ",00"
                    End If
                    DataGridView2.Rows(r).Cells(c).Value = temp1 & aggdecimali
                End If
            Next
        Next

        temp2 = ""
        ' Pads the first two cells of DataGridView3's first row using the same rule.
        For r2 = 0 To 1
            temp2 = DataGridView3.Rows(0).Cells(r2).Value
            aggdecimali = ""
            arrCm = (Split(temp2, ","))
            usc = UBound(arrCm) ' From is zero based
            If usc = 1 Then

                If temp2.LastIndexOf(",") = temp2.Length - 2 Then
                    aggdecimali = "0"
                ElseIf temp2.LastIndexOf(",") = temp2.Length - 1 Then
                    aggdecimali = "00"
                Else
                    aggdecimali = ""
                End If

            Else
                aggdecimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(r2).Value = temp2 & aggdecimali
        Next
    End Sub

End Class
