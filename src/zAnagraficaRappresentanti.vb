' Shows records from the MySQL table Rappresentanti in DataGridView1, filtered by a LIKE search on
' a column chosen with four radio buttons, and lets the user delete the current row or open the
' insert and edit forms as MDI children of Principale. riempilista runs on load, after a refresh
' and after each delete; it counts the matches first, sizes the grid to that count, then fills it
' cell by cell from a second query. Every database method opens the shared objConnection if it is
' closed and closes it when done. Errors in riempilista and eliminaselezionato are shown in a
' message box and appended to Error.log in the startup folder.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports MySql.Data.MySqlClient

Public Class zAnagraficaRappresentanti
    Dim objConnectionLOC As OleDbConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The connection string is read from Principale's text boxes once, when this form instance is
    ''' created, so later edits to those boxes do not reach this instance.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")

    Private Sub zAnagraficaRappresentanti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column 0 holds the record ID (reader column 0), which eliminaselezionato uses as the key
        ' for the delete, so it is kept in the grid but hidden.
        DataGridView1.Columns(0).Visible = False
        TextBox1.Focus()
        riempilista()
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' "*Mostra Tutti*" is a placeholder: it is cleared on focus so the user types into an
        ' empty box, and riempilista treats it as an empty filter.
        If TextBox1.Text = "*Mostra Tutti*" Then TextBox1.Text = ""
    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        If TextBox1.Text = "" Then TextBox1.Text = "*Mostra Tutti*"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        InsNuovo()
    End Sub

    ''' <summary>
    ''' The list form closes itself once the insert form is shown.
    ''' </summary>
    Private Sub InsNuovo()
        zInsRappresentante.MdiParent = Principale
        zInsRappresentante.Show()
        Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Clearing first is required because riempilista appends miocount rows and then writes
        ' from index 0, so without it the old rows would be overwritten and the new blank rows
        ' left at the bottom.
        clearlista()
        riempilista()
    End Sub

    Private Sub clearlista()
        DataGridView1.Rows.Clear()
    End Sub

    Private Sub riempilista()
        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim mySqlCMD As MySqlCommand
        Dim myReader As MySqlDataReader = Nothing
        Dim miocount As Integer
        Dim miovalore, miovariabile, miovariabileLIKE As String
        Dim i As Integer

        ' The column name is spliced into the SQL text, so one radio button must be checked; with
        ' none checked the query text is invalid and execution jumps to errore.
        miovariabile = ""
        If RadioButton1.Checked = True Then miovariabile = "RagioneSociale"
        If RadioButton2.Checked = True Then miovariabile = "Cognome"
        If RadioButton3.Checked = True Then miovariabile = "Nome"
        If RadioButton4.Checked = True Then miovariabile = "FornitoreNome"

        ' The text is later wrapped in %, e.g. "ros" becomes "%ros%"; the placeholder becomes
        ' "%%", matching every non-null value.
        If TextBox1.Text = "*Mostra Tutti*" Then miovariabileLIKE = "" Else miovariabileLIKE = TextBox1.Text

        ' Only the search text is bound as a parameter, because a column name cannot be passed as
        ' one.
        miovalore = "SELECT Count(*) FROM Rappresentanti WHERE " & miovariabile & " LIKE @ricerca"
        mySqlCMD = New MySqlCommand(miovalore, objConnection)
        mySqlCMD.Parameters.AddWithValue("@ricerca", "%" & miovariabileLIKE & "%")
        myReader = mySqlCMD.ExecuteReader
        myReader.Read()
        miocount = myReader(0)
        myReader.Close()
        ' Rows.Add(miocount) creates that many empty rows up front, which the loop below fills by
        ' index; e.g. 3 gives "3 elementi trovati", 1 the singular label.
        If miocount > 1 Then
            DataGridView1.Rows.Add(miocount)
            Label3.Text = miocount & " elementi trovati"
        ElseIf miocount = 1 Then
            DataGridView1.Rows.Add(miocount)
            Label3.Text = miocount & " elemento trovato"
        Else
            Label3.Text = "Nessun elemento trovato"
            ' With nothing listed there is no row to edit or delete, so the three action buttons
            ' are turned off.
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If
        If miocount > 0 Then
            miovalore = "SELECT * FROM Rappresentanti WHERE " & miovariabile & " LIKE @ricerca ORDER BY " & miovariabile & ""
            mySqlCMD = New MySqlCommand(miovalore, objConnection)
            mySqlCMD.Parameters.AddWithValue("@ricerca", "%" & miovariabileLIKE & "%")
            myReader = mySqlCMD.ExecuteReader

            ' Exactly miocount rows are read: rows added to the table after the count query are
            ' not shown, and fewer rows would make the reads fail and reach errore.
            For i = 0 To miocount - 1
                myReader.Read()
                DataGridView1.Rows(i).Cells(0).Value = myReader(0)
                ' Cells are filled by reader column position, not by name: cell 1 takes column 33,
                ' cells 2–5 take columns 1–4, and so on, so a change in the table's column order
                ' shifts what each grid column shows.
                DataGridView1.Rows(i).Cells(1).Value = myReader(33).ToString
                DataGridView1.Rows(i).Cells(2).Value = myReader(1).ToString
                DataGridView1.Rows(i).Cells(3).Value = myReader(2).ToString
                DataGridView1.Rows(i).Cells(4).Value = myReader(3).ToString
                DataGridView1.Rows(i).Cells(5).Value = myReader(4).ToString
                DataGridView1.Rows(i).Cells(6).Value = myReader(21).ToString
                DataGridView1.Rows(i).Cells(7).Value = myReader(24).ToString
                DataGridView1.Rows(i).Cells(8).Value = myReader(17).ToString
                DataGridView1.Rows(i).Cells(9).Value = myReader(12).ToString
                DataGridView1.Rows(i).Cells(10).Value = myReader(13).ToString
                DataGridView1.Rows(i).Cells(11).Value = myReader(18).ToString
            Next

            myReader.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        Exit Sub
' The reader and connection are closed here so that the next call can reopen the shared
' connection. The log line records day/month/year, hour:minute, the error number and its
' description.
errore:
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim objFile As IO.StreamWriter
            objFile = IO.File.AppendText(Application.StartupPath & "\Error.log")
            objFile.WriteLine(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            objFile.Close()
        Else


        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Nothing to edit when the grid is empty.
        If DataGridView1.RowCount = 0 Then Exit Sub
        zModRappresentante.MdiParent = Principale
        zModRappresentante.Show()
        Close()
    End Sub

    Private Sub DataGridView1_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        If DataGridView1.CurrentRow.Index <= -1 Then
            zModRappresentante.MdiParent = Principale
            zModRappresentante.Show()
            Close()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If DataGridView1.Rows.Count > 0 Then
            eliminaselezionato()
        End If
    End Sub

    Private Sub eliminaselezionato()
        On Error GoTo errore
        ' The confirmation names the record using cells 1–3 of the current row; answering No
        ' leaves everything untouched.
        If MsgBox("Eliminare " & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value & " " & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim SQL As String
            SQL = "DELETE FROM Rappresentanti WHERE ID = @ID"
            Dim myCommand As New MySqlCommand(SQL, objConnection)
            ' The row is deleted by the hidden ID in cell 0, not by the visible fields.
            myCommand.Parameters.AddWithValue("@ID", DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value)
            Dim oConn0 As MySqlDataAdapter = myCommand.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            ' The name recorded as Utente in the Operazioni entry comes from Principale.TextBox6.
            Dim OperazioneSpiegazione As String = Principale.TextBox6.Text
            SQL = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (@Data,@Ora,@Testo,@Utente);"
            myCommand = New MySqlCommand(SQL, objConnection)
            myCommand.Parameters.AddWithValue("@Data", Principale.DataMySql(Now.Date, "D"))
            ' Ora is the DataMySql date plus an unpadded time, e.g. 9:05:03 becomes "9:5:3".
            myCommand.Parameters.AddWithValue("@Ora", Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second)
            ' The log text reads cells 1–4 of the current row, so this insert must run before
            ' clearlista and riempilista remove those rows.
            myCommand.Parameters.AddWithValue("@Testo", "Eliminato il rappresentante (" & DataGridView1.Item(1, DataGridView1.CurrentRow.Index).Value.ToString & ") " & DataGridView1.Item(2, DataGridView1.CurrentRow.Index).Value.ToString & " (" & DataGridView1.Item(3, DataGridView1.CurrentRow.Index).Value.ToString & " " & DataGridView1.Item(4, DataGridView1.CurrentRow.Index).Value.ToString & ") ")
            myCommand.Parameters.AddWithValue("@Utente", OperazioneSpiegazione)
            Dim recordID As MySqlDataAdapter = myCommand.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            clearlista()
            riempilista()
        End If

        Exit Sub
errore:
        ' Uses the same message and Error.log format as riempilista.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim objFile As IO.StreamWriter
            objFile = IO.File.AppendText(Application.StartupPath & "\Error.log")
            objFile.WriteLine(Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            objFile.Close()
        Else


        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If DataGridView1.Rows.Count > 0 Then
            modificacliente()
        End If
    End Sub

    ''' <summary>
    ''' Unlike Button5, this opens the edit form and keeps the list open.
    ''' </summary>
    Private Sub modificacliente()
        zModRappresentante.MdiParent = Principale
        zModRappresentante.Show()
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        ' The edit, delete and Button5 buttons are enabled only while the grid has a current row
        ' whose index differs from RowCount.
        If DataGridView1.CurrentRow IsNot Nothing AndAlso Not DataGridView1.CurrentRow.Index = DataGridView1.RowCount Then
            Button2.Enabled = True
            Button3.Enabled = True
            Button5.Enabled = True
        Else
            Button2.Enabled = False
            Button3.Enabled = False
            Button5.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' A double-click opens the edit form and keeps the list open.
        If Not DataGridView1.CurrentRow.Index = DataGridView1.RowCount Then
            zModRappresentante.MdiParent = Principale
            zModRappresentante.Show()
        End If
    End Sub
End Class
