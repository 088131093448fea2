' Maintains the Misura table of a MySQL database, whose rows each hold one Nome, through a grid
' and two text boxes. riempi reloads the grid from the table. Clicking a grid row puts its name in
' TextBox1 for deletion or renaming, and TextBox2 holds the name to insert or rename to. Each
' button handler runs one database operation, then cancella and riempi, so the boxes are emptied
' and the grid is reread after every change. The form-level MySQL connection is shared: each
' operation opens it only when it is closed and closes it when done, while errors are reported in
' a message box and appended to Error.log in the startup folder.
Imports System.IO
Imports MySql.Data.MySqlClient
Public Class zGestMisura
    Private objConnectionLOC As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The connection string is assembled once, when the form object is created, from Principale's
    ''' address, database, user and password boxes, so later edits to those boxes don't reach this
    ''' form instance.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")


    Private Sub zGestMisura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DataGridView1.Rows.Clear()
        riempi()

    End Sub

    Private Sub riempi()
        ' Any runtime error jumps to L0; on the normal path execution also falls through to L0,
        ' where Err.Number is 0 and nothing more happens.
        On Error GoTo L0

        'eventuali valori precedenti vengono cancellati
        DataGridView1.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim objCommand1 As MySqlCommand
        Dim objReader1 As MySqlDataReader
        Dim intResult As Integer
        Dim strSQL As String

        ' The count is read first, so the label and the number of grid rows are known before the
        ' names are read.
        strSQL = "SELECT count(*) FROM Misura "
        objCommand1 = New MySqlCommand(strSQL, objConnection)
        objReader1 = objCommand1.ExecuteReader
        objReader1.Read()
        intResult = objReader1.Item(0)
        Label1.Text = "N° " & intResult
        objReader1.Close()


        strSQL = "SELECT Nome FROM Misura "
        objCommand = New MySqlCommand(strSQL, objConnection)
        objReader = objCommand.ExecuteReader

        ' Rows.Add with an integer adds that many empty rows at once, e.g. a count of 3 gives rows
        ' 0 to 2, which the loop fills in the order the SELECT returns names; the call is skipped
        ' for an empty table, where the loop also runs zero times.
        If intResult > 0 Then
            DataGridView1.Rows.Add(intResult)
        End If

        For i As Integer = 0 To intResult - 1
            objReader.Read()
            DataGridView1.Rows(i).Cells(0).Value = objReader.Item(0).ToString
        Next
        objReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        If Err.Number <> 0 Then
            ' A reader is closed only if it was created and is still open, because a failure
            ' before either query leaves it Nothing.
            If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
            objConnection.Close()

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim a As String = Application.StartupPath & "\Error.log"
            ' Each entry is one line of day/month/year, hour:minute, the error number, Erl and the
            ' description, appended so earlier entries are kept.
            File.AppendAllText(a, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            Exit Sub
        End If

    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick


        ' The last grid row is treated as holding no name: with RowCount 4, clicking rows 0 to 2
        ' copies the name and enables delete, while clicking row 3 only disables delete.
        If DataGridView1.CurrentRow.Index <> DataGridView1.RowCount - 1 Then

            ' Picking an existing name switches saving off until TextBox2 is edited, because its
            ' TextChanged handler turns saving back on.
            Button3.Enabled = False ' disabilita salva
            TextBox1.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString

            Button1.Enabled = True

        Else
            Button1.Enabled = False

        End If

    End Sub


    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

        ' Saving needs only a new name in TextBox2, while modifying also needs a selected name in
        ' TextBox1; an empty TextBox2 disables both.
        If TextBox2.Text <> "" Then ' controlla se la casella di testo è vuota

            If TextBox1.Text <> "" Then ' controlla se la casella di testo è vuota
                Button2.Enabled = True ' abilita modifica
            End If
            Button3.Enabled = True ' abilita salva

        Else

            Button2.Enabled = False ' disabilita modifica
            Button3.Enabled = False ' disabilita salva

        End If

    End Sub


    Private Sub elimina()
        On Error GoTo L0

        ' Nothing is deleted unless the user answers Yes; with No the method just returns, and the
        ' caller still clears the boxes and reloads.
        If MsgBox("Eliminare l'unità di misura " & TextBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim strSQL As String = "DELETE FROM Misura WHERE Nome = @Nome"

            Dim objCommand As New MySqlCommand(strSQL, objConnection)
            ' The name is passed as a parameter, and every row whose Nome equals TextBox1 is
            ' removed.
            objCommand.Parameters.AddWithValue("@Nome", TextBox1.Text)
            Dim objAdapter As MySqlDataAdapter = objCommand.ExecuteScalar 'executescalar

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

L0:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim a As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(a, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            Exit Sub
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' elimina reports its own errors and returns normally, so the boxes are cleared and the
        ' grid reloaded whatever happened.
        elimina()

        cancella()
        riempi()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        modifica()

        cancella()
        riempi()

    End Sub

    Private Sub modifica()
        On Error GoTo L0
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Only a different row with the new name blocks the rename: with 'kg' and 'm' stored,
        ' renaming 'kg' to 'm' counts 1 and stops, while renaming 'kg' to 'kg' counts 0 and
        ' proceeds.
        Dim controllo As New MySqlCommand("SELECT count(*) FROM Misura WHERE Nome=@NuovoNome AND Nome<>@Nome", objConnection)
        controllo.Parameters.AddWithValue("@NuovoNome", TextBox2.Text)
        controllo.Parameters.AddWithValue("@Nome", TextBox1.Text)
        If CInt(controllo.ExecuteScalar) > 0 Then
            ' The connection is closed here because Exit Sub leaves before the close further down.
            objConnection.Close()
            MsgBox("L'unità di misura è già presente.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Every row whose Nome equals TextBox1 gets the new name.
        Dim strSQL = "UPDATE Misura SET Nome=@NuovoNome WHERE Nome=@Nome"
        Dim objCommand As New MySqlCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@NuovoNome", TextBox2.Text)
        objCommand.Parameters.AddWithValue("@Nome", TextBox1.Text)
        Dim objAdapter As MySqlDataAdapter = objCommand.ExecuteScalar 'executescalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("L'unità di misura è stata modificata.", MsgBoxStyle.Information)

        Button2.Enabled = False

L0:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim a As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(a, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            Exit Sub
        End If

    End Sub

    Private Sub cancella()
        TextBox1.Text = ""
        ' Clearing TextBox2 raises its TextChanged when it held text, which disables the modify
        ' and save buttons until a new name is typed.
        TextBox2.Text = ""

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' The grid is reloaded after salva even when the name was rejected as a duplicate.
        salva()

        cancella()
        riempi()


    End Sub

    Private Sub salva()
        On Error GoTo L0

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim intResult As Integer
        ' The insert happens only if no row has a Nome equal to TextBox2 as the database compares
        ' it, e.g. with 'kg' stored, saving 'kg' counts 1 and shows the warning instead.
        Dim strSQL = "SELECT count(*) FROM Misura WHERE Nome=@Nome"
        objCommand = New MySqlCommand(strSQL, objConnection)
        objCommand.Parameters.AddWithValue("@Nome", TextBox2.Text)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        intResult = objReader.Item(0)
        objReader.Close()

        If intResult = 0 Then

            strSQL = "INSERT INTO Misura (Nome) VALUES (@Nome)"
            Dim objCommand1 As New MySqlCommand(strSQL, objConnection)
            objCommand1.Parameters.AddWithValue("@Nome", TextBox2.Text)
            Dim objAdapter As MySqlDataAdapter = objCommand1.ExecuteScalar 'executescalar

            MsgBox("Unità di misura salvata.", MsgBoxStyle.Information)

        Else

            MsgBox("L'unità di misura è già presente.", MsgBoxStyle.Exclamation)

        End If

        ' The connection is closed on both the insert and the duplicate path, before falling
        ' through to L0.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

L0:
        If Err.Number <> 0 Then

            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim a As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(a, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

            Exit Sub
        End If

    End Sub


End Class
