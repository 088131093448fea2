' Manages the units of measure kept in the Misura table of an Access database, reached through the
' Jet OLE DB provider. riempi loads every Nome into the grid. Clicking a row copies its name into
' TextBox1 for renaming or deleting, and TextBox2 holds a new name for inserting or renaming. Each
' button runs its database step, then cancella and riempi, so the fields are cleared and the grid
' is reloaded. All methods share one connection field, opening it only when it is closed and
' closing it when they finish.
Imports System.Data.OleDb
Imports System.IO

Public Class GestMisura
    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form is constructed.
    ''' Later edits to that textbox do not affect this form's connection.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private Sub GestMisura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        riempi()
    End Sub

    ''' <summary>
    ''' Sizes the grid from a count query and then fills row i from the i-th record of a second
    ''' query. If any step raises an error, control jumps to Err_Handler.
    ''' </summary>
    Private Sub riempi()
        On Error GoTo Err_Handler

        ' Clearing first keeps a reload from appending a second copy of the list.
        DataGridView1.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim i, n As Integer
        Dim sql As String
        Dim objcommand As OleDbCommand
        Dim objcommand1 As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim datareader1 As OleDbDataReader

        'ricava # totale
        sql = "SELECT count(*) FROM Misura "

        objcommand1 = New OleDbCommand(sql, objConnection)
        datareader1 = objcommand1.ExecuteReader()

        datareader1.Read()
        n = datareader1.Item(0)
        Label1.Text = "N° " & n
        datareader1.Close()

        sql = "SELECT Nome FROM Misura "

        objcommand = New OleDbCommand(sql, objConnection)
        datareader = objcommand.ExecuteReader()
        ' DataGridView.Rows.Add(count) rejects a count below 1, so an empty table adds no rows.
        If n > 0 Then
            DataGridView1.Rows.Add(n)
        End If

        For i = 0 To n - 1
            datareader.Read()
            DataGridView1.Rows(i).Cells(0).Value = datareader.Item(0).ToString()
        Next

        datareader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' On success, execution falls through to this label with Err.Number at 0, and the handler body is
' skipped.
Err_Handler:

        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log next to the executable, in the form day/month/year
            ' Ora:hour:minute plus the error number, line, form name and description.
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            ' Either reader may still be open when the error struck, so each is closed before the
            ' connection.
            If datareader1 IsNot Nothing AndAlso Not datareader1.IsClosed Then datareader1.Close()
            If datareader IsNot Nothing AndAlso Not datareader.IsClosed Then datareader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Exit Sub
        Else
        End If

    End Sub


    ''' <summary>
    ''' A real row loads its name into TextBox1 and allows deletion. Button3 is disabled so that
    ''' inserting waits until TextBox2 is edited again.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.CurrentRow IsNot Nothing AndAlso Not DataGridView1.CurrentRow.IsNewRow Then
            Button3.Enabled = False
            TextBox1.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Renaming needs both an old name (TextBox1) and a new one (TextBox2), while inserting needs
    ''' only TextBox2. An empty TextBox1 does not turn Button2 off here; that happens only when
    ''' TextBox2 becomes empty.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If TextBox2.Text <> "" Then
            If TextBox1.Text <> "" Then
                Button2.Enabled = True
            End If
            Button3.Enabled = True
        Else
            Button2.Enabled = False
            Button3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation first, so answering No leaves the database untouched. Button1_Click
    ''' still clears the fields and reloads the grid afterwards.
    ''' </summary>
    Private Sub elimina()
        On Error GoTo Err_Handler

        If MsgBox("Eliminare l'unità di misura " & TextBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim objcommand As OleDbCommand
            Dim objDa As OleDbDataAdapter
            Dim n As Integer
            Dim sql As String

            ' OLE DB binds ? markers by position, so the parameter name given below is not used
            ' for matching.
            sql = "DELETE FROM Misura WHERE Nome = ?"

            objcommand = New OleDbCommand(sql, objConnection)
            objcommand.Parameters.AddWithValue("@Nome", TextBox1.Text)
            objDa = objcommand.ExecuteScalar

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        End If

Err_Handler:

        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If
    End Sub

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
    ''' Refuses to rename onto a name held by some other row, then updates every row whose Nome
    ''' equals TextBox1.
    ''' </summary>
    Private Sub modifica()
        On Error GoTo Err_Handler

        Dim sql
        Dim objcommand As OleDbCommand
        Dim objDa As OleDbDataAdapter

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The Nome<>? clause leaves the row being renamed out of the count. For example, old "kg"
        ' and new "kg" gives 0, so the update runs and changes nothing. Old "kg" and new "g" gives
        ' 1 if "g" already exists.
        Dim controllo As New OleDbCommand("SELECT count(*) FROM Misura WHERE Nome=? AND Nome<>?", objConnection)
        ' Parameters must be added in the same order as the ? markers: new name first, then old
        ' name.
        controllo.Parameters.AddWithValue("@NuovoNome", TextBox2.Text)
        controllo.Parameters.AddWithValue("@Nome", TextBox1.Text)
        If CInt(controllo.ExecuteScalar) > 0 Then
            ' This early exit closes the connection itself, because the normal close further down
            ' is skipped.
            objConnection.Close()
            MsgBox("L'unità di misura è già presente.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        sql = "UPDATE Misura SET Nome=? WHERE Nome=?"

        objcommand = New OleDbCommand(sql, objConnection)
        objcommand.Parameters.AddWithValue("@NuovoNome", TextBox2.Text)
        objcommand.Parameters.AddWithValue("@Nome", TextBox1.Text)
        objDa = objcommand.ExecuteScalar


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("L'unità di misura è stata modificata.", MsgBoxStyle.Information)
        Button2.Enabled = False

Err_Handler:

        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Clearing TextBox2 fires TextBox2_TextChanged, which disables Button2 and Button3 until new
    ''' text is typed.
    ''' </summary>
    Private Sub cancella()

        TextBox1.Text = ""
        TextBox2.Text = ""

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        salva()
        cancella()
        riempi()
    End Sub

    ''' <summary>
    ''' Inserts TextBox2 as a new name only when the count of rows with that exact Nome is 0.
    ''' Otherwise it warns that the name exists and writes nothing.
    ''' </summary>
    Private Sub salva()
        On Error GoTo Err_Handler

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objcommand As OleDbCommand
        Dim objDa As OleDbDataAdapter
        Dim datareader As OleDbDataReader
        Dim sql As String
        Dim n As Integer

        sql = "SELECT count(*) FROM Misura WHERE Nome=?"

        objcommand = New OleDbCommand(sql, objConnection)
        objcommand.Parameters.AddWithValue("@Nome", TextBox2.Text)
        datareader = objcommand.ExecuteReader()

        ' count(*) always returns exactly one row, so a single Read is enough.
        datareader.Read()
        n = datareader.Item(0)
        datareader.Close()

        If n = 0 Then
            sql = "INSERT INTO Misura (Nome) VALUES (?)"
            objcommand = New OleDbCommand(sql, objConnection)
            objcommand.Parameters.AddWithValue("@Nome", TextBox2.Text)
            objDa = objcommand.ExecuteScalar

            MsgBox("Unità di misura salvata.", MsgBoxStyle.Information)
        Else
            MsgBox("L'unità di misura è già presente.", MsgBoxStyle.Exclamation)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Err_Handler:

        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
        End If

    End Sub

    ''' <summary>
    ''' Row selection is handled in DataGridView1_CellClick, so this handler does nothing.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

End Class
