' Manages the names in the Access table Pagamento through a form with a grid and two text boxes.
' riempi reloads the grid and counter, and elimina, modifica and salva delete, rename and insert
' names. Each of the three uses parameterised queries on the one shared connection, opening it on
' demand and closing it before returning. Each button handler runs its action, then cancella, then
' riempi, so the fields empty and the grid reflects the table. Errors jump to a local handler that
' shows a message and appends a line to Error.log next to the executable.
Imports System.IO
Imports System.Data.OleDb

Public Class GestPagamento
    ''' <summary>
    ''' The database path is read from Principale.TextBox5 once, when this form instance is created,
    ''' so changing that box later does not affect an already built form.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    Private Sub GestPagamento_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        riempi()
    End Sub

    Private Sub riempi()
        On Error GoTo exception
        ' The grid is cleared first so that repeated calls after each save, edit or delete do not
        ' pile up rows.
        DataGridView1.Rows.Clear()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'Utilizzo la stringa di connessione per contare i record presenti nella tabella Pagamento
        Dim sql As String
        sql = "SELECT count(*) FROM Pagamento "
        Dim comand As New OleDbCommand(sql, objConnection)
        Dim readertag As OleDbDataReader = comand.ExecuteReader
        readertag.Read()
        ' The count sizes the grid and bounds the read loop below, e.g. three payments give Label1
        ' "N° 3" and rows 0 to 2.
        Dim count As Integer = CInt(readertag(0))
        Label1.Text = "N° " + CStr(count)
        readertag.Close()
        'Utilizzo la stringa di connessione per aprire il database di Access ed elencare tutti pagamenti presenti in tabella Pagamento
        sql = "SELECT Nome FROM Pagamento "
        Dim comando As New OleDbCommand(sql, objConnection)
        Dim reader As OleDbDataReader = comando.ExecuteReader
        ' Rows.Add with a count below one raises an error, so an empty table skips it and leaves
        ' the grid empty.
        If count > 0 Then
            DataGridView1.Rows.Add(count)
        End If
        Dim w As Integer
        For w = 0 To count - 1
            ' Rows are filled in the order the reader returns them, one name per row in column 0.
            reader.Read()
            DataGridView1.Rows(w).Cells(0).Value = reader(0).ToString()
        Next
        reader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
exception:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' The handler can see both readers because they are declared at procedure level; it
            ' closes whichever was left open before releasing the connection.
            If readertag IsNot Nothing AndAlso Not readertag.IsClosed Then readertag.Close()
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If
        Exit Sub
    End Sub
    Private Sub DataGridView1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        'Es. di utilizzo della property Selectedrows.Item(riga).Cells(0).Valore per selezionare un riga in DataGridView.Quando la riga è selezionata, prendi 
        'il valore della cella in posizione 0,del riga selezionato (0,conta i campi dela tabella) e assegnalo ad una textbox
        If DataGridView1.CurrentRow IsNot Nothing AndAlso Not DataGridView1.CurrentRow.IsNewRow Then
            Button3.Enabled = False
            TextBox1.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If

    End Sub
    Private Sub TextBox2_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox2.TextChanged
        ' Renaming (Button2) needs both the selected name and a new one, while inserting (Button3)
        ' needs only the new name in TextBox2.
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

    Private Sub elimina()
        'Permette di eliminare il record selezionato nella tabella Pagamento 
        On Error GoTo exception
        ' Nothing is touched unless the user answers Yes, and the connection is opened only in
        ' that case.
        If MsgBox("Eliminare il pagamento " & TextBox1.Text & " ?", MsgBoxStyle.YesNo) = vbYes Then
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim sql As String
            ' The row is matched by name, so every row with that exact Nome is removed.
            sql = "DELETE FROM Pagamento WHERE Nome = ?"
            Dim comando As New OleDbCommand(sql, objConnection)
            comando.Parameters.AddWithValue("@Nome", TextBox1.Text)
            Dim adattatore As OleDbDataAdapter = comando.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If
        Exit Sub
exception:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
        Exit Sub
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        elimina()
        ' Clearing the text boxes also fires TextBox2_TextChanged, which disables the rename and
        ' insert buttons again.
        cancella()
        riempi()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        modifica()
        cancella()
        riempi()
    End Sub

    Private Sub modifica()
        'I valori dei campi di testo vengono passati come parametri, così eventuali apostrofi non creano problemi sul database.
        On Error GoTo exception
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Counts other rows already holding the new name; excluding the current name lets a rename
        ' to the same name pass. With rows "Contanti" and "Bonifico", renaming "Contanti" to
        ' "Bonifico" gives 1 and is refused, while renaming it to "Contanti" gives 0.
        Dim controllo As New OleDbCommand("SELECT count(*) FROM Pagamento WHERE Nome=? AND Nome<>?", objConnection)
        controllo.Parameters.AddWithValue("@NuovoNome", TextBox2.Text)
        controllo.Parameters.AddWithValue("@Nome", TextBox1.Text)
        If CInt(controllo.ExecuteScalar) > 0 Then
            ' The connection is closed here because Exit Sub skips the close further down.
            objConnection.Close()
            MsgBox("Il pagamento è già presente.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim sql As Object
        sql = "UPDATE Pagamento SET Nome=? WHERE Nome=?"
        Dim comando As New OleDbCommand(sql, objConnection)
        ' Parameters are positional in OLE DB, so the new name must be added before the old one to
        ' match the two question marks.
        comando.Parameters.AddWithValue("@NuovoNome", TextBox2.Text)
        comando.Parameters.AddWithValue("@Nome", TextBox1.Text)
        Dim adattatore As OleDbDataAdapter = comando.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        'Visualizza il messaggio di avvenuta modifica del dato
        MsgBox("Il pagamento è stato modificato.", MsgBoxStyle.Information)
        ' Disabled after a successful rename; the caller then empties the text boxes and reloads
        ' the grid.
        Button2.Enabled = False
        Exit Sub
exception:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
        Exit Sub

    End Sub

    Private Sub cancella()
        ' Emptying TextBox2 triggers its TextChanged handler, which turns off Button2 and Button3.
        TextBox1.Text = ""
        TextBox2.Text = ""
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        salva()
        cancella()
        riempi()
    End Sub

    Private Sub salva()
        On Error GoTo exception
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If
        'I valori dei campi di testo vengono passati come parametri, così eventuali apostrofi non creano problemi sul database.
        Dim sql As String
        ' The duplicate check uses the same name that would be inserted, so an existing Nome is
        ' reported instead of added twice.
        sql = "SELECT count(*) FROM Pagamento WHERE Nome=?"
        Dim comand As New OleDbCommand(sql, objConnection)
        comand.Parameters.AddWithValue("@Nome", TextBox2.Text)
        Dim reader As OleDbDataReader = comand.ExecuteReader
        reader.Read()
        Dim conta As Integer = CInt(reader(0))
        reader.Close()
        ' Only a count of zero leads to the INSERT; either way a message tells the user the
        ' outcome before the connection is closed.
        If conta = 0 Then
            sql = "INSERT INTO Pagamento (Nome) VALUES (?)"
            Dim comando As New OleDbCommand(sql, objConnection)
            comando.Parameters.AddWithValue("@Nome", TextBox2.Text)
            Dim adattatore As OleDbDataAdapter = comando.ExecuteScalar
            MsgBox("Pagamento salvato.", MsgBoxStyle.Information)
        Else
            MsgBox("Il pagamento è già presente.", MsgBoxStyle.Exclamation)
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Exit Sub
exception:
        If Err.Number <> 0 Then
            ' Same handling as the other routines: show the error number and form name, then
            ' append a day/month/year and hour:minute stamped line with the description to
            ' Error.log.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
        Exit Sub

    End Sub
End Class
