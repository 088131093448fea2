' Removes content from a receipt form and refreshes it. A right-click on a line of DataGridView1
' asks for confirmation, subtracts that line's amounts from the per-rate rows of DataGridView2 and
' the totals in DataGridView3, then removes the line. Button8 clears all lines and the customer
' fields on screen only. Button6 deletes the selected receipt from the database and logs the
' deletion, then riempicombofatture runs. Choosing a year in ComboBox1 fills ComboBox9 with that
' year's months. The database methods open the shared objConnection when it is closed, and any
' runtime error jumps to a PROC_ERR label that shows a message and appends a line to Error.log in
' the startup folder.
Imports MySql.Data.MySqlClient

Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a right-button press on a non-empty grid can delete. It acts on the current row, which
    ''' may differ from the row under the pointer, and only after a Yes to a prompt that shows cell
    ''' 2 of that row.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error, such as an empty rate cell on which ToString is called, jumps to
        ' PROC_ERR and skips controlloartiva.
        On Error GoTo PROC_ERR
        If e.Button = Windows.Forms.MouseButtons.Right _
         And DataGridView1.Rows.Count > 0 Then

            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                Dim datagridindex As Integer = 0
                Dim indice As Integer
                Dim stringaaliquota As String

                stringaaliquota = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                ' The line's rate (cell 6) maps to the row order of DataGridView2: Esente or FIVA1
                ' is row 0, FIVA2 row 1, FIVA3 row 2, FIVA4 row 3, as when the line was added. Any
                ' other text keeps the default of row 0.
                If stringaaliquota = "Esente" Or stringaaliquota = CStr(FIVA1) Then
                    datagridindex = 0
                    indice = FIVA1
                ElseIf stringaaliquota = CStr(FIVA2) Then
                    datagridindex = 1
                    indice = FIVA2
                ElseIf stringaaliquota = CStr(FIVA3) Then
                    datagridindex = 2
                    indice = FIVA3
                ElseIf stringaaliquota = CStr(FIVA4) Then
                    datagridindex = 3
                    indice = FIVA4
                End If
                ' These subtractions read the current row, so they must run before RemoveAt below;
                ' afterwards CurrentRow points at another row or none. Cell 5 (gross) comes off
                ' column 0, and cells 7 (discount) and 8 (total) come off columns 2 and 3 of the
                ' rate row and off the grand totals in DataGridView3.
                DataGridView2.Rows(datagridindex).Cells(0).Value = DataGridView2.Rows(datagridindex).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(datagridindex).Cells(2).Value = DataGridView2.Rows(datagridindex).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(datagridindex).Cells(3).Value = DataGridView2.Rows(datagridindex).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' The cells hold Object values, so these subtractions are late-bound; text such as
                ' "0,00" is converted to a number under the current culture first. For example, a
                ' line with 2 in cell 7 and 10 in cell 8 lowers DataGridView3 cell 0 by 2 and cell
                ' 1 by 10, the same amounts taken from its rate row.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' When the last line goes, the totals are set back to the literal "0,00" rather
                ' than left at whatever the subtractions produced, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    ' Rows 0 to 3 are the four rate rows chosen above; column 1 of each row is
                    ' left as it is.
                    For I As Integer = 0 To 3
                        DataGridView2.Rows(I).Cells(0).Value = "0,00"
                        DataGridView2.Rows(I).Cells(2).Value = "0,00"
                        DataGridView2.Rows(I).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
        End If
        ' This sits outside both Ifs, so it runs on every mouse press that reaches it, whether the
        ' row was deleted, the prompt was refused or another button was pressed.
        controlloartiva()
PROC_ERR:
        If Err.Number <> 0 Then
            ' Str puts a leading space before a non-negative number, which separates the error
            ' number from the preceding word.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = Application.StartupPath & "\Error.log"
            ' Day, month, hour and minute are written without zero padding, so single-digit values
            ' take one character.
            System.IO.File.AppendAllText(sFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub


    ''' <summary>
    ''' Scans the lines in order. The first line whose rate cell equals "0" sets ARTIVA to 1, shows
    ''' ComboBox6 disabled together with TextBox13 and both labels, and ends the loop. Every other
    ''' line sets ARTIVA to 0 and hides them, so with no "0" line the last line decides. With no
    ''' lines the loop does not run, and ARTIVA and the controls keep their previous state.
    ''' </summary>
    Private Sub controlloartiva()
        For index As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(index).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next index
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Nothing is deleted from the database here; only the on-screen receipt is emptied.
        If MsgBox("Cancellare tutte le righe della ricevuta fiscale?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Resets the lines, the four rate rows and the grand totals, then TextBox23 and the customer
    ''' fields. Unlike the last-line path of the right-click delete, it leaves Button6 and ARTIVA
    ''' unchanged.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo PROC_ERR
        DataGridView1.Rows.Clear()
        For I As Integer = 0 To 3
            DataGridView2.Rows(I).Cells(0).Value = "0,00"
            DataGridView2.Rows(I).Cells(2).Value = "0,00"
            DataGridView2.Rows(I).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
PROC_ERR:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(sFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Blanks the text of ComboBox8 and eleven text boxes; the items in ComboBox8's list are not
    ''' removed.
    ''' </summary>
    Private Sub cancelladaticliente()
        ComboBox8.Text = ""
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox22.Text = ""
    End Sub


    Private Sub ComboBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Every typed character is discarded, so ComboBox4 changes only through its list or
        ' navigation keys.
        e.Handled = True
    End Sub


    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Comparison binds tighter than And, so "= True" applies to Button5 alone. The result is
        ' the same: Button6 is enabled only when both Button3 and Button5 are.
        If Button3.Enabled And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Each click replaces PrintDialog1 with a new dialog. Its result is not read, so no
        ' printing starts from here.
        PrintDialog1 = New PrintDialog()

        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Reads the Materiale row whose CodInterno equals ComboBox5's text and copies columns 1 and 5
    ''' of SELECT *, by position, into TextBox11 and TextBox12. Only the first matching row is read.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo PROC_ERR
        ' Opened only if closed, and closed after the read, also on the error path below.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim idriga As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim sql As String

        Dim codice As String

        codice = ComboBox5.Text

        sql = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        idriga = New MySqlCommand(sql, objConnection)
        idriga.Parameters.AddWithValue("@CodInterno", codice)
        objReader = idriga.ExecuteReader()
        ' If no material has this code, Read returns False and reading column 1 raises an error
        ' handled at PROC_ERR.
        objReader.Read()
        TextBox11.Text = objReader(1).ToString
        TextBox12.Text = objReader(5).ToString
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


PROC_ERR:
        If Err.Number <> 0 Then
            ' objReader is still Nothing when the error came before ExecuteReader returned, hence
            ' the check.
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(sFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'sicuro che vuoi cancellare la ricevuta fiscale? se si cancella e torna al riempicombo fatture
        If MsgBox("Eliminare la Ricevuta Fiscale N°" _
            & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' eliminafattura reports success, absence and errors itself, so riempicombofatture
            ' runs after it in every case.
            eliminafattura()
            riempicombofatture()
        End If
        ' Whether or not the user confirms, these controls end up disabled.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Finds the receipt by number and year. If one exists, it takes the ID from the first matching
    ''' row and deletes, in order, its lines in ContenutoRicevutaFiscale, the RicevuteFiscali row,
    ''' and any Table01 rows whose CampoA7 equals that ID. It then inserts an Operazioni entry with
    ''' the user taken from Principale.TextBox6. Each statement takes effect on its own, so an error
    ''' partway through leaves the earlier deletes done.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo PROC_ERR
        Dim oCmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        oCmd.Connection = objConnection

        Dim sql As String
        Dim sqlcmd As MySqlCommand
        Dim reader As MySqlDataReader
        Dim ID As Integer
        Dim qobj As Object

        Dim oggi As Date
        Dim giorno, mese, anno As Integer
        oggi = Date.Now.Date
        giorno = oggi.Day
        mese = oggi.Month
        anno = oggi.Year

        ' The count decides between the delete path and the "Nessun dato" message. If several rows
        ' share the number and year, only the first ID read below is deleted.
        sql = "SELECT count(*) FROM RicevuteFiscali WHERE Numero=@Numero AND Anno=@Anno"
        sqlcmd = New MySqlCommand(sql, objConnection)
        sqlcmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        sqlcmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        reader = sqlcmd.ExecuteReader
        reader.Read()
        qobj = reader(0)
        reader.Close()

        If qobj > 0 Then


            sql = "SELECT ID FROM RicevuteFiscali WHERE Numero=@Numero AND Anno=@Anno"
            sqlcmd = New MySqlCommand(sql, objConnection)
            sqlcmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
            sqlcmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            reader = sqlcmd.ExecuteReader
            reader.Read()
            ID = CInt(reader(0))
            reader.Close()

            ' Lines go before their header. For example, ID 42 builds "DELETE FROM
            ' ContenutoRicevutaFiscale WHERE Fattura=42".
            sql = "DELETE FROM ContenutoRicevutaFiscale WHERE Fattura=" & ID & ""
            Dim idriga As New MySqlCommand(sql, objConnection)
            Dim contatore As MySqlDataAdapter
            contatore = idriga.ExecuteScalar


            sql = "DELETE FROM RicevuteFiscali WHERE ID=" & ID & ""
            Dim idriga0076 As New MySqlCommand(sql, objConnection)
            Dim contatore0076 As MySqlDataAdapter = idriga0076.ExecuteScalar

            Dim countRef As Integer
            ' Here the ID is compared as quoted text with CampoA7, and the DELETE below runs only
            ' when that count is above zero.
            sql = "SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & ID & "'"
            Dim idriga007c As New MySqlCommand(sql, objConnection)
            Dim objReader007c As MySqlDataReader
            objReader007c = idriga007c.ExecuteReader()
            objReader007c.Read()
            countRef = objReader007c(0)
            objReader007c.Close()

            If CInt(countRef) > 0 Then
                sql = "DELETE FROM Table01 WHERE CampoA7='" & ID & "'"
                Dim idriga006 As New MySqlCommand(sql, objConnection)
                Dim contatore006 As MySqlDataAdapter = idriga006.ExecuteScalar
            End If



            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim oggetto As String
            oggetto = Principale.TextBox6.Text
            ' Data receives the date formatted by Principale.DataMySql with "D". Ora receives that
            ' same date followed by hour:minute:second without zero padding. Testo and Utente are
            ' passed as parameters.
            sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
            Dim cmd As MySqlCommand = New MySqlCommand(sql, objConnection)
            cmd.Parameters.AddWithValue("@Testo", "Eliminata la Ricevuta Fiscale N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            cmd.Parameters.AddWithValue("@Utente", oggetto)
            Dim dataAd As MySqlDataAdapter = cmd.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            MsgBox("Ricevuta Fiscale eliminata")
        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)

        End If

PROC_ERR:
        If Err.Number <> 0 Then
            ' reader is Nothing if the failure came before the first ExecuteReader returned.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(sFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Allows only digits, backspace (code 8) and comma (code 44), so a period or minus sign
        ' typed here is dropped.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" placeholder so a new amount can be typed; any other content
        ' stays.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub


    Private Sub ComboBox1_KeyPress1(sender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' As with ComboBox4, typed characters are discarded.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Two literal texts act as markers. A real year loads its months, empties and disables the
        ' number list, and clears the on-screen receipt. The "no receipts" text disables the three
        ' lists. The prompt "Selezionare un Anno." changes nothing.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna ricevuta fiscale emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Counts the distinct months of the chosen year, then reads exactly that many rows from the
    ''' same DISTINCT query into ComboBox9.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo PROC_ERR
        'leggo il totale delle fatture per controllare che ci sia almeno una fattura

        Dim oCmd As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        oCmd.Connection = objConnection
        Dim sql As String
        Dim sqlcmd As MySqlCommand
        Dim reader As MySqlDataReader
        Dim ultima As Integer

        sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=@Anno) as T1"
        sqlcmd = New MySqlCommand(sql, objConnection)
        sqlcmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        reader = sqlcmd.ExecuteReader
        reader.Read()
        ultima = CInt(reader(0))
        reader.Close()
        ' The list is cleared before either branch, so a year without receipts leaves it empty
        ' apart from the "Nessuna" text.
        ComboBox9.Items.Clear()

        If ultima <> 0 Then


            sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM RicevuteFiscali WHERE Anno=@Anno) as T1"
            Dim cmd As MySqlCommand = New MySqlCommand(sql, objConnection)
            cmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            Dim reader1 As MySqlDataReader = cmd.ExecuteReader()
            ' The loop relies on both queries returning the same number of rows; months are added
            ' in the order the server returns them, since there is no ORDER BY.
            For i As Integer = 0 To ultima - 1
                reader1.Read()
                ComboBox9.Items.Add(reader1(0))
            Next
            reader1.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else

            ' This disables ComboBox9 again, overriding the Enabled = True set by the caller
            ' before riempimesi ran.
            ComboBox9.Text = "Nessuna Ricevuta Fiscale"
            ComboBox9.Enabled = False

        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

PROC_ERR:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim sFile As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(sFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
End Class
