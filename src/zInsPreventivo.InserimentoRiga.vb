' Handles line entry on this form. riempiMisura and riempiPagamento fill ComboBox2 and ComboBox4
' from the Misura and Pagamento tables over the shared objConnection. The key filters limit the
' amount boxes to digits, backspace and comma. Each TextChanged or SelectedIndexChanged handler on
' the line fields repeats one check: Button5 is enabled only while every field is filled and the
' discount is no larger than price times quantity, so the last field to change sets the button
' state. Button5_Click then runs inserisciriga, aggiornatotali and sistemadecimali in that order.
' sistemadecimali pads the amounts in the last row of DataGridView1 and in the totals grids to two
' digits after the comma.
Imports MySql.Data.MySqlClient
Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are declared WithEvents because a Handles clause below can only bind to a WithEvents
    ''' field.
    ''' </summary>
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Marking every key as handled stops typing, so ComboBox3.Text can only come from a list item;
    ''' the later comparisons with "Esente" and "0" rely on that.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' As with ComboBox3, typing is swallowed, so only the names loaded by riempiMisura can end up
    ''' in ComboBox2.Text.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Left empty, so unlike ComboBox2 and ComboBox3 this combo still accepts typed text.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Button3 stays enabled once any ComboBox1 selection is made, and Button5_Click later
        ' reads Button3.Enabled as the sign that such a selection exists.
        Button3.Enabled = True
        Call riempidaticlienti()
        ' Button6 needs both at least one row in DataGridView1 and a payment name in ComboBox4;
        ' VB's And evaluates both sides here.
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Only refreshes through riempidaticlienti; unlike a selection change, it leaves Button3
        ' and Button6 untouched.
        Call riempidaticlienti()
    End Sub

    Private Sub riempiMisura()
        ' Any runtime error below jumps to errorHandler, which shows a message and appends a line
        ' to the log instead of letting the exception reach the caller.
        On Error GoTo errorHandler
        Dim objDataReader As MySqlDataReader
        ' Items are cleared first, so calling this again reloads the list without duplicate names.
        ComboBox2.Items.Clear()
        ' The connection is opened only if it is closed, but it is closed at the end either way,
        ' so a caller that had it open gets it back closed.
        If (objConnection.State = ConnectionState.Closed) Then

            objConnection.Open()
        End If
        Dim strSQL As String
        'prendo il numero dei record
        strSQL = "SELECT count(*) FROM Misura "
        Dim objCommand = New MySqlCommand(strSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()

        objDataReader.Read()
        Dim conta As Integer = CInt(objDataReader(0))

        ' A MySqlConnection serves one open reader at a time, so the count reader must be closed
        ' before the second ExecuteReader runs.
        objDataReader.Close()
        'se è maggiore di 0, estraggo i record esistenti
        If conta > 0 Then
            strSQL = "SELECT Nome FROM Misura "
            Dim objCommand2 = New MySqlCommand(strSQL, objConnection)
            Dim objDataReader2 As MySqlDataReader
            objDataReader2 = objCommand2.ExecuteReader()
            ' The loop reads exactly conta rows; with a count of 3, i runs 0 to 2 and adds three
            ' Nome values in the order the query returns them.
            For i = 0 To conta - 1
                objDataReader2.Read()
                ComboBox2.Items.Add(objDataReader2(0))

            Next
            objDataReader2.Close()
        End If

        If (objConnection.State = ConnectionState.Open) Then

            objConnection.Close()
        End If


        Exit Sub
errorHandler:
        If Err.Number <> 0 Then
            ' The message shows only the error number; the fuller details go to the log written
            ' next.
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sPathName As String = Application.StartupPath & "\Error.log"
            ' AppendAllText creates Error.log in the startup folder if it is absent. Day, month,
            ' hour and minute are not zero-padded, so 9:05 is written as "Ora:9:5".
            System.IO.File.AppendAllText(sPathName, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub riempiPagamento()
        ' Same count-then-read pattern as riempiMisura, here filling ComboBox4, whose text Button6
        ' requires.
        On Error GoTo errorHandler
        Dim objDataReader As MySqlDataReader
        ComboBox4.Items.Clear()
        If (objConnection.State = ConnectionState.Closed) Then

            objConnection.Open()
        End If
        Dim strSQL As String
        'prendo il numero dei record
        strSQL = "SELECT count(*) FROM Pagamento "
        Dim objCommand = New MySqlCommand(strSQL, objConnection)
        objDataReader = objCommand.ExecuteReader()

        objDataReader.Read()
        Dim conta As Integer = CInt(objDataReader(0))

        objDataReader.Close()
        'se è maggiore di 0, estraggo i record esistenti
        If conta > 0 Then
            strSQL = "SELECT Nome FROM Pagamento "
            Dim objCommand2 = New MySqlCommand(strSQL, objConnection)
            Dim objDataReader2 As MySqlDataReader
            objDataReader2 = objCommand2.ExecuteReader()
            For i = 0 To conta - 1
                objDataReader2.Read()
                ComboBox4.Items.Add(objDataReader2(0))

            Next
            objDataReader2.Close()
        End If

        If (objConnection.State = ConnectionState.Open) Then

            objConnection.Close()
        End If


        Exit Sub
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sPathName As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(sPathName, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Keeps digits, backspace (code 8) and comma (code 44) and swallows every other key, so a
        ' dot or minus sign cannot be typed.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        'controllo che non ci siano più di una virgola
        Dim stringa As String()
        Dim a As Integer
        ' Split on the comma: "1,5" gives two parts (UBound 1) and is kept, while "1,5,2" gives
        ' UBound 2 and the box is cleared with a warning.
        stringa = Split(TextBox10.Text, ",")
        a = UBound(stringa)
        If a > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' With Resume Next, a failed conversion (empty text or a lone comma) skips that assignment
        ' and leaves the variable at 0 instead of raising an error.
        On Error Resume Next
        Dim scontotot As Double
        Dim prezzotot As Double
        ' Multiplying by 1 forces the text to a Double using the current culture's decimal
        ' separator.
        scontotot = TextBox14.Text * 1
        prezzotot = TextBox12.Text * 1 * TextBox10.Text
        ' Example: price "10,50", quantity "2" and discount "5,00" read as 10.5, 2 and 5 under a
        ' comma-decimal culture; prezzotot is 21, and 5 <= 21 enables Button5 if the other fields
        ' are filled.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scontotot <= prezzotot Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' TextBox11 only takes part in the not-empty test; its text is never converted.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim scontotot As Double
        Dim prezzotot As Double
        scontotot = TextBox14.Text * 1
        prezzotot = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scontotot <= prezzotot Then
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

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            ' An emptied price becomes the "0,00" placeholder, which TextBox12_MouseClick clears
            ' again when the user clicks back in.
            TextBox12.Text = "0,00"
        End If
        'controllo che non ci siano più di una virgola
        Dim stringa As String()
        Dim a As Integer
        stringa = Split(TextBox12.Text, ",")
        a = UBound(stringa)
        ' More than one comma resets the price to the placeholder rather than to an empty box.
        If a > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Only the exact placeholder is cleared, so a real price such as "12,00" survives a click.
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim scontotot As Double
        Dim prezzotot As Double
        scontotot = TextBox14.Text * 1
        ' This repeats the conversion above with CDbl; for non-empty text both give the same
        ' value.
        If TextBox14.Text <> "" Then
            scontotot = CDbl(TextBox14.Text)
        End If
        prezzotot = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scontotot <= prezzotot Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 needs a price and a ComboBox3 choice other than "Esente"; the same test is
        ' repeated in ComboBox3_SelectedIndexChanged so either change updates it.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        ' Same digit, backspace and comma filter as the price and quantity boxes.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            ' As with the price box, leaving the discount empty restores "0,00", so the not-empty
            ' test in the Button5 check keeps passing.
            TextBox14.Text = "0,00"
        End If
        'controllo che non ci siano più di una virgola
        Dim stringa As String()
        Dim a As Integer
        stringa = Split(TextBox14.Text, ",")
        a = UBound(stringa)
        If a > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim scontotot As Double
        Dim prezzotot As Double
        ' If the text cannot be converted, scontotot stays 0, which both disables Button9 below
        ' and passes the discount-versus-total test.
        scontotot = CDbl(TextBox14.Text) * 1
        prezzotot = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scontotot <= prezzotot Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button9 is enabled for a discount above 0 and below 100.01: "100,00" enables it, while
        ' "0,00" and "150" disable it.
        If scontotot > 0 And scontotot < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim scontotot As Double
        Dim prezzotot As Double
        ' Here the discount is compared with price times quantity, as in the TextBox handlers.
        scontotot = TextBox14.Text
        ' Price times quantity: with price "4" and quantity "2,5", prezzotot is 10.
        prezzotot = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scontotot <= prezzotot Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim scontotot As Double
        Dim prezzotot As Double
        ' Assigning the text directly converts it to Double just as the "* 1" form does elsewhere.
        scontotot = TextBox14.Text
        prezzotot = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scontotot <= prezzotot Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' A rate of "0" shows ComboBox6, TextBox13 and their labels. They are hidden only when
        ' ARTIVA is 0; with a non-zero ARTIVA and another rate, their visibility stays as it was.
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

        ' Same Button4 rule as in TextBox12_TextChanged, re-run because the rate choice changed.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        ' Button6 is enabled only if Button3 was enabled by a ComboBox1 selection and a payment is
        ' chosen in ComboBox4.
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' sistemadecimali runs last because it reformats whatever the last DataGridView1 row and
        ' the totals grids hold after the two calls before it.
        Call inserisciriga()
        Call aggiornatotali()
        Call sistemadecimali()
        Button10.Visible = False
    End Sub

    ''' <summary>
    ''' Pads amount strings to two digits after the comma: "12,5" becomes "12,50", "12," becomes
    ''' "12,00", "12" becomes "12,00", and "12,34" is left as it is. An already padded value is
    ''' unchanged, so the totals can be reformatted on every insert.
    ''' </summary>
    Private Sub sistemadecimali()
        'sistemo le ultime righe
        Dim astuffo
        Dim astuffo2 As String
        Dim stringa As String()
        Dim a As Integer
        ' completo la stringa
        astuffo = ""
        ' Works on RowCount - 1, so DataGridView1 must have at least one row; on an empty grid the
        ' index is -1 and the indexer throws, and this method has no error handler.
        astuffo2 = DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value
        stringa = Split(astuffo2, ",")
        a = UBound(stringa)
        ' Exactly one comma means decimals exist: a comma at Length - 2 leaves one digit to pad
        ' with "0", and a comma at Length - 1 leaves none, so "00" is added.
        If a = 1 Then
            'prezzo
            If astuffo2.LastIndexOf(",") = (astuffo2.Length - 2) Then
                astuffo = "0"
            Else
                If astuffo2.LastIndexOf(",") = (astuffo2.Length - 1) Then
                    astuffo = "00"
                Else
                    astuffo = ""
                End If
            End If
        Else
            ' No comma means a whole number, so the full ",00" suffix is added.
            astuffo = ",00"
        End If
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(4).Value = astuffo2 & astuffo
        'sconto
        'prendo il valore, lo scappo dalla stringa e lo metto in memoria.
        astuffo2 = DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value
        astuffo = ""
        stringa = Split(astuffo2, ",")
        a = UBound(stringa)
        If a = 1 Then
            'sconto
            If astuffo2.LastIndexOf(",") = (astuffo2.Length - 2) Then
                astuffo = "0"
            Else
                If astuffo2.LastIndexOf(",") = (astuffo2.Length - 1) Then
                    astuffo = "00"
                Else
                    astuffo = ""
                End If
            End If
        Else
            astuffo = ",00"
        End If
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(5).Value = astuffo2 & astuffo
        'iva
        astuffo2 = DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value
        astuffo = ""
        stringa = Split(astuffo2, ",")
        a = UBound(stringa)
        If a = 1 Then
            If astuffo2.LastIndexOf(",") = (astuffo2.Length - 2) Then
                astuffo = "0"
            Else
                If astuffo2.LastIndexOf(",") = (astuffo2.Length - 1) Then
                    astuffo = "00"
                Else
                    astuffo = ""
                End If
            End If
        Else
            astuffo = ",00"
        End If
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(7).Value = astuffo2 & astuffo
        'prezzo
        'prendo il valore, lo scappo dalla stringa e lo metto in memoria.
        astuffo2 = DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value
        astuffo = ""
        stringa = Split(astuffo2, ",")
        a = UBound(stringa)
        If a = 1 Then
            'prezzo
            If astuffo2.LastIndexOf(",") = (astuffo2.Length - 2) Then
                astuffo = "0"
            Else
                If astuffo2.LastIndexOf(",") = (astuffo2.Length - 1) Then
                    astuffo = "00"
                Else
                    astuffo = ""
                End If
            End If
        Else
            astuffo = ",00"
        End If
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(8).Value = astuffo2 & astuffo
        'aggiorno i totali
        Dim astuffo3 As String = ""
        ' Pads DataGridView2 rows 0 to 3 in columns 0, 2 and 3, skipping column 1; the grid must
        ' have at least four rows or the index throws.
        For i = 0 To 3
            For k = 0 To 3
                If k <> 1 Then
                    astuffo2 = DataGridView2.Rows(i).Cells(k).Value
                    astuffo = ""
                    stringa = Split(astuffo2, ",")
                    a = UBound(stringa)
                    If a = 1 Then
                        If astuffo2.LastIndexOf(",") = (astuffo2.Length - 2) Then
                            astuffo = "0"
                        Else
                            If astuffo2.LastIndexOf(",") = (astuffo2.Length - 1) Then
                                astuffo = "00"
                            Else
                                astuffo = ""
                            End If
                        End If
                    Else
                        astuffo = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(k).Value = astuffo2 & astuffo
                End If
            Next
        Next
        astuffo2 = ""
        For k = 0 To 1
            ' Pads the two cells of the single row of DataGridView3 with the same rule.
            astuffo2 = DataGridView3.Rows(0).Cells(k).Value
            astuffo = ""
            stringa = Split(astuffo2, ",")
            a = UBound(stringa)
            If a = 1 Then
                If astuffo2.LastIndexOf(",") = (astuffo2.Length - 2) Then
                    astuffo = "0"
                Else
                    If astuffo2.LastIndexOf(",") = (astuffo2.Length - 1) Then
                        astuffo = "00"
                    Else
                        astuffo = ""
                    End If
                End If
            Else
                astuffo = ",00"
            End If
            DataGridView3.Rows(0).Cells(k).Value = astuffo2 & astuffo
        Next


    End Sub

End Class
