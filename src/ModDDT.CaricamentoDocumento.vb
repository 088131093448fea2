Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop

Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GIORNO holds the Giorno value of the DDT last loaded by riempifattura, converted to Integer
    ''' when it is read.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' ComboBox9 supplies the month: its text, together with the year in ComboBox1, filters the DDT
    ''' rows that riempinumeri lists.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Fills ComboBox7 with the Numero of every DDT whose Anno and Mese match ComboBox1 and
    ''' ComboBox9. It first counts the matching rows, then reads that many rows from a second query.
    ''' The count decides whether the list is enabled or shows "Nessun DDT".
    ''' </summary>
    Private Sub riempinumeri()
        ' Any runtime error jumps to ControllaErrore, which shows a message and appends a line to
        ' Error.log; on that path the closing of the connection below is skipped.
        On Error GoTo ControllaErrore
        'costituisce il comando che vado ad eseguire
        Dim objCommand As New OleDb.OleDbCommand
        'apre la connessione al database se non è già aperta
        If objConnection.State = ConnectionState.Closed Then
            ' objConnection is shared by the form's methods; it is opened only when closed, so a
            ' connection that is already open is reused as is.
            objConnection.Open()
        End If
        'assegna all’oggetto l’oggetto della connessione a partire dalla connessione al database fatto sopra
        objCommand.Connection = objConnection
        'comando di ricerca
        Dim sql As String = "SELECT count(*) FROM DDT WHERE Anno=? AND Mese=?"

        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery As New OleDb.OleDbCommand(sql, objConnection)
        ' OleDb binds ? placeholders by position, so the parameter names play no part and the
        ' calls must stay in the order Anno, then Mese.
        dbQuery.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dbQuery.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        Dim dbReader As OleDb.OleDbDataReader
        dbReader = dbQuery.ExecuteReader
        dbReader.Read()
        Dim n As Integer
        ' count(*) always returns a single row; n is the number of matching documents, for example
        ' 3 when three DDTs exist in that month.
        n = dbReader(0)
        dbReader.Close()
        ' The list is cleared before the branch, so a month with no documents leaves no numbers
        ' from a previous selection.
        ComboBox7.Items.Clear()
        If n <> 0 Then

            sql = "SELECT Numero FROM DDT WHERE Anno=? AND Mese=?"

            'aggiunge il comando al DB(tramite objConnection)
            Dim dbQuery2 As New OleDb.OleDbCommand(sql, objConnection)
            dbQuery2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            dbQuery2.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            Dim dbReader2 As OleDb.OleDbDataReader
            dbReader2 = dbQuery2.ExecuteReader

            ' One Read per counted row, adding each Numero in the order the query returns them.
            For i = 0 To n - 1
                dbReader2.Read()
                ComboBox7.Items.Add(dbReader2(0))
            Next
            dbReader2.Close()
            ' Setting SelectedIndex to 0 raises ComboBox7.SelectedIndexChanged, which loads the
            ' first document at once; otherwise the list only shows the "Selezionare" text with
            ' nothing selected.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ' With zero documents the placeholder text is shown and the list is disabled, so no
            ' document load can be started from it.
            ComboBox7.Text = "Nessun DDT"
            ComboBox7.Enabled = False
        End If
        'chiude la connessione a meno che non sia già  stata chiusa
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ControllaErrore:
        ' Err.Number is 0 when execution falls through to the label normally, so the message and
        ' log run only after a trapped error; the log line holds day/month/year, hour:minute,
        ' error number, Err.Erl, form name and description.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & _
 DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" _
 & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Marking every key press as handled blocks typing, so the month can change only by picking an
    ''' item from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' cancellafattura runs when the number list is enabled, before the new month is checked.
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If
        ' "Selezionare" is the placeholder text; for any other month the number list is enabled,
        ' cancellafattura runs and riempinumeri rebuilds the numbers for the new month.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub

    Private Sub ComboBox7_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        ' Typing is blocked here too, so a number can only be chosen from the values riempinumeri
        ' loaded.
        e.Handled = True

    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' The document is loaded first, then ComboBox8 is enabled and controlloradiobutton runs.
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Runs riempifattura, then derives the row and page counts from DataGridView1 and enables
    ''' Button6.
    ''' </summary>
    Private Sub caricadatifattura()

        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Pages of 20 rows, rounded up: 20 rows give Int(1 + 1 - 0.01) = Int(1.99) = 1, 21 rows
        ' give Int(1 + 1.05 - 0.01) = Int(2.04) = 2, and 0 rows give Int(0.99) = 0.
        NumPagine = Int(1 + ((DataGridView1.RowCount / 20) - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the DDT picked by Numero (ComboBox7) and Anno (ComboBox1): header fields, day and ID
    ''' from DDT, client data from ClienteDDT keyed by that ID, the rows through riempirighefattura,
    ''' then optional fields from Table02 keyed by the same ID.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo ControllaErrore
        cancellafattura()
        'costituisce il comando che vado ad eseguire
        Dim objCommand As New OleDb.OleDbCommand
        'apre la connessione al database se non è già aperta
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'assegna all’oggetto l’oggetto della connessione a partire dalla connessione al database fatto sopra
        objCommand.Connection = objConnection
        ComboBox1.Enabled = True

        ' The five columns go, in order, to ComboBox4, TextBox15, TextBox16, TextBox17 and
        ' TextBox23; if no row matches, reading a column raises an error and control jumps to
        ' ControllaErrore.
        Dim sql As String = "SELECT Pagamento,ST,SIN,SIM,nota01 FROM DDT WHERE (Numero=? AND Anno=?)"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery5 As New OleDb.OleDbCommand(sql, objConnection)
        dbQuery5.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbQuery5.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dbReader5 As OleDb.OleDbDataReader
        dbReader5 = dbQuery5.ExecuteReader
        dbReader5.Read()
        ComboBox4.Text = dbReader5(0).ToString
        TextBox15.Text = dbReader5(1).ToString
        TextBox16.Text = dbReader5(2).ToString
        TextBox17.Text = dbReader5(3).ToString
        ' TextBox23 gets nota01 here, but it is replaced further down by CampoA2 whenever Table02
        ' has a row for this ID.
        TextBox23.Text = dbReader5(4).ToString
        dbReader5.Close()

        sql = "SELECT Giorno FROM DDT WHERE (Numero=? AND Anno=?)"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery12 As New OleDb.OleDbCommand(sql, objConnection)
        dbQuery12.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbQuery12.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dbReader12 As OleDb.OleDbDataReader
        dbReader12 = dbQuery12.ExecuteReader
        dbReader12.Read()
        TextBox1.Text = dbReader12(0).ToString
        dbReader12.Close()

        sql = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery3 As New OleDb.OleDbCommand(sql, objConnection)
        dbQuery3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbQuery3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dbReader3 As OleDb.OleDbDataReader
        dbReader3 = dbQuery3.ExecuteReader
        dbReader3.Read()
        Dim n As Integer
        ' n is the DDT's ID; it is the key used for ClienteDDT.Fattura and Table02.CampoA1 below.
        n = dbReader3(0)

        dbReader3.Close()

        sql = "SELECT Giorno FROM DDT WHERE (Numero=? AND Anno=?)"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery16 As New OleDb.OleDbCommand(sql, objConnection)
        dbQuery16.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbQuery16.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim dbReader16 As OleDb.OleDbDataReader
        dbReader16 = dbQuery16.ExecuteReader
        dbReader16.Read()
        ' The value is converted to Integer on assignment, so a Giorno that cannot be converted
        ' raises an error handled at ControllaErrore.
        GIORNO = dbReader16(0)
        dbReader16.Close()

        Dim m As Integer
        m = 0

        ' The ID is concatenated into the SQL text: as a bare number for ClienteDDT here, and as a
        ' quoted string for Table02 further down.
        Dim sql1 As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & n & ""
        Dim dbQuery As New OleDb.OleDbCommand(sql1, objConnection)
        Dim dbReader As OleDb.OleDbDataReader
        dbReader = dbQuery.ExecuteReader
        dbReader.Read()
        ' With both a company name and a surname the entry is "RagSociale (Cognome Nome)". With
        ' only a surname it is "Cognome Nome". Otherwise it is the company name alone.
        If (dbReader(0).ToString <> "" And dbReader(1).ToString <> "") Then
            ' For example, RagSociale "X", Cognome "Y" and Nome "Z" give "X (Y Z)"; the client
            ' appears as selected only if ComboBox8's list holds an item equal to that string.
            ComboBox8.SelectedItem = dbReader(0).ToString & " (" & dbReader(1).ToString & " " & dbReader(2).ToString & ")"
        ElseIf (dbReader(0).ToString = "" And dbReader(1).ToString <> "") Then
            ComboBox8.SelectedItem = dbReader(1).ToString & " " & dbReader(2).ToString
        Else
            ComboBox8.SelectedItem = dbReader(0).ToString
        End If


        'apre la connessione al database se non è già  aperta
        If objConnection.State = ConnectionState.Closed Then
            ' An already open connection is left as is here, so dbReader stays open while the next
            ' query runs.
            objConnection.Open()
        End If

        Dim sql15 As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & n & ""
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery20 As New OleDb.OleDbCommand(sql15, objConnection)
        Dim dbReader20 As OleDb.OleDbDataReader
        dbReader20 = dbQuery20.ExecuteReader
        dbReader20.Read()
        ' Columns map by index: 0 to TextBox20, 1 to TextBox19, 2 to TextBox21, 6 (Città) to
        ' TextBox3, 3 (Via) to TextBox4, 4 to TextBox5, 5 (CAP) to TextBox7, 9 to TextBox18, 7 to
        ' TextBox8, 8 to TextBox9 and 10 to TextBox22; Intestazione (11) is not copied.
        TextBox20.Text = dbReader20(0).ToString
        TextBox19.Text = dbReader20(1).ToString
        TextBox21.Text = dbReader20(2).ToString
        TextBox3.Text = dbReader20(6).ToString
        TextBox4.Text = dbReader20(3).ToString
        TextBox5.Text = dbReader20(4).ToString
        TextBox7.Text = dbReader20(5).ToString
        TextBox18.Text = dbReader20(9).ToString
        TextBox8.Text = dbReader20(7).ToString
        TextBox9.Text = dbReader20(8).ToString
        TextBox22.Text = dbReader20(10).ToString
        dbReader20.Close()
        ' m is set to 1 with no condition once the client record has been read, so
        ' riempicampicliente runs whenever execution gets this far.
        m = 1
        dbReader.Close()
        If m = 1 Then
            riempicampicliente()
        End If
        ' The connection check that follows reopens objConnection if it is closed once
        ' riempirighefattura returns, because the Table02 queries need it open.
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        'aggiunge il comando al DB(tramite objConnection)
        Dim sql9 As String = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & n & "'"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery9 As New OleDb.OleDbCommand(sql9, objConnection)
        Dim dbReader9 As OleDb.OleDbDataReader
        dbReader9 = dbQuery9.ExecuteReader
        dbReader9.Read()
        Dim c2 As Integer = dbReader9(0)
        dbReader9.Close()
        If c2 > 0 Then
            Dim sql10 As String = "SELECT CampoA2 FROM Table02 WHERE CampoA1='" & n & "'"
            'aggiunge il comando al DB(tramite objConnection)
            Dim dbQuery10 As New OleDb.OleDbCommand(sql10, objConnection)
            Dim dbReader10 As OleDb.OleDbDataReader
            dbReader10 = dbQuery10.ExecuteReader
            dbReader10.Read()

            ' This replaces the nota01 value written to TextBox23 earlier.
            TextBox23.Text = dbReader10(0).ToString
            dbReader10.Close()
        End If
        'aggiunge il comando al DB(tramite objConnection)
        Dim sql2 As String = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & n & "'"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery2 As New OleDb.OleDbCommand(sql2, objConnection)
        Dim dbReader2 As OleDb.OleDbDataReader
        dbReader2 = dbQuery2.ExecuteReader
        dbReader2.Read()
        Dim c3 As Integer = dbReader2(0)
        dbReader2.Close()
        If c3 > 0 Then
            Dim sql11 As String = "SELECT CampoA3 FROM Table02 WHERE CampoA1='" & n & "'"
            'aggiunge il comando al DB(tramite objConnection)
            Dim dbQuery11 As New OleDb.OleDbCommand(sql11, objConnection)
            Dim dbReader11 As OleDb.OleDbDataReader
            dbReader11 = dbQuery11.ExecuteReader
            dbReader11.Read()

            ' CampoA3 goes to TextBox26, under the same count check as the block above.
            TextBox26.Text = dbReader11(0).ToString
            dbReader11.Close()
        End If
        'aggiunge il comando al DB(tramite objConnection)
        Dim sql4 As String = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & n & "'"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery4 As New OleDb.OleDbCommand(sql4, objConnection)
        Dim dbReader4 As OleDb.OleDbDataReader
        dbReader4 = dbQuery4.ExecuteReader
        dbReader4.Read()
        Dim c4 As Integer = dbReader4(0)
        dbReader4.Close()
        If c4 > 0 Then
            Dim sql8 As String = "SELECT CampoA4 FROM Table02 WHERE CampoA1='" & n & "'"
            'aggiunge il comando al DB(tramite objConnection)
            Dim dbQuery8 As New OleDb.OleDbCommand(sql8, objConnection)
            Dim dbReader8 As OleDb.OleDbDataReader
            dbReader8 = dbQuery8.ExecuteReader
            dbReader8.Read()

            ' CampoA4 goes to TextBox25.
            TextBox25.Text = dbReader8(0).ToString
            dbReader8.Close()
        End If
        'aggiunge il comando al DB(tramite objConnection)
        Dim sql21 As String = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & n & "'"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery21 As New OleDb.OleDbCommand(sql21, objConnection)
        Dim dbReader21 As OleDb.OleDbDataReader
        dbReader21 = dbQuery21.ExecuteReader
        dbReader21.Read()
        Dim c5 As Integer = dbReader21(0)
        dbReader21.Close()
        If c5 > 0 Then
            Dim sql22 As String = "SELECT CampoA5 FROM Table02 WHERE CampoA1='" & n & "'"
            'aggiunge il comando al DB(tramite objConnection)
            Dim dbQuery22 As New OleDb.OleDbCommand(sql22, objConnection)
            Dim dbReader22 As OleDb.OleDbDataReader
            dbReader22 = dbQuery22.ExecuteReader
            dbReader22.Read()

            ' CampoA5 goes to TextBox24.
            TextBox24.Text = dbReader22(0).ToString
            dbReader22.Close()
        End If
        'aggiunge il comando al DB(tramite objConnection)
        Dim sql25 As String = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & n & "'"
        'aggiunge il comando al DB(tramite objConnection)
        Dim dbQuery25 As New OleDb.OleDbCommand(sql25, objConnection)
        Dim dbReader25 As OleDb.OleDbDataReader
        dbReader25 = dbQuery25.ExecuteReader
        dbReader25.Read()
        Dim c0 As Integer = dbReader25(0)
        dbReader25.Close()
        If c0 > 0 Then
            ' Data01 sets DateTimePicker1; the stored text is used when it parses as a date,
            ' otherwise today's date is used.
            Dim sql20 As String = "SELECT Data01 FROM Table02 WHERE CampoA1='" & n & "'"
            'aggiunge il comando al DB(tramite objConnection)
            Dim dbQuery26 As New OleDb.OleDbCommand(sql20, objConnection)
            Dim dbReader26 As OleDb.OleDbDataReader
            dbReader26 = dbQuery26.ExecuteReader
            dbReader26.Read()
            Dim data As String
            data = dbReader26(0).ToString
            Dim convertedTime As DateTime
            If DateTime.TryParse(data, convertedTime) Then
                convertedTime = CDate(data)
            Else
                ' The day/month/year string is converted back to DateTime implicitly, so its
                ' reading follows the current culture's date order.
                convertedTime = DateTime.Today.Day & "/" & DateTime.Today.Month & "/" & DateTime.Today.Year
            End If
            DateTimePicker1.Value = convertedTime
            dbReader26.Close()
        End If

        ' Closing happens only on the normal path; after an error the connection is left in
        ' whatever state it had.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ControllaErrore:
        ' Same handling as in riempinumeri: a message box, then one appended line in Error.log
        ' beside the executable.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & _
 DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" _
 & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
End Class
