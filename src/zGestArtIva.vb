' Maintains the ARTIVA table in a MySQL database: it lists every code in a grid, loads the content
' of a clicked code, and lets the user delete, update or insert a row. TextBox1 and TextBox4 keep
' the code and content as they were read from the table, while TextBox2 and TextBox3 hold the
' user's edited code and content. Every data routine shares the one connection field, opening it
' only when it is closed and closing it again before returning. Each button runs its database
' routine, then cancella to clear the boxes, then riempi to reload the grid, so the selection is
' always dropped after an action.
Imports System.Data
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop
Public Class zGestArtIva

    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The connection string is built once, when the form instance is created, from the values in
    ''' Principale's text boxes at that moment, so later edits there do not reach this form.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    '--------------------------------------------------------------------------------------

    Private Sub zGestArtIva_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.Rows.Clear()
        riempi()
    End Sub
    '------------------------------------------------------
    Private Sub riempi()

        On Error GoTo Err_Renamed

        ' The grid is cleared here as well as in Load because the button handlers call riempi
        ' again after each change.
        DataGridView1.Rows.Clear()


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmd, cmd1 As MySqlCommand
        Dim dr, dr1 As MySqlDataReader
        Dim i, cont As Integer

        Dim sqlt As String = "SELECT count(*) FROM ARTIVA "
        cmd1 = New MySqlCommand(sqlt, objConnection)
        dr1 = cmd1.ExecuteReader
        dr1.Read()
        ' count(*) comes back as a 64-bit value and is narrowed into an Integer here, and the
        ' label shows it, for example as "N° 12".
        cont = dr1(0)
        Label1.Text = "N° " & cont
        dr1.Close()
        sqlt = "SELECT ARTIVA,Contenuto FROM ARTIVA "
        cmd = New MySqlCommand(sqlt, objConnection)
        dr = cmd.ExecuteReader
        ' With no articles there is nothing to select, so saving a new one is allowed as soon as
        ' a code is present.
        If cont > 0 Then
            ' Adding cont rows in one call gives the loop fixed row indexes, so row i receives the
            ' i-th code the reader returns.
            DataGridView1.Rows.Add(cont)
        Else
            Button3.Enabled = (TextBox2.Text <> "")
        End If
        For i = 0 To cont - 1 Step 1


            ' The loop expects the second query to return exactly cont rows. If a row is removed
            ' between the two queries, Read returns False, reading dr(0) raises an error, and
            ' control goes to the handler below.
            dr.Read()

            DataGridView1.Rows.Item(i).Cells(0).Value = dr(0).ToString

        Next i
        dr.Close()
        ' The state check means a call that found the connection already open still leaves it
        ' closed when it returns.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


Exit Sub


        Err_Renamed:
        If Err().Number <> 0 Then
            ' The error is shown and then appended to Error.log beside the executable, with the
            ' date and time written without zero padding (a day of 5 and a minute of 7 appear as 5
            ' and 7), followed by the error number and description.
            MsgBox("Unexpected error" & Str$(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
            ' Readers that were left open when the error struck are closed first, because the
            ' connection cannot be closed cleanly while a reader is still active on it.
            If dr1 IsNot Nothing AndAlso Not dr1.IsClosed Then dr1.Close()
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else
        End If
        '-------------------------------------------------  
    End Sub
    '------------------------------------------------------
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' A click on the grid's last row loads nothing and turns Elimina off. A click on any other
        ' row loads that row's code and content into both the original and the edited boxes.
        If DataGridView1.CurrentRow.Index <> DataGridView1.RowCount - 1 Then
            Button3.Enabled = False
            TextBox1.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString
            ' Setting TextBox2 raises TextChanged when the value actually changes. Because
            ' TextBox1 is already filled at that point, the handler enables Modifica and
            ' re-enables Button3 for any non-empty code.
            TextBox2.Text = DataGridView1.CurrentRow.Cells(0).Value.ToString
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim cmd As MySqlCommand
            Dim dr As MySqlDataReader

            Dim pp As String = TextBox1.Text
            Dim sqlt = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@artiva"
            cmd = New MySqlCommand(sqlt, objConnection)
            cmd.Parameters.AddWithValue("@artiva", pp)
            dr = cmd.ExecuteReader
            ' If the code has no matching row, both content boxes are emptied rather than keeping
            ' the previous row's text.
            If dr.Read() Then
                TextBox4.Text = dr(0).ToString
                TextBox3.Text = dr(0).ToString
            Else
                TextBox4.Text = ""
                TextBox3.Text = ""
            End If
            dr.Close()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub
    '------------------------------------------------------
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        ' Modifica needs both an edited code and an originally loaded code (TextBox1), so it
        ' cannot be enabled before a row has been picked. Saving a new row needs only the edited
        ' code.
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
    '------------------------------------------------------
    Private Sub elimina()

        On Error GoTo Err_Renamed
        Dim sqlt As String
        Dim cmd As MySqlCommand
        Dim UpdatingDoc As MySqlDataAdapter

        ' The prompt shows the stored code and content. Answering No skips the delete, but the
        ' caller still clears the boxes and reloads the grid.
        If MsgBox("Eliminare " & TextBox1.Text & " : " & TextBox4.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            sqlt = "DELETE FROM ARTIVA WHERE ARTIVA = @artiva"
            cmd = New MySqlCommand(sqlt, objConnection)
            ' The delete is keyed on TextBox1, the code as it was loaded, so any unsaved edit made
            ' in TextBox2 does not change which row is removed.
            cmd.Parameters.AddWithValue("@artiva", TextBox1.Text)
            UpdatingDoc = cmd.ExecuteScalar()
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End If

Exit Sub


        Err_Renamed:
        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
        Else
        End If
        '-------------------------------------------------  
    End Sub
    '--------------------------------------------------
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The order matters here. cancella empties TextBox2, whose TextChanged handler turns off
        ' Modifica and Salva Nuovo. riempi runs last.
        elimina()
        cancella()
        riempi()
    End Sub
    '--------------------------------------------------
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        modifica()
        cancella()
        riempi()

    End Sub
    '------------------------------------------------------

    Private Sub modifica()
        On Error GoTo Err_Renamed

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The row being edited is excluded from the duplicate check. Keeping code A1 with new
        ' content counts rows matching ARTIVA='A1' AND ARTIVA<>'A1', which gives 0, so the update
        ' goes ahead. Renaming A1 to an existing A2 gives 1, so it is refused.
        Dim controllo As New MySqlCommand("SELECT count(*) FROM ARTIVA WHERE ARTIVA=@nuovo AND ARTIVA<>@vecchio", objConnection)
        controllo.Parameters.AddWithValue("@nuovo", TextBox2.Text)
        controllo.Parameters.AddWithValue("@vecchio", TextBox1.Text)
        If CInt(controllo.ExecuteScalar) > 0 Then
            ' On refusal the connection is closed before the message appears. Button2_Click then
            ' still runs cancella and riempi, so the user's edits are discarded.
            objConnection.Close()
            MsgBox("L'Art. è già presente.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' A single statement changes both the content and the key, locating the row by its old
        ' code in TextBox1.
        Dim sqlt = "UPDATE ARTIVA SET Contenuto=@contenuto, ARTIVA=@nuovo WHERE ARTIVA=@vecchio"
        Dim cmd As MySqlCommand = New MySqlCommand(sqlt, objConnection)
        cmd.Parameters.AddWithValue("@contenuto", TextBox3.Text)
        cmd.Parameters.AddWithValue("@nuovo", TextBox2.Text)
        cmd.Parameters.AddWithValue("@vecchio", TextBox1.Text)

        Dim UpdatingDoc As MySqlDataAdapter = cmd.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        MsgBox("L'Art. è stato modificato.", MsgBoxStyle.Information)
        Button2.Enabled = False
    Exit Sub

        Err_Renamed:
        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
        Else
        End If
        '-------------------------------------------------
    End Sub
    '------------------------------------------------------
    Private Sub cancella()
        ' Clearing TextBox2 raises its TextChanged handler, which disables Modifica and Salva
        ' Nuovo until a new code is entered.
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
    End Sub
    '------------------------------------------------------
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        salva()
        cancella()
        riempi()
    End Sub
    '------------------------------------------------------
    Private Sub salva()
        On Error GoTo Err_Renamed

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmd As MySqlCommand
        Dim dr As MySqlDataReader
        Dim i As Integer
        ' The duplicate check uses the edited code in TextBox2, the same value that is inserted
        ' below. An existing code produces a warning instead of a second row.
        Dim sqlt = "SELECT count(*) FROM ARTIVA WHERE ARTIVA=@artiva"
        cmd = New MySqlCommand(sqlt, objConnection)
        cmd.Parameters.AddWithValue("@artiva", TextBox2.Text)
        dr = cmd.ExecuteReader
        dr.Read()
        i = dr(0)
        dr.Close()
        If i = 0 Then
            sqlt = "INSERT INTO ARTIVA (ARTIVA,CONTENUTO) VALUES (@artiva,@contenuto)"
            cmd = New MySqlCommand(sqlt, objConnection)
            cmd.Parameters.AddWithValue("@artiva", TextBox2.Text)
            cmd.Parameters.AddWithValue("@contenuto", TextBox3.Text)
            ' Content is taken from the editable TextBox3, so whatever the user typed there is
            ' what gets stored.
            Dim UpdatingDoc As MySqlDataAdapter = cmd.ExecuteScalar()
            MsgBox("Art. salvato.", MsgBoxStyle.Information)
        Else
            MsgBox("L'Art. è già presente.", MsgBoxStyle.Exclamation)
        End If

        ' The connection is closed on both paths, after an insert and after the duplicate warning,
        ' before the routine returns.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    Exit Sub

        Err_Renamed:
        If Err().Number <> 0 Then
            MsgBox("Unexpected error" & Str$(Err().Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err().Number & " Line:" & Err().Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err().Description & vbCrLf)
        Else
        End If
        '-------------------------------------------------
    End Sub
    '------------------------------------------------------

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    '---------------------------------------------------

End Class
