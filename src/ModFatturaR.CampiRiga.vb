' Manages the line-entry part of the ModFatturaR invoice form: it fills the measure and payment
' combo boxes from the Misura and Pagamento tables and filters keystrokes in the quantity
' (TextBox10), price (TextBox12) and discount (TextBox14) boxes. It recomputes whether Button5 and
' Button4 may be enabled each time one of these inputs changes. Pressing Button5 adds a line
' through inserisciriga, refreshes totals only when a row was really added, and then calls
' sistemadecimali. sistemadecimali pads the comma-decimal strings in DataGridView1, DataGridView2
' and DataGridView3 to two decimals. The two loaders share objConnection: each opens it if closed
' and leaves it closed at the end.
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without a type, so it is a late-bound Object; here it is only read in
    ''' ComboBox3_SelectedIndexChanged, where a value of 0 hides the ComboBox6, TextBox13, Label17
    ''' and Label18 group.
    ''' </summary>
    Dim ARTIVA

    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Discarding every typed character makes ComboBox3 pick-only, so its text changes only through
    ''' list selection, which is what SelectedIndexChanged rechecks.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same pick-only effect for ComboBox2: every keystroke is marked handled.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub 'ComboBox2_KeyPress

    ''' <summary>
    ''' Same pick-only effect for ComboBox1.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub 'ComboBox1_KeyPress

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Show opens ModCliente through its default instance without blocking, so this form stays
        ' usable while it is open.
        ModCliente.Show()

    End Sub 'Button3_Click


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' After refreshing the customer data, Button6 needs at least one invoice row and a payment
        ' chosen in ComboBox4, the list that riempiPagamento fills.
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub 'ComboBox1_SelectedIndexChanged


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        riempidaticlienti()
    End Sub 'CheckBox1_CheckedChanged



    ''' <summary>
    ''' Reloads ComboBox2 with every Nome from Misura in two passes, first counting the rows and
    ''' then reading exactly that many.
    ''' </summary>
    Private Sub riempiMisura()
        ' Any runtime error jumps to fine; a successful run also falls through to fine with
        ' Err.Number at 0, so the error block is skipped.
        On Error GoTo fine
        ComboBox2.Items.Clear()

        ' The connection is opened only when closed, but it is closed at the end whenever it is
        ' open, so a connection that was already open before the call ends up closed as well.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Readerina As OleDb.OleDbDataReader = Nothing
        ' The count fixes how many Read calls the loop makes, so the loop does not test Read's
        ' return value.
        Dim strCommand As String = "SELECT count(*) FROM Misura "
        Dim objCommandSaveNome As New OleDb.OleDbCommand(strCommand, objConnection)

        Dim conteggio As OleDb.OleDbDataReader
        conteggio = objCommandSaveNome.ExecuteReader()

        conteggio.Read()
        Dim n As Integer = conteggio(0)
        conteggio.Close()

        ' With zero rows the second query is skipped and ComboBox2 stays empty after the Clear
        ' above.
        If n > 0 Then
            strCommand = "SELECT Nome FROM Misura "
            Dim objCommandSaveUser As New OleDb.OleDbCommand(strCommand, objConnection)

            Readerina = objCommandSaveUser.ExecuteReader()

            For i As Integer = 0 To n - 1
                Readerina.Read()
                ComboBox2.Items.Add(Readerina(0))
            Next
            Readerina.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
fine:
        ' Shows a generic message, appends a line to Error.log in the startup folder with an
        ' unpadded day/month/year, hour:minute, error number, Erl and description, then releases
        ' the reader and connection.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & "" & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim log As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(log, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Readerina starts as Nothing, so this check also works when the error happens before
            ' the second ExecuteReader.
            If Not Readerina Is Nothing AndAlso Not Readerina.IsClosed Then Readerina.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Exit Sub
        Else

        End If
    End Sub



    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from Pagamento; ComboBox4's
    ''' text is one of the conditions that enable Button6.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo fine
        ComboBox4.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim Readerina As OleDb.OleDbDataReader = Nothing
        Dim strCommand As String = "SELECT count(*) FROM Pagamento "
        Dim objCommandSaveNome As New OleDb.OleDbCommand(strCommand, objConnection)

        Dim conteggio As OleDb.OleDbDataReader
        conteggio = objCommandSaveNome.ExecuteReader()

        conteggio.Read()
        Dim n As Integer = conteggio(0)
        conteggio.Close()

        If n > 0 Then
            strCommand = "SELECT Nome FROM Pagamento "
            Dim objCommandSaveUser As New OleDb.OleDbCommand(strCommand, objConnection)

            Readerina = objCommandSaveUser.ExecuteReader()

            For i As Integer = 0 To n - 1
                Readerina.Read()
                ComboBox4.Items.Add(Readerina(0))
            Next
            Readerina.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
fine:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & "" & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim log As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(log, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If Not Readerina Is Nothing AndAlso Not Readerina.IsClosed Then Readerina.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Exit Sub
        Else

        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        Dim keyAscii As Integer
        keyAscii = Asc(e.KeyChar)

        ' Accepts digits, backspace (8) and the comma decimal separator (44); there is no minus,
        ' so a negative quantity cannot be typed.
        If (Not IsNumeric(e.KeyChar) And keyAscii <> 8 And keyAscii <> 44) Then
            'non è un numero
            'deve essere annullata la sequenza e notificato all'utente
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim virgola As Integer

        ' Split on the comma yields one more part than there are commas: "2,5" gives UBound 1 and
        ' is kept, while "2,5,1" gives UBound 2, which clears the box.
        Dim arrA = Split(TextBox10.Text, ",")
        virgola = UBound(arrA)

        If virgola > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        ' With Resume Next, a CDbl that fails on empty or malformed text skips its assignment,
        ' leaving the variable at 0.
        On Error Resume Next
        Dim totperc As Double
        Dim scontare As Double

        totperc = CDbl(TextBox14.Text) * 1
        scontare = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        ' Button5 needs every line field filled and the discount TextBox14 no larger than price
        ' times quantity, unless that product is negative; for example quantity 2, price 10,00 and
        ' discount 5,00 give 5 ≤ 20, which enables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (totperc <= scontare Or scontare < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        ' Same enable rule as TextBox10_TextChanged, so editing any of the line fields rechecks
        ' Button5.
        On Error Resume Next
        Dim totperc As Double
        Dim scontare As Double

        totperc = CDbl(TextBox14.Text) * 1
        scontare = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (totperc <= scontare Or scontare < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress

        Dim keyAscii As Integer
        keyAscii = Asc(e.KeyChar)
        ' When the box is empty, a minus (45) is also allowed, so only a leading sign can make the
        ' price negative; Exit Sub keeps the stricter check below from rejecting it.
        If TextBox12.Text.Length = 0 Then
            If (Not IsNumeric(e.KeyChar) And keyAscii <> 45 And keyAscii <> 8 And keyAscii <> 44) Then
                'non è un numero
                'deve essere annullata la sequenza e notificato all'utente
                e.Handled = True
            End If
            Exit Sub
        End If

        If (Not IsNumeric(e.KeyChar) And keyAscii <> 8 And keyAscii <> 44) Then
            'non è un numero
            'deve essere annullata la sequenza e notificato all'utente
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            ' An emptied price becomes the "0,00" placeholder, which the MouseClick handler
            ' removes again.
            TextBox12.Text = "0,00"
        End If

        Dim virgola As Integer

        Dim arrA = Split(TextBox12.Text, ",")
        virgola = UBound(arrA)

        ' More than one comma resets the price to "0,00" and warns the user.
        If virgola > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Only the exact placeholder is cleared, so a real price survives a click.
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next

        Dim valoreSconto As Double
        ' Both assignments read TextBox14, so totperc ends up the same as in the other handlers,
        ' or 0 if the text does not convert.
        valoreSconto = CDbl(TextBox14.Text) * 1
        If TextBox14.Text <> "" Then
            valoreSconto = CDbl(TextBox14.Text)
        End If
        Dim totperc As Double
        Dim scontare As Double

        totperc = valoreSconto
        ' The discount is compared with the line value: unit price times quantity.
        scontare = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (totperc <= scontare Or scontare < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' Button4 needs a price and a rate other than the exempt "0".
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "0" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        Dim keyAscii As Integer
        keyAscii = Asc(e.KeyChar)
        ' No minus is accepted, so a discount can only be typed as a non-negative amount.
        If (Not IsNumeric(e.KeyChar) And keyAscii <> 8 And keyAscii <> 44) Then
            'non è un numero
            'deve essere annullata la sequenza e notificato all'utente
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            ' Same placeholder and single-comma rule as the price box.
            TextBox14.Text = "0,00"
        End If
        Dim virgola As Integer

        Dim arrA = Split(TextBox14.Text, ",")
        virgola = UBound(arrA)

        If virgola > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        ' Clears only the exact "0,00" placeholder.
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim totperc As Double
        Dim scontare As Double

        totperc = CDbl(TextBox14.Text) * 1
        scontare = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text)

        ' The extra IsNumeric test matters here: if CDbl fails, totperc stays 0 and would pass the
        ' comparison, so a non-numeric discount would otherwise still enable Button5.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And IsNumeric(TextBox14.Text) And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (totperc <= scontare Or scontare < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Unlike the other handlers, this one compares the discount with the unit price alone, not
    ''' price times quantity, and it has no negative-price exception.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim sconto As Double
        Dim prezzo As Double
        sconto = CDbl(TextBox14.Text)
        prezzo = CDbl(TextBox12.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And sconto <= prezzo Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim sconto As Double
        Dim prezzo As Double
        sconto = CDbl(TextBox14.Text)
        prezzo = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And (sconto <= prezzo Or prezzo < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' A rate of "0" leaves the visibility unchanged; any other rate hides the four controls
        ' when ARTIVA is 0, and no branch here shows them again.
        If ComboBox3.Text = "0" Then

        ElseIf ARTIVA = 0 Then
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "0" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click


        ' And binds tighter than Or, so Button6 is enabled when (Button3 is enabled and a payment
        ' is chosen), or TextBox20 is filled, or both TextBox21 and TextBox19 are filled.
        If Button3.Enabled And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The row count from before the insert decides whether totals are refreshed: going from 3
        ' rows to 4 calls aggregatotali, while an unchanged count skips it.
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
        ' sistemadecimali formats the last row of DataGridView1 whether or not a row was just
        ' added, so the grid must already contain at least one row here.
        sistemadecimali()
        Button2.Visible = False

    End Sub

    ''' <summary>
    ''' Pads comma-decimal strings to two decimals in the last row of DataGridView1 (cells 4, 5, 7
    ''' and 8), in rows 0–3 of DataGridView2 and in row 0 of DataGridView3; there is no error
    ''' handler, so those rows must exist.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim p As Object = ""
        Dim vv As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim arrA = Split(vv, ",")

        ' With exactly one comma, the comma's position sets the padding: "12,5" has the comma at
        ' index 2 of length 4 and gets "0", giving "12,50"; "12," gets "00", giving "12,00";
        ' "12,34" and longer fractions are left as they are.
        If UBound(arrA) = 1 Then
            If vv.LastIndexOf(",") = vv.Length - 2 Then
                p = "0"
            ElseIf vv.LastIndexOf(",") = vv.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            ' Text with no comma gets a full ",00", so "12" becomes "12,00".
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = vv & p

        Dim ss As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        p = ""

        Dim arrB = Split(ss, ",")
        If UBound(arrB) = 1 Then
            If ss.LastIndexOf(",") = ss.Length - 2 Then
                p = "0"
            ElseIf ss.LastIndexOf(",") = ss.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = ss & p

        ' Cell 7 of the last row follows the same padding rule.
        Dim ij As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        p = ""

        Dim arrC = Split(ij, ",")

        If UBound(arrC) = 1 Then

            If ij.LastIndexOf(",") = ij.Length - 2 Then
                p = "0"
            ElseIf ij.LastIndexOf(",") = ij.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = ij & p


        ' Cell 8 of the last row follows the same padding rule.
        Dim ic As String = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        p = ""
        Dim arrE = Split(ic, ",")

        If UBound(arrE) = 1 Then

            If ic.LastIndexOf(",") = ic.Length - 2 Then
                p = "0"
            ElseIf ic.LastIndexOf(",") = ic.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = ic & p

        Dim iv As String = ""

        For ig As Integer = 0 To 3
            For iz As Integer = 0 To 3
                ' Column 1 of DataGridView2 is skipped, so only columns 0, 2 and 3 of its first
                ' four rows are padded.
                If iz <> 1 Then
                    iv = DataGridView2.Rows(ig).Cells(iz).Value
                    p = ""
                    Dim arrF = Split(iv, ",")

                    If UBound(arrF) = 1 Then

                        If iv.LastIndexOf(",") = iv.Length - 2 Then
                            p = "0"
                        ElseIf iv.LastIndexOf(",") = iv.Length - 1 Then
                            p = "00"
                        Else
                            p = ""
                        End If
                    Else
                        p = ",00"
                    End If

                    DataGridView2.Rows(ig).Cells(iz).Value = iv & p

                End If
            Next
        Next

        iv = ""

        For zz As Integer = 0 To 1
            ' Only the first two cells of row 0 of DataGridView3 are padded.
            iv = DataGridView3.Rows(0).Cells(zz).Value
            p = ""
            Dim arrM = Split(iv, ",")

            If UBound(arrM) = 1 Then

                If iv.LastIndexOf(",") = iv.Length - 2 Then
                    p = "0"
                ElseIf iv.LastIndexOf(",") = iv.Length - 1 Then
                    p = "00"
                Else
                    p = ""
                End If
            Else
                p = ",00"
            End If

            DataGridView3.Rows(0).Cells(zz).Value = iv & p

        Next

    End Sub

End Class
