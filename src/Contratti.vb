' Manages a contracts window: it loads contract types into a grid and two combos, fills the header
' fields from DatiFatture, and lists customers. For the selected customer it shows their registry
' data and the invoices and quotations linked to them. ComboBox1 holds the display names and
' ComboBox2 holds the IDs at the same indices, so a change in one moves the other. Moving
' ComboBox2 runs riempidaticlienti, which sets the shared CFCli and PIVACli values that both grid
' fillers filter on. Each loader opens the shared objConnection if it is closed and closes it
' again on normal exit. Most loaders count rows first, then read exactly that many.
Imports System.Data.OleDb

Partial Public Class Contratti
    Inherits System.Windows.Forms.Form

    Private Sub Contratti_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The Exists checks mean repeated loads leave existing folders alone, and Contratti is
        ' created before its Allegati subfolder.
        If Not IO.Directory.Exists(Principale.PercorsoDati & "\Contratti") Then IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti")
        If Not IO.Directory.Exists(Principale.PercorsoDati & "\Contratti\Allegati") Then IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\Allegati")

    End Sub

    Private Sub Contratti_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' Order matters: when riempicomboclienti selects a customer, the combo handlers run
        ' riempidaticlienti, which sets CFCli and PIVACli before the two grid fills that follow.
        LoadTipologieContratti()
        riempicampi()
        riempicomboclienti()
        riempiGRIGLIAfatture()
        riempiGRIGLIAPreventivi()
        TextBox2.Focus()
        ' Avvio is reset only after all the initial fills have run, just before the contract list
        ' is loaded.
        Avvio = 0
        LoadContratti()
    End Sub
    Private Sub LoadTipologieContratti()
        ' Clears the grid and both combos first, so each call rebuilds them rather than appending
        ' to them.
        DataGridView2.Rows.Clear()
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As OleDbCommand
        Dim contoriga As Integer
        Dim adapter As OleDbDataReader
        ' The count decides how many times the loop below calls Read, so both queries must use the
        ' same Eliminato<>1 filter.
        Dim SQL As String = "SELECT Count(*) FROM ContrattiTipologia WHERE Eliminato<>1"
        comando = New OleDbCommand(SQL, Me.objConnection)
        adapter = comando.ExecuteReader
        adapter.Read()
        contoriga = adapter.Item(0)
        adapter.Close()
        If contoriga > 0 Then
            SQL = "SELECT * FROM ContrattiTipologia WHERE Eliminato<>1"
            comando = New OleDbCommand(SQL, Me.objConnection)
            adapter = comando.ExecuteReader
            ' Fields go to grid columns 0, 1 and 3 in order, and field 3 goes to column 2.
            For i As Integer = 0 To contoriga - 1 Step 1
                adapter.Read()
                DataGridView2.Rows.Add(1)
                DataGridView2.Item(0, i).Value = adapter.Item(0)
                DataGridView2.Item(1, i).Value = adapter.Item(1)
                DataGridView2.Item(3, i).Value = adapter.Item(2)
                ' Keeps only the first 10 characters, e.g. "dd/mm/yyyy hh:mm:ss" becomes
                ' "dd/mm/yyyy"; the value needs at least 10 characters or Substring throws.
                DataGridView2.Item(2, i).Value = adapter.Item(3).ToString.Substring(0, 10)
                ' ComboBox3 gets the type name and ComboBox4 the type ID at the same index, so an
                ' index picked in one is valid in the other.
                ComboBox3.Items.Add(adapter.Item(1).ToString)
                ComboBox4.Items.Add(adapter.Item(0))
            Next
            adapter.Close()
        End If
        Try
            ' Uses the caret position from SelectionStart as the index; any exception, such as one
            ' from an empty list, is swallowed and leaves nothing selected.
            ComboBox3.SelectedIndex = ComboBox3.SelectionStart
            ComboBox4.SelectedIndex = ComboBox4.SelectionStart
        Catch ex As Exception
        End Try

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Shows the next sequential number after the active types, e.g. 4 active rows give 5.
        TextBox1.Text = contoriga + 1
    End Sub
    Public Sub riempiGRIGLIAPreventivi()
        ' In VB a Nothing string compares equal to "", so this exits both when no customer has
        ' been read yet and when the customer has neither tax code nor VAT number.
        If CFCli = "" And PIVACli = "" Then Exit Sub

        On Error GoTo errorHandler
        DataGridView4.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As OleDbCommand
        Dim contoriga As Integer
        Dim adapter As OleDbDataReader
        ' OleDb binds ? placeholders by position, so CF must be added before Piva. The <>'' guards
        ' stop an empty code matching every link row that also has an empty code.
        Dim SQL As String = "SELECT Count(*) FROM ClientePreventivo WHERE (CF=? AND CF<>'') OR (Piva=? AND Piva<>'')"
        comando = New OleDbCommand(SQL, Me.objConnection)
        comando.Parameters.AddWithValue("?", If(CFCli, ""))
        comando.Parameters.AddWithValue("?", If(PIVACli, ""))
        adapter = comando.ExecuteReader
        adapter.Read()
        contoriga = adapter.Item(0)
        adapter.Close()
        Dim comando2 As OleDbCommand
        Dim adapter2 As OleDbDataReader
        If contoriga > 0 Then
            SQL = "SELECT * FROM ClientePreventivo WHERE (CF=? AND CF<>'') OR (Piva=? AND Piva<>'')"
            comando = New OleDbCommand(SQL, Me.objConnection)
            comando.Parameters.AddWithValue("?", If(CFCli, ""))
            comando.Parameters.AddWithValue("?", If(PIVACli, ""))
            adapter = comando.ExecuteReader
            For i As Integer = 0 To contoriga - 1 Step 1
                adapter.Read()
                DataGridView4.Rows.Add(1)
                ' Field 0 of each link row is a quotation ID, looked up in Preventivi with a
                ' second reader while the outer one stays open.
                SQL = "SELECT * FROM Preventivi WHERE ID=" & adapter.Item(0).ToString
                comando2 = New OleDbCommand(SQL, Me.objConnection)
                adapter2 = comando2.ExecuteReader
                adapter2.Read()
                DataGridView4.Rows(i).Cells(0).Value = adapter2.Item(0).ToString
                ' Joins fields 2, 3 and 4 with slashes, e.g. 3, 5 and 24 give "3/5/24".
                DataGridView4.Rows(i).Cells(2).Value = adapter2.Item(2).ToString & "/" & adapter2.Item(3).ToString & "/" & adapter2.Item(4).ToString
                DataGridView4.Rows(i).Cells(1).Value = adapter2.Item(1).ToString
                adapter2.Close()

            Next
            adapter.Close()
            ' Closing here and again below is harmless because both closes check State first.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        ' Shows the error number and form name, then appends one line to Error.log beside the
        ' executable, stamped with day/month/year and hour:minute.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same flow as riempiGRIGLIAPreventivi, but it reads ClienteFattura links and Fatture rows
    ''' into DataGridView5.
    ''' </summary>
    Public Sub riempiGRIGLIAfatture()
        If CFCli = "" And PIVACli = "" Then Exit Sub
        On Error GoTo errorHandler
        DataGridView5.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As OleDbCommand
        Dim contoriga As Integer
        Dim adapter As OleDbDataReader
        Dim SQL As String = "SELECT Count(*) FROM ClienteFattura WHERE (CF=? AND CF<>'') OR (Piva=? AND Piva<>'')"
        comando = New OleDbCommand(SQL, Me.objConnection)
        comando.Parameters.AddWithValue("?", If(CFCli, ""))
        comando.Parameters.AddWithValue("?", If(PIVACli, ""))
        adapter = comando.ExecuteReader
        adapter.Read()
        contoriga = adapter.Item(0)
        adapter.Close()
        Dim comando2 As OleDbCommand
        Dim adapter2 As OleDbDataReader
        If contoriga > 0 Then
            ' The filter and parameter order must match the count query above, or the loop reads a
            ' different number of rows than it expects.
            SQL = "SELECT * FROM ClienteFattura WHERE (CF=? AND CF<>'') OR (Piva=? AND Piva<>'')"
            comando = New OleDbCommand(SQL, Me.objConnection)
            comando.Parameters.AddWithValue("?", If(CFCli, ""))
            comando.Parameters.AddWithValue("?", If(PIVACli, ""))
            adapter = comando.ExecuteReader
            For i As Integer = 0 To contoriga - 1 Step 1
                adapter.Read()
                DataGridView5.Rows.Add(1)
                ' Field 0 of the link row is the invoice ID; the Fatture row gives the ID, a
                ' number in cell 1, and a slash-joined date built from fields 2 to 4.
                SQL = "SELECT * FROM Fatture WHERE ID=" & adapter.Item(0).ToString
                comando2 = New OleDbCommand(SQL, Me.objConnection)
                adapter2 = comando2.ExecuteReader
                adapter2.Read()
                DataGridView5.Rows(i).Cells(0).Value = adapter2.Item(0).ToString
                DataGridView5.Rows(i).Cells(2).Value = adapter2.Item(2).ToString & "/" & adapter2.Item(3).ToString & "/" & adapter2.Item(4).ToString
                DataGridView5.Rows(i).Cells(1).Value = adapter2.Item(1).ToString
                adapter2.Close()

            Next
            adapter.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds the customer list sorted by company name, then surname, then first name.
    ''' </summary>
    Private Sub riempicomboclienti()
        On Error GoTo errorHandler
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As OleDbCommand
        Dim contoriga As Integer
        Dim adapter As OleDbDataReader
        Dim SQL As String = "SELECT count(*) FROM Anagrafica"
        comando = New OleDbCommand(SQL, Me.objConnection)
        adapter = comando.ExecuteReader
        adapter.Read()
        contoriga = adapter.Item(0)
        adapter.Close()
        If contoriga > 0 Then
            SQL = "SELECT ID,RagioneSociale,Cognome,Nome FROM Anagrafica ORDER BY RagioneSociale, Cognome, Nome"
            comando = New OleDbCommand(SQL, Me.objConnection)
            adapter = comando.ExecuteReader
            For i As Integer = 0 To contoriga - 1 Step 1
                adapter.Read()
                ' A row with a company name shows as "Company (Surname Name)", and one without
                ' shows as "Surname Name".
                If adapter.Item(1).ToString <> "" Then
                    ComboBox1.Items.Add(adapter.Item(1) & " (" & adapter.Item(2) & " " & adapter.Item(3) & ")")
                Else
                    ComboBox1.Items.Add(adapter.Item(2) & " " & adapter.Item(3))
                End If
                ' ComboBox2 receives the ID in the same order, which keeps the index alignment
                ' with ComboBox1 that the selection handlers rely on.
                ComboBox2.Items.Add(adapter.Item(0))
            Next
            adapter.Close()

            ' With no preset customer ID the caret position is used as the index; otherwise the
            ' preset ID is found in ComboBox2 and that index is copied to ComboBox1.
            If TextBoxIDCli.Text = "" Then
                ComboBox1.SelectedIndex = ComboBox1.SelectionStart
            Else
                ComboBox2.SelectedItem = TextBoxIDCli.Text
                ' FindStringExact matches on the item text, so it finds the ID even when the items
                ' are stored as numbers rather than strings.
                ComboBox2.SelectedIndex = ComboBox2.FindStringExact(TextBoxIDCli.Text)
                ComboBox1.SelectedIndex = ComboBox2.SelectedIndex
            End If

        Else
            ' With an empty registry both combos stay empty and the user is warned instead.
            MsgBox("Nessun Cliente in Anagrafica!" & vbCrLf & "Il carrello non potrà essere realizzato.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies the first DatiFatture row into the header text boxes; field positions follow the
    ''' table's column order.
    ''' </summary>
    Private Sub riempicampi()
        On Error GoTo errorHandler
        Dim comando As OleDbCommand
        Dim adapter As OleDbDataReader
        Dim cmd As New OleDbCommand
        ' This local Integer shares its name with the DatiFatt window opened by Button13, but
        ' inside this method it holds only the row count.
        Dim DatiFatt As Integer
        If objConnection.State = ConnectionState.Closed Then
            'conto il numero delle impostazioni
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Dim SQL As String = "SELECT count(*) FROM DatiFatture"
        comando = New OleDbCommand(SQL, Me.objConnection)
        adapter = comando.ExecuteReader
        adapter.Read()
        DatiFatt = adapter.Item(0)
        adapter.Close()
        ' With no DatiFatture row the method closes the connection and returns, leaving the fields
        ' as they were.
        If DatiFatt = 0 Then
            objConnection.Close()
            Exit Sub
        End If
        SQL = "SELECT * FROM DatiFatture"
        comando = New OleDbCommand(SQL, Me.objConnection)
        adapter = comando.ExecuteReader


        adapter.Read()
        TextBox6.Text = adapter.Item(1).ToString
        TextBox7.Text = adapter.Item(2).ToString
        TextBox8.Text = adapter.Item(3).ToString
        TextBox10.Text = adapter.Item(4).ToString
        TextBox12.Text = adapter.Item(5).ToString
        TextBox13.Text = adapter.Item(6).ToString
        TextBox14.Text = adapter.Item(7).ToString
        TextBox11.Text = adapter.Item(8).ToString
        ' The logo path is cleared first, so a missing or empty path leaves the box blank rather
        ' than showing a stale value.
        TextBox38.Text = ""
        'Logo
        If adapter.Item(10).ToString <> "" AndAlso IO.File.Exists(adapter.Item(10)) Then
            TextBox38.Text = adapter.Item(10)
            ' Image.FromFile keeps the file open while the image is in use; Logo stores the same
            ' path for use elsewhere.
            PictureBox1.Image = Image.FromFile(adapter.Item(10))
            Logo = adapter.Item(10)
        End If
        adapter.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub
    Private Sub Button13_Click(sender As System.Object, e As System.EventArgs) Handles Button13.Click
        ' Closes any open copy of the DatiFatt window, then reopens it as a child of the
        ' Principale MDI container.
        DatiFatt.Close()
        DatiFatt.MdiParent = Principale
        DatiFatt.Show()
    End Sub

    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click
        ' Rereads DatiFatture so the header fields show the stored values.
        riempicampi()

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Copying the index keeps the ID combo aligned, and the change fires
        ' ComboBox2_SelectedIndexChanged.
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged


        ' Must run first, because it sets CFCli and PIVACli for the grid fills below; the selected
        ' quotation and invoice boxes are cleared because they belong to the previous customer.
        riempidaticlienti()
        TextBox28.Text = ""
        TextBox29.Text = ""
        TextBox30.Text = ""
        TextBox31.Text = ""
        DataGridView4.Rows.Clear()
        DataGridView5.Rows.Clear()
        riempiGRIGLIAfatture()
        riempiGRIGLIAPreventivi()
        ' The contract list is reloaded on a customer change only when RadioButton5 is checked.
        If RadioButton5.Checked Then LoadContratti()

    End Sub

    Private Sub riempidaticlienti()
        ' Skips IDs that are not numeric and the values "0" and "-1", which also keeps the ID used
        ' in the query below numeric.
        If Not IsNumeric(ComboBox2.Items(ComboBox2.SelectedIndex).ToString) Or ComboBox2.Items(ComboBox2.SelectedIndex).ToString = "0" Or ComboBox2.Items(ComboBox2.SelectedIndex).ToString = "-1" Then Exit Sub
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox24.Text = ""
        TextBox23.Text = ""
        TextBox17.Text = ""
        TextBox16.Text = ""
        TextBox18.Text = ""
        TextBox25.Text = ""
        TextBox15.Text = ""
        TextBox22.Text = ""

        On Error GoTo errorHandler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As OleDbCommand
        Dim adapter As OleDbDataReader
        ' The ID is concatenated straight into the SQL; the numeric check above limits what can
        ' reach it.
        Dim SQL As String = "SELECT * FROM Anagrafica WHERE ID=" & ComboBox2.Items(ComboBox2.SelectedIndex).ToString & ""
        comando = New OleDbCommand(SQL, Me.objConnection)
        adapter = comando.ExecuteReader
        adapter.Read()
        TextBox20.Text = adapter.Item(1).ToString
        TextBox19.Text = adapter.Item(2).ToString
        TextBox21.Text = adapter.Item(3).ToString
        TextBox24.Text = adapter.Item(7).ToString
        TextBox23.Text = adapter.Item(8).ToString
        TextBox17.Text = adapter.Item(9).ToString
        TextBox16.Text = adapter.Item(10).ToString
        TextBox18.Text = adapter.Item(11).ToString
        TextBox25.Text = adapter.Item(17).ToString
        TextBox15.Text = adapter.Item(4).ToString
        ' Field 4 is the tax code and field 17 the VAT number; both also go into the form-wide
        ' values used by the grid fillers.
        CFCli = adapter.Item(4).ToString
        PIVACli = adapter.Item(17).ToString
        TextBox22.Text = adapter.Item(31).ToString
        adapter.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
errorHandler:
        MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description() & vbCrLf)
        Exit Sub
    End Sub


    Private Sub DataGridView4_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        ' Copies the clicked quotation's ID into TextBox30 and its number and date as "number -
        ' date" into TextBox28.
        TextBox30.Text = DataGridView4.Item(0, DataGridView4.CurrentRow.Index).Value
        TextBox28.Text = DataGridView4.Item(1, DataGridView4.CurrentRow.Index).Value & " - " & DataGridView4.Item(2, DataGridView4.CurrentRow.Index).Value
    End Sub

    Private Sub DataGridView4_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    Private Sub DataGridView5_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView5.CellClick
        ' Same as the quotation grid: the invoice ID goes to TextBox31 and "number - date" goes to
        ' TextBox29.
        TextBox31.Text = DataGridView5.Item(0, DataGridView5.CurrentRow.Index).Value
        TextBox29.Text = DataGridView5.Item(1, DataGridView5.CurrentRow.Index).Value & " - " & DataGridView5.Item(2, DataGridView5.CurrentRow.Index).Value
    End Sub

    Private Sub DataGridView5_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView5.CellContentClick

    End Sub
End Class
