' Handles the line-entry part of the new-invoice form. It fills the measure and payment combo
' boxes from the Misura and Pagamento tables through the shared objConnection, filters keystrokes
' and checks comma-decimal input in the numeric text boxes, and recomputes which buttons are
' enabled as inputs change. Each TextChanged handler and the ComboBox2 and ComboBox3 selection
' handlers re-evaluate the same Button5 rule, so the add-line button follows the combined state of
' all fields. Pressing Button5 runs InserimentoRiga, which gets the invoice number, inserts the
' row, refreshes totals only when a row was really added, and then pads the amounts shown in the
' three grids to two decimals.
Imports excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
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
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button

    'QUESTA E' LA PARTE DI CREAZIONE NUOVA FATTURA

    Private Sub ComboBox3_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        ' Marking every keystroke handled stops typing in ComboBox3, leaving selection from its
        ' list as the way to set it.
        e.Handled = True
    End Sub
    Private Sub ComboBox2_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Same typing block for ComboBox2, whose items come from riempiMisura.
        e.Handled = True
    End Sub
    Private Sub ComboBox1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' Show opens zModCliente without waiting, so this form keeps running alongside it.
        zModCliente.Show()
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button3.Enabled = True
        riempidaticlienti()
        ' Button6 needs both at least one line in DataGridView1 and a payment value in ComboBox4;
        ' VB And evaluates both sides before combining them.
        If DataGridView1.RowCount > 0 And CType(ComboBox4.Text, String) <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Client data are reloaded whenever CheckBox1 toggles, the same call a new ComboBox1
        ' selection makes.
        riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Reloads ComboBox2 with the Nome column of table Misura: a first query counts the rows, a
    ''' second reads that many names, and the shared connection is closed on the way out, on success
    ''' and on error alike.
    ''' </summary>
    Private Sub riempiMisura()
        On Error GoTo errore
        Dim comm As MySqlCommand
        Dim Nrecord As Integer
        Dim inputComboList As String
        Dim reader3 As MySqlDataReader
        ' Clearing first means repeated calls replace the list rather than append to it.
        ComboBox2.Items.Clear()
        ' objConnection belongs to the form; it is opened only when closed, so an already open
        ' connection is reused.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        inputComboList = "SELECT count(*) FROM Misura "

        comm = New MySqlCommand(inputComboList, objConnection)
        reader3 = comm.ExecuteReader
        reader3.Read()
        ' The count sets how many Read calls the loop below makes; zero skips the second query and
        ' leaves ComboBox2 empty.
        Nrecord = reader3(0)
        ' The count reader is closed before the next command runs, since a connection serves one
        ' open data reader at a time.
        reader3.Close()
        If Nrecord > 0 Then
            inputComboList = "SELECT Nome FROM Misura "
            Dim command As New MySqlCommand(inputComboList, objConnection)

            'Reads the data
            Dim reader As MySqlDataReader = command.ExecuteReader()
            ' One row is read and one name added per iteration, Nrecord times.
            For i = 0 To Nrecord - 1
                reader.Read()
                ComboBox2.Items.Add(reader(0))
            Next
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
        'gestione errori
errore:
        ' Any runtime error jumps here; the connection is closed first so later fills find it in a
        ' known state.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log beside the executable with day/month/year,
            ' hour:minute, error number, Erl, form name and description; minutes are not
            ' zero-padded, so 9:05 is written as "9:5".
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & _
                Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & _
                " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description() & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub

    'richiamo evento di riempimento condizioni di pagamento
    Private Sub riempiPagamento()
        ' Same count-then-read pattern as riempiMisura, filling ComboBox4 from table Pagamento;
        ' ComboBox4's text later gates Button6.
        On Error GoTo errore
        Dim comm As MySqlCommand
        Dim Nrecord As Integer
        Dim inputComboList As String
        Dim reader3 As MySqlDataReader
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        inputComboList = "SELECT count(*) FROM Pagamento "

        comm = New MySqlCommand(inputComboList, objConnection)
        reader3 = comm.ExecuteReader
        reader3.Read()
        Nrecord = reader3(0)
        reader3.Close()
        If Nrecord > 0 Then
            inputComboList = "SELECT Nome FROM Pagamento "
            Dim command As New MySqlCommand(inputComboList, objConnection)

            'Reads the data
            Dim reader As MySqlDataReader = command.ExecuteReader()
            For i = 0 To Nrecord - 1
                reader.Read()
                ComboBox4.Items.Add(reader(0))
            Next
            reader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
        'gestione errori
errore:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & _
                Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & _
                " Line:" & Erl() & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description() & vbNewLine)
        Else
            Exit Sub
        End If
    End Sub
    Private Sub TextBox10_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Lets through digits, backspace (8) and the comma (44) used as decimal separator; every
        ' other key is dropped, so a dot or a minus cannot be typed here.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox10_Leave(sender As Object, e As EventArgs) Handles TextBox10.Leave
        Dim part3() As String
        Dim iddo3 As Integer
        If TextBox10.Text = "" Then TextBox10.Text = ""
        ' Split yields one piece more than there are commas, so UBound above 1 means two or more
        ' commas: "1,5" gives 1 and is kept, "1,2,5" gives 2 and clears the box.
        part3 = Split(TextBox10.Text, ",")
        iddo3 = UBound(part3)
        If iddo3 > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub
    Private Sub TextBox10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox10.TextChanged
        Dim X As Double
        Dim Y As Double
        On Error Resume Next
        ' Under On Error Resume Next a text that cannot be converted leaves X or Y at 0; the
        ' conversion uses the current culture, which has to treat the comma as decimal separator
        ' for values like "1,5".
        X = TextBox14.Text * 1
        Y = TextBox12.Text * 1 * TextBox10.Text
        ' Button5 needs all six inputs non-empty and X not above TextBox12 times TextBox10, or a
        ' negative product. Example: TextBox14 "22", TextBox12 "10", TextBox10 "3" give X 22 and Y
        ' 30, so it enables; with TextBox10 "2" Y is 20 and it disables.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
            And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
            And (X <= Y Or Y < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub TextBox11_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox11.TextChanged
        Dim X As Double
        Dim Y As Double
        On Error Resume Next
        ' Repeats the Button5 rule so an edit in TextBox11 refreshes it too; TextBox11 only has to
        ' be non-empty.
        X = TextBox14.Text * 1
        Y = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
         And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
         And (X <= Y Or Y < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False

        End If
    End Sub
    Private Sub TextBox12_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox12.KeyPress
        If TextBox12.Text.Length = 0 Then
            ' Only while the box is empty is the minus sign (45) also accepted, so a negative
            ' amount can be typed; later keys pass the digits, backspace and comma filter.
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 45 And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
        Else
            If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
        End If
    End Sub
    Private Sub TextBox12_Leave(sender As Object, e As EventArgs) Handles TextBox12.Leave
        Dim part2() As String
        Dim iddo2 As Integer
        ' An empty or plain zero amount becomes the placeholder "0,00"; more than one comma also
        ' resets to it, with a message.
        If TextBox12.Text = "" Or TextBox12.Text = "0" Then TextBox12.Text = "0,00"
        part2 = Split(TextBox12.Text, ",")
        iddo2 = UBound(part2)
        If iddo2 > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox12_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        ' Clicking clears only the untouched placeholder, so a typed amount is not lost.
        If TextBox12.Text = "0,00" Then TextBox12.Text = ""
    End Sub
    Private Sub TextBox12_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox12.TextChanged
        Dim X As Double
        Dim Y As Double
        On Error Resume Next
        X = TextBox14.Text * 1
        If TextBox14.Text <> "" Then X = TextBox14.Text
        Y = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
         And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
         And (X <= Y Or Y < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button4 needs an amount and a ComboBox3 choice other than "Esente"; the same rule is
        ' checked again when ComboBox3 changes.
        If TextBox12.Text <> "" And ComboBox3.Text <> "" And ComboBox3.Text <> "Esente" Then
            Button4.Enabled = True
        Else
            Button4.Enabled = False
        End If
    End Sub
    Private Sub TextBox14_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox14.KeyPress
        ' Same key filter as TextBox10: digits, backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then e.Handled = True
    End Sub
    Private Sub TextBox14_Leave(sender As Object, e As EventArgs) Handles TextBox14.Leave
        Dim part() As String
        Dim iddo As Integer
        ' Unlike TextBox12, only an empty box becomes "0,00"; a typed "0" is kept.
        If TextBox14.Text = "" Then TextBox14.Text = "0,00"
        part = Split(TextBox14.Text, ",")
        iddo = UBound(part)
        If iddo > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox14_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        ' Same placeholder clearing as TextBox12.
        If TextBox14.Text = "0,00" Then TextBox14.Text = ""
    End Sub
    Private Sub TextBox14_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox14.TextChanged
        Dim X As Double
        Dim Y As Double
        On Error Resume Next
        X = TextBox14.Text * 1
        Y = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
         And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
         And (X <= Y Or Y < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        ' X is the converted text, 0 when it cannot be converted, so any value above 0 and up to
        ' 100,00 enables Button9. For example, "22" enables it, while "", "0" or "150" disables it.
        If X > 0 And X < 100.01 Then
            Button9.Enabled = True
        Else
            Button9.Enabled = False
        End If
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim X As Double
        Dim Y As Double
        On Error Resume Next
        ' ComboBox2 is one of the required fields, so a new selection re-runs the Button5 rule.
        X = TextBox14.Text * 1
        Y = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
         And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
         And (X <= Y Or Y < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        Dim X As Double
        Dim Y As Double
        On Error Resume Next
        ' ComboBox3 is also required by the Button5 rule, so it is re-evaluated on each selection.
        X = TextBox14.Text * 1
        Y = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" _
         And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" _
         And (X <= Y Or Y < 0) Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Choosing "0" shows ComboBox6, TextBox13 and both labels; any other value hides them only
        ' while ARTIVA is 0, otherwise their visibility is left as it was.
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
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' The add-line button delegates all work to InserimentoRiga.
        InserimentoRiga()
    End Sub
    ''' <summary>
    ''' Adds one invoice line. numerofattura runs first, and the row count taken before
    ''' inserisciriga shows whether a row was added, so aggiornatotali runs only then: 3 rows before
    ''' and 4 after triggers it, 3 and 3 does not.
    ''' </summary>
    Sub InserimentoRiga()
        numerofattura()
        If CType(ComboBox4.Text, String) <> "" Then
            Button6.Enabled = True
        Else : Button6.Enabled = False
        End If
        Dim righe As Integer = DataGridView1.Rows.Count
        inserisciriga()
        If DataGridView1.Rows.Count > righe Then aggiornatotali()
        ' sistemadecimali runs even when no row was added, padding the current last row again.
        sistemadecimali()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads amount strings to two decimals: the last row of DataGridView1 in cells 4, 5, 7 and 8,
    ''' DataGridView2 columns 0, 2 and 3 of rows 0 to 3, and DataGridView3 cells 0 and 1 of row 0.
    ''' It expects DataGridView1 to hold at least one row, DataGridView2 four and DataGridView3 one,
    ''' since those indexes are read directly.
    ''' </summary>
    Private Sub sistemadecimali()
        Dim appoggio As Object = ""
        Dim appoggiostringa As String = CType(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value, String)
        ' UBound of the comma split counts commas. With one comma, a comma second from the end
        ' adds "0" ("12,5" to "12,50"), a trailing comma adds "00" ("12," to "12,00") and longer
        ' decimals are left alone; any other count appends ",00" ("12" to "12,00").
        Dim position As Integer = UBound(Split(appoggiostringa, ","))
        If position = 1 Then
            If appoggiostringa.LastIndexOf(",") = appoggiostringa.Length - 2 Then
                appoggio = "0"
            ElseIf appoggiostringa.LastIndexOf(",") = appoggiostringa.Length - 1 Then
                appoggio = "00"
            Else : appoggio = ""
            End If
        Else : appoggio = ",00"
        End If
        ' The padded text is written back, so the cell now holds a String.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = appoggiostringa & appoggio
        ' Cells 5, 7 and 8 follow the same padding rule as cell 4.
        Dim appoggiostringa2 As String = CType(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value, String)
        appoggio = ""
        Dim position2 As Integer = UBound(Split(appoggiostringa2, ","))
        If position2 = 1 Then
            If appoggiostringa2.LastIndexOf(",") = appoggiostringa2.Length - 2 Then
                appoggio = "0"
            ElseIf appoggiostringa2.LastIndexOf(",") = appoggiostringa2.Length - 1 Then
                appoggio = "00"
            Else : appoggio = ""
            End If
        Else : appoggio = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = appoggiostringa2 & appoggio
        Dim appoggiostringa3 As String = CType(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, String)
        appoggio = ""
        Dim position3 As Integer = UBound(Split(appoggiostringa3, ","))
        If position3 = 1 Then
            If appoggiostringa3.LastIndexOf(",") = appoggiostringa3.Length - 2 Then
                appoggio = "0"
            ElseIf appoggiostringa3.LastIndexOf(",") = appoggiostringa3.Length - 1 Then
                appoggio = "00"
            Else : appoggio = ""
            End If
        Else : appoggio = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = appoggiostringa3 & appoggio
        Dim appoggiostringa4 As String = CType(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value, String)
        appoggio = ""
        Dim position4 As Integer = UBound(Split(appoggiostringa4, ","))
        If position4 = 1 Then
            If appoggiostringa4.LastIndexOf(",") = appoggiostringa4.Length - 2 Then
                appoggio = "0"
            ElseIf appoggiostringa4.LastIndexOf(",") = appoggiostringa4.Length - 1 Then
                appoggio = "00"
            Else : appoggio = ""
            End If
        Else : appoggio = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = appoggiostringa4 & appoggio
        Dim appoggiostringa5 As String = ""
        Dim position5 As Integer
        ' The outer loop walks DataGridView2 rows 0 to 3 and the inner loop columns 0 to 3.
        For j As Integer = 0 To 3
            For k As Integer = 0 To 3
                If k <> 1 Then 'cosi lascio in pace i campi non numerici
                    appoggiostringa5 = CType(DataGridView2.Rows(j).Cells(k).Value, String)
                    appoggio = ""
                    position5 = UBound(Split(appoggiostringa5, ","))
                    If position5 = 1 Then
                        If appoggiostringa5.LastIndexOf(",") = appoggiostringa5.Length - 2 Then
                            appoggio = "0"
                        ElseIf appoggiostringa5.LastIndexOf(",") = appoggiostringa5.Length - 1 Then
                            appoggio = "00"
                        Else : appoggio = ""
                        End If
                    Else : appoggio = ",00"
                    End If
                    DataGridView2.Rows(j).Cells(k).Value = appoggiostringa5 & appoggio
                End If
            Next
        Next
        appoggiostringa5 = ""
        ' DataGridView3 keeps its two values in row 0, padded by the same rule.
        For j As Integer = 0 To 1
            appoggiostringa5 = CType(DataGridView3.Rows(0).Cells(j).Value, String)
            appoggio = ""
            position5 = UBound(Split(appoggiostringa5, ","))
            If position5 = 1 Then
                If appoggiostringa5.LastIndexOf(",") = appoggiostringa5.Length - 2 Then
                    appoggio = "0"
                ElseIf appoggiostringa5.LastIndexOf(",") = appoggiostringa5.Length - 1 Then
                    appoggio = "00"
                Else : appoggio = ""
                End If
            Else : appoggio = ",00"
            End If
            DataGridView3.Rows(0).Cells(j).Value = appoggiostringa5 & appoggio
        Next
    End Sub
End Class 'FINE
