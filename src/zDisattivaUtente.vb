' Lists active non-administrator users from the MySQL Utente table and lets the operator
' deactivate one. On load, riempilista fills ListBox1 and stores each row's ID in memo at the same
' index, so a list position leads back to a database row. Selecting an item enables Button1. Its
' handler reads the chosen user's second column, sets Attivo to 'NO', writes an entry to
' Operazioni and then refills the list, which disables the button again. Both routines share the
' form-level MySQL connection: they open it when it is closed and close it on both the normal and
' the error path.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.IO


Public Class zDisattivaUtente
    ''' <summary>
    ''' Maps each ListBox1 index to the ID in column 0 of the row shown there. It is never cleared,
    ''' so slots beyond the current item count keep IDs from earlier fills.
    ''' </summary>
    Private memo(50000) As Integer

    ''' <summary>
    ''' Both connection strings are built from Principale text boxes when this form instance is
    ''' created, so later edits to those boxes do not reach this form.
    ''' </summary>
    Dim objConnectionLOC As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Principale.TextBox5.Text + ";Persist Security Info=False")
    Dim objConnection As New MySqlConnection("Data Source=" + Principale.TextBoxiIndirizzo.Text + ";Database=" + Principale.TextBoxiDatabase.Text + ";User=" + Principale.TextBoxiUser.Text + ";Password=" + Principale.TextBoxiPassword.Text + ";Connect Timeout=30;")

    Dim objDataSet As DataSet
    Dim objDataView As DataView
    Dim objCurrencyManager As CurrencyManager

    Private Sub zDisattivaUtente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        riempilista()
    End Sub

    Private Sub riempilista()

        On Error GoTo L0
        Dim objCommand As New MySqlCommand
        Dim objAdapter As MySqlDataAdapter
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection

        ListBox1.Items.Clear()

        ' The count limits the read loop below, so memo is written only for indexes 0 to count-1.
        Dim sql As String = "SELECT Count(*) FROM Utente WHERE Ruolo <> 'Amministratore' AND Attivo='SI'"
        Dim objCommandJ1 As New MySqlCommand(sql, objConnection)
        Dim objReaderJ1 As MySqlDataReader
        objReaderJ1 = objCommandJ1.ExecuteReader()
        objReaderJ1.Read()
        Dim variabile As Integer
        variabile = objReaderJ1.Item(0)
        objReaderJ1.Close()

        '-----

        sql = "SELECT * FROM Utente WHERE Ruolo <> 'Amministratore' AND Attivo='SI'"
        Dim objCommandJ As New MySqlCommand(sql, objConnection)
        Dim objReaderJ As MySqlDataReader
        objReaderJ = objCommandJ.ExecuteReader()

        ' Reads at most as many rows as the count returned, so both queries must keep the same
        ' WHERE clause.
        For i = 0 To variabile - 1

            ' Stops early if fewer rows come back than were counted, for example when a user is
            ' deactivated between the two queries.
            If Not objReaderJ.Read() Then Exit For

            ' Shows columns 1 and 2, then column 4 as the role. The new item's index equals i,
            ' which keeps it paired with memo(i).
            ListBox1.Items.Add(objReaderJ.Item(1) & " " & objReaderJ.Item(2) & "    Ruolo : " & objReaderJ.Item(4) & " ")
            memo(i) = objReaderJ.Item(0)

        Next

        'è fuori dal ciclo
        objReaderJ.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If ListBox1.Items.Count = 0 Then

        End If

        ' After a refill nothing is selected, so the button stays off until the user picks an item
        ' again.
        Button1.Enabled = False


' Reached both after normal completion and through On Error. The cleanup checks let it run whether
' or not the readers and the connection were already closed.
L0:
        If objReaderJ1 IsNot Nothing AndAlso Not objReaderJ1.IsClosed Then objReaderJ1.Close()
        If objReaderJ IsNot Nothing AndAlso Not objReaderJ.IsClosed Then objReaderJ.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & "" + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim strFilePath As String = Application.StartupPath & "\Error.log"
            ' Appends one line to Error.log in the startup folder with the date, time, error
            ' number, the Err.Erl value and the description.
            File.AppendAllText(strFilePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        On Error GoTo L0
        Dim objCommand As New MySqlCommand
        Dim objAdapter As MySqlDataAdapter
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand.Connection = objConnection

        Dim sql As String

        Dim s As String

        ' The selected list index looks up the row ID in memo, which relies on riempilista having
        ' filled the list and memo in step.
        sql = "SELECT * FROM Utente WHERE ID = " & memo(ListBox1.SelectedIndex) & ""
        Dim objCommandJ3 As New MySqlCommand(sql, objConnection)
        Dim objReaderJ3 As MySqlDataReader
        objReaderJ3 = objCommandJ3.ExecuteReader()
        objReaderJ3.Read()

        Dim testo As String
        ' Column 1 of the user row becomes the username in the log text.
        testo = objReaderJ3.Item(1)

        objReaderJ3.Close()


        sql = "UPDATE Utente SET Attivo='NO' WHERE ID = " & memo(ListBox1.SelectedIndex) & ""

        Dim objCommandJ2 As New MySqlCommand(sql, objConnection)
        objAdapter = objCommandJ2.ExecuteScalar

        '------------------------------------------ SCRIVO NEL LOG -------------------------------------

        Dim ruolo As String
        ' The Utente value written to the log is whatever Principale.TextBox6 holds.
        ruolo = Principale.TextBox6.Text

        ' Data and Ora both take the date from Principale.DataMySql with "D". Ora then appends the
        ' current hour, minute and second without padding, for example 9:5:3. Testo and Utente are
        ' bound as parameters.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"

        Dim objCommandJ1 As New MySqlCommand(sql, objConnection)
        objCommandJ1.Parameters.AddWithValue("@Testo", "L'Utente con username: " & testo & " è stato disattivato")
        objCommandJ1.Parameters.AddWithValue("@Utente", ruolo)
        objAdapter = objCommandJ1.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Runs after the connection is closed. riempilista reopens it itself and disables Button1.
        riempilista()

L0:
        ' objReaderJ3 is Nothing if the error happened before the SELECT ran.
        If objReaderJ3 IsNot Nothing AndAlso Not objReaderJ3.IsClosed Then objReaderJ3.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & "" + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim strFilePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(strFilePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' Only enables the button. Clearing the selection does not disable it here.
        If (ListBox1.SelectedIndex <> -1) Then

            Button1.Enabled = True

        End If

    End Sub

End Class
