' Fills the measure and payment lists from a Jet database over OLE DB. It filters and checks the
' quantity and price boxes, and enables Button5 only when every entry field is set and the amount
' in TextBox14 does not exceed unit price times quantity. Clicking Button5 first appends a
' computed row to DataGridView1 through inserisciriga, then folds that same last row into the
' per-rate totals of DataGridView2 and the grand totals of DataGridView3 through aggiornatotali.
' The two list loaders share one connection field, opening it when it is closed and closing it
' before they return. Errors in the loaders and in row insertion are shown in a message box and
' appended to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class DelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection shared by riempiMisura and riempiPagamento. Its database path is read from
    ''' Principale.TextBox5 when the form is created, so a later change to that box does not reach
    ''' this connection.
    ''' </summary>
    Dim objConnection As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private CLIENTE() As Integer
    ''' <summary>
    ''' Set to 1 by inserisciriga when a row is added with VAT text "0". While it holds 1, choosing
    ''' a non-Esente rate in ComboBox3 no longer hides the exemption controls.
    ''' </summary>
    Dim ARTIVA As Object
    ''' <summary>
    ''' The controls are declared WithEvents so that the Handles clauses below can bind to them.
    ''' </summary>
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
    ''' Setting Handled discards every typed key, so the VAT rate can only be picked from the list,
    ''' not typed.
    ''' </summary>
    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox3.KeyPress
        e.Handled = true
    End Sub
    ''' <summary>
    ''' Same as for ComboBox3: the measure can only be picked from the list.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = true
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = true
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModCliente.Show()
    End Sub

    ''' <summary>
    ''' Button3 becomes usable once a customer is picked. Button6 needs both at least one row in
    ''' DataGridView1 and a chosen payment; the same rule is applied again in Button5_Click.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Button3.Enabled = true
        Riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = true
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Riempidaticlienti()
    End Sub
    ''' <summary>
    ''' Reads the row count first, then reads exactly that many Nome values into ComboBox2. An empty
    ''' table leaves the list cleared and runs no second query.
    ''' </summary>
    Private Sub riempiMisura()
        'partiamo con il riempimento delle Misura
        On Error GoTo errhand
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As String
        SQL = "SELECT count(*) FROM Misura "
        Dim objCommand As New OleDb.OleDbCommand(SQL, objConnection)
        Dim objDataReader As OleDb.OleDbDataReader
        Dim n_t_ass As Integer
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        n_t_ass = CInt(objDataReader(0))
        objDataReader.Close()
        ' The count from the first query bounds the read loop. With 3 rows, k runs 0 to 2 and adds
        ' three names.
        If n_t_ass > 0 Then
            SQL = "SELECT Nome FROM Misura "
            Dim objCommand1 As New OleDb.OleDbCommand(SQL, objConnection)
            Dim objDataReader1 As OleDb.OleDbDataReader
            objDataReader1 = objCommand1.ExecuteReader()
            Dim k As Integer
            For k = 0 To n_t_ass - 1
                objDataReader1.Read()
                ComboBox2.Items.Add(objDataReader1(0))
            Next
            objDataReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Closes the first reader and the connection if they are still open, tells the user, then appends
' one line to Error.log in the startup folder. The line reads day/month/year, " Ora:" hour:minute,
' then the error number, the Erl value, the form name and the error description.
errhand:
        If Err.Number <> 0 Then
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errorfile As String
            Errorfile = Application.StartupPath & "\Error.log"
            Dim linea(17) As String
            linea(0) = Date.Now.Day.ToString : linea(1) = "/" : linea(2) = Date.Now.Month.ToString : linea(3) = "/" : linea(4) = Date.Now.Year.ToString : linea(5) = " Ora:" : linea(6) = Date.Now.Hour : linea(7) = ":" : linea(8) = Date.Now.Minute : linea(9) = " - Error Number: " : linea(10) = Err.Number : linea(11) = " Line:" : linea(12) = Err.Erl : linea(13) = " in Form " : linea(14) = Me.Name.ToString : linea(15) = " - Descrizione Tecnica: " : linea(16) = Err.Description : linea(17) = vbCrLf
            File.AppendAllText(Errorfile, String.Concat(linea))
        Else
            'non si è verificato nessun errore
        End If
    End Sub

    ''' <summary>
    ''' Same two-step pattern as riempiMisura, applied to the Pagamento table and ComboBox4.
    ''' ComboBox4 must have a value before Button6 is enabled.
    ''' </summary>
    Private Sub riempiPagamento()
        'partiamo con il riempimento dei Pagamento
        On Error GoTo errhand
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim SQL As String
        SQL = "SELECT count(*) FROM Pagamento "
        Dim objCommand As New OleDb.OleDbCommand(SQL, objConnection)
        Dim objDataReader As OleDb.OleDbDataReader
        Dim n_t_ass As Integer
        objDataReader = objCommand.ExecuteReader()
        objDataReader.Read()
        n_t_ass = CInt(objDataReader(0))
        objDataReader.Close()
        If n_t_ass > 0 Then
            SQL = "SELECT Nome FROM Pagamento "
            Dim objCommand1 As New OleDb.OleDbCommand(SQL, objConnection)
            Dim objDataReader1 As OleDb.OleDbDataReader
            objDataReader1 = objCommand1.ExecuteReader()
            Dim k As Integer
            For k = 0 To n_t_ass - 1
                objDataReader1.Read()
                ComboBox4.Items.Add(objDataReader1(0))
            Next
            objDataReader1.Close()
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Same recovery and logging as in riempiMisura.
errhand:
        If Err.Number <> 0 Then
            If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errorfile As String
            Errorfile = Application.StartupPath & "\Error.log"
            Dim linea(17) As String
            linea(0) = Date.Now.Day.ToString : linea(1) = "/" : linea(2) = Date.Now.Month.ToString : linea(3) = "/" : linea(4) = Date.Now.Year.ToString : linea(5) = " Ora:" : linea(6) = Date.Now.Hour : linea(7) = ":" : linea(8) = Date.Now.Minute : linea(9) = " - Error Number: " : linea(10) = Err.Number : linea(11) = " Line:" : linea(12) = Err.Erl : linea(13) = " in Form " : linea(14) = Me.Name.ToString : linea(15) = " - Descrizione Tecnica: " : linea(16) = Err.Description : linea(17) = vbCrLf
            File.AppendAllText(Errorfile, String.Concat(linea))
        Else
            'non si è verificato nessun errore
        End If
    End Sub

    ''' <summary>
    ''' Lets through digits, backspace (8) and comma (44) only. The comma is the decimal mark that
    ''' the Leave checks and inserisciriga expect.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Split on the comma gives UBound 0 for "3", 1 for "3,5" and 2 for "3,5,1". Only two or more
    ''' commas clear the box.
    ''' </summary>
    Private Sub TextBox10_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
        'controllo correttezza numero inserito
        If TextBox10.Text = "" Then : TextBox10.Text = "" : End If
        Dim numpunti As Integer
        Dim puntisplittati() As String
        puntisplittati = Split(TextBox10.Text, ",")
        numpunti = UBound(puntisplittati)
        If numpunti > 1 Then
            TextBox10.Text = ""
            MsgBox("Quantità NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Under On Error Resume Next, a conversion that fails leaves its variable at 0. The button
    ''' then enables only if all six fields are filled and TextBox14 is at most TextBox12 ×
    ''' TextBox10. For example, quantity 3 at 10,00 gives 30, so 25 enables the button and 35
    ''' disables it.
    ''' </summary>
    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        On Error Resume Next
        ' Strings multiplied by 1 are converted under the current culture, so "10,50" becomes 10.5
        ' where the comma is the decimal mark.
        Dim prezzoingresso As Double = TextBox14.Text * 1
        Dim prezzodigresso As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzoingresso <= prezzodigresso Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Button5 rule so that editing TextBox11 also refreshes the button.
    ''' </summary>
    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        On Error Resume Next
        Dim prezzoingresso As Double = TextBox14.Text * 1
        Dim prezzodigresso As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzoingresso <= prezzodigresso Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox10.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike TextBox10, an empty or malformed value becomes "0,00" here. "1,2,3" gives UBound 2
    ''' and is reset.
    ''' </summary>
    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        'controllo correttezza cifra inserita
        If TextBox12.Text = "" Then : TextBox12.Text = "0,00" : End If
        Dim numpunti As Integer
        Dim puntisplittati() As String
        puntisplittati = Split(TextBox12.Text, ",")
        numpunti = UBound(puntisplittati)
        If numpunti > 1 Then
            TextBox12.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub

    ''' <summary>
    ''' Clears the "0,00" placeholder on click, so typing does not append to it.
    ''' </summary>
    Private Sub TextBox12_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox12.MouseClick
        If TextBox12.Text = "0,00" Then
            TextBox12.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same Button5 rule as in TextBox10_TextChanged. The extra assignment when TextBox14 is
    ''' non-empty gives the same value as the multiplication above.
    ''' </summary>
    Private Sub TextBox12_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        On Error Resume Next
        Dim prezzoingresso As Double = TextBox14.Text * 1
        If TextBox14.Text <> "" Then
            prezzoingresso = TextBox14.Text
        End If
        Dim prezzodigresso As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzoingresso <= prezzodigresso Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as TextBox10.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same placeholder and comma check as TextBox12_Leave.
    ''' </summary>
    Private Sub TextBox14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
        'controllo correttezza cifra inserita
        If TextBox14.Text = "" Then : TextBox14.Text = "0,00" : End If
        Dim numpunti As Integer
        Dim puntisplittati() As String
        puntisplittati = Split(TextBox14.Text, ",")
        numpunti = UBound(puntisplittati)
        If numpunti > 1 Then
            TextBox14.Text = "0,00"
            MsgBox("Cifra NON corretta")
        End If
    End Sub
    Private Sub TextBox14_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox14.MouseClick
        If TextBox14.Text = "0,00" Then
            TextBox14.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Same Button5 rule, rerun when the amount in TextBox14 changes.
    ''' </summary>
    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged
        On Error Resume Next
        Dim prezzoingresso As Double = TextBox14.Text * 1
        Dim prezzodigresso As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzoingresso <= prezzodigresso Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Picking a measure reruns the Button5 rule. Here TextBox14 is converted without the * 1,
    ''' which gives the same number.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Dim prezzoingresso As Double = TextBox14.Text
        Dim prezzodigresso As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzoingresso <= prezzodigresso Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reruns the Button5 rule, then toggles the exemption controls.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        On Error Resume Next
        Dim prezzoingresso As Double = TextBox14.Text
        Dim prezzodigresso As Double = TextBox12.Text * 1 * TextBox10.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And prezzoingresso <= prezzodigresso Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' "Esente" shows ComboBox6, TextBox13 and their labels. Any other rate hides them only
        ' while ARTIVA is not 1.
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
    ''' Button6 is decided before the row is added: Button3 must be enabled (a customer picked) and
    ''' a payment chosen. inserisciriga must run before aggiornatotali, because the totals read the
    ''' last row of DataGridView1.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Button3.Enabled And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        inserisciriga()
        aggiornatotali()
    End Sub
    ''' <summary>
    ''' Adds the newest row of DataGridView1 to the totals. Its cell 5 goes into column 0, cell 7
    ''' into column 2 and cell 8 into column 3 of the chosen DataGridView2 row, and cells 7 and 8
    ''' also go into row 0 of DataGridView3.
    ''' </summary>
    Private Sub aggiornatotali()
        Dim posizione As Integer
        Dim scelta As Integer = 0
        ' VAT text picks the DataGridView2 row: Esente or FIVA1 row 0, FIVA2 row 1, FIVA3 row 2,
        ' FIVA4 row 3 (the form's rates, as the load and the print use them). Any other text leaves
        ' scelta at 0, so it adds to the first row. DataGridView2 needs at least four rows.
        Select Case ComboBox3.Text
            Case Is = "Esente", CStr(FIVA1)
                scelta = 0
                posizione = FIVA1
            Case Is = CStr(FIVA2)
                scelta = 1
                posizione = FIVA2
            Case Is = CStr(FIVA3)
                scelta = 2
                posizione = FIVA3
            Case Is = CStr(FIVA4)
                scelta = 3
                posizione = FIVA4
        End Select
        ' The sums build up, so each click adds once. Clicking twice for the same line counts it
        ' twice.
        DataGridView2.Rows(scelta).Cells(0).Value = (DataGridView2.Rows(scelta).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        DataGridView2.Rows(scelta).Cells(2).Value = (DataGridView2.Rows(scelta).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1))
        DataGridView2.Rows(scelta).Cells(3).Value = (DataGridView2.Rows(scelta).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 row 0 holds the running sums of cells 7 and 8 across every rate.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
    End Sub
    ''' <summary>
    ''' Fills one new DataGridView1 row. Cell 0 is the measure, 1 the quantity, 2 ComboBox5, 3
    ''' TextBox11, 4 the unit price, 6 the VAT rate, 7 the amount from TextBox14, 5 the line total
    ''' and 8 the value from the last step.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo errgest
        ' The row is added first, and every later cell write targets Rows.Count - 1.
        DataGridView1.Rows.Add(1)
        Dim decimali1
        ' Exactly one comma means the decimals are already typed. Otherwise ",00" is appended, so
        ' "12" is stored as "12,00" and "12,5" stays "12,5".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimali1 = ""
        Else
            decimali1 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & decimali1
        ' A rate of "0" is stored as the number 0, sets ARTIVA to 1 and disables ComboBox6.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        Dim decimali2
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimali2 = ""
        Else
            decimali2 = ",00"
        End If
        ' The text is converted to a number and back before the suffix is added, so "25" is stored
        ' as "25,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (TextBox14.Text * 1) & decimali2
        'calcola il totale per i negozi
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        'calcola la perdita per i negozi
        Dim scontoedurata As Double
        ' With quantity 3 at 12,00, cell 5 is 36. With 25,00 in cell 7 the difference is 11, and
        ' at rate 22 cell 8 becomes 11 + 2.42 = 13.42.
        scontoedurata = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = scontoedurata + (scontoedurata * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))
' Same message and Error.log line as the list loaders; there is no connection to close here.
errgest:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errorfile As String
            Errorfile = Application.StartupPath & "\Error.log"
            Dim linea(17) As String
            linea(0) = Date.Now.Day.ToString : linea(1) = "/" : linea(2) = Date.Now.Month.ToString : linea(3) = "/" : linea(4) = Date.Now.Year.ToString : linea(5) = " Ora:" : linea(6) = Date.Now.Hour : linea(7) = ":" : linea(8) = Date.Now.Minute : linea(9) = " - Error Number: " : linea(10) = Err.Number : linea(11) = " Line:" : linea(12) = Err.Erl : linea(13) = " in Form " : linea(14) = Me.Name.ToString : linea(15) = " - Descrizione Tecnica: " : linea(16) = Err.Description : linea(17) = vbCrLf
            File.AppendAllText(Errorfile, String.Concat(linea))
        Else
            'non si è verificato nessun errore
        End If
    End Sub
    ''' <summary>
    ''' Emptying the fields fires their TextChanged and SelectedIndexChanged handlers, which disable
    ''' Button5 until a new line is complete. TextBox12 and TextBox14 are left empty rather than
    ''' "0,00".
    ''' </summary>
    Private Sub cancellariga()
        'resetta the textbox in fase di inserimento e prepara le strutture per la nuova riga
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

End Class
