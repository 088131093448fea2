' Manages the quote-entry form: resetting its grids and customer fields, filling material details
' from the Materiale table, enabling the issue button, and running the issue sequence. Database
' handlers share the form-level objConnection, opening it only when closed and closing it before
' they return. Database handlers use On Error GoTo, so every failure ends at a common label that
' closes resources, shows a message and appends a line to Error.log in the startup folder.
' controlloDS blocks quoting until at least one DatiPreventivi row exists.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Resets the whole quote. The loop runs for i = 0 to 3, so DataGridView2 must already have at
    ''' least four rows or indexing fails. Cell 1 of those rows is left as it is.
    ''' </summary>
    Private Sub cancellatutto()
        DataGridView1.Rows.Clear()
        Dim i As Integer = 0
        Do
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
            i = i + 1
        Loop Until i > 3
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button10.Visible = False
    End Sub
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox22.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every keystroke handled stops typing into ComboBox4, so its value can change
        ' only by picking from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled at the moment the
        ' selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        ' If no row matches the code, Read returns False and the Item access raises an error,
        ' which jumps to ExitHere.
        On Error GoTo ExitHere
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim sql As String

        'Opens a connection to the Database
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim cliente As String
        cliente = ComboBox5.Text

        'Specifies the query to be executed
        sql = "SELECT * FROM Materiale WHERE CodInterno=@codice"

        'Creates a new instance of the MySQLCommand
        objCommand = New MySqlCommand(sql, objConnection)
        objCommand.Parameters.AddWithValue("@codice", cliente)

        'Creates a new instance of the MySQLDataReader
        objReader = objCommand.ExecuteReader()

        'This will do something similar like .MoveFirst
        objReader.Read()

        ' Columns are read by position (1 and 3), so this depends on the column order of
        ' Materiale.
        TextBox11.Text = objReader.Item(1).ToString
        TextBox12.Text = objReader.Item(3).ToString

        'Properly closes the reader
        objReader.Close()
        'Properly closes the connection
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


' Reached on both the normal path and the error path. The state checks make the repeated closes
' harmless.
ExitHere:
        ' objReader is still Nothing if the failure happened before ExecuteReader.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim error_file As String = Application.StartupPath & "\Error.log"
            ' The date and time are built without zero padding, so 9:05 is written as "9:5".
            File.AppendAllText(error_file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        Exit Sub

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The form is cleared and the customer list reloaded only after emission and the print
        ' request have run.
        emettifattura()
        MsgBox("Preventivo emesso")
        richiedistampa()
        cancellatutto()
        riempicomboclienti()
        numerofattura()
    End Sub
    Private Sub controlloDS()
        On Error GoTo ExitHere
        Dim comando2 As New MySqlCommand
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim num As Object
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comando2.Connection = objConnection
        ' count(*) always returns one row, so a single Read is enough.
        Dim squaderno As Object = "SELECT count(*) FROM DatiPreventivi"
        objCommand = New MySqlCommand(squaderno, objConnection)
        'Creates a new instance of the MySQLDataReader
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        num = objReader.Item(0)
        objReader.Close()
        ' An empty table gives 0 and prompts the user. With Yes, the company-data form opens as an
        ' MDI child. Either answer closes this form, so quoting cannot continue without header
        ' data.
        If num = 0 Then
            If MsgBox("ATTENZIONE!!!" & Chr(13) & "Prima di poter Emettere il preventivo è necessario" & Chr(13) & "inserire i Dati Socetari per l'intestazione" & Chr(13) & Chr(13) & "Si vuole Inserire i Dati Socetari ora?", vbYesNo) = vbYes Then
                zDatiFatt.MdiParent = Principale
                zDatiFatt.Show()
                Me.Close()

            Else
                Me.Close()
            End If
        End If
ExitHere:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim error_file As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(error_file, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
        Exit Sub
    End Sub

End Class
