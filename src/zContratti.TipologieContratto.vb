' Maintains contract types and their attachment lists. Clicking a type in DataGridView2 fills the
' edit fields and reloads its attachments into DataGridView3 from ContrattiTipologiaAllegati. The
' attachment grid is edited only in memory: rows are added through the file dialog, opened, or
' removed with renumbering. Saving inserts the type, copies every listed file into a folder under
' Principale.PercorsoDati, and records each copy. The insert, add and remove paths each append a
' row to Operazioni, and objConnection is opened only while each database step runs.
Imports MySql.Data.MySqlClient
Partial Public Class zContratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string is built once, when the form is constructed, from Principale's server,
    ''' database, user and password boxes. Later edits to those boxes do not reach this connection.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' Reads the outer lists while objConnection looks up each row: one MySQL connection serves one
    ''' open reader at a time.
    ''' </summary>
    Dim objConnection2 As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    ''' <summary>
    ''' InsTipologiaContratto sets this to 1 when the user refuses a duplicate name. Button1 and
    ''' Button2 then skip the reset so the typed values stay, and both put it back to 0 afterwards.
    ''' </summary>
    Dim NoReset As Integer

    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    Private Sub DataGridView4_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    Private Sub DataGridView5_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView5.CellClick
        ' Column 0 is copied as is, and columns 1 and 2 are joined with " - ", so "A" and "B" show
        ' as "A - B".
        TextBox31.Text = DataGridView5.Item(0, DataGridView5.CurrentRow.Index).Value
        TextBox29.Text = DataGridView5.Item(1, DataGridView5.CurrentRow.Index).Value & " - " & DataGridView5.Item(2, DataGridView5.CurrentRow.Index).Value

    End Sub

    Private Sub DataGridView5_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView5.CellContentClick

    End Sub

    Private Sub DataGridView2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        ' TextBox4 holds the selected type's id, and "0" means no type is selected. Column 1 fills
        ' both TextBox5 and the editable name in TextBox2.
        TextBox4.Text = DataGridView2.Item(0, DataGridView2.CurrentRow.Index).Value
        TextBox5.Text = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value
        TextBox2.Text = DataGridView2.Item(1, DataGridView2.CurrentRow.Index).Value
        TextBox3.Text = DataGridView2.Item(3, DataGridView2.CurrentRow.Index).Value
        ' Only the first ten characters of the column-2 text are kept, which is the date part of a
        ' date-time string, and VB converts them to a Date on assignment. Text shorter than ten
        ' characters makes Substring throw.
        DateTimePicker1.Value = DataGridView2.Item(2, DataGridView2.CurrentRow.Index).Value.ToString.Substring(0, 10)

        ' The attachment grid is reloaded for the id just placed in TextBox4.
        CaricaAllegatiTipologia()
    End Sub

    ''' <summary>
    ''' Loads the attachments in two steps: a count query, then a read of exactly that many rows.
    ''' The loop index doubles as the grid row index, so the grid is cleared first.
    ''' </summary>
    Private Sub CaricaAllegatiTipologia()
        DataGridView3.Rows.Clear()
        ' The connection is opened only if it is closed, and the method closes it at the end only
        ' if it is open.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCmd As MySqlCommand
        Dim dbRead As MySqlDataReader
        Dim objSQL As Object
        Dim Conta As Integer

        ' The count lets the loop know how many rows to read. A count of 0 skips the second query
        ' and leaves the grid empty.
        objSQL = "SELECT count(*) FROM ContrattiTipologiaAllegati WHERE IDTipologia=@IDTipologia"
        objCmd = New MySqlCommand(objSQL, objConnection)
        objCmd.Parameters.AddWithValue("@IDTipologia", TextBox4.Text)
        dbRead = objCmd.ExecuteReader()
        dbRead.Read()
        Conta = dbRead.Item(0)
        dbRead.Close()

        If Conta > 0 Then
            objSQL = "SELECT * FROM ContrattiTipologiaAllegati WHERE IDTipologia=@IDTipologia"
            Dim objCmd1 As MySqlCommand
            Dim dbRead1 As MySqlDataReader
            Dim c As Integer
            objCmd1 = New MySqlCommand(objSQL, objConnection)
            objCmd1.Parameters.AddWithValue("@IDTipologia", TextBox4.Text)
            dbRead1 = objCmd1.ExecuteReader()
            For c = 0 To Conta - 1
                dbRead1.Read()
                DataGridView3.Rows.Add(1)
                ' Grid column 0 takes result column 0, and grid columns 1 to 3 take result columns
                ' 2 to 4, so result column 1 is not shown. Elsewhere, grid column 1 is the 1-based
                ' number, column 2 the name and column 3 the file path.
                DataGridView3.Item(0, c).Value = dbRead1.Item(0)
                DataGridView3.Item(1, c).Value = dbRead1.Item(2)
                DataGridView3.Item(2, c).Value = dbRead1.Item(3)
                DataGridView3.Item(3, c).Value = dbRead1.Item(4)
            Next
            dbRead1.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Both the type name and the description must be non-empty. Otherwise nothing is saved and
        ' an error box appears.
        If TextBox2.Text <> "" And TextBox3.Text <> "" Then
            InsTipologiaContratto()
            ' The fields are cleared only when the insert did not ask to keep them. NoReset is
            ' then cleared so the next click starts fresh.
            If NoReset = 0 Then ResetTipologia()
            NoReset = 0
        Else
            MsgBox("Inserire Una Tipologia ed una Descrizione!", MsgBoxStyle.Critical)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns the form to the no-selection state: TextBox4 is set to "0" and the attachment grid
    ''' is emptied. The type list is then reloaded.
    ''' </summary>
    Private Sub ResetTipologia()
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = "0"
        TextBox5.Text = ""
        TextBox26.Text = "0"
        TextBox27.Text = ""
        DateTimePicker1.Value = Date.Today
        DataGridView3.Rows.Clear()

        LoadTipologieContratti()
    End Sub

    ''' <summary>
    ''' Stores a new type with its attachments. The folder name is TextBox1 &amp; "_" &amp;
    ''' TextBox2, so "7" and "Lease" give PercorsoDati\Contratti\Allegati\7_Lease. The order of
    ''' steps is: duplicate-name check, type insert, file copies with attachment rows, then the log
    ''' entry.
    ''' </summary>
    Private Sub InsTipologiaContratto()
        Dim objCmd As MySqlCommand
        Dim dbAdp As MySqlDataAdapter
        Dim objSQL As Object
        Dim dbRead As MySqlDataReader
        Dim nomeallegato As String = ""
        Dim Conta As Integer
        ' The folder is created before the duplicate check, so it exists even if the user later
        ' stops the insert.
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text) Then System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text)

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        objSQL = "SELECT count(*) FROM ContrattiTipologia WHERE Nome=@Nome"
        objCmd = New MySqlCommand(objSQL, objConnection)
        objCmd.Parameters.AddWithValue("@Nome", TextBox2.Text)
        dbRead = objCmd.ExecuteReader()
        dbRead.Read()
        Conta = dbRead.Item(0)
        dbRead.Close()
        ' Declining the duplicate prompt stops the insert before anything is written to the
        ' database. Accepting leads to an offer to rename.
        If Conta > 0 Then
            If MsgBox("Esiste già una Tipologia con questo nome. Proseguire ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                NoReset = 1
                Exit Sub
            Else
                Dim Rinomina As MsgBoxResult
                Dim objSQL1 As Object
                Dim objCmd1 As MySqlCommand
                Dim dbRead1 As MySqlDataReader
                Dim c As Integer
                ' The suffix comes from the total number of types plus one, not from how many
                ' share the name. With 12 types, "Lease" becomes "Lease(12+1)", that is
                ' "Lease(13)". Declining the rename keeps the duplicate name and carries on.
                objSQL1 = "SELECT count(*) FROM ContrattiTipologia"
                objCmd1 = New MySqlCommand(objSQL1, objConnection)
                dbRead1 = objCmd1.ExecuteReader()
                dbRead1.Read()
                c = dbRead1.Item(0)
                dbRead1.Close()
                Rinomina = MsgBox("Rinominare la Tipologia in: '" & TextBox2.Text & "(" & c + 1 & ")' ?", MsgBoxStyle.YesNo)
                If Rinomina = MsgBoxResult.No Then

                Else
                    TextBox2.Text = TextBox2.Text & "(" & c + 1 & ")"
                    ' A new folder is made for the renamed type, and the files are copied there.
                    ' The folder created earlier under the old name stays in place.
                    System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text)
                End If

            End If

        End If


        ' New types are always stored with Eliminato set to 0. The creation date comes from
        ' DateTimePicker1.
        objSQL = "INSERT INTO ContrattiTipologia (Nome,Descrizione,DataCreazione,Eliminato) VALUES (@Nome,@Descrizione,@DataCreazione, 0)"
        objCmd = New MySqlCommand(objSQL, objConnection)
        objCmd.Parameters.AddWithValue("@Nome", TextBox2.Text)
        objCmd.Parameters.AddWithValue("@Descrizione", TextBox3.Text)
        objCmd.Parameters.AddWithValue("@DataCreazione", Principale.DataMySql(DateTimePicker1.Value.Date, "D"))
        dbAdp = objCmd.ExecuteScalar()
        Dim nome As String = ""
        ' Each grid row's source file, taken from column 3, is copied into the type folder. The
        ' stored percorso is the copy's path, not the source path.
        For c As Integer = 0 To DataGridView3.RowCount - 1
            ' The file name: "C:\Docs\a.pdf" gives "a.pdf".
            nome = IO.Path.GetFileName(DataGridView3.Item(3, c).Value.ToString)
            ' Overwrite is True, so a file with the same name already in the folder is replaced.
            System.IO.File.Copy(DataGridView3.Item(3, c).Value.ToString, Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text & "\" & nome, True)
            nomeallegato = Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text & "\" & nome
            objSQL = "INSERT INTO ContrattiTipologiaAllegati (IDTipologia,Numero,Descrizione,percorso) VALUES (@IDTipologia,@Numero,@Descrizione,@percorso)"
            Dim objCmdA As MySqlCommand
            Dim dbAdpA As MySqlDataAdapter
            objCmdA = New MySqlCommand(objSQL, objConnection)
            ' The attachment rows use TextBox1 as IDTipologia. Numero and Descrizione come from
            ' grid columns 1 and 2.
            objCmdA.Parameters.AddWithValue("@IDTipologia", TextBox1.Text)
            objCmdA.Parameters.AddWithValue("@Numero", DataGridView3.Item(1, c).Value.ToString)
            objCmdA.Parameters.AddWithValue("@Descrizione", DataGridView3.Item(2, c).Value.ToString)
            objCmdA.Parameters.AddWithValue("@percorso", nomeallegato)
            dbAdpA = objCmdA.ExecuteScalar()
        Next

        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        ' The log entry runs on a freshly reopened connection, after the type and attachment
        ' inserts have closed it.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Operatore As String = Principale.TextBox6.Text

        objSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
        objCmd = New MySqlCommand(objSQL, objConnection)
        objCmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
        ' The time is rebuilt from the hour and minute only, so 9:05:41 is logged as 9:05.
        objCmd.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
        ' The log text uses TextBox2 after any rename, so the log matches the stored name.
        objCmd.Parameters.AddWithValue("@Testo", "Inserita la Tipologia di Contratto " & TextBox1.Text & " - " & TextBox2.Text & " - " & TextBox3.Text)
        objCmd.Parameters.AddWithValue("@Utente", Operatore)
        dbAdp = objCmd.ExecuteScalar


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        MsgBox("Tipologia di Contratto Inserita!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Adds one attachment to the grid only. No file is copied and no attachment row is written
    ''' until InsTipologiaContratto runs. An operation entry is logged straight away.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        OpenFileDialog1.InitialDirectory = Application.StartupPath & "\"
        OpenFileDialog1.ShowReadOnly = True
        ' This second assignment overrides the startup path, so the dialog always starts at C:\.
        OpenFileDialog1.InitialDirectory = "C:\"
        OpenFileDialog1.Title = "Seleziona Allegato"
        OpenFileDialog1.Filter = "Tutti(*.*)|*.*"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim nome As String = OpenFileDialog1.SafeFileName
            Dim cont As Integer = 0
            ' Duplicates are detected by file name alone (column 2). Picking a.pdf from another
            ' folder is refused when an a.pdf is already listed.
            For i As Integer = cont To DataGridView3.RowCount - 1
                If nome = DataGridView3.Item(2, i).Value Then
                    MsgBox("Operazione interrotta. E' già presente un allegato con questo nominativo!", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Next
            Dim percorso As String = OpenFileDialog1.FileName
            DataGridView3.Rows.Add(1)
            ' Column 0 gets RowCount - 1 and column 1 gets RowCount, so a grid that reaches 3 rows
            ' gives the new row 2 and 3. This is the 0-based and 1-based numbering that Button6
            ' keeps when it renumbers.
            DataGridView3.Item(0, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount - 1
            DataGridView3.Item(1, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount
            DataGridView3.Item(2, DataGridView3.RowCount - 1).Value = nome
            DataGridView3.Item(3, DataGridView3.RowCount - 1).Value = percorso
            ' TextBox26 is set one past the new row's number. With the new row numbered 3, it
            ' shows 4.
            TextBox26.Text = DataGridView3.RowCount + 1
            TextBox27.Text = nome
            Dim IDTipologia As Integer
            ' The log names the selected type's id when there is one. Otherwise it uses TextBox1,
            ' the id the new type will be saved under.
            If TextBox4.Text = "0" Then
                IDTipologia = TextBox1.Text
            Else
                IDTipologia = TextBox4.Text
            End If
            'AGGIUNTA OPEARZIONE

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            Dim Operatore As String = Principale.TextBox6.Text
            Dim objCmd As MySqlCommand
            Dim dbAdp As MySqlDataAdapter
            Dim objSQL As Object
            objSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
            objCmd = New MySqlCommand(objSQL, objConnection)
            objCmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
            objCmd.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
            ' The attachment number logged is the current row count, which equals the new row's
            ' number.
            objCmd.Parameters.AddWithValue("@Testo", "Inserito l'allegato " & DataGridView3.RowCount & " dalla Tipologia di contratto " & IDTipologia)
            objCmd.Parameters.AddWithValue("@Utente", Operatore)
            dbAdp = objCmd.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
            MsgBox("Operazione Annullata.", MsgBoxStyle.Information)
        End If
        OpenFileDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the first attachment whose number in column 1 equals TextBox26, using the shell's
    ''' default program for its path. If no number matches, nothing happens.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        For i As Integer = 0 To DataGridView3.RowCount - 1
            If TextBox26.Text = DataGridView3.Item(1, i).Value Then
                System.Diagnostics.Process.Start(New ProcessStartInfo(DataGridView3.Item(3, i).Value.ToString) With {.UseShellExecute = True, .Verb = "open"})
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' After removing the matching row, every later row is shifted down by one number. Exit For is
    ''' needed because the loop bound was fixed before the removal, so going on would index past the
    ''' shortened grid.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If MsgBox("Rimuovere l'allegato " & TextBox26.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            For i As Integer = 0 To DataGridView3.RowCount - 1
                If TextBox26.Text = DataGridView3.Item(1, i).Value Then
                    DataGridView3.Rows.RemoveAt(i)
                    For j As Integer = i To DataGridView3.RowCount - 1
                        ' Rows numbered 1, 2 and 3 with number 2 removed leave the former row 3 as
                        ' number 2.
                        DataGridView3.Item(1, j).Value = Int(DataGridView3.Item(1, j).Value - 1)
                        ' Column 0 is derived from the already lowered number, so the former row 3
                        ' gets index 1.
                        DataGridView3.Item(0, j).Value = Int(DataGridView3.Item(1, j).Value - 1)
                    Next
                    Dim IDTipologia As Integer
                    If TextBox4.Text = "0" Then
                        IDTipologia = TextBox1.Text
                    Else
                        IDTipologia = TextBox4.Text
                    End If
                    'AGGIUNTA OPEARZIONE

                    If objConnection.State = ConnectionState.Closed Then objConnection.Open()

                    Dim Operatore As String = Principale.TextBox6.Text
                    Dim objCmd As MySqlCommand
                    Dim dbAdp As MySqlDataAdapter
                    Dim objSQL As Object
                    objSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
                    objCmd = New MySqlCommand(objSQL, objConnection)
                    objCmd.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
                    objCmd.Parameters.AddWithValue("@Ora", Principale.DataMySql(CDate(Now.Hour & ":" & Now.Minute), ""))
                    objCmd.Parameters.AddWithValue("@Testo", "Rimosso l'allegato " & TextBox26.Text & " dalla Tipologia di contratto " & IDTipologia)
                    objCmd.Parameters.AddWithValue("@Utente", Operatore)
                    dbAdp = objCmd.ExecuteScalar
                    If objConnection.State = ConnectionState.Open Then objConnection.Close()
                    ' After removal, TextBox26 shows the row count, which is the number of the
                    ' last remaining row.
                    TextBox26.Text = DataGridView3.RowCount
                    TextBox27.Text = ""
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Detaches the form from the selected type while keeping the attachment grid. Later add and
    ''' remove log entries then fall back to TextBox1 as the id.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        If MsgBox("Rimuovere l'associazione dei dati visualizzati alla Tipologia di contratto Selezionata?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            TextBox4.Text = "0"
            TextBox5.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Selecting an attachment sets the number and name that Button5 and Button6 look up by.
    ''' </summary>
    Private Sub DataGridView3_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView3.CellClick
        TextBox26.Text = DataGridView3.Item(1, DataGridView3.CurrentRow.Index).Value
        TextBox27.Text = DataGridView3.Item(2, DataGridView3.CurrentRow.Index).Value
    End Sub

    Private Sub DataGridView3_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub

    ''' <summary>
    ''' After the user confirms, ModTipologia runs. The form is reset and the list reloaded unless
    ''' NoReset was set, and NoReset is always cleared afterwards.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim Elimina As Integer
        Elimina = MsgBox("Modificare la Tipologia di Contratto " & TextBox4.Text & "?", MsgBoxStyle.YesNo)
        If Elimina = MsgBoxResult.Yes Then
            ModTipologia()
            If NoReset = 0 Then
                ResetTipologia()
                LoadTipologieContratti()
            End If
            NoReset = 0
        End If
    End Sub
End Class
