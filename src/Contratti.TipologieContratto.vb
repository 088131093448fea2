' Manages contract types and their attached files on a form backed by a Jet database, reached
' through one shared OleDb connection that each routine opens if closed and closes when it is
' done. Clicking a row of DataGridView2 copies that type into the edit boxes and reloads its
' attachments from ContrattiTipologiaAllegati into DataGridView3. Files picked with the dialog are
' only added to the grid; InsTipologiaContratto later copies every grid row into a folder under
' Principale.PercorsoDati and records it next to the new type row. Adding a type and adding or
' removing an attachment each append a row to Operazioni, with the user name taken from
' Principale.TextBox6. The NoReset field tells the button handlers whether to clear the form after
' an insert or a change.
Imports System.Data.OleDb

Partial Public Class Contratti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The path comes from Principale.TextBox5 when the form is constructed, so later edits to that
    ''' box do not change this form's database.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' InsTipologiaContratto sets this to 1 when the user stops at the duplicate-name prompt;
    ''' Button1 and Button2 then skip the reset and put it back to 0, so the next click starts
    ''' clean.
    ''' </summary>
    Dim NoReset As Integer

    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    Private Sub DataGridView2_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        ' Column 0 holds the type ID, which goes into TextBox4 and is the key
        ' CaricaAllegatiTipologia filters on; the name in column 1 fills both TextBox5 and the
        ' editable TextBox2.
        TextBox4.Text = DataGridView2(0, DataGridView2.CurrentRow.Index).Value
        TextBox5.Text = DataGridView2(1, DataGridView2.CurrentRow.Index).Value
        TextBox2.Text = DataGridView2(1, DataGridView2.CurrentRow.Index).Value
        TextBox3.Text = DataGridView2(3, DataGridView2.CurrentRow.Index).Value
        ' The date cell is turned into text and cut to its first 10 characters, so a value shown
        ' as "dd/mm/yyyy hh:mm:ss" keeps only the date part, which is then converted back to a
        ' Date on assignment.
        DateTimePicker1.Value = DataGridView2(2, DataGridView2.CurrentRow.Index).Value.ToString.Substring(0, 10)

        CaricaAllegatiTipologia()
    End Sub
    Private Sub CaricaAllegatiTipologia()
        ' Clearing first means a type with no attachments leaves the grid empty instead of showing
        ' the previous type's files.
        DataGridView3.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As OleDbCommand
        Dim objReader As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String
        Dim i As Integer

        Dim countelementi As Integer

        ' The rows are counted first, so the second query can be read with a fixed-length loop and
        ' grid rows can be addressed by the index i.
        strSQL = "SELECT count(*) FROM ContrattiTipologiaAllegati WHERE IDTipologia=?"
        objCommand = New OleDbCommand(strSQL, objConnection)
        ' CInt throws if TextBox4 is not numeric, so a valid ID must be in TextBox4 before this
        ' routine runs.
        objCommand.Parameters.AddWithValue("?", CInt(TextBox4.Text))
        objReader = objCommand.ExecuteReader()
        objReader.Read()

        countelementi = objReader.Item(0)
        objReader.Close()

        If countelementi > 0 Then

            strSQL = "SELECT * FROM ContrattiTipologiaAllegati WHERE IDTipologia=?"
            objCommand = New OleDbCommand(strSQL, objConnection)
            objCommand.Parameters.AddWithValue("?", CInt(TextBox4.Text))
            objReader = objCommand.ExecuteReader()


            ' The count from the first query bounds the loop, so exactly that many rows are read
            ' and added.
            For i = 0 To countelementi - 1
                objReader.Read()

                DataGridView3.Rows.Add(1)
                ' Reader columns 0, 2, 3 and 4 fill grid columns 0 to 3, giving the layout the
                ' other handlers use: column 1 is the attachment number, 2 the file name and 3 the
                ' full path.
                DataGridView3(0, i).Value = objReader.Item(0)
                DataGridView3(1, i).Value = objReader.Item(2)
                DataGridView3(2, i).Value = objReader.Item(3)
                DataGridView3(3, i).Value = objReader.Item(4)
            Next
            objReader.Close()

        End If


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both the name and the description must be non-empty before anything is written.
        If Not TextBox2.Text = "" And Not TextBox3.Text = "" Then
            InsTipologiaContratto()
            ' The form is cleared only when the insert did not set NoReset, that is, when the user
            ' did not stop at the duplicate-name prompt.
            If NoReset = 0 Then ResetTipologia()
            NoReset = 0
        Else
            MsgBox("Inserire Una Tipologia ed una Descrizione!", vbCritical)
        End If

    End Sub
    ''' <summary>
    ''' Returns the form to the new-type state: TextBox4 "0" means no existing type is selected, so
    ''' Button4 and Button6 log against TextBox1, and TextBox26 "0" means no attachment is selected.
    ''' </summary>
    Private Sub ResetTipologia()
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = "0"
        TextBox5.Text = ""
        TextBox26.Text = "0"
        TextBox27.Text = ""
        DateTimePicker1.Value = Today
        DataGridView3.Rows.Clear()

        LoadTipologieContratti()
    End Sub
    Private Sub InsTipologiaContratto()
        Dim objCommand As OleDbCommand
        Dim objAdapter As OleDbDataAdapter
        Dim objReader As OleDbDataReader

        Dim filecopiato As String = ""
        Dim StrSQL As String
        ' Builds month/day/year text for the #...# date literal below, which Jet reads in US
        ' order; for example, the 3rd of April becomes 4/3 followed by the year.
        Dim dataok As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
        Dim countuguali As Integer

        ' Each type gets a folder under Contratti\Allegati in the data folder, named from TextBox1
        ' and the type name joined by an underscore.
        If Not System.IO.Directory.Exists(Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text) Then
            System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text)
        End If

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' Doubling single quotes keeps a name such as dell'anno inside the SQL string literal.
        StrSQL = "SELECT count(*) FROM ContrattiTipologia WHERE Nome='" & TextBox2.Text.Replace("'", "''") & "'"
        objCommand = New OleDbCommand(StrSQL, objConnection)
        objReader = objCommand.ExecuteReader()

        objReader.Read()

        countuguali = objReader.Item(0)
        objReader.Close()
        ' When the name already exists, the user can stop, which inserts nothing and sets NoReset,
        ' or continue. Continuing offers to append "(n)", where n is the number of all types plus
        ' one; with 7 types, "Affitto" becomes "Affitto(8)". Declining the rename still inserts
        ' the duplicate name.
        If countuguali > 0 Then
            If MsgBox("Esiste già una Tipologia con questo nome. Proseguire ugualmente?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                NoReset = 1
                Exit Sub
            Else
                StrSQL = "SELECT count(*) FROM ContrattiTipologia"
                objCommand = New OleDbCommand(StrSQL, objConnection)
                objReader = objCommand.ExecuteReader()

                objReader.Read()

                Dim countdif As Integer

                countdif = objReader.Item(0)
                objReader.Close()

                If MsgBox("Rinominare la Tipologia in: '" & TextBox2.Text & "(" & countdif + 1 & ")' ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then

                Else
                    TextBox2.Text = TextBox2.Text & "(" & countdif + 1 & ")"
                    ' The renamed type needs its own folder, because the folder created above used
                    ' the old name.
                    System.IO.Directory.CreateDirectory(Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text)
                End If

            End If

        End If

        ' Eliminato is stored as 0, so the new type starts as not deleted.
        StrSQL = "INSERT INTO ContrattiTipologia (Nome,Descrizione,DataCreazione,Eliminato) VALUES ('" & TextBox2.Text.Replace("'", "''") & "','" & TextBox3.Text.Replace("'", "''") & "',#" & dataok & "#, 0)"
        objCommand = New OleDbCommand(StrSQL, objConnection)
        objAdapter = objCommand.ExecuteScalar

        Dim i As Integer

        ' Every grid row is copied into the type folder, overwriting a file of the same name, and
        ' the stored path points to that copy rather than to the file the user picked.
        For i = 0 To DataGridView3.RowCount - 1

            filecopiato = IO.Path.GetFileName(DataGridView3(3, i).Value.ToString)

            System.IO.File.Copy(DataGridView3(3, i).Value.ToString, Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text & "\" & filecopiato, True)

            filecopiato = Principale.PercorsoDati & "\Contratti\Allegati\" & TextBox1.Text & "_" & TextBox2.Text & "\" & filecopiato

            StrSQL = "INSERT INTO ContrattiTipologiaAllegati (IDTipologia,Numero,Descrizione,percorso) VALUES (?,?,?,?)"
            objCommand = New OleDbCommand(StrSQL, objConnection)
            ' Attachment rows are linked through the number in TextBox1, and CInt throws if that
            ' box is not numeric.
            objCommand.Parameters.AddWithValue("?", CInt(TextBox1.Text))
            objCommand.Parameters.AddWithValue("?", CInt(DataGridView3(1, i).Value))
            objCommand.Parameters.AddWithValue("?", DataGridView3(2, i).Value.ToString)
            objCommand.Parameters.AddWithValue("?", filecopiato)
            objAdapter = objCommand.ExecuteScalar

        Next


        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim testoop As String

        testoop = Principale.TextBox6.Text
        testoop = testoop.Replace("'", "''")


        ' The log stores the date and hour:minute as text, with minutes not zero-padded (9:05 is
        ' written as 9:5), plus a message naming the type and the user.
        StrSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Inserita la Tipologia di Contratto " & TextBox1.Text.Replace("'", "''") & " - " & TextBox2.Text.Replace("'", "''") & " - " & TextBox3.Text.Replace("'", "''") & "','" & testoop & "');"
        objCommand = New OleDbCommand(StrSQL, objConnection)
        objAdapter = objCommand.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("Tipologia di Contratto Inserita!", vbInformation)

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        OpenFileDialog1.InitialDirectory = Application.StartupPath & "\"
        OpenFileDialog1.ShowReadOnly = True
        ' The dialog opens in C:\ because this assignment replaces the startup path set above.
        OpenFileDialog1.InitialDirectory = "C:\"
        OpenFileDialog1.Title = "Seleziona Allegato"
        OpenFileDialog1.Filter = "Tutti(*.*)|*.*"

        Dim attachmentFile As String
        Dim attachmentFile2 As String
        Dim tipocon As Integer

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' SafeFileName has no folder, and it is compared with grid column 2, so two files with
            ' the same name cannot both be attached even if they come from different folders.
            attachmentFile = OpenFileDialog1.SafeFileName

            Dim k As Integer
            For k = 0 To DataGridView3.RowCount - 1

                If attachmentFile = DataGridView3(2, k).Value Then
                    MsgBox("Operazione interrotta. E' già presente un allegato con questo nominativo!", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

            Next

            attachmentFile2 = OpenFileDialog1.FileName

            ' After the add, RowCount includes the new row, so column 0 gets its index and column
            ' 1 its 1-based number; with two rows already present, the new row gets 2 and 3.
            DataGridView3.Rows.Add(1)

            DataGridView3(0, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount - 1
            DataGridView3(1, DataGridView3.RowCount - 1).Value = DataGridView3.RowCount
            DataGridView3(2, DataGridView3.RowCount - 1).Value = attachmentFile
            DataGridView3(3, DataGridView3.RowCount - 1).Value = attachmentFile2

            TextBox26.Text = DataGridView3.RowCount + 1
            TextBox27.Text = attachmentFile


            ' With no type selected (TextBox4 is "0"), the log names the type by TextBox1;
            ' otherwise it uses the selected type's ID.
            If TextBox4.Text = "0" Then tipocon = TextBox1.Text Else tipocon = TextBox4.Text

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            Dim objCommand As OleDbCommand
            Dim objAdapter As OleDbDataAdapter
            Dim StrSQL As String


            Dim testoop As String

            testoop = Principale.TextBox6.Text
            testoop = testoop.Replace("'", "''")


            ' Only the log row is written here; the attachment itself reaches the database when
            ' the type is inserted.
            StrSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Inserito l''allegato " & DataGridView3.RowCount & " dalla Tipologia di contratto " & tipocon & "','" & testoop & "');"
            objCommand = New OleDbCommand(StrSQL, objConnection)
            objAdapter = objCommand.ExecuteScalar

            If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Else
            MsgBox("Operazione Annullata.", MsgBoxStyle.Information)
        End If
        OpenFileDialog1.Dispose()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim i As Integer

        For i = 0 To DataGridView3.RowCount - 1

            ' Opens the first attachment whose number equals TextBox26 with the shell's default
            ' program for that file; if no row matches, for example when TextBox26 is "0" after a
            ' reset, nothing happens.
            If TextBox26.Text = DataGridView3(1, i).Value Then

                Process.Start(New ProcessStartInfo(DataGridView3(3, i).Value.ToString) With {.UseShellExecute = True, .Verb = "open"})
                Exit For

            End If


        Next

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If MsgBox("Rimuovere l'allegato " & TextBox26.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Dim i, x As Integer

            For i = 0 To DataGridView3.RowCount - 1

                ' After the matching row is removed, each row below it moves up and is renumbered:
                ' column 1 drops by one and column 0 becomes the new number minus one. Removing
                ' number 2 from 1, 2, 3 leaves numbers 1 and 2, with column 0 values 0 and 1.
                If TextBox26.Text = DataGridView3(1, i).Value Then

                    ' Only the grid row is removed here; no file or attachment record is deleted,
                    ' and the only write is the log entry below.
                    DataGridView3.Rows.RemoveAt(i)

                    For x = i To DataGridView3.RowCount - 1
                        DataGridView3(1, x).Value = Int(DataGridView3(1, x).Value - 1)
                        DataGridView3(0, x).Value = Int(DataGridView3(1, x).Value - 1)
                    Next

                    Dim objCommand As OleDbCommand
                    Dim objAdapter As OleDbDataAdapter
                    Dim StrSQL As String
                    Dim tipocon As Integer

                    If TextBox4.Text = "0" Then tipocon = TextBox1.Text Else tipocon = TextBox4.Text

                    If objConnection.State = ConnectionState.Closed Then objConnection.Open()


                    Dim testoop As String

                    testoop = Principale.TextBox6.Text
                    testoop = testoop.Replace("'", "''")


                    StrSQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Rimosso l''allegato " & TextBox26.Text.Replace("'", "''") & " dalla Tipologia di contratto " & tipocon & "','" & testoop & "');"
                    objCommand = New OleDbCommand(StrSQL, objConnection)
                    objAdapter = objCommand.ExecuteScalar
                    If objConnection.State = ConnectionState.Open Then objConnection.Close()
                    ' TextBox26 is set to the new row count, which is the number of the last
                    ' remaining row.
                    TextBox26.Text = DataGridView3.RowCount
                    TextBox27.Text = ""
                    ' The loop bound was fixed before RemoveAt shortened the grid, so the loop
                    ' must stop here.
                    Exit For

                End If

            Next
        End If


    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If MsgBox("Rimuovere l'associazione dei dati visualizzati alla Tipologia di contratto Selezionata?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Setting TextBox4 to "0" detaches the form from the selected type, so later logs use
            ' TextBox1 and the data is treated as a new type.
            TextBox4.Text = "0"
            TextBox5.Text = ""
        End If

    End Sub

    Private Sub DataGridView3_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellClick
        ' The attachment number in TextBox26 is the key that Button5 and Button6 match on.
        TextBox26.Text = DataGridView3(1, DataGridView3.CurrentRow.Index).Value
        TextBox27.Text = DataGridView3(2, DataGridView3.CurrentRow.Index).Value
    End Sub
    Private Sub DataGridView3_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Any answer other than No runs ModTipologia; the form is reset and the list reloaded only
        ' while NoReset is still 0, and NoReset is cleared either way.
        Select Case MsgBox("Modificare la Tipologia di Contratto " & TextBox4.Text & "?", MsgBoxStyle.YesNo)
            Case MsgBoxResult.No

            Case Else
                ModTipologia()

                If NoReset = 0 Then
                    ResetTipologia()
                    LoadTipologieContratti()
                End If
                NoReset = 0

        End Select

    End Sub

End Class
