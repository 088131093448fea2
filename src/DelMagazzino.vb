' Lists the rows of the Magazzino table, shows the chosen row in the form's text boxes and deletes
' it after two checks. On load, riempicombomagazzini fills ComboBox1 with names and fills the
' parallel MAGAZZINO array with IDs at the same positions. Every later query turns
' ComboBox1.SelectedIndex into an ID through that array. Button1_Click refuses ID 1, then calls
' controllamagazzino, which stores the stock check in the shared VUOTO flag. Only when VUOTO is 0
' and the user confirms does modifica delete the row and write an Operazioni entry. Each database
' method opens the shared connection itself and closes it on its normal path.
Imports System.Data.OleDb ' libreria necessaria per l'uso del provider OLEDB

Public Class DelMagazzino

    ''' <summary>
    ''' The database path is read from Principale.TextBox5 when this form instance is constructed,
    ''' so later edits to that text box do not reach an existing instance.
    ''' </summary>
    Dim objConnection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Principale.TextBox5.Text & ";Persist Security Info=False")

    ''' <summary>
    ''' Position X holds the ID of the warehouse shown at ComboBox1 index X; only positions below
    ''' the current item count match listed entries.
    ''' </summary>
    Dim MAGAZZINO(50000) As Integer
    ''' <summary>
    ''' Written by controllamagazzino and read by Button1_Click: 1 means the warehouse still holds
    ''' stock and deletion is refused, 0 lets the confirmation prompt appear.
    ''' </summary>
    Dim VUOTO As Integer = 0

    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Discarding every key press means the text cannot be typed over, so the selection changes
        ' only by picking an item whose ID sits in MAGAZZINO.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Button2 only clears the text boxes, so it becomes usable once a warehouse has been
        ' picked.
        Button2.Enabled = True
        caricadatimagazzino()
    End Sub

    ''' <summary>
    ''' A count runs first so that a warehouse removed since the list was filled is reported instead
    ''' of read. With exactly one row, columns 1 to 11 go into TextBox1 to TextBox11.
    ''' </summary>
    Private Sub caricadatimagazzino()

        On Error GoTo errore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim queryString As String
        queryString = "SELECT count(*) FROM Magazzino WHERE ID=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim objCommand As New OleDbCommand(queryString, objConnection)
        Dim objDataReader As OleDbDataReader = objCommand.ExecuteReader()

        objDataReader.Read()
        Dim NumProd As Integer = objDataReader.Item(0)
        objDataReader.Close()

        If NumProd = 1 Then
            queryString = "SELECT * FROM Magazzino WHERE ID=" & MAGAZZINO(ComboBox1.SelectedIndex) & " ORDER BY Nome"
            Dim objCommand2 As New OleDbCommand(queryString, objConnection)
            Dim objDataReader2 As OleDbDataReader = objCommand2.ExecuteReader()

            objDataReader2.Read()

            TextBox1.Text = objDataReader2.Item(1).ToString
            TextBox2.Text = objDataReader2.Item(2).ToString
            TextBox3.Text = objDataReader2.Item(3).ToString
            TextBox4.Text = objDataReader2.Item(4).ToString
            TextBox5.Text = objDataReader2.Item(5).ToString
            TextBox6.Text = objDataReader2.Item(6).ToString
            TextBox7.Text = objDataReader2.Item(7).ToString
            TextBox8.Text = objDataReader2.Item(8).ToString
            TextBox9.Text = objDataReader2.Item(9).ToString
            TextBox10.Text = objDataReader2.Item(10).ToString
            TextBox11.Text = objDataReader2.Item(11).ToString
            ' Columns 12 to 15 are joined with no separator, e.g. "A", "B", "" and "C" show as
            ' "ABC".
            TextBox12.Text = objDataReader2.Item(12).ToString & objDataReader2.Item(13).ToString & objDataReader2.Item(14).ToString & objDataReader2.Item(15).ToString

            objDataReader2.Close()
        Else
            ' Reached for a count of 0 and also for any count above 1; the text boxes keep their
            ' previous values.
            MsgBox("ATTENZIONE!!!" & vbCr & "Il magazzino selezionato non è più presente nel Database", MsgBoxStyle.Critical)
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' The normal path also falls through to this label; Err.Number is then 0, so the Else branch exits
' without a message.
errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathLogfile As String = Application.StartupPath & "\Error.log"
            ' Hour and minute are not zero-padded, so 9:05 is logged as "Ora:9:5".
            IO.File.AppendAllText(pathLogfile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
            Exit Sub
        End If

    End Sub

    Private Sub DelMagazzino_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        riempicombomagazzini()
    End Sub

    ''' <summary>
    ''' Clears the list and then reads exactly as many rows as the preceding count returned, ordered
    ''' by Nome. Item X gets the Nome column and MAGAZZINO(X) gets the ID column, which keeps list
    ''' indexes and IDs aligned.
    ''' </summary>
    Private Sub riempicombomagazzini()

        On Error GoTo errore
        ComboBox1.Items.Clear()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim queryString As String
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader

        queryString = "SELECT count(*) FROM Magazzino"
        objCommand = New OleDbCommand(queryString, objConnection)
        objDataReader = objCommand.ExecuteReader()

        objDataReader.Read()
        Dim NumMagazzini As Integer = objDataReader.Item(0)
        objDataReader.Close()

        If NumMagazzini > 0 Then
            queryString = "SELECT ID,Nome FROM Magazzino ORDER BY Nome"
            Dim objCommand2 As New OleDbCommand(queryString, objConnection)
            Dim objDataReader2 As OleDbDataReader = objCommand2.ExecuteReader()

            ' The loop relies on the count taken just before still matching the number of rows
            ' this reader returns.
            For X = 0 To NumMagazzini - 1 Step 1
                objDataReader2.Read()
                ComboBox1.Items.Add(objDataReader2.Item(1))
                MAGAZZINO(X) = objDataReader2.Item(0)
            Next
            objDataReader2.Close()
        Else
            ' With no warehouses the list is disabled and shows a placeholder instead of an item.
            ComboBox1.Enabled = False
            ComboBox1.Text = "Nessun magazzino"
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathLogfile As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(pathLogfile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Leading spaces are stripped. Button1 is enabled only while TextBox1 has text, so deletion
    ''' becomes available once a loaded warehouse fills this box and is disabled again by
    ''' cancellatutto.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text <> "" Then
            TextBox1.Text = TextBox1.Text.TrimStart(" "c)
        End If

        If TextBox1.Text <> "" Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        cancellatutto()
    End Sub

    ''' <summary>
    ''' Emptying TextBox1 here also disables Button1 through its TextChanged handler.
    ''' </summary>
    Private Sub cancellatutto()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' ID 1 is kept as the main warehouse; it is refused before any database access.
        If MAGAZZINO(ComboBox1.SelectedIndex) = 1 Then
            MsgBox("Questo magazzino è il magazzino principale e non può essere eliminato.", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' controllamagazzino sets VUOTO before returning, so it must run before the test below.
        controllamagazzino()

        If VUOTO = 0 Then
            If MsgBox("Eliminare il magazzino " & ComboBox1.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                modifica()
                ' Refilling rebuilds both the list and MAGAZZINO, so the deleted ID is no longer
                ' reachable from any index; the text is then blanked so no warehouse appears
                ' selected.
                riempicombomagazzini()
                cancellatutto()
                ComboBox1.Text = ""
            End If
        Else
            ' Resetting the flag lets the next click start unblocked; controllamagazzino
            ' overwrites it on its normal path anyway.
            VUOTO = 0
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected ID from Magazzino, then reopens the connection and appends an
    ''' Operazioni record naming the warehouse and the current user.
    ''' </summary>
    Private Sub modifica()

        On Error GoTo errore
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim queryString As String
        Dim objCommand As OleDbCommand
        Dim objAdapter As OleDbDataAdapter

        queryString = "DELETE FROM Magazzino WHERE ID= " & MAGAZZINO(ComboBox1.SelectedIndex) & ""
        objCommand = New OleDbCommand(queryString, objConnection)
        objAdapter = objCommand.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The user recorded in the log comes from Principale.TextBox6.
        Dim nome As String = Principale.TextBox6.Text

        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")


        ' Data and Ora are placed into the SQL text, Data in the current culture's date format and
        ' Ora unpadded, so 14:07 is stored as '14:7'. Testo and Utente go through the two ?
        ' placeholders.
        queryString = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        objCommand = New OleDbCommand(queryString, objConnection)
        ' OLE DB binds ? placeholders by position, not by name, so these two parameters must stay
        ' in Testo, Utente order. ComboBox1.Text still holds the deleted name here because the
        ' list is refilled only after modifica returns.
        objCommand.Parameters.AddWithValue("@Testo", "Eliminato il magazzino: " & ComboBox1.Text)
        objCommand.Parameters.AddWithValue("@Utente", nome)
        objAdapter = objCommand.ExecuteScalar()


        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Shown only when no error occurred, since any error jumps to errore and past this line.
        MsgBox("Il magazzino è stato eliminato!")

errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathLogfile As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(pathLogfile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Decides whether the selected warehouse still holds stock, using Movimenti. Loads (CARICO)
    ''' and unloads (SCARICO) are matched on Magazzino2. Outgoing moves (SPOSTAMENTO) are matched on
    ''' Magazzino1 with a different Magazzino2.
    ''' </summary>
    Private Sub controllamagazzino()

        On Error GoTo errore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim queryString As String

        queryString = "SELECT count(*) FROM Movimenti WHERE Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim objCommand As New OleDbCommand(queryString, objConnection)
        Dim objDataReader As OleDbDataReader = objCommand.ExecuteReader()

        objDataReader.Read()
        Dim NumProd As Integer = objDataReader.Item(0)
        objDataReader.Close()

        ' Each total stays 0 unless its count is positive. SUM over no rows yields NULL, so the
        ' count check avoids reading a NULL into a Double.
        Dim TOT_CARICO As Double = 0
        If NumProd > 0 Then
            queryString = "SELECT sum(Quantita) FROM Movimenti WHERE Tipologia='CARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim objCommand2 As New OleDbCommand(queryString, objConnection)
            Dim objDataReader2 As OleDbDataReader = objCommand2.ExecuteReader()

            objDataReader2.Read()
            TOT_CARICO = objDataReader2.Item(0)
            objDataReader2.Close()

        End If

        queryString = "SELECT count(*) FROM Movimenti WHERE Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim objCommand3 As New OleDbCommand(queryString, objConnection)
        Dim objDataReader3 As OleDbDataReader = objCommand3.ExecuteReader()

        objDataReader3.Read()
        NumProd = objDataReader3.Item(0)
        objDataReader3.Close()

        Dim TOT_SCARICO As Double = 0
        If NumProd > 0 Then
            queryString = "SELECT sum(Quantita) FROM Movimenti WHERE Tipologia='SCARICO' and Magazzino2=" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim objCommand4 As New OleDbCommand(queryString, objConnection)
            Dim objDataReader4 As OleDbDataReader = objCommand4.ExecuteReader()

            objDataReader4.Read()
            TOT_SCARICO = objDataReader4.Item(0)
            objDataReader4.Close()

        End If


        ' Moves from the warehouse to itself are excluded because they do not take stock out.
        queryString = "SELECT count(*) FROM Movimenti WHERE Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex) & " and Magazzino2<>" & MAGAZZINO(ComboBox1.SelectedIndex)
        Dim objCommand5 As New OleDbCommand(queryString, objConnection)
        Dim objDataReader5 As OleDbDataReader = objCommand5.ExecuteReader()

        objDataReader5.Read()
        NumProd = objDataReader5.Item(0)
        objDataReader5.Close()

        Dim TOT_SPOSTAMENTO_1 As Double = 0
        If NumProd > 0 Then
            ' The count above and this sum both filter on Magazzino1 and exclude moves to
            ' itself. The sum can still be NULL if every quantity is NULL, hence the IsDBNull
            ' check.
            queryString = "SELECT sum(Quantita) FROM Movimenti WHERE Tipologia='SPOSTAMENTO' and Magazzino1=" & MAGAZZINO(ComboBox1.SelectedIndex) & " and Magazzino2<>" & MAGAZZINO(ComboBox1.SelectedIndex)
            Dim objCommand6 As New OleDbCommand(queryString, objConnection)
            Dim objDataReader6 As OleDbDataReader = objCommand6.ExecuteReader()

            objDataReader6.Read()
            If Not IsDBNull(objDataReader6.Item(0)) Then
                TOT_SPOSTAMENTO_1 = objDataReader6.Item(0)
            End If
            objDataReader6.Close()

        End If

        ' Example: CARICO 100, SCARICO 30 and SPOSTAMENTO 70 give 100 > 100, which is false, so
        ' VUOTO is 0 and deletion may proceed. With SPOSTAMENTO 60, 100 > 90 blocks it.
        If TOT_CARICO > TOT_SCARICO + TOT_SPOSTAMENTO_1 Then
            MsgBox("Impossibile eliminare il magazzino" & vbCr & "E' necessario svuotare il magazzino prima di poterlo eliminare", MsgBoxStyle.Exclamation)
            VUOTO = 1
        Else
            VUOTO = 0
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim pathLogfile As String = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(pathLogfile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & (DateTime.Now.Hour & ":" & DateTime.Now.Minute) & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
            Exit Sub
        End If

    End Sub

End Class
