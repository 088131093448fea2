' Lists the non-administrator users whose Attivo flag is 'NO' and lets the operator reactivate one
' of them. Load fills ListBox1 and memo from the MySQL Utente table. Selecting a row enables
' Button1. The click sets the user's Attivo to 'SI', writes an Operazioni record and refills the
' list, which disables Button1 again. Each routine opens and closes the shared objConnection
' itself, and any error jumps to Gestore3, which closes the reader and connection, shows a message
' and appends a line to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO

Public Class zRiattivaUtente
    ''' <summary>
    ''' Holds the user ID for each list row: memo(i) belongs to ListBox1 item i, so the list must be
    ''' filled in the same order. Slots run 0 to 500, or more when the list holds more rows.
    ''' </summary>
    Dim memo(500) As Integer
    Dim objConnectionLOC As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")
    ''' <summary>
    ''' The connection string is built from Principale's text boxes when this form instance is
    ''' created, so later edits there are not picked up.
    ''' </summary>
    Dim objConnection As New MySqlConnection("Data Source=" & Principale.TextBoxiIndirizzo.Text & ";Database=" & Principale.TextBoxiDatabase.Text & ";User=" & Principale.TextBoxiUser.Text & ";Password=" & Principale.TextBoxiPassword.Text & ";Connect Timeout=30;")
    Private objDataSet As DataSet
    Private objDataView As DataView
    Private objCurrencyManager As CurrencyManager
    Private Sub zRiattivaUtente_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call riempilista()
    End Sub
    ''-----------------------------------------------------------------------------------------------------

    Private Sub riempilista()
        On Error GoTo Gestore3
        Dim comman As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comman.Connection = objConnection
        ListBox1.Items.Clear()
        Dim qry As String
        Dim mycommand As MySqlCommand
        Dim mydatareader As MySqlDataReader
        ' The count sizes memo and bounds the read loop below, so it relies on both queries using
        ' the same WHERE filter.
        qry = "SELECT Count(*) FROM Utente WHERE Ruolo <> 'Amministratore' AND Attivo='NO'"
        mycommand = New MySqlCommand(qry, objConnection)
        mydatareader = mycommand.ExecuteReader
        mydatareader.Read()
        Dim conto As Integer = mydatareader.Item(0)
        ' ReDim without Preserve discards the previous IDs. For example, conto=3 gives
        ' Max(2,500)=500, which is 501 slots, and conto=700 gives 699, which is 700 slots.
        ReDim memo(Math.Max(conto - 1, 500))
        mydatareader.Close()
        qry = "SELECT * FROM Utente WHERE Ruolo <> 'Amministratore' AND Attivo='NO'"
        mycommand = New MySqlCommand(qry, objConnection)
        mydatareader = mycommand.ExecuteReader
        For i = 0 To conto - 1
            mydatareader.Read()
            ' Shows columns 1 and 2 joined by a space, then column 4 as the role; column 0 is the
            ' ID kept in memo at the same index.
            ListBox1.Items.Add(mydatareader.Item(1) & " " & mydatareader.Item(2) & "    " & "Ruolo : " & mydatareader.Item(4) & " ")
            memo(i) = mydatareader.Item(0)
        Next
        mydatareader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If ListBox1.Items.Count = 0 Then
            
        End If
        ' After a refill nothing is selected, so the button stays off until SelectedIndexChanged
        ' turns it on.
        Button1.Enabled = False
' The success path also falls through to this label; Err.Number is 0 then, so the handler body is
' skipped.
Gestore3:
        If Err.Number <> 0 Then
            ' The reader and connection are closed first so the next call can open the connection
            ' again.
            If mydatareader IsNot Nothing AndAlso Not mydatareader.IsClosed Then mydatareader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFileErrori As String
            pathFileErrori = Application.StartupPath & "\Error.log"
            File.AppendAllText(pathFileErrori, _
            Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " " & "Ora:" & _
            Now.Hour & ":" & Now.Minute & " - " & _
            "Error Number: " & CStr(Err.Number) & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''-----------------------------------------------------------------------------------------------------
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo Gestore3
        Dim comman As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comman.Connection = objConnection
        Dim qry As String
        Dim mydataadapter As MySqlDataAdapter
        Dim mycommand As MySqlCommand
        Dim mydatareader As MySqlDataReader
        ' The selected list index is turned into the user ID through memo; column 1 of that row
        ' supplies the name used in the log text.
        qry = "SELECT * FROM Utente WHERE ID = " & memo(ListBox1.SelectedIndex) & ""
        mycommand = New MySqlCommand(qry, objConnection)
        mydatareader = mycommand.ExecuteReader
        mydatareader.Read()
        Dim sappino As String = mydatareader.Item(1)
        mydatareader.Close()
        ''''''''''''''''''''''''''''''''''''''''
        qry = "UPDATE Utente SET Attivo='SI' WHERE ID = " & memo(ListBox1.SelectedIndex) & ""
        mycommand = New MySqlCommand(qry, objConnection)
        mydataadapter = mycommand.ExecuteScalar
        Dim commento As String = Principale.TextBox6.Text

        ' Data takes the date from Principale.DataMySql with "D". Ora takes the same date plus an
        ' unpadded time, for example 9:5:3. Testo and Utente are bound as parameters.
        qry = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & _
        "',@Testo,@Utente);"
        mycommand = New MySqlCommand(qry, objConnection)
        mycommand.Parameters.AddWithValue("@Testo", "L'Utente con username: " & sappino & " è stato riattivato")
        ' The Utente column records the text of Principale.TextBox6.
        mycommand.Parameters.AddWithValue("@Utente", commento)
        mydataadapter = mycommand.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then
            ' The connection is closed here because riempilista opens it again on its own.
            objConnection.Close()
        End If
        Call riempilista()
Gestore3:
        If Err.Number <> 0 Then
            If mydatareader IsNot Nothing AndAlso Not mydatareader.IsClosed Then mydatareader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathFileErrori As String
            pathFileErrori = Application.StartupPath & "\Error.log"
            File.AppendAllText(pathFileErrori, _
            Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " " & "Ora:" & _
            Now.Hour & ":" & Now.Minute & " - " & _
            "Error Number: " & CStr(Err.Number) & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - " & "Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' SelectedIndex is -1 when no row is selected; the button is then left as it is.
        If ListBox1.SelectedIndex = -1 Then
        Else
            Button1.Enabled = True
        End If
    End Sub
End Class
