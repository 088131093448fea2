' Keeps the MySQL table Pagamento: it lists every Nome in a grid and lets the user add a name,
' rename the selected one or delete it. The selected name is held in TextBox1 and the new name is
' typed in TextBox2, and the cell-click and text-change handlers enable only the buttons whose
' inputs are present. Each button handler runs its database method (salva, modifica or elimina),
' then cancella, then riempi, so the boxes are emptied and the grid is reloaded after every
' action. All database methods share one connection: each opens it if it is closed and closes it
' on the normal path, and any error is shown and appended to Error.log.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class zGestPagamento
    ''' <summary>
    ''' The connection string is built once, when the form is created, from the path in Principale's
    ''' TextBox5, so later edits to that box don't reach this form.
    ''' </summary>
    Private objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' Built like the field above from Principale's server, database and login boxes, and shared by
    ''' every method, which is why each checks State before opening.
    ''' </summary>
    Private objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub zGestPagamento_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataGridView1.Rows.Clear()
        riempi()
    End Sub

    ''' <summary>
    ''' Reads the row count first, adds that many empty grid rows, then fills column 0 from a second
    ''' query; for example a count of 3 creates rows 0 to 2 and the loop reads three names into
    ''' them.
    ''' </summary>
    Private Sub riempi()

        On Error GoTo Error_Handler
        Dim sSQL As String
        Dim objCmdSelect As MySqlCommand
        Dim objCmdCount As MySqlCommand
        Dim objdatareader As MySqlDataReader
        Dim objdatareadercount As MySqlDataReader
        Dim objdataadapter As MySqlDataAdapter
        Dim savedcount As Integer
        DataGridView1.Rows.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        sSQL = "SELECT count(*) FROM Pagamento "
        objCmdCount = New MySqlCommand(sSQL, objConnection)
        objdatareadercount = objCmdCount.ExecuteReader
        objdatareadercount.Read()
        ' The count comes back from MySQL as a 64-bit value and is narrowed to Integer here.
        savedcount = objdatareadercount.Item(0)
        Label1.Text = "N° " & savedcount
        objdatareadercount.Close()

        sSQL = "SELECT Nome FROM Pagamento "
        objCmdSelect = New MySqlCommand(sSQL, objConnection)
        objdatareader = objCmdSelect.ExecuteReader()


        ' Rows.Add rejects a count below 1, so an empty table leaves the grid with no added rows.
        If savedcount > 0 Then
            DataGridView1.Rows.Add(savedcount)
        End If


        For indice As Integer = 0 To savedcount - 1
            objdatareader.Read()
            DataGridView1.Rows.Item(indice).Cells(0).Value = objdatareader.Item(0).ToString
        Next
        objdatareader.Close()


        ' Closing here lets the next method's Closed check reopen the connection.
        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If

        Exit Sub
Error_Handler:
        ' Only one reader can be open on a connection at a time, so any reader left open by the
        ' failure is closed; the connection itself stays open, and the next method's Closed check
        ' then skips Open.
        If objdatareadercount IsNot Nothing AndAlso Not objdatareadercount.IsClosed Then objdatareadercount.Close()
        If objdatareader IsNot Nothing AndAlso Not objdatareader.IsClosed Then objdatareader.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error with the date as day/month/year and the time as
            ' hour:minute, neither zero-padded.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Clicking the grid's last row only disables delete; any other row copies its name into
    ''' TextBox1, enables delete and disables save until TextBox2 is typed in again.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        If DataGridView1.CurrentRow.Index <> DataGridView1.RowCount - 1 Then 'controlla che la riga non sia l'ultima
            Button3.Enabled = False
            TextBox1.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString 'prende il valore della riga selezionata
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rename needs both an old name in TextBox1 and a new one in TextBox2, while save needs only
    ''' TextBox2; emptying TextBox2 disables both.
    ''' </summary>
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If TextBox2.Text <> "" Then
            If TextBox1.Text <> "" Then
                Button2.Enabled = True
            Else
            End If
            Button3.Enabled = True
        Else
            Button2.Enabled = False
            Button3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes every row whose Nome equals TextBox1; answering No
    ''' changes nothing.
    ''' </summary>
    Private Sub elimina()

        On Error GoTo Error_Handler

        Dim sSQL As String
        Dim objCmdDelete As MySqlCommand
        Dim objadp As MySqlDataAdapter

        If MsgBox("Eliminare il pagamento " & TextBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            sSQL = "DELETE FROM Pagamento WHERE Nome = @nome"
            objCmdDelete = New MySqlCommand(sSQL, objConnection)
            objCmdDelete.Parameters.AddWithValue("@nome", TextBox1.Text)
            objadp = objCmdDelete.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

        Exit Sub
Error_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Errors in elimina are handled inside it, so cancella and riempi run even after a refusal or
    ''' a failed delete.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        elimina()
        cancella()
        riempi()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        modifica()
        cancella()
        riempi()
    End Sub

    Private Sub modifica()

        On Error GoTo Error_Handler

        Dim sSQL As String
        Dim objCmdUpdate As MySqlCommand
        Dim objadp As MySqlDataAdapter

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The old name is excluded so that submitting the same text is not treated as a duplicate;
        ' for old "A" and new "B", an existing "B" gives a count of 1 and stops the rename, while
        ' new "A" counts 0 and the update runs.
        Dim controllo As New MySqlCommand("SELECT count(*) FROM Pagamento WHERE Nome=@nuovo AND Nome<>@vecchio", objConnection)
        controllo.Parameters.AddWithValue("@nuovo", TextBox2.Text)
        controllo.Parameters.AddWithValue("@vecchio", TextBox1.Text)
        If CInt(controllo.ExecuteScalar) > 0 Then
            ' Closed here because the Exit Sub below skips the close after the update.
            objConnection.Close()
            MsgBox("Il pagamento è già presente.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Renames every row matching the old name.
        sSQL = "UPDATE Pagamento SET Nome=@nuovo WHERE Nome=@vecchio"
        objCmdUpdate = New MySqlCommand(sSQL, objConnection)
        objCmdUpdate.Parameters.AddWithValue("@nuovo", TextBox2.Text)
        objCmdUpdate.Parameters.AddWithValue("@vecchio", TextBox1.Text)
        objadp = objCmdUpdate.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("Il pagamento è stato modificato.", MsgBoxStyle.Information)
        Button2.Enabled = False

        Exit Sub
Error_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Emptying TextBox2 raises TextChanged when it held text, which disables rename and save.
    ''' </summary>
    Private Sub cancella()
        TextBox1.Text = ""
        TextBox2.Text = ""
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        salva()
        cancella()
        riempi()
    End Sub

    ''' <summary>
    ''' Inserts TextBox2 as a new Nome only if no row already has that exact name; the check and the
    ''' insert are separate statements on the same connection.
    ''' </summary>
    Private Sub salva()

        On Error GoTo Error_Handler
        Dim sSQL As String
        Dim objCmdInsert As MySqlCommand
        Dim objCmdcount As MySqlCommand
        Dim objdatareadercount As MySqlDataReader
        Dim objadp As MySqlDataAdapter
        Dim savedcount As Integer

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        'controlla che non ci sia già
        sSQL = "SELECT count(*) FROM Pagamento WHERE Nome=@nome"
        objCmdcount = New MySqlCommand(sSQL, objConnection)
        objCmdcount.Parameters.AddWithValue("@nome", TextBox2.Text)
        objdatareadercount = objCmdcount.ExecuteReader
        objdatareadercount.Read()
        savedcount = objdatareadercount.Item(0)
        objdatareadercount.Close()

        ' A count of 0 inserts and confirms; 1 or more shows the warning and inserts nothing, and
        ' the connection is closed after either branch.
        If savedcount = 0 Then
            'se non c'è lo registra
            sSQL = "INSERT INTO Pagamento (Nome) VALUES (@nome)"
            objCmdInsert = New MySqlCommand(sSQL, objConnection)
            objCmdInsert.Parameters.AddWithValue("@nome", TextBox2.Text)
            objadp = objCmdInsert.ExecuteScalar
            MsgBox("Pagamento salvato.", MsgBoxStyle.Information)
        Else
            'se c'è lo avvisa
            MsgBox("Il pagamento è già presente.", MsgBoxStyle.Exclamation)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub
Error_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub


End Class
