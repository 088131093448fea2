' Maintains the ARTIVA table of an Access database (Jet OLE DB provider). Each entry is a code
' plus its text content. On load every code is listed in the grid. Clicking a row copies the code
' and content into the edit boxes: TextBox1/TextBox4 keep the original values and
' TextBox2/TextBox3 hold the edited ones. The delete, modify and insert buttons each run their
' database step, then clear the boxes with cancella, then reload the grid with riempi. All methods
' share one connection, opening it only when it is closed and closing it afterwards.
Imports System.Data.OleDb
Imports System.IO
Public Class GestArtIva
    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form instance is
    ''' constructed; a later change to that box does not reach this connection.
    ''' </summary>
    Private objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Forms.Principale.TextBox5.Text & ";Persist Security Info=False")
    '
    Private Sub GestArtIva_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        riempi()
    End Sub
    ''' <summary>
    ''' Runs two queries on one open connection: a count that sizes the grid and the label, then a
    ''' select whose first column, the code, fills column 0 row by row. Example: a count of 3 adds
    ''' rows 0 to 2 and the loop reads three records into them.
    ''' </summary>
    Private Sub riempi()
        On Error GoTo ErrorHandler
        '
        DataGridView1.Rows.Clear()
        '
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        '
        Dim strSQLl As String
        Dim objCommand1 As OleDbCommand
        Dim objReader1 As OleDbDataReader
        Dim objCommandconta As OleDbCommand
        Dim objReaderconta As OleDbDataReader
        Dim vettdimensione As Integer
        Dim i As Integer
        '
        strSQLl = "SELECT count(*) FROM ARTIVA "
        '
        objCommandconta = New OleDbCommand(strSQLl, objConnection)
        objReaderconta = objCommandconta.ExecuteReader
        '
        objReaderconta.Read()
        vettdimensione = objReaderconta(0)
        Label1.Text = "N° " & vettdimensione
        objReaderconta.Close()
        '
        strSQLl = "SELECT ARTIVA,Contenuto FROM ARTIVA "
        '
        objCommand1 = New OleDbCommand(strSQLl, objConnection)
        objReader1 = objCommand1.ExecuteReader
        ' Rows.Add needs a count of at least one. With an empty table the grid stays empty and
        ' Salva Nuovo is enabled instead when a new code is present.
        If vettdimensione > 0 Then
            DataGridView1.Rows.Add(vettdimensione)
        Else
            Button3.Enabled = (TextBox2.Text <> "")
        End If
        ' With a count of 0 the range is 0 To -1, so the body never runs and no Read is attempted.
        For i = 0 To vettdimensione - 1
            objReader1.Read()
            DataGridView1.Rows.Item(i).Cells(0).Value = objReader1(0).ToString
        Next
        objReader1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The label is also reached on the normal path; there Err.Number is 0, so the reporting block is
' skipped.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line is appended to Error.log in the startup folder, with the day, month and
            ' year unpadded, e.g. 5/3/2024 for the fifth of March.
            File.AppendAllText(Application.StartupPath & "\Error.log", "" & Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
            ' Each reader is closed only if it was created and is still open, so cleanup works
            ' whichever statement raised the error.
            If objReaderconta IsNot Nothing AndAlso Not objReaderconta.IsClosed Then objReaderconta.Close()
            If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the clicked row into the edit boxes and enables delete. The content is fetched with a
    ''' separate keyed query because the grid only shows codes.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.CurrentRow IsNot Nothing AndAlso Not DataGridView1.CurrentRow.IsNewRow Then
            '
            Button3.Enabled = False
            ' TextBox1 is set before TextBox2 so that TextBox2's TextChanged handler already sees
            ' an original code and enables Button2.
            TextBox1.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString()
            TextBox2.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString()
            '
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim Str1 As String
            Str1 = TextBox1.Text
            ' OleDb matches ? placeholders by position, not by the parameter name, so the order of
            ' AddWithValue calls is what binds values.
            Dim strSQL As Object = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?"
            Dim objCommand As OleDbCommand
            Dim objReader As OleDbDataReader
            '
            objCommand = New OleDbCommand(strSQL, objConnection)
            objCommand.Parameters.AddWithValue("@ARTIVA", Str1)
            objReader = objCommand.ExecuteReader
            ' A code with no matching record leaves both content boxes empty instead of showing
            ' stale text.
            If objReader.Read() Then
                TextBox4.Text = objReader(0).ToString
                TextBox3.Text = objReader(0).ToString
            Else
                TextBox4.Text = ""
                TextBox3.Text = ""
            End If
            objReader.Close()
            '
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            '
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Modify (Button2) needs both an edited code and a selected original in TextBox1; save new
    ''' (Button3) needs only an edited code.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If TextBox2.Text <> "" Then
            If TextBox1.Text <> "" Then Button2.Enabled = True
            Button3.Enabled = True
        Else
            Button2.Enabled = False
            Button3.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Deletes by TextBox1, the code as it was selected, not the edited TextBox2. Answering No runs
    ''' nothing here, but the calling handler still clears and reloads.
    ''' </summary>
    Private Sub elimina()
        On Error GoTo ErrorHandler
        If MsgBox("Eliminare " & TextBox1.Text & " : " & TextBox4.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            '
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            '
            Dim Sql As String = "DELETE FROM ARTIVA WHERE ARTIVA = ?"
            Dim Cmd As OleDbCommand = New OleDbCommand(Sql, objConnection)
            Cmd.Parameters.AddWithValue("@ARTIVA", TextBox1.Text)
            Dim Da As OleDbDataAdapter = Cmd.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", "" & Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        End If
    End Sub
    ''' <summary>
    ''' Order matters: cancella empties TextBox2, which through TextChanged disables Buttons 2 and 3
    ''' before the grid is rebuilt.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        elimina()
        cancella()
        riempi()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        modifica()
        cancella()
        riempi()
    End Sub
    ''' <summary>
    ''' Renames and edits a record keyed by its original code, after refusing a new code that
    ''' another record already uses.
    ''' </summary>
    Private Sub modifica()
        On Error GoTo ErrorHandler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Counts records equal to the new code but different from the old one. Example: keeping
        ' "A" as "A" counts 0, so a content-only edit passes; renaming "A" to "B" while "B" exists
        ' counts 1 and aborts.
        Dim controllo As New OleDbCommand("SELECT count(*) FROM ARTIVA WHERE ARTIVA=? AND ARTIVA<>?", objConnection)
        controllo.Parameters.AddWithValue("@ARTIVA", TextBox2.Text)
        controllo.Parameters.AddWithValue("@ARTIVAOLD", TextBox1.Text)
        If CInt(controllo.ExecuteScalar) > 0 Then
            ' Exit Sub skips the close further down, so the connection is closed here before
            ' warning.
            objConnection.Close()
            MsgBox("L'Art. è già presente.", vbExclamation)
            Exit Sub
        End If
        ' Placeholders bind in order: new content, new code, then the original code used in the
        ' WHERE clause.
        Dim strSQLl As Object = "UPDATE ARTIVA SET Contenuto=?, ARTIVA=? WHERE ARTIVA=?"
        Dim objCommand As OleDbCommand
        Dim Da As OleDbDataAdapter
        objCommand = New OleDbCommand(strSQLl, objConnection)
        objCommand.Parameters.AddWithValue("@Contenuto", TextBox3.Text)
        objCommand.Parameters.AddWithValue("@ARTIVA", TextBox2.Text)
        objCommand.Parameters.AddWithValue("@ARTIVAOLD", TextBox1.Text)
        Da = objCommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        MsgBox("L'Art. è stato modificato.", vbInformation)
        ' Disabled after success so the same edit cannot be resubmitted before another row is
        ' picked.
        Button2.Enabled = False
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", "" & Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        End If
    End Sub
    ''' <summary>
    ''' Clearing TextBox2 raises its TextChanged handler, which disables Buttons 2 and 3.
    ''' </summary>
    Private Sub cancella()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        salva()
        cancella()
        riempi()
    End Sub
    ''' <summary>
    ''' Inserts the edited code and content only when no record has that code yet; otherwise it
    ''' warns and writes nothing.
    ''' </summary>
    Private Sub salva()
        On Error GoTo ErrorHandler
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim strSQLl As String
        Dim quanti As Integer
        Dim objCommandconta As OleDbCommand
        Dim objReaderconta As OleDbDataReader
        strSQLl = "SELECT count(*) FROM ARTIVA WHERE ARTIVA=?"
        objCommandconta = New OleDbCommand(strSQLl, objConnection)
        objCommandconta.Parameters.AddWithValue("@ARTIVA", TextBox2.Text)
        objReaderconta = objCommandconta.ExecuteReader
        objReaderconta.Read()
        ' count(*) always returns one row, so the single Read is enough to fetch the number.
        quanti = objReaderconta(0)
        objReaderconta.Close()
        If quanti = 0 Then
            Dim objCommand1 As OleDbCommand
            Dim Da As OleDbDataAdapter
            strSQLl = "INSERT INTO ARTIVA (ARTIVA,CONTENUTO) VALUES (?,?)"
            objCommand1 = New OleDbCommand(strSQLl, objConnection)
            objCommand1.Parameters.AddWithValue("@ARTIVA", TextBox2.Text)
            objCommand1.Parameters.AddWithValue("@CONTENUTO", TextBox3.Text)
            Da = objCommand1.ExecuteScalar
            MsgBox("Art. salvato.", vbInformation)
        Else
            MsgBox("L'Art. è già presente.", vbExclamation)
        End If
        ' Reached on both the insert and the duplicate branch, so the connection is closed either
        ' way.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", "" & Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & Chr(13) & Chr(10))
        End If
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
