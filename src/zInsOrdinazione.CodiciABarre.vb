' Resolves a typed barcode to an internal item code on the order form. Typing in TextBox24 counts
' matching Merce rows. One match selects that row's CODINT directly in ComboBox5. Several matches
' show Panel1 and fill ComboBox7 with each row's MultiBC value, and picking one runs a second
' lookup by barcode plus MultiBC to set ComboBox5. Both handlers share objConnection, opening it
' only when it is closed.
Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    Private Sub TextBox24_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox24.TextChanged
        On Error GoTo Err_

        Dim qString As Object
        Dim objCommandSelect As MySql.Data.MySqlClient.MySqlCommand
        Dim objCommandSelect2 As MySql.Data.MySqlClient.MySqlCommand
        Dim nRecord As Integer
        Dim objReader2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        Dim i As Integer
        ' Empty text, or text of only trailing spaces, leaves before any query. A partially typed
        ' barcode still queries on every keystroke.
        If TextBox24.Text() = Nothing Then Exit Sub
        If TextBox24.Text().TrimEnd(" ").Length = 0 Then Exit Sub
        ' The shared connection is opened only if closed, and closed again once the lookups
        ' finish.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Counting first picks the branch. For example, 1 selects directly, and 3 shows the
        ' chooser with three MultiBC entries.
        qString = "SELECT count(*) FROM Merce WHERE CODBAR=@codbar"
        objCommandSelect = New MySql.Data.MySqlClient.MySqlCommand(qString, objConnection)
        objCommandSelect.Parameters.AddWithValue("@codbar", TextBox24.Text)
        objReader = objCommandSelect.ExecuteReader()
        objReader.Read()
        ' The count is passed through a string and converted implicitly into the Integer.
        nRecord = objReader(0).ToString
        objReader.Close()

        If nRecord > 0 Then
            If nRecord = 1 Then
                Panel1.Visible = False
                qString = "SELECT CODINT FROM Merce WHERE CODBAR=@codbar"
                objCommandSelect2 = New MySql.Data.MySqlClient.MySqlCommand(qString, objConnection)
                objCommandSelect2.Parameters.AddWithValue("@codbar", TextBox24.Text)
                objReader2 = objCommandSelect2.ExecuteReader()
                objReader2.Read()
                ' ComboBox5 is set by its item text, the CODINT string.
                ComboBox5.SelectedItem = objReader2(0).ToString
                objReader2.Close()
            Else
                Panel1.Visible = True
                ' Clearing drops variants left from the previous barcode.
                ComboBox7.Items.Clear()
                qString = "SELECT MultiBC FROM Merce WHERE CODBAR=@codbar"
                objCommandSelect2 = New MySql.Data.MySqlClient.MySqlCommand(qString, objConnection)
                objCommandSelect2.Parameters.AddWithValue("@codbar", TextBox24.Text)
                objReader2 = objCommandSelect2.ExecuteReader()

                ' Exactly nRecord rows are read, using the count from the first query.
                For i = 0 To nRecord - 1
                    objReader2.Read()
                    ComboBox7.Items.Add(objReader2(0).ToString)
                Next
                objReader2.Close()
            End If
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Normal flow also falls through to this label. Err.Number is 0 then, so nothing runs.
Err_:
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub


    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Dim qString As Object
        Dim objCommandSelect As MySql.Data.MySqlClient.MySqlCommand
        Dim objReader As MySql.Data.MySqlClient.MySqlDataReader
        Dim CODINT As String = ""

        ' The connection is closed at the end only if this handler opened it.
        Dim opened As Boolean = (objConnection.State = ConnectionState.Closed)
        If opened Then
            objConnection.Open()
        End If

        qString = "SELECT CODINT FROM Merce WHERE CODBAR=@codbar AND MultiBC=@multibc"
        objCommandSelect = New MySql.Data.MySqlClient.MySqlCommand(qString, objConnection)
        objCommandSelect.Parameters.AddWithValue("@codbar", TextBox24.Text)
        objCommandSelect.Parameters.AddWithValue("@multibc", ComboBox7.Text)
        objReader = objCommandSelect.ExecuteReader()
        ' When no row matches, CODINT stays empty, and ComboBox5 receives an empty selection.
        If objReader.Read() Then CODINT = objReader(0)
        objReader.Close()

        If opened AndAlso objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        ComboBox5.SelectedItem = CODINT
    End Sub

End Class
