' Builds the lines of a quote on a Windows Forms form and keeps its totals per VAT rate. The unit
' and payment combo boxes are filled from MySQL tables through objConnection, which is opened when
' needed and closed at the end or in the error handler. Key filters and Leave checks keep the
' quantity, price and deduction boxes to digits with one decimal comma. The add button is enabled
' when every field is set and the deduction is no more than quantity times price. Clicking it
' appends a row with inserisciriga, and aggiornatotali then adds that last row to DataGridView2
' and DataGridView3, so the two calls must run in that order.
Imports MySql.Data.MySqlClient
Partial Public Class zDelPreventivo
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' The connection string is assembled from Principale's text boxes when the form instance is
    ''' created, so later edits to those boxes do not reach an instance that already exists.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' A second connection with the same settings, whose open or closed state is separate from
    ''' objConnection.
    ''' </summary>
    Private objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Private CLIENTE() As Integer
    ''' <summary>
    ''' Untyped, so it starts as Nothing, which compares equal to 0. inserisciriga sets it to 1 when
    ''' a line with VAT "0" is added, and from then on ComboBox3_SelectedIndexChanged stops hiding
    ''' the exemption controls.
    ''' </summary>
    Dim ARTIVA


    ''' <summary>
    ''' Discards typed characters so the VAT rate can only be picked from the list, not typed.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Opens the ModCliente form through its default instance.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Choosing a client enables Button3 and reloads the client data. Button6 is enabled when at
    ''' least one line exists and a payment is chosen, the same rule Button5_Click applies.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        Button3.Enabled = True
        Call riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged

        Call riempidaticlienti()

    End Sub




    ''' <summary>
    ''' Fills ComboBox2 in two queries: a count, then a loop that reads exactly that many names.
    ''' </summary>
    Private Sub riempiMisura()

        On Error GoTo MsgErr

        ComboBox2.Items.Clear()

        ' The connection is opened only when it is closed, and the step at the end closes it
        ' whatever state it was in before the call.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim StringaSql As String = ""
        Dim objSelectCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim righeletto As Integer

        StringaSql = "SELECT count(*) FROM Misura "

        objSelectCommand = New MySqlCommand(StringaSql, _
                                            objConnection)
        objDataReader = objSelectCommand.ExecuteReader()
        objDataReader.Read()
        righeletto = CInt(objDataReader.Item(0))
        objDataReader.Close()

        ' With a count of zero the second query is skipped and ComboBox2 stays empty after the
        ' Clear.
        If righeletto > 0 Then
            StringaSql = "SELECT Nome FROM Misura "

            Dim objSelectCommand2 As New MySqlCommand(StringaSql, objConnection)
            Dim objDataReader2 As MySqlDataReader
            Dim ii As Integer

            objDataReader2 = objSelectCommand2.ExecuteReader()

            For ii = 0 To righeletto - 1
                objDataReader2.Read()
                ComboBox2.Items.Add(objDataReader2.Item(0))
            Next

            objDataReader2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub


' Closes the count reader and the connection before reporting, so the next fill can open the
' connection again.
MsgErr:
        If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")

        ' Scrittura  Errore nel LOG

        Dim NomeLog As String = Application.StartupPath & "\Error.log"


        ' Builds one log line from parts: day/month/year, then " Ora:" with hour and minute
        ' without zero padding (hour 9 and minute 5 give "Ora:9:5"), then the error number, the
        ' form name and the error description, ending with a line break.
        Dim t(17) As String
        t(0) = Date.Now.Day.ToString
        t(1) = "/"
        t(2) = Date.Now.Month.ToString
        t(3) = "/"
        t(4) = Date.Now.Year.ToString
        t(5) = " Ora:"
        t(6) = Date.Now.Hour
        t(7) = ":"
        t(8) = Date.Now.Minute
        t(9) = " - Error Number: "
        t(10) = Err().Number
        t(11) = " Line:"
        t(12) = Err().Erl
        t(13) = " in Form "
        t(14) = Me.Name.ToString
        t(15) = " - Descrizione Tecnica: "
        t(16) = Err().Description
        t(17) = vbCrLf
        ' AppendAllText creates Error.log next to the executable if it does not exist yet.
        IO.File.AppendAllText(NomeLog, String.Concat(t))

        Exit Sub

    End Sub

    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4. The Button6 rule depends on
    ''' ComboBox4.Text being non-empty.
    ''' </summary>
    Private Sub riempiPagamento()

        On Error GoTo MsgErr

        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim StringaSql As String = ""
        Dim objSelectCommand As MySqlCommand
        Dim objDataReader As MySqlDataReader
        Dim righeletto As Integer

        StringaSql = "SELECT count(*) FROM Pagamento "

        objSelectCommand = New MySqlCommand(StringaSql, _
                                            objConnection)
        objDataReader = objSelectCommand.ExecuteReader()
        objDataReader.Read()
        righeletto = CInt(objDataReader.Item(0))
        objDataReader.Close()

        If righeletto > 0 Then
            StringaSql = "SELECT Nome FROM Pagamento "

            Dim objSelectCommand2 As New MySqlCommand(StringaSql, objConnection)
            Dim objDataReader2 As MySqlDataReader
            Dim ii As Integer

            objDataReader2 = objSelectCommand2.ExecuteReader()

            For ii = 0 To righeletto - 1
                objDataReader2.Read()
                ComboBox4.Items.Add(objDataReader2.Item(0))
            Next

            objDataReader2.Close()

        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub


MsgErr:
        If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")

        ' Scrittura  Errore nel LOG

        Dim NomeLog As String = Application.StartupPath & "\Error.log"


        Dim t(17) As String
        t(0) = Date.Now.Day.ToString
        t(1) = "/"
        t(2) = Date.Now.Month.ToString
        t(3) = "/"
        t(4) = Date.Now.Year.ToString
        t(5) = " Ora:"
        t(6) = Date.Now.Hour
        t(7) = ":"
        t(8) = Date.Now.Minute
        t(9) = " - Error Number: "
        t(10) = Err().Number
        t(11) = " Line:"
        t(12) = Err().Erl
        t(13) = " in Form "
        t(14) = Me.Name.ToString
        t(15) = " - Descrizione Tecnica: "
        t(16) = Err().Description
        t(17) = vbCrLf
        IO.File.AppendAllText(NomeLog, String.Concat(t))

        Exit Sub

    End Sub

    Private Sub TextBox10_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (8) and the comma (44), and discards every other key, so
        ' the comma is the only decimal separator that can be typed.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(sender As Object, e As EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then TextBox10.Text = ""

        ' Splitting on the comma gives UBound 1 for one comma, so a value like "1,2,3" (UBound 2)
        ' is cleared and the user is warned.
        Dim parti As String() = Split(TextBox10.Text, ",")
        Dim total As Integer = UBound(parti)
        If total > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")

        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next covers empty or partial text. A failed conversion leaves prezzo or
    ''' prezzo2 at 0 and the enable check still runs.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim prezzo As Double
        Dim prezzo2 As Double

        ' String-to-Double conversion follows the current culture. For example, quantity "2",
        ' price "10,50" and deduction "5" give prezzo 5 and prezzo2 21, so Button5 is enabled once
        ' the other fields are filled.
        prezzo = (TextBox14.Text) * 1.0
        prezzo2 = (TextBox12.Text) * 1.0 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim prezzo As Double
        Dim prezzo2 As Double

        prezzo = (TextBox14.Text) * 1.0
        prezzo2 = (TextBox12.Text) * 1.0 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(sender As Object, e As EventArgs) Handles TextBox12.Leave
        ' An empty price becomes "0,00", which TextBox12_MouseClick clears again on the next click
        ' so typing starts from an empty box.
        If TextBox12.Text = "" Then TextBox12.Text = "0,00"

        Dim parti As String() = Split(TextBox12.Text, ",")
        Dim total As Integer = UBound(parti)
        If total > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub

    Private Sub TextBox12_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""

    End Sub

    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim prezzo As Double = (TextBox14.Text) * 1.0
        Dim prezzo2 As Double

        ' Reassigns prezzo from the text when it is non-empty, giving the same value as the line
        ' above.
        If TextBox14.Text <> "" Then prezzo = TextBox14.Text
        prezzo2 = (TextBox12.Text) * 1.0 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(sender As Object, e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"

        Dim parti As String() = Split(TextBox14.Text, ",")
        Dim total As Integer = UBound(parti)
        If total > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")

        End If
    End Sub

    Private Sub TextBox14_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""

    End Sub

    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim prezzo As Double
        Dim prezzo2 As Double

        prezzo = (TextBox14.Text) * 1.0
        prezzo2 = (TextBox12.Text) * 1.0 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim prezzo As Double
        Dim prezzo2 As Double

        prezzo = (TextBox14.Text)
        prezzo2 = (TextBox12.Text) * 1.0 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim prezzo As Double
        Dim prezzo2 As Double

        prezzo = (TextBox14.Text)
        prezzo2 = (TextBox12.Text) * 1.0 * TextBox10.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzo <= prezzo2 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' "Esente" shows the exemption controls. Any other rate hides them only while ARTIVA is
        ' still 0 or Nothing, so after a VAT "0" line is added they stay as they are.
        If ComboBox3.Text = "Esente" Then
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
    End Sub

    ''' <summary>
    ''' Button6 is decided before the new row is added, and Button3.Enabled serves as the sign that
    ''' a client was selected.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click

        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' aggiornatotali reads the last row of DataGridView1, so it must run after inserisciriga
        ' has added and filled that row.
        Call inserisciriga()
        Call aggiornatotali()

    End Sub

    Private Sub aggiornatotali()
        Dim iva As Integer
        Dim rigaiva As Integer = 0
        ' Each rate is compared as text, through CStr, against ComboBox3.Text. "Esente" shares row
        ' 0 with FIVA1.
        Select Case ComboBox3.Text

            Case "Esente", CStr(FIVA1)
                rigaiva = 0
                iva = FIVA1
            Case CStr(FIVA2)
                rigaiva = 1
                iva = FIVA2
            Case CStr(FIVA3)
                rigaiva = 2
                iva = FIVA3
            Case CStr(FIVA4)
                rigaiva = 3
                iva = FIVA4

        End Select

        ' These are running totals per VAT rate in DataGridView2: row 0 is Esente or FIVA1, row 1
        ' FIVA2, row 2 FIVA3 and row 3 FIVA4 (the form's rates, as the load and the print use
        ' them), and any other rate text falls back to row 0. Column 0 sums
        ' quantity times price, column 2 sums column 7 of the lines, and column 3 sums the
        ' VAT-inclusive line totals. All four rows must already exist.
        DataGridView2.Rows(rigaiva).Cells(0).Value = (DataGridView2.Rows(rigaiva).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(rigaiva).Cells(2).Value = DataGridView2.Rows(rigaiva).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(rigaiva).Cells(3).Value = (DataGridView2.Rows(rigaiva).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        ' DataGridView3 row 0 holds the totals over all rates. Column 0 adds the line's cell 7 and
        ' column 1 adds its VAT-inclusive cell 8.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

    End Sub

    Private Sub inserisciriga()

        On Error GoTo MsgErr

        ' The row is added first, and every later step writes to the last row. If an error happens
        ' after this point, the row stays in the grid.
        DataGridView1.Rows.Add(1)

        Dim decimali

        ' A price with exactly one comma is kept as typed, and anything else gets ",00" appended,
        ' so "12" becomes "12,00" while "12,5" stays "12,5".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & decimali
        ' A VAT of "0" stores a numeric 0, sets ARTIVA to 1 and disables ComboBox6.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        ' The TextBox14 amount is converted to Double and back to text, with ",00" appended when
        ' the typed text had no comma, so "5" becomes "5,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = CDbl(1 * TextBox14.Text) & decimali
        ' Cell 5 is quantity times price, with Visual Basic converting the stored text cells. For
        ' example, "2" and "10,00" give 20.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value)

        ' The TextBox14 amount in cell 7 is subtracted from the line value, and VAT is added on
        ' what remains. For example, 20 minus 5 is 15, and at a rate of 22, cell 8 is 15 + 15 × 22
        ' / 100 = 18.3.
        Dim calcolainiva As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = calcolainiva + (calcolainiva * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))

        Exit Sub


MsgErr:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")

        ' Scrittura  Errore nel LOG

        Dim NomeLog As String = Application.StartupPath & "\Error.log"


        Dim t(17) As String
        t(0) = Date.Now.Day.ToString
        t(1) = "/"
        t(2) = Date.Now.Month.ToString
        t(3) = "/"
        t(4) = Date.Now.Year.ToString
        t(5) = " Ora:"
        t(6) = Date.Now.Hour
        t(7) = ":"
        t(8) = Date.Now.Minute
        t(9) = " - Error Number: "
        t(10) = Err().Number
        t(11) = " Line:"
        t(12) = Err().Erl
        t(13) = " in Form "
        t(14) = Me.Name.ToString
        t(15) = " - Descrizione Tecnica: "
        t(16) = Err().Description
        t(17) = vbCrLf
        IO.File.AppendAllText(NomeLog, String.Concat(t))

        Exit Sub
    End Sub

    ''' <summary>
    ''' Clearing these fields fires their TextChanged and SelectedIndexChanged handlers, which find
    ''' empty fields and disable Button5 until a new line is entered.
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
