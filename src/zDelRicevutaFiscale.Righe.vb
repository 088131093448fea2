' Line-entry part of a receipt form. It loads measure and payment names from MySQL into drop-downs
' and checks numeric inputs typed with a comma as the decimal mark. It keeps the add button
' enabled only while every line field is filled and the discount does not exceed quantity times
' price. Adding a line writes one row to DataGridView1 and computes its amount and its total after
' discount plus the rate. That last row is then folded into the per-rate totals of DataGridView2
' and the grand totals of DataGridView3. Handlers using On Error GoTo end in one pattern that
' shows a message and appends a line to Error.log beside the executable.
Imports System.Math
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form is created, from the address, database,
    ''' user and password typed in Principale, so later edits to those boxes do not reach this form
    ''' instance.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Sized from NumeroClienti() plus one at construction, so it matches the count returned at
    ''' that moment only.
    ''' </summary>
    Dim CLIENTE(NumeroClienti() + 1) As Integer
    Dim objConnectionbis As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Untyped flag: inserisciriga sets it to 1 once an exempt line is added, and
    ''' ComboBox3_SelectedIndexChanged then stops hiding the exemption fields.
    ''' </summary>
    Dim ARTIVA
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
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
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Swallowing every key press means the rate can be changed only by picking from the list,
    ''' which keeps its text comparable with "Esente" and the FIVA rates.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Button6 needs both at least one line in DataGridView1 and a payment chosen in ComboBox4;
    ''' choosing a client re-checks that pair after reloading the client data.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Button3.Enabled = True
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
    ''' Fills ComboBox2 from the Nome column of Misura, first counting rows and then reading exactly
    ''' that many.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errore

        ComboBox2.Items.Clear()
        ' Opened only when closed, so an already open connection is reused; it is closed at the
        ' end of the normal path and again in the handler.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim griglia5 As MySqlCommand
        Dim rigiga5 As MySqlDataReader
        Dim n As Integer

        ' The count fixes how many rows the second reader is asked for; with zero the second query
        ' never runs and the list stays empty.
        Dim q As String = "SELECT count(*) FROM Misura "

        griglia5 = New MySqlCommand(q, objConnection)

        rigiga5 = griglia5.ExecuteReader
        rigiga5.Read()
        n = rigiga5.Item(0)
        rigiga5.Close()

        If n > 0 Then
            q = "SELECT Nome FROM Misura "

            Dim griglia6 = New MySqlCommand(q, objConnection)

            Dim rigiga6 As MySqlDataReader = griglia6.ExecuteReader


            For i = 0 To n - 1
                rigiga6.Read()
                ComboBox2.Items.Add(rigiga6(0))
            Next

            rigiga6.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The normal path falls through into this label too; the Err.Number test is what keeps the message
' and the log from running when nothing failed.
errore:
        If Err.Number <> 0 Then
            If rigiga5 IsNot Nothing AndAlso Not rigiga5.IsClosed Then rigiga5.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Each error becomes one line: day/month/year, then hour:minute with no zero padding,
            ' the error number, Err.Erl, the form name and the description, ending in a line
            ' break.
            Dim fileLog As String = Application.StartupPath & "\Error.log"
            Dim testoerrore(17) As String
            testoerrore(0) = Date.Now.Day.ToString
            testoerrore(1) = "/"
            testoerrore(2) = Date.Now.Month.ToString
            testoerrore(3) = "/"
            testoerrore(4) = Date.Now.Year.ToString
            testoerrore(5) = " Ora:"
            testoerrore(6) = Date.Now.Hour
            testoerrore(7) = ":"
            testoerrore(8) = Date.Now.Minute
            testoerrore(9) = " - Error Number: "
            testoerrore(10) = Err.Number
            testoerrore(11) = " Line:"
            testoerrore(12) = Err.Erl
            testoerrore(13) = " in Form "
            testoerrore(14) = Me.Name.ToString
            testoerrore(15) = " - Descrizione Tecnica: "
            testoerrore(16) = Err.Description
            testoerrore(17) = vbCrLf
            File.AppendAllText(fileLog, String.Concat(testoerrore))
        End If
    End Sub
    ''' <summary>
    ''' Same count-then-read pattern as riempiMisura, filling ComboBox4 from Pagamento; the text
    ''' chosen there is what gates Button6.
    ''' </summary>
    Private Sub riempiPagamento()
        On Error GoTo errore

        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim griglia5 As MySqlCommand
        Dim rigiga5 As MySqlDataReader
        Dim n As Integer

        Dim q As String = "SELECT count(*) FROM Pagamento "

        griglia5 = New MySqlCommand(q, objConnection)

        rigiga5 = griglia5.ExecuteReader
        rigiga5.Read()
        n = rigiga5.Item(0)
        rigiga5.Close()

        If n > 0 Then
            q = "SELECT Nome FROM Pagamento "

            Dim griglia6 = New MySqlCommand(q, objConnection)

            Dim rigiga6 As MySqlDataReader = griglia6.ExecuteReader


            For i = 0 To n - 1
                rigiga6.Read()
                ComboBox4.Items.Add(rigiga6(0))
            Next

            rigiga6.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errore:
        If Err.Number <> 0 Then
            If rigiga5 IsNot Nothing AndAlso Not rigiga5.IsClosed Then rigiga5.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim fileLog As String = Application.StartupPath & "\Error.log"
            Dim testoerrore(17) As String
            testoerrore(0) = Date.Now.Day.ToString
            testoerrore(1) = "/"
            testoerrore(2) = Date.Now.Month.ToString
            testoerrore(3) = "/"
            testoerrore(4) = Date.Now.Year.ToString
            testoerrore(5) = " Ora:"
            testoerrore(6) = Date.Now.Hour
            testoerrore(7) = ":"
            testoerrore(8) = Date.Now.Minute
            testoerrore(9) = " - Error Number: "
            testoerrore(10) = Err.Number
            testoerrore(11) = " Line:"
            testoerrore(12) = Err.Erl
            testoerrore(13) = " in Form "
            testoerrore(14) = Me.Name.ToString
            testoerrore(15) = " - Descrizione Tecnica: "
            testoerrore(16) = Err.Description
            testoerrore(17) = vbCrLf
            File.AppendAllText(fileLog, String.Concat(testoerrore))
        End If
    End Sub
    ''' <summary>
    ''' Lets through only digits, backspace (8) and the comma (44), the decimal mark the rest of the
    ''' form splits on; everything else is swallowed.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Several commas can still be typed, so leaving the box re-checks: Split on the comma gives
    ''' UBound 1 for "2,5" but 2 for "2,5,1", which is cleared with a message.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        Dim prodotto() As String
        prodotto = Split(TextBox10.Text, ",")
        Dim u As Integer
        u = UBound(prodotto)
        If u > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' imp is the discount and impp is price times quantity. A conversion that fails is skipped by
    ''' Resume Next and leaves 0, but the empty-text tests still disable the button. Example with
    ''' comma decimals: quantity 2, price 10,50 and discount 1,00 give impp 21 and imp 1, so Button5
    ''' is enabled.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        Dim imp As Double = 0
        Dim impp As Double = 0

        imp = TextBox14.Text * 1
        impp = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imp <= impp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same check as TextBox10_TextChanged, rerun here so the button state follows every input the
    ''' line needs.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim imp As Double = 0
        Dim impp As Double = 0

        imp = TextBox14.Text * 1
        impp = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imp <= impp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty price becomes 0,00 on leaving; a price with more than one comma is reset to 0,00
    ''' with a message.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim prodotto() As String
        prodotto = Split(TextBox12.Text, ",")
        Dim u As Integer
        u = UBound(prodotto)
        If u > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking into the box removes the 0,00 placeholder so typing starts from an empty field.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim imp As Double = 0
        Dim impp As Double = 0

        imp = TextBox14.Text * 1
        If TextBox14.Text <> "" Then imp = TextBox14.Text
        impp = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imp <= impp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the discount: empty becomes 0,00 and more than one comma resets it with a
    ''' message.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim prodotto() As String
        prodotto = Split(TextBox14.Text, ",")
        Dim u As Integer
        u = UBound(prodotto)
        If u > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim imp As Double = 0
        Dim impp As Double = 0

        imp = TextBox14.Text * 1
        impp = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imp <= impp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim imp As Double = 0
        Dim impp As Double = 0

        imp = TextBox14.Text * 1
        impp = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imp <= impp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Choosing a rate reruns the add-button check and also decides whether the exemption fields
    ''' are shown.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim imp As Double = 0
        Dim impp As Double = 0

        imp = TextBox14.Text * 1
        impp = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imp <= impp Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' "Esente" shows the exemption fields; any other rate hides them only while ARTIVA is 0,
        ' so after an exempt line has been added they stay on screen.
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

    ''' <summary>
    ''' Button6 here depends on Button3 being enabled, which choosing a client does, and on a
    ''' payment being chosen.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled = True And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The count is taken before the insert because inserisciriga removes its row on failure;
        ' totals are added only when a row stayed, since aggiornatotali reads the last row.
        Dim nr As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > nr Then aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the last row of DataGridView1 into one rate row and into the grand totals, so it has to
    ''' run once, right after the row is inserted. DataGridView2 columns 0, 2 and 3 collect amount,
    ''' discount and total; DataGridView3 row 0 collects discount and total.
    ''' </summary>
    Private Sub aggiornatotali()
        Dim riga As Integer
        Dim perc As Integer = 0
        ' DataGridView2 has one row per rate: Esente or FIVA1 is row 0, FIVA2 is row 1, FIVA3 is
        ' row 2 and FIVA4 is row 3 (the form's rates, as the load and the print use them). Any
        ' other text leaves perc at 0, so that line is added to the first row.
        Select Case ComboBox3.Text
            Case "Esente", CStr(FIVA1)
                perc = 0
                riga = FIVA1
            Case CStr(FIVA2)
                perc = 1
                riga = FIVA2
            Case CStr(FIVA3)
                perc = 2
                riga = FIVA3
            Case CStr(FIVA4)
                perc = 3
                riga = FIVA4
        End Select

        DataGridView2.Rows(perc).Cells(0).Value = (DataGridView2.Rows(perc).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1

        ' Multiplying the discount cell by 1 first turns a text such as "2,00" into a number, so +
        ' adds instead of joining two strings.
        DataGridView2.Rows(perc).Cells(2).Value = DataGridView2.Rows(perc).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(perc).Cells(3).Value = (DataGridView2.Rows(perc).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = (DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = (DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
    End Sub
    ''' <summary>
    ''' Builds one line from the inputs. Cell 5 is quantity times price, and cell 8 is amount minus
    ''' discount, raised by the rate percent in cell 6. Example: quantity 2, price 10 stored as
    ''' 10,00, discount 2 stored as 2,00, rate 22 give amount 20 and net 18. Cell 8 is then 18 + 18
    ''' × 0,22 = 21,96.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errore
        ' Row count before adding, so the handler can tell whether this call's row exists before
        ' removing it.
        Dim nr As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        Dim prodotto() As String
        Dim testoprezzo
        ' One comma means decimals were typed and the price is kept as is; otherwise ",00" is
        ' appended, so 10 is shown as 10,00.
        prodotto = Split(TextBox12.Text, ",")
        If UBound(prodotto) = 1 Then
            testoprezzo = ""
        Else
            testoprezzo = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & testoprezzo
        ' An exempt line stores rate 0, so cell 8 is just amount minus discount. ARTIVA is set so
        ' the exemption fields stay visible, and ComboBox6 is locked.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text <> "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        prodotto = Split(TextBox14.Text, ",")
        If UBound(prodotto) = 1 Then
            testoprezzo = ""
        Else
            testoprezzo = ",00"
        End If
        ' 1 * converts the discount text to a number before the suffix is added, so "02" becomes
        ' 2,00, while "2,5" has a comma and gets no suffix.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & testoprezzo
        With DataGridView1
            .Rows(.Rows.Count - 1).Cells(5).Value = .Rows(.Rows.Count - 1).Cells(1).Value * .Rows(.Rows.Count - 1).Cells(4).Value
        End With
        Dim imp As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        With DataGridView1
            ' Cell 6 holds the rate as a percentage, so dividing by 100 turns 22 into 0,22 before
            ' it scales the net amount.
            .Rows(.Rows.Count - 1).Cells(8).Value = imp + imp * (.Rows(.Rows.Count - 1).Cells(6).Value / 100)
        End With

errore:
        If Err.Number <> 0 Then
            ' Only the row added by this call is removed; since Button5_Click skips the totals
            ' when the count did not grow, grid and totals stay in step.
            If DataGridView1.Rows.Count > nr Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim fileLog As String = Application.StartupPath & "\Error.log"
            Dim testoerrore(17) As String
            testoerrore(0) = Date.Now.Day.ToString
            testoerrore(1) = "/"
            testoerrore(2) = Date.Now.Month.ToString
            testoerrore(3) = "/"
            testoerrore(4) = Date.Now.Year.ToString
            testoerrore(5) = " Ora:"
            testoerrore(6) = Date.Now.Hour
            testoerrore(7) = ":"
            testoerrore(8) = Date.Now.Minute
            testoerrore(9) = " - Error Number: "
            testoerrore(10) = Err.Number
            testoerrore(11) = " Line:"
            testoerrore(12) = Err.Erl
            testoerrore(13) = " in Form "
            testoerrore(14) = Me.Name.ToString
            testoerrore(15) = " - Descrizione Tecnica: "
            testoerrore(16) = Err.Description
            testoerrore(17) = vbCrLf
            File.AppendAllText(fileLog, String.Concat(testoerrore))
        End If
    End Sub
    ''' <summary>
    ''' Empties every line input; each TextBox change fires its TextChanged check, which disables
    ''' Button5 because the fields are now empty.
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
