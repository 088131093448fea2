' Edits and deletes Scadenzario records picked in DataGridView4 on the client form, and shows a
' summary of a Pacchetti package. A cell click loads the record into the edit controls by column
' position and enables them. modifica writes the controls back, splitting the note over four
' columns and setting Fatto, and elimina deletes the record; both then add a row to Operazioni
' naming the user in Principale.TextBox6. Each routine opens the shared objConnection only if it
' is closed and closes it afterwards. The record ID always comes from cell 0 of the grid's current
' row, so a row must be selected.
Imports System.Web
Imports System.Net.Mail
Imports System.IO
Imports MySql.Data
Imports MySql.Data.MySqlClient


Partial Public Class zSchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by riempidatiappuntamento to column 0 of the loaded row; modifica and elimina take the
    ''' ID from the grid's current row instead.
    ''' </summary>
    Dim IDappuntamento As Integer

    ''' <summary>
    ''' Its SelectedItem is concatenated into the Pacchetti query in Button10_Click as the package
    ''' ID.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Writes the edited controls to the Scadenzario row whose ID is in cell 0 of the current grid
    ''' row, then logs the change in Operazioni; any runtime error jumps to err_modifica, skipping
    ''' every later step including the success message.
    ''' </summary>
    Private Sub modifica()
        On Error GoTo err_modifica

        Dim dataapp As Date
        Dim dataent As Date
        Dim dataapps As String
        Dim dataents As String
        Dim derr As Integer

        Dim nota(3) As String

        Dim elimina1 As String

        Dim i As Integer

        derr = 0

        ' Pre-cleared so the Nota columns after the last filled chunk are overwritten with empty
        ' strings.
        nota(0) = ""
        nota(1) = ""
        nota(2) = ""
        nota(3) = ""

        ' Splits the note over the 250-character columns Nota1..Nota4, the reverse of the
        ' concatenation in riempidatiappuntamento; e.g. 600 characters give 0-249, 250-499 and
        ' 500-599 with nota(3) empty, empty text gives four empty strings, and text past 1000
        ' characters is not stored.
        For i = 0 To 3
            If (TextBox26.Text.Length - (250 * i)) > 250 Then
                nota(i) = TextBox26.Text.Substring(250 * i, 250)
            Else
                nota(i) = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i))
                Exit For
            End If
        Next i

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        dataapp = DateTimePicker4.Value
        dataapps = Principale.DataMySql(dataapp, "D")
        ' riempidatiappuntamento appends ':00' to the stored Orario for the combo, so it is
        ' stripped here before saving, e.g. '9:30:00' becomes '9:30'.
        elimina1 = Replace(ComboBox2.Text, ":00", "", 1, -1, CompareMethod.Binary)

        dataent = DateTimePicker5.Value
        dataents = Principale.DataMySql(dataent, "D")

        ' Int truncates the cell text; with no current row the resulting error goes to the handler
        ' and nothing is updated.
        derr = Int(DataGridView4.CurrentRow.Cells(0).Value.ToString)

        ' Checked marks the appointment done: Fatto='S' and DataFatto from TextBox12 via CDate, so
        ' that box must hold a date CDate accepts or the update is abandoned.
        If CheckBox1.Checked = True Then

            Dim dataf As Date

            dataf = CDate(TextBox12.Text)

            Dim mysql_data As String

            mysql_data = "UPDATE Scadenzario SET "
            ' Dates are embedded as literals after the DataMySql string is reparsed by CDate and
            ' formatted again; text fields travel as parameters.
            mysql_data = mysql_data & "Data='" & Principale.DataMySql(CDate(dataents), "D") & "',Orario=@orario,Campo1=@campo1,Campo2=@campo2,Campo3=@campo3,"
            mysql_data = mysql_data & "Nota1=@nota1,Nota2=@nota2,Nota3=@nota3,Nota4=@nota4,Datainserimento='" & Principale.DataMySql(CDate(dataapps), "D") & "',"
            mysql_data = mysql_data & "Fatto='S',DataFatto='" & Principale.DataMySql(CDate(dataf), "D") & "',"
            mysql_data = mysql_data & "Campo4=@campo4,Campo5=@campo5,Campo6=@campo6 WHERE ID=" & derr

            Dim objCommand2 As New MySqlCommand(mysql_data, objConnection)
            objCommand2.Parameters.AddWithValue("@orario", elimina1)
            objCommand2.Parameters.AddWithValue("@campo1", TextBox16.Text)
            objCommand2.Parameters.AddWithValue("@campo2", TextBox15.Text)
            objCommand2.Parameters.AddWithValue("@campo3", TextBox14.Text)
            objCommand2.Parameters.AddWithValue("@nota1", nota(0))
            objCommand2.Parameters.AddWithValue("@nota2", nota(1))
            objCommand2.Parameters.AddWithValue("@nota3", nota(2))
            objCommand2.Parameters.AddWithValue("@nota4", nota(3))
            objCommand2.Parameters.AddWithValue("@campo4", TextBox11.Text)
            objCommand2.Parameters.AddWithValue("@campo5", TextBox10.Text)
            objCommand2.Parameters.AddWithValue("@campo6", TextBox4.Text)
            Dim objReader2 As MySqlDataAdapter
            ' ExecuteScalar runs the UPDATE; its return value is not used.
            objReader2 = objCommand2.ExecuteScalar()

        Else

            Dim mysql_data As String

            ' Unchecked writes Fatto='N' and leaves DataFatto as it is in the table.
            mysql_data = "UPDATE Scadenzario SET "
            mysql_data = mysql_data & "Data='" & Principale.DataMySql(CDate(dataents), "D") & "',Orario=@orario,Campo1=@campo1,Campo2=@campo2,Campo3=@campo3,"
            mysql_data = mysql_data & "Nota1=@nota1,Nota2=@nota2,Nota3=@nota3,Nota4=@nota4,Datainserimento='" & Principale.DataMySql(CDate(dataapps), "D") & "',"
            mysql_data = mysql_data & "Fatto='N',"
            mysql_data = mysql_data & "Campo4=@campo4,Campo5=@campo5,Campo6=@campo6 WHERE ID=" & derr

            Dim objCommand2 As New MySqlCommand(mysql_data, objConnection)
            objCommand2.Parameters.AddWithValue("@orario", elimina1)
            objCommand2.Parameters.AddWithValue("@campo1", TextBox16.Text)
            objCommand2.Parameters.AddWithValue("@campo2", TextBox15.Text)
            objCommand2.Parameters.AddWithValue("@campo3", TextBox14.Text)
            objCommand2.Parameters.AddWithValue("@nota1", nota(0))
            objCommand2.Parameters.AddWithValue("@nota2", nota(1))
            objCommand2.Parameters.AddWithValue("@nota3", nota(2))
            objCommand2.Parameters.AddWithValue("@nota4", nota(3))
            objCommand2.Parameters.AddWithValue("@campo4", TextBox11.Text)
            objCommand2.Parameters.AddWithValue("@campo5", TextBox10.Text)
            objCommand2.Parameters.AddWithValue("@campo6", TextBox4.Text)
            Dim objReader2 As MySqlDataAdapter
            objReader2 = objCommand2.ExecuteScalar()
        End If

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        Dim campo As String
        ' Operazioni's Utente column is filled from Principale.TextBox6.
        campo = Principale.TextBox6.Text

        ' Time is Hour:Minute without zero padding (9:05 gives '9:5') passed through DataMySql
        ' with an empty mode; the log text names the contact fields, the due date and the
        ' ComboBox2 time.
        elimina1 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql((Now.Hour & ":" & Now.Minute), "") & "',@testo,@utente);"
        Dim objCommand4 As New MySqlCommand(elimina1, objConnection)
        objCommand4.Parameters.AddWithValue("@testo", "Modificato il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & DateTimePicker5.Value.Date & " Ore:" & ComboBox2.Text)
        objCommand4.Parameters.AddWithValue("@utente", campo)
        Dim objReader4 As MySqlDataAdapter
        objReader4 = objCommand4.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

        ' Reached only when every step succeeded, since an error jumps past it.
        MsgBox("Il Contatto è stato modificato.")

' Reached on success too; Err.Number is then 0 and nothing happens.
err_modifica:

        ' On failure shows the error number and appends a d/m/yyyy H:m line with number, Err.Erl
        ' and description to Error.log in the startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim nomeFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(nomeFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' elimina runs first because it reads the grid's current row and the form fields for its log
    ''' entry, before the grid rows are cleared and refilled.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If MsgBox("Eliminare la scadenza selezionata?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Call elimina()
            Call cancellacampi()
            Call disattivacampi()
            DataGridView4.Rows.Clear()
            Call riempilistaappuntamenti()
            ' Button7, Button8 and Button9 stay disabled until a row is clicked;
            ' DataGridView4_CellClick re-enables Button7 and Button8.
            Button5.Enabled = True
            Button9.Enabled = False
            Button7.Enabled = False
            Button8.Enabled = False
            Button6.Visible = False
            CheckBox1.Visible = False
            TextBox12.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Deletes the Scadenzario row whose ID is in cell 0 of the current grid row and logs the
    ''' deletion in Operazioni, with the same open, close and log pattern as modifica.
    ''' </summary>
    Private Sub elimina()
        On Error GoTo err_elimina
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If


        Dim derr As Integer
        ' With no current row the error handler reports it and nothing is deleted.
        derr = Int(DataGridView4.CurrentRow.Cells(0).Value.ToString)
        Dim mysql_data As String
        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataAdapter
        mysql_data = "DELETE FROM Scadenzario WHERE ID=" & derr

        objCommand = New MySqlCommand(mysql_data, objConnection)

        objReader = objCommand.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If


        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        Dim campo As String
        campo = Principale.TextBox6.Text

        mysql_data = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Principale.DataMySql(Now.Date, "D") & "','" & Principale.DataMySql((Now.Hour & ":" & Now.Minute), "") & "',@testo,@utente);"
        Dim objCommand4 As New MySqlCommand(mysql_data, objConnection)
        ' The log text still reflects the deleted record because Button3_Click calls this before
        ' its reset steps.
        objCommand4.Parameters.AddWithValue("@testo", "Eliminato il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & DateTimePicker5.Value.Date & " Ore:" & ComboBox2.Text)
        objCommand4.Parameters.AddWithValue("@utente", campo)
        Dim objReader4 As MySqlDataAdapter
        objReader4 = objCommand4.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

        MsgBox("Il Contatto è stato eliminato.")

' Same handler as in modifica; the success message is skipped on error.
err_elimina:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim nomeFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(nomeFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Locks the controls that modifica reads, so after a deletion nothing is editable until a row
    ''' click runs attivacampi.
    ''' </summary>
    Private Sub disattivacampi()
        TextBox16.Enabled = False
        TextBox15.Enabled = False
        TextBox14.Enabled = False
        TextBox4.Enabled = False
        TextBox11.Enabled = False
        TextBox10.Enabled = False
        TextBox26.Enabled = False
        ComboBox2.Enabled = False
        CheckBox1.Enabled = False
        DateTimePicker4.Enabled = False
        DateTimePicker5.Enabled = False


    End Sub
    Private Sub DataGridView4_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick
        ' RowIndex -1 is the header row, so header clicks load nothing.
        If e.RowIndex <> -1 Then


            ' The record is loaded before the fields and buttons are enabled.
            Call riempidatiappuntamento()
            Call attivacampi()
            Button5.Enabled = True
            Button8.Enabled = True
            Button3.Enabled = True
            Button7.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Loads the Scadenzario row for the current grid row by column position, each ordinal pairing
    ''' with the column modifica writes from the same control: 1 Data, 2 Orario, 3-5 Campo1-3, 6-9
    ''' Nota1-4, 10 Datainserimento, 11 Fatto, 12 DataFatto, 13-15 Campo4-6.
    ''' </summary>
    Private Sub riempidatiappuntamento()
        On Error GoTo err_appuntamento
        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        Dim stringasql As String
        stringasql = "SELECT * FROM Scadenzario WHERE ID =" & DataGridView4.CurrentRow.Cells(0).Value
        Dim objCommand As New MySqlCommand(stringasql, objConnection)
        Dim objReader As MySqlDataReader
        objReader = objCommand.ExecuteReader
        Dim dataa As String
        Dim dataentro As Date
        ' Read's result is not checked; with no matching row the Item calls raise an error and the
        ' handler runs.
        objReader.Read()

        IDappuntamento = objReader.Item(0)

        ' Adds back the ':00' that modifica strips, so '9:30' becomes '9:30:00' to match the combo
        ' items.
        dataa = objReader.Item(2).ToString() & ":00"
        ComboBox2.SelectedItem = dataa.ToString
        ' When no item matches, the selection leaves the text empty, so the time is written into
        ' the text directly.
        If ComboBox2.Text = "" Then
            ComboBox2.Text = dataa.ToString
        End If
        TextBox16.Text = objReader.Item(3).ToString
        TextBox15.Text = objReader.Item(4).ToString
        TextBox14.Text = objReader.Item(5).ToString
        TextBox11.Text = objReader.Item(13).ToString
        TextBox10.Text = objReader.Item(14).ToString
        TextBox4.Text = objReader.Item(15).ToString
        ' Rebuilds the full note from Nota1..Nota4, reversing modifica's 250-character split.
        TextBox26.Text = objReader.Item(6).ToString() & objReader.Item(7).ToString() & objReader.Item(8).ToString() & objReader.Item(9).ToString()
        dataentro = objReader.Item(10)
        DateTimePicker5.Value = objReader.Item(1)
        DateTimePicker4.Value = objReader.Item(10)

        ' Fatto 'S' shows the completion checkbox with the DataFatto date in TextBox12 and hides
        ' Button6; any other value hides them and shows Button6 enabled.
        If objReader.Item(11).ToString = "S" Then
            CheckBox1.Visible = True
            TextBox12.Visible = True
            Button6.Visible = False
            CheckBox1.Checked = True
            Dim dataf As Date
            dataf = objReader.Item(12)
            TextBox12.Text = dataf.Date
        Else
            CheckBox1.Visible = False
            TextBox12.Visible = False
            Button6.Visible = True
            Button6.Enabled = True
            CheckBox1.Checked = False
            TextBox12.Text = ""
        End If

        ComboBox2.SelectedItem = objReader.Item(2).ToString() & ":00"
        ' Closing the reader before the connection frees objConnection for the next command.
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

err_appuntamento:

        ' Also closes the reader and connection here, so a failed load does not leave them open
        ' for the next query.
        If Err.Number <> 0 Then
            If Not objReader Is Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
            If objConnection.State = ConnectionState.Open Then
                Call objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim nomeFile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(nomeFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If

    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

    End Sub

    ''' <summary>
    ''' Builds and shows a summary of the Pacchetti row whose ID is ComboBox4's selection: type in
    ''' column 25, code, description, up to five services and five products, then price or discount.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If objConnection.State = ConnectionState.Closed Then
            Call objConnection.Open()
        End If

        Dim stringasql As String
        stringasql = "SELECT * FROM Pacchetti WHERE ID =" & ComboBox4.SelectedItem
        Dim objCommand As New MySqlCommand(stringasql, objConnection)
        Dim objReader As MySqlDataReader
        objReader = objCommand.ExecuteReader
        objReader.Read()
        ' Copies the whole row into riga and closes the reader before the nested ServiziOLD and
        ' Merce queries, since a MySqlConnection allows only one open reader at a time.
        Dim riga(objReader.FieldCount - 1) As Object
        objReader.GetValues(riga)
        objReader.Close()

        Dim info As String

        info = riga(25).ToString() & " Codice " & riga(1).ToString() & vbCr & vbCr
        info = info & "Descrizione : " & riga(2).ToString() & vbCr & vbCr

        info = info & "SERVIZI :" & vbCr

        ' Services occupy five ID/count pairs from column 5, e.g. i=2 reads the ID at riga(9) and
        ' the count at riga(10); an empty ID skips that slot, and ABBONAMENTO packages show the
        ' duration in months from column 4 instead of a count.
        For i = 0 To 4
            If riga(5 + (i * 2)).ToString() <> "" Then
                stringasql = "SELECT * FROM ServiziOLD WHERE ID =" & riga(5 + (i * 2)).ToString()
                Dim objCommand2 As New MySqlCommand(stringasql, objConnection)
                Dim objReader2 As MySqlDataReader
                objReader2 = objCommand2.ExecuteReader
                objReader2.Read()
                ' Column 2 of ServiziOLD supplies the service name.
                info = info & " - " & objReader2.Item(2).ToString()
                If riga(25).ToString() = "ABBONAMENTO" Then
                    info = info & " Durata " & riga(4).ToString() & " mesi." & vbCr
                Else
                    info = info & " N° " & riga(6 + (i * 2)).ToString() & vbCr
                End If
                objReader2.Close()
            End If
        Next

        info = info & vbCr

        info = info & "PRODOTTI :" & vbCr

        ' Products use the same pairing from column 15 (IDs at 15,17,...,23, counts at 16,...,24),
        ' with the name from Merce column 3.
        For i = 0 To 4
            If riga(15 + (i * 2)).ToString() <> "" Then
                stringasql = "SELECT * FROM Merce WHERE ID =" & riga(15 + (i * 2)).ToString()
                Dim objCommand2 As New MySqlCommand(stringasql, objConnection)
                Dim objReader2 As MySqlDataReader
                objReader2 = objCommand2.ExecuteReader
                objReader2.Read()
                info = info & " - " & objReader2.Item(3).ToString()
                If riga(25).ToString() = "ABBONAMENTO" Then
                    info = info & " Durata " & riga(4).ToString() & " mesi." & vbCr
                Else
                    info = info & " N° " & riga(16 + (i * 2)).ToString() & vbCr
                End If
                objReader2.Close()
            End If
        Next

        info = info & vbCr

        ' ABBONAMENTO packages show the price in column 26; other types show the discount
        ' percentage in column 27.
        If riga(25).ToString() = "ABBONAMENTO" Then
            info = info & " Prezzo €" & riga(26).ToString() & vbCr
        Else
            info = info & " Sconto " & riga(27).ToString() & "%" & vbCr
        End If

        MsgBox(info, MsgBoxStyle.Information, "Info " & riga(25).ToString())

        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            Call objConnection.Close()
        End If

    End Sub
End Class
