' Fills the form's lookup combos from MySQL and checks the line-entry fields before a line can be
' added. riempiMisura and riempiPagamento load the Nome column of the Misura and Pagamento tables
' into ComboBox2 and ComboBox4 over one shared connection. Key, leave and click handlers limit
' TextBox10, TextBox12 and TextBox14 to digits, backspace and at most one comma. Each change to
' those boxes or to ComboBox2/ComboBox3 re-decides whether Button5 is enabled. Button5 calls
' inserisciriga and aggiornatotali, then sistemadecimali pads the new amounts to two decimals.
' Errors while loading are shown to the user and appended to Error.log.
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Drawing.Printing

Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built from the Principale text boxes once, when the form instance
    ''' is created, so later edits there are not seen. Both fill routines open this connection only
    ''' if it is closed, and close it when they finish.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Sized by calling NumeroClienti while the form is being constructed; the upper bound is one
    ''' past that count.
    ''' </summary>
    Dim CLIENTE(NumeroClienti() + 1) As Integer

    ''' <summary>
    ''' Declared without a type, so it is an Object that stays Nothing until assigned;
    ''' ComboBox3_SelectedIndexChanged compares it with 0.
    ''' </summary>
    Dim ARTIVA

    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Swallowing every key stops typing in the combo, so a value can only be picked from its list.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' After the client data is reloaded, Button6 is enabled only when DataGridView1 has at least
    ''' one row and a payment is chosen in ComboBox4.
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
    ''' Loads ComboBox2 in two steps: a count query, then the Nome query, read at most count times.
    ''' </summary>
    Private Sub riempiMisura()
        'Svuota la Combo
        On Error GoTo Errore

        ' Cleared first so that calling the routine again does not append duplicate names.
        ComboBox2.Items.Clear()

        'Apre la connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Legge il numero dei Record
        Dim queryString As String = "SELECT count(*) FROM Misura "
        Dim objCommand As New MySqlCommand(queryString, objConnection)
        Dim objReader As MySqlDataReader

        objReader = objCommand.ExecuteReader()
        objReader.Read()

        ' The count is read first so the loop below calls Read at most that many times; numrecord
        ' 0 skips the second query.
        Dim numrecord As Integer = objReader.Item(0)

        objReader.Close()

        'Riempimento della Combo
        If numrecord > 0 Then
            ' Rows come back in whatever order the server returns them, since there is no ORDER
            ' BY.
            queryString = "SELECT Nome FROM Misura "
            Dim objCommand2 As New MySqlCommand(queryString, objConnection)
            Dim objReader2 As MySqlDataReader

            objReader2 = objCommand2.ExecuteReader()

            Dim i As Integer

            'inserimento dei valori nelle Combo 
            For i = 0 To numrecord - 1
                ' Stops early if the table has fewer rows now than the count read a moment before.
                If Not objReader2.Read() Then Exit For
                ComboBox2.Items.Add(objReader2.Item(0))
            Next

            objReader2.Close()

        End If

        'Chiude la connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The normal path also reaches this label, but Err.Number is 0 then, so nothing below runs.
Errore:
        If Err.Number Then
            'Chiude la connessione e il lettore aperto
            If objConnection IsNot Nothing AndAlso objConnection.State <> ConnectionState.Closed Then
                objConnection.Close()
            End If

            'Messaggio di Errore
            MsgBox("Unexpected error" & vbCrLf & Err.Number.ToString & _
                " in Form " & _
                Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Scrittura Errore su File
            Dim nome_file As String
            nome_file = Application.StartupPath & _
            "\Error.log"
            ' Each failure adds one line with day/month/year, hour:minute, error number, form name
            ' and description; the file is created if it does not exist.
            File.AppendAllText(nome_file, _
                Date.Now.Day.ToString & "/" & _
                Date.Now.Month.ToString & "/" & _
                Date.Now.Year.ToString & " Ora:" & _
                Date.Now.Hour & ":" & _
                Date.Now.Minute & " - Error Number: " & _
                Err.Number & " Line:" & _
                Err.Erl & " in Form " & _
                Me.Name.ToString & " - Descrizione Tecnica: " & _
                Err.Description & vbCrLf)

        Else
            'Condizione in Assenza di Errore

        End If
    End Sub

    ''' <summary>
    ''' Same two-step load as riempiMisura, but from the Pagamento table into ComboBox4; Button6 and
    ''' ComboBox1_SelectedIndexChanged check ComboBox4 for a selected payment.
    ''' </summary>
    Private Sub riempiPagamento()
        'Svuota la Combo
        On Error GoTo Errore

        ComboBox4.Items.Clear()

        'Apre la connessione
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Legge il numero dei Record
        Dim queryString As String = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New MySqlCommand(queryString, objConnection)
        Dim objReader As MySqlDataReader

        objReader = objCommand.ExecuteReader()
        objReader.Read()

        Dim numrecord As Integer = objReader.Item(0)

        objReader.Close()

        'Riempimento della Combo
        If numrecord > 0 Then
            queryString = "SELECT Nome FROM Pagamento "
            Dim objCommand2 As New MySqlCommand(queryString, objConnection)
            Dim objReader2 As MySqlDataReader

            objReader2 = objCommand2.ExecuteReader()

            Dim i As Integer

            'inserimento dei valori nelle Combo 
            For i = 0 To numrecord - 1
                If Not objReader2.Read() Then Exit For
                ComboBox4.Items.Add(objReader2.Item(0))
            Next

            objReader2.Close()

        End If

        'Chiude la connessione
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Errore:
        ' Zero on the normal path, so the handler below runs only after a failed open, query or
        ' read.
        If Err.Number Then
            'Chiude la connessione e il lettore aperto
            If objConnection IsNot Nothing AndAlso objConnection.State <> ConnectionState.Closed Then
                objConnection.Close()
            End If

            'Messaggio di Errore
            MsgBox("Unexpected error" & vbCrLf & Err.Number.ToString & _
                " in Form " & _
                Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            'Scrittura Errore su File
            Dim nome_file As String
            nome_file = Application.StartupPath & _
            "\Error.log"
            File.AppendAllText(nome_file, _
                Date.Now.Day.ToString & "/" & _
                Date.Now.Month.ToString & "/" & _
                Date.Now.Year.ToString & " Ora:" & _
                Date.Now.Hour & ":" & _
                Date.Now.Minute & " - Error Number: " & _
                Err.Number & " Line:" & _
                Err.Erl & " in Form " & _
                Me.Name.ToString & " - Descrizione Tecnica: " & _
                Err.Description & vbCrLf)

        Else
            'Condizione in Assenza di Errore

        End If
    End Sub

    ''' <summary>
    ''' Lets through only digits, backspace (code 8) and comma (code 44); every other key is
    ''' swallowed.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        If TextBox10.Text = "" Then
            TextBox10.Text = ""
        End If
        ' The number of commas equals the upper bound of the split array: "1,5" gives 1, "1,2,3"
        ' gives 2.
        Dim textBuoniSplit() As String = Split(TextBox10.Text, ",", , CompareMethod.Binary)
        Dim intTotValSelected As Integer = UBound(textBuoniSplit)
        ' Two or more commas clear the field and warn; one comma or none is accepted.
        If intTotValSelected > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next keeps a failed conversion from raising; the value that failed to
    ''' convert stays 0.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

        On Error Resume Next
        ' Multiplying by 1 forces the text into a number; an empty TextBox14 fails here and val2
        ' stays 0.
        Dim val2 As Double = 1 * TextBox14.Text
        Dim val8 As Double = 1 * CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        ' Button5 needs all four text boxes and both combos filled, and TextBox14 no greater than
        ' TextBox12 times TextBox10. Example: 10 times 3 gives val8 30, so TextBox14 12 enables
        ' the button and 35 disables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And val2 <= val8 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reapplies the same Button5 rule as the other handlers, because TextBox11 takes part in its
    ''' emptiness check.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged

        On Error Resume Next
        Dim val2 As Double = 1 * TextBox14.Text
        Dim val8 As Double = 1 * CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And val2 <= val8 Then
            Button5.Enabled() = True
        Else
            Button5.Enabled() = False
        End If

    End Sub

    ''' <summary>
    ''' Same digit, backspace and comma filter as TextBox10.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty box gets "0,00"; TextBox12_MouseClick clears this value again on the next click.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        If TextBox12.Text = "" Then
            TextBox12.Text = "0,00"
        End If
        Dim TextBox1Split() As String = Split(TextBox12.Text, ",", , CompareMethod.Binary)
        Dim intTotVal1 As Integer = UBound(TextBox1Split)
        ' More than one comma, such as "1,2,3", resets the value to "0,00".
        If intTotVal1 > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clicking on the "0,00" default empties the box so the user can type a fresh amount.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged

        ' Besides Button5, this handler also decides Button4, because Button4 depends on
        ' TextBox12.
        On Error Resume Next
        Dim val2 As Double = 1 * TextBox14.Text
        ' val2 is converted again only when TextBox14 has text; otherwise it keeps the value from
        ' the line above.
        If TextBox14.Text <> "" Then
            val2 = CDbl(TextBox14.Text)
        End If

        Dim val8 As Double = 1 * CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And val2 <= val8 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' Button4 needs an amount in TextBox12 and a ComboBox3 choice other than "Esente";
        ' ComboBox3_SelectedIndexChanged applies the same rule.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same digit, backspace and comma filter as TextBox10 and TextBox12.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same defaulting and single-comma check as TextBox12_Leave.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        If TextBox14.Text = "" Then
            TextBox14.Text = "0,00"
        End If
        Dim textNumeroSplit() As String = Split(TextBox14.Text, ",", , CompareMethod.Binary)
        Dim intTotVal3 As Integer = UBound(textNumeroSplit)
        If intTotVal3 > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" default on click, as TextBox12_MouseClick does.
    ''' </summary>
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged

        On Error Resume Next
        Dim val2 As Double = 1 * TextBox14.Text
        Dim val8 As Double = 1 * CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        ' Adds an IsNumeric check on TextBox14, so text such as "," keeps Button5 disabled even
        ' though it is not empty.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And IsNumeric(TextBox14.Text) And ComboBox2.Text <> "" And ComboBox3.Text <> "" And val2 <= val8 Then
            Button5.Enabled() = True
        Else
            Button5.Enabled() = False
        End If
    End Sub

    ''' <summary>
    ''' A new unit choice can complete the required fields, so the Button5 rule is evaluated again
    ''' here.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next

        Dim val2 As Double
        Dim val8 As Double
        val2 = CDbl(TextBox14.Text)
        val8 = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And val2 <= val8 Then
            Button5.Enabled() = True
        Else
            Button5.Enabled() = False
        End If
    End Sub

    ''' <summary>
    ''' Besides the Button5 and Button4 rules, the ComboBox3 value decides whether ComboBox6,
    ''' TextBox13 and their labels are shown.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged

        On Error Resume Next
        Dim val2 As Double
        Dim val8 As Double
        val2 = CDbl(TextBox14.Text)
        val8 = CDbl(TextBox12.Text) * CDbl(TextBox10.Text)

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And val2 <= val8 Then
            Button5.Enabled() = True
        Else
            Button5.Enabled() = False
        End If

        ' Choosing "0" shows the four extra controls. Any other value hides them only while ARTIVA
        ' equals 0, and a Nothing ARTIVA compares equal to 0.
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

        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Button6 rule: And binds tighter than Or, so the test is (Button3 enabled and a payment
    ''' chosen) or TextBox20 filled or (TextBox21 and TextBox19 both filled).
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled And ComboBox4.Text <> "" Or TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' sistemadecimali reads the last row of DataGridView1 and the totals grids, so it runs
        ' after inserisciriga and aggiornatotali. Button2 is hidden once a line has been added.
        inserisciriga()
        aggiornatotali()
        sistemadecimali()
        Button2.Visible = False

    End Sub

    ''' <summary>
    ''' Pads comma-decimal strings to two decimals in place. With exactly one comma, "12,5" gets "0"
    ''' and "12," gets "00", while "12,50" is left unchanged. A string with no comma, such as "12",
    ''' gets ",00".
    ''' </summary>
    Private Sub sistemadecimali()

        Dim str1 As String
        ' Only the last row of DataGridView1 is formatted, in cells 4, 5, 7 and 8, the same way
        ' each time.
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim textSplit() As String = Split(str1, ",", , CompareMethod.Binary)

        Dim intTotValSelected As Integer = UBound(textSplit)

        Dim strLastChar As String = ""

        ' UBound 1 means exactly one comma. Comparing the comma's position with the length tells
        ' how many digits follow it: at Length-2 one digit follows, at Length-1 none.
        If intTotValSelected = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                strLastChar = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                strLastChar = "00"
            Else
                strLastChar = ""
            End If

        Else
            strLastChar = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = str1 & strLastChar

        ' Cell 5 goes through the same padding as cell 4.
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value
        strLastChar = ""
        Dim textSplit2() As String = Split(str1, ",", , CompareMethod.Binary)
        intTotValSelected = UBound(textSplit2)
        If intTotValSelected = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                strLastChar = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                strLastChar = "00"
            Else
                strLastChar = ""
            End If

        Else
            strLastChar = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = str1 & strLastChar

        ' Cell 7 goes through the same padding.
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        strLastChar = ""
        Dim textSplit3() As String = Split(str1, ",", , CompareMethod.Binary)
        intTotValSelected = UBound(textSplit3)
        If intTotValSelected = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                strLastChar = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                strLastChar = "00"
            Else
                strLastChar = ""
            End If

        Else
            strLastChar = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = str1 & strLastChar

        ' Cell 8 is the last cell of the new row that gets padded.
        str1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value
        strLastChar = ""

        Dim textSplit4() As String = Split(str1, ",", , CompareMethod.Binary)
        intTotValSelected = UBound(textSplit4)
        If intTotValSelected = 1 Then
            If str1.LastIndexOf(",") = str1.Length - 2 Then
                strLastChar = "0"
            ElseIf str1.LastIndexOf(",") = str1.Length - 1 Then
                strLastChar = "00"
            Else
                strLastChar = ""
            End If

        Else
            strLastChar = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = str1 & strLastChar

        '**** Codice per Datagridview 2 ***'

        Dim str3 As String
        str3 = ""

        Dim i, j As Integer

        ' Walks rows 0 to 3 of DataGridView2, so that grid must have at least four rows. Column 1
        ' is skipped in each row, so only columns 0, 2 and 3 are padded.
        For i = 0 To 3
            For j = 0 To 3
                If Not j = 1 Then
                    str3 = DataGridView2.Rows(i).Cells(j).Value

                    strLastChar = ""
                    ' Each grid cell is split again to count its commas, as for DataGridView1.
                    Dim textSplit5() As String = Split(str3, ",", , CompareMethod.Binary)
                    intTotValSelected = UBound(textSplit5)
                    If intTotValSelected = 1 Then
                        If str3.LastIndexOf(",") = str3.Length - 2 Then
                            strLastChar = "0"
                        ElseIf str3.LastIndexOf(",") = str3.Length - 1 Then
                            strLastChar = "00"
                        Else
                            strLastChar = ""
                        End If

                    Else
                        strLastChar = ",00"
                    End If

                    DataGridView2.Rows(i).Cells(j).Value = str3 & strLastChar

                End If
            Next


        Next


        ' DataGridView3 needs at least one row; only its first two cells are padded.
        str3 = ""
        For j = 0 To 1
            str3 = DataGridView3.Rows(0).Cells(j).Value

            strLastChar = ""
            Dim textSplit6() As String = Split(str3, ",", , CompareMethod.Binary)
            intTotValSelected = UBound(textSplit6)
            If intTotValSelected = 1 Then
                If str3.LastIndexOf(",") = str3.Length - 2 Then
                    strLastChar = "0"
                ElseIf str3.LastIndexOf(",") = str3.Length - 1 Then
                    strLastChar = "00"
                Else
                    strLastChar = ""
                End If

            Else
                strLastChar = ",00"
            End If

            DataGridView3.Rows(0).Cells(j).Value = str3 & strLastChar
        Next
    End Sub
End Class
