' Lets the user pick a DDT record through three cascading combo boxes and then loads that record
' into the form. riempimesi lists the distinct months stored for the year in ComboBox1 into
' ComboBox9. Choosing a month runs riempinumeri, which lists that month's numbers in ComboBox7.
' Choosing a number runs caricadatifattura, which calls riempifattura to copy the record, its
' ClienteDDT row and its Table02 values into the form's controls. Each loader opens the shared
' objConnection when it is closed and closes it on success, and each routes failures to a local
' handler that shows a message and appends to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs two queries in order: a count of the distinct months for the year, then the months
    ''' themselves. The count sets how many rows are read. For example, a year stored under three
    ''' different Mese values gives a count of 3, and the loop reads and adds exactly three items.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo errorHandler

        Dim command0 As New MySqlCommand

        Dim conta As Integer

        Dim mysqlq As String
        Dim cmd0 As MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command0.Connection = objConnection
        Dim reader As MySqlDataReader

        mysqlq = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=@anno) as T1"
        cmd0 = New MySqlCommand(mysqlq, objConnection)
        cmd0.Parameters.AddWithValue("@anno", ComboBox1.Text)
        reader = cmd0.ExecuteReader()
        'Read the first row
        reader.Read()
        conta = reader(0)
        reader.Close()

        ' The list is emptied before either branch runs, so a year with no DDT leaves ComboBox9
        ' empty and disabled with the text "Nessun DDT".
        ComboBox9.Items.Clear()

        If conta <> 0 Then
            mysqlq = "SELECT Mese FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=@anno) as T1"
            Dim cmd7 As New MySqlCommand(mysqlq, objConnection)
            cmd7.Parameters.AddWithValue("@anno", ComboBox1.Text)
            Dim reader7 As MySqlDataReader = cmd7.ExecuteReader()
            For i As Integer = 0 To conta - 1
                reader7.Read()
                ComboBox9.Items.Add(reader7(0))
            Next
            reader7.Close()

            ' The placeholder text "Selezionare" is the value that ComboBox9_SelectedIndexChanged
            ' checks before it loads any numbers.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessun DDT"
            ComboBox9.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' The success path also reaches this label. Err.Number is then 0, so nothing is shown or logged.
errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' The log line holds the day/month/year, the hour and minute, the error number,
            ' Err.Erl and the description. It is appended to Error.log in the application's
            ' startup folder, and the file is created if it is missing.
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    Private Sub riempinumeri()
        On Error GoTo errorHandler

        Dim command0 As New MySqlCommand

        Dim conta As Integer

        Dim mysqlq As String
        Dim cmd0 As MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command0.Connection = objConnection
        Dim reader As MySqlDataReader

        mysqlq = "SELECT count(*) FROM DDT WHERE Anno=@anno AND Mese=@mese"
        cmd0 = New MySqlCommand(mysqlq, objConnection)
        cmd0.Parameters.AddWithValue("@anno", ComboBox1.Text)
        cmd0.Parameters.AddWithValue("@mese", ComboBox9.Text)
        reader = cmd0.ExecuteReader()
        'Read the first row
        reader.Read()
        conta = reader(0)
        reader.Close()

        ComboBox7.Items.Clear()

        If conta <> 0 Then
            mysqlq = "SELECT Numero FROM DDT WHERE Anno=@anno AND Mese=@mese"
            Dim cmd7 As New MySqlCommand(mysqlq, objConnection)
            cmd7.Parameters.AddWithValue("@anno", ComboBox1.Text)
            cmd7.Parameters.AddWithValue("@mese", ComboBox9.Text)
            Dim reader7 As MySqlDataReader = cmd7.ExecuteReader()
            For i As Integer = 0 To conta - 1
                reader7.Read()
                ComboBox7.Items.Add(reader7(0))
            Next
            reader7.Close()

            ' Setting SelectedIndex to 0 moves the list off -1 after Items.Clear. This raises
            ' ComboBox7_SelectedIndexChanged, so the first number's record is loaded straight away
            ' without a click.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessun DDT"
            ComboBox7.Enabled = False
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Marking every keystroke as handled blocks typing, so the month can only be changed by
    ''' picking from the list.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox9.SelectedIndexChanged

        ' If a number list is already active, the displayed record is passed to cancellafattura
        ' before the month changes.
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If


        ' The "Selezionare" placeholder is skipped here, so no query runs with placeholder text as
        ' the month. For a real month, cancellafattura runs before riempinumeri refills ComboBox7.
        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True

            cancellafattura()
            riempinumeri()
        End If
    End Sub
    ''' <summary>
    ''' Blocks typed input for the same reason as ComboBox9: only listed numbers can be chosen.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Loads the selected record first, then enables ComboBox8 and calls controlloradiobutton.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()

        ComboBox8.Enabled = True

        controlloradiobutton()

    End Sub

    Private Sub caricadatifattura()
        riempifattura()

        ' Page count assumes 20 rows per page. Subtracting 0.01 keeps an exact multiple on its own
        ' page count. For example, 20 rows gives Int(1.99) = 1, 21 rows gives Int(2.04) = 2, 40
        ' rows gives Int(2.99) = 2, and 0 rows gives Int(0.99) = 0.
        NumeroRighe = DataGridView1.RowCount
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))

        Button6.Enabled = True

    End Sub

    ''' <summary>
    ''' Reads the DDT row chosen by Numero and Anno only; the month plays no part. It then finds or
    ''' creates the matching ClienteDDT row through the DDT ID, calls riempicampicliente and
    ''' riempirighefattura, and finally overlays values from Table02 keyed by the same ID.
    ''' </summary>
    Private Sub riempifattura()

        On Error GoTo errorHandler

        cancellafattura()

        Dim command9 As New MySqlCommand
        Dim cliente As Integer

        'Creo l'istanza e l'apro la connessione 
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command9.Connection = objConnection

        ComboBox1.Enabled = True

        Dim query As String
        Dim cmd As MySqlCommand
        Dim reader As MySqlDataReader

        Dim cmd0 As MySqlCommand
        Dim cmd3 As MySqlCommand
        Dim cmd2 As MySqlDataAdapter
        Dim cmd5 As MySqlCommand
        Dim cmd6 As MySqlCommand
        Dim cmd7 As MySqlCommand
        Dim cmd8 As MySqlCommand
        Dim cmd10 As MySqlCommand
        Dim cmd11 As MySqlCommand
        Dim cmd12 As MySqlCommand
        Dim cmd13 As MySqlCommand
        Dim reader0 As MySqlDataReader
        Dim reader3 As MySqlDataReader
        Dim reader5 As MySqlDataReader
        Dim reader6 As MySqlDataReader
        Dim reader7 As MySqlDataReader
        Dim reader8 As MySqlDataReader
        Dim reader10 As MySqlDataReader
        Dim reader11 As MySqlDataReader
        Dim reader12 As MySqlDataReader
        Dim reader13 As MySqlDataReader
        Dim ID As Integer
        Dim conta03 As Integer
        Dim conta04 As Integer
        Dim conta05 As Integer
        Dim conta06 As Integer
        Dim conta1 As Integer

        Dim datiletti As String
        'Carico i campi variabili della fattura
        query = "SELECT Pagamento,ST,SIN,SIM,nota01 FROM DDT WHERE (Numero=@numero AND Anno=@anno)"
        cmd = New MySqlCommand(query, objConnection)
        cmd.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmd.Parameters.AddWithValue("@anno", ComboBox1.Text)
        reader = cmd.ExecuteReader()

        'Read the first row
        reader.Read()
        ' Column order follows the SELECT list: Pagamento, ST, SIN, SIM, nota01. TextBox23 can be
        ' overwritten later by Table02's CampoA2.
        ComboBox4.Text = (reader(0)).ToString
        TextBox15.Text = (reader(1)).ToString
        TextBox16.Text = (reader(2)).ToString
        TextBox17.Text = (reader(3)).ToString
        TextBox23.Text = (reader(4)).ToString
        reader.Close()


        query = "SELECT Giorno FROM DDT WHERE (Numero=@numero AND Anno=@anno)"
        cmd7 = New MySqlCommand(query, objConnection)
        cmd7.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmd7.Parameters.AddWithValue("@anno", ComboBox1.Text)
        reader7 = cmd7.ExecuteReader()
        'Read the first row
        reader7.Read()
        TextBox1.Text = (reader7(0)).ToString
        reader7.Close()


        query = "SELECT ID FROM DDT WHERE (Numero=@numero AND Anno=@anno)"
        cmd5 = New MySqlCommand(query, objConnection)
        cmd5.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmd5.Parameters.AddWithValue("@anno", ComboBox1.Text)
        reader5 = cmd5.ExecuteReader()
        reader5.Read()
        ' ID is the key shared by ClienteDDT.Fattura and Table02.CampoA1 in every later query of
        ' this method.
        ID = reader5(0)
        reader5.Close()

        query = "SELECT Giorno FROM DDT WHERE (Numero=@numero AND Anno=@anno)"
        cmd8 = New MySqlCommand(query, objConnection)
        cmd8.Parameters.AddWithValue("@numero", ComboBox7.Text)
        cmd8.Parameters.AddWithValue("@anno", ComboBox1.Text)
        reader8 = cmd8.ExecuteReader()
        'Read the first row
        reader8.Read()
        ' Stores the day in the form-level GIORNO, while the earlier query copied the same column
        ' into TextBox1.
        GIORNO = reader8(0)
        reader8.Close()

        'Carico i dati attuali del cliente
        cliente = 0

        'CONTROLLO SE IL DDT ERA ASSOCIATO AD UN CLIENTE
        query = "SELECT count(*) FROM ClienteDDT WHERE Fattura = " & CStr(ID) & ""
        cmd0 = New MySqlCommand(query, objConnection)
        reader0 = cmd0.ExecuteReader()
        'Read the first row
        reader0.Read()
        conta1 = reader0(0)
        reader0.Close()

        'CARICO LE INFORMAZIONI SUL CLIENTE
        If conta1 > 0 Then
            query = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & CStr(ID) & ""
            cmd3 = New MySqlCommand(query, objConnection)
            reader3 = cmd3.ExecuteReader()
            'Read the first row
            reader3.Read()
            ' The display text is "RagSociale (Cognome Nome)" when both company and surname are
            ' set, "Cognome Nome" when only the surname is set, and the company alone otherwise.
            If (reader3(0)).ToString <> "" And (reader3(1)).ToString <> "" Then
                ComboBox8.SelectedItem = (reader3(0)).ToString & " (" & (reader3(1)).ToString & " " & (reader3(2)).ToString & ")"
            ElseIf (reader3(0)).ToString = "" And (reader3(1)).ToString <> "" Then
                ComboBox8.SelectedItem = (reader3(1)).ToString & " " & (reader3(2)).ToString

            Else
                ComboBox8.SelectedItem = (reader3(0)).ToString
            End If
            reader3.Close()
        Else
            ' With no client row yet, a placeholder row is inserted with RagSociale 'Nessun Dato'
            ' and Intestazione 'R'. The following SELECT then always finds a row for this ID.
            query = "INSERT INTO ClienteDDT (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & CStr(ID) & ",'Nessun Dato','','','','','','','','','','','R')"
            cmd6 = New MySqlCommand(query, objConnection)
            cmd2 = cmd6.ExecuteScalar()
        End If


        ' The connection is reopened only if it was closed; an open connection is reused as it is.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        query = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & CStr(ID) & ""

        Dim command As MySqlCommand
        command = New MySqlCommand(query, objConnection)
        reader = command.ExecuteReader()
        reader.Read()

        ' Fields are placed by column index, not in SELECT order: 0 RagSociale, 1 Cognome, 2 Nome,
        ' 6 Città, 3 Via, 4 N, 5 CAP, 9 Stato, 7 Piva, 8 CF, 10 Provincia. Intestazione (index 11)
        ' is selected but not displayed.
        TextBox20.Text = (reader(0)).ToString
        TextBox19.Text = (reader(1)).ToString
        TextBox21.Text = (reader(2)).ToString

        TextBox3.Text = (reader(6)).ToString
        TextBox4.Text = (reader(3)).ToString
        TextBox5.Text = (reader(4)).ToString
        TextBox7.Text = (reader(5)).ToString


        TextBox18.Text = (reader(9)).ToString
        TextBox8.Text = (reader(7)).ToString
        TextBox9.Text = (reader(8)).ToString
        TextBox22.Text = (reader(10)).ToString

        reader.Close()

        ' cliente is set to 1 with no condition, so the riempicampicliente call that follows runs
        ' on every load that gets this far.
        cliente = 1


        If cliente = 1 Then
            riempicampicliente()
        End If

        'carico le righe della fattura
        riempirighefattura()


        ' riempirighefattura may leave the shared connection closed, so it is reopened before the
        ' Table02 queries.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' CampoA1 is compared with the ID as quoted text. Each Table02 field below is read only
        ' when this count is positive, so with no matching row the target boxes keep their current
        ' contents.
        datiletti = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & ID & "'"
        cmd10 = New MySqlCommand(datiletti, objConnection)
        reader10 = cmd10.ExecuteReader()
        reader10.Read()
        conta03 = reader10(0)
        reader10.Close()

        If conta03 > 0 Then
            datiletti = "SELECT CampoA2 FROM Table02 WHERE CampoA1='" & ID & "'"
            cmd12 = New MySqlCommand(datiletti, objConnection)
            reader12 = cmd12.ExecuteReader()
            reader12.Read()
            ' Overrides the nota01 value placed in TextBox23 earlier, so a Table02 row takes
            ' priority over the DDT column.
            TextBox23.Text = (reader12(0)).ToString
            reader12.Close()
        End If

        ' The same count query is run again before each field. CampoA3, CampoA4 and CampoA5 go to
        ' TextBox26, TextBox25 and TextBox24, each guarded the same way.
        datiletti = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & ID & "'"
        cmd11 = New MySqlCommand(datiletti, objConnection)
        reader11 = cmd11.ExecuteReader()
        reader11.Read()
        conta04 = reader11(0)
        reader11.Close()

        If conta04 > 0 Then
            datiletti = "SELECT CampoA3 FROM Table02 WHERE CampoA1='" & ID & "'"
            cmd5 = New MySqlCommand(datiletti, objConnection)
            reader5 = cmd5.ExecuteReader()
            reader5.Read()
            TextBox26.Text = (reader5(0)).ToString
            reader5.Close()
        End If
        datiletti = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & ID & "'"
        cmd11 = New MySqlCommand(datiletti, objConnection)
        reader11 = cmd11.ExecuteReader()
        reader11.Read()
        conta04 = reader11(0)
        reader11.Close()

        If conta04 > 0 Then
            datiletti = "SELECT CampoA4 FROM Table02 WHERE CampoA1='" & ID & "'"
            cmd6 = New MySqlCommand(datiletti, objConnection)
            reader6 = cmd6.ExecuteReader()
            reader6.Read()
            TextBox25.Text = (reader6(0)).ToString
            reader6.Close()
        End If
        datiletti = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & ID & "'"
        cmd12 = New MySqlCommand(datiletti, objConnection)
        reader12 = cmd12.ExecuteReader()
        reader12.Read()
        conta05 = reader12(0)
        reader12.Close()

        If conta05 > 0 Then
            datiletti = "SELECT CampoA5 FROM Table02 WHERE CampoA1='" & ID & "'"
            cmd7 = New MySqlCommand(datiletti, objConnection)
            reader7 = cmd7.ExecuteReader()
            reader7.Read()
            TextBox24.Text = (reader7(0)).ToString
            reader7.Close()
        End If

        datiletti = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & ID & "'"
        cmd13 = New MySqlCommand(datiletti, objConnection)
        reader13 = cmd13.ExecuteReader()
        reader13.Read()
        conta06 = reader13(0)
        reader13.Close()

        If conta06 > 0 Then
            datiletti = "SELECT Data01 FROM Table02 WHERE CampoA1='" & ID & "'"
            cmd8 = New MySqlCommand(datiletti, objConnection)
            reader8 = cmd8.ExecuteReader()
            reader8.Read()
            datiletti = reader8(0).ToString

            Dim storeDate As DateTime
            ' A value that cannot be parsed falls back to today's date, built as day/month/year
            ' text and converted to a DateTime. For example, a NULL Data01 becomes "" through
            ' ToString, TryParse fails, and the picker shows today.
            If DateTime.TryParse(datiletti, storeDate) Then
                storeDate = datiletti
            Else
                storeDate = Today.Day & "/" & Today.Month & "/" & Today.Year
            End If

            DateTimePicker1.Value = storeDate

            reader8.Close()
        End If

        ' Closes the connection only on success. The error path jumps straight to the handler and
        ' skips this step.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


errorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", System.DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & System.DateTime.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

End Class
