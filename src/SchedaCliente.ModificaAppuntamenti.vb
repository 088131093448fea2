' Loads, edits and deletes the customer's appointments in the Scadenzario table, and shows the
' contents of a package. A click on a grid row calls riempidatiappuntamento, which copies that row
' into the editing controls. modifica writes the controls back with an UPDATE. Button3 deletes the
' row after confirmation and then clears and reloads the list. Each database step opens the shared
' objConnection if it is closed and closes it afterwards, and every edit or delete adds an audit
' row to Operazioni. The note text is saved as four 250-character pieces and joined back together
' on load, so the two methods must agree on column order.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class SchedaCliente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the ID of the last appointment loaded by riempidatiappuntamento, while modifica and
    ''' elimina take their ID from DataGridView4's current row.
    ''' </summary>
    Dim IDappuntamento As Integer

    ''' <summary>
    ''' Saves the edited appointment to its Scadenzario row and logs the change to Operazioni. The
    ''' text boxes are quote-doubled in place before the SQL is built and restored afterwards, and
    ''' escapati tells the error handler whether that restore is still pending.
    ''' </summary>
    Private Sub modifica()
        On Error GoTo errore

        Dim Dataev As Date
        Dim dataagg As Date
        Dim datariportaev As Date
        Dim datariportaagg As Date
        Dim numero As Integer

        Dim txt(3) As String
        Dim txtori(3) As String
        txt(0) = ""
        txt(1) = ""
        txt(2) = ""
        txt(3) = ""

        txtori(0) = ""
        txtori(1) = ""
        txtori(2) = ""
        txtori(3) = ""

        Dim appoggio As Integer = 0
        Dim comando As String
        Dim objcmd As OleDbCommand
        Dim objDa As OleDbDataAdapter
        Dim query As String
        Dim escapati As Boolean = False
        Dim i As Integer
        ' Splits the note into at most four 250-character pieces for Nota1–Nota4. A 600-character
        ' note gives 0–249, 250–499 and 500–599, then exits with txt(3) left empty. Past 1000
        ' characters, the fourth pass still takes only 250, so the rest is not stored.
        For i = 0 To 3
            If TextBox26.Text.Length - (250 * i) > 250 Then
                txt(i) = TextBox26.Text.Substring(250 * i, 250).Replace("'", "''")
            Else
                txt(i) = TextBox26.Text.Substring(250 * i, TextBox26.Text.Length - (250 * i)).Replace("'", "''")
                Exit For
            End If
        Next




        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' The flag is set before the boxes are changed, so a failure from here on restores their
        ' text in the handler.
        escapati = True
        TextBox16.Text = TextBox16.Text.Replace("'", "''")
        TextBox15.Text = TextBox15.Text.Replace("'", "''")
        TextBox14.Text = TextBox14.Text.Replace("'", "''")

        TextBox11.Text = TextBox11.Text.Replace("'", "''")
        TextBox10.Text = TextBox10.Text.Replace("'", "''")
        TextBox4.Text = TextBox4.Text.Replace("'", "''")

        ' The date is built month first for the Access #…# literal, so day 5 of month 3 is written
        ' 3/5 followed by the year, whatever the UI culture.
        dataagg = DateTimePicker4.Value.Date
        Dim dataaggiornamento As String = dataagg.Month & "/" & dataagg.Day & "/" & dataagg.Year

        ' Only whole-hour items convert: "14:00" becomes "14" and then the parameter 14. "9:30"
        ' stays unchanged, CInt raises an error, and control jumps to errore.
        Dim oraaggiornamento = Replace(ComboBox2.Text, ":00", "")

        Dataev = DateTimePicker5.Value.Date
        Dim dataevento As String = Dataev.Month & "/" & Dataev.Day & "/" & Dataev.Year

        numero = Int(DataGridView4.CurrentRow.Cells(0).Value.ToString)

        ' When checked, the row is marked Fatto='S' and DataFatto is taken from TextBox12, which
        ' is read as a date by the current culture.
        If CheckBox1.Checked = True Then

            datariportaev = TextBox12.Text
            Dim dataeventoriporta As String = datariportaev.Month & "/" & datariportaev.Day & "/" & datariportaev.Year

            ' Orario is the only "?" in the statement, so exactly one parameter is added, and the
            ' other values are written into the SQL text.
            query = "UPDATE Scadenzario SET "
            query = query &
                         "Data=#" & dataevento &
                         "#,Orario=?" &
                         ",Campo1='" & TextBox16.Text & "'" &
                         ",Campo2='" & TextBox15.Text & "'" &
                         ",Campo3='" & TextBox14.Text & "'" & ","

            query = query &
                         "Nota1='" & txt(0) &
                         "',Nota2='" & txt(1) &
                         "',Nota3='" & txt(2) &
                         "',Nota4='" & txt(3) &
                         "',Datainserimento=#" & dataaggiornamento & "#,"
            query = query &
                         "Fatto='S',DataFatto=#" & dataeventoriporta & "#,"
            query = query &
                         "Campo4='" & TextBox11.Text &
                         "',Campo5='" & TextBox10.Text &
                         "',Campo6='" & TextBox4.Text &
                         "' WHERE ID=" & numero
            comando = query

            objcmd = New OleDbCommand(comando, objConnection)
            objcmd.Parameters.AddWithValue("?", CInt(oraaggiornamento))
            objDa = objcmd.ExecuteScalar

        Else


            ' When unchecked, Fatto is set to 'N' and DataFatto is not written, so any stored
            ' value stays.
            query = "UPDATE Scadenzario SET "
            query = query &
                         "Data=#" & dataevento &
                         "#,Orario=?" &
                         ",Campo1='" & TextBox16.Text & "'" &
                         ",Campo2='" & TextBox15.Text & "'" &
                         ",Campo3='" & TextBox14.Text & "'" & ","
            query = query &
                         "Nota1='" & txt(0) &
                         "',Nota2='" & txt(1) &
                         "',Nota3='" & txt(2) &
                         "',Nota4='" & txt(3) &
                         "',Datainserimento=#" & dataaggiornamento & "#,"
            query = query & "Fatto='N'" & ","
            query = query &
                         "Campo4='" & TextBox11.Text &
                         "',Campo5='" & TextBox10.Text &
                         "',Campo6='" & TextBox4.Text &
                         "' WHERE ID=" & numero
            comando = query

            objcmd = New OleDbCommand(comando, objConnection)
            objcmd.Parameters.AddWithValue("?", CInt(oraaggiornamento))
            objDa = objcmd.ExecuteScalar

        End If
        ' Undoes the doubling so the user sees their own text again once the statement has run.
        TextBox16.Text = TextBox16.Text.Replace("''", "'")
        TextBox15.Text = TextBox15.Text.Replace("''", "'")
        TextBox14.Text = TextBox14.Text.Replace("''", "'")
        TextBox11.Text = TextBox11.Text.Replace("''", "'")
        TextBox10.Text = TextBox10.Text.Replace("''", "'")
        TextBox4.Text = TextBox4.Text.Replace("''", "'")
        escapati = False

        ' The connection is closed after the update and opened again for the log insert, following
        ' the open-if-closed, close-if-open pattern of the other helpers.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The operator name shown on Principale is recorded as the user of the log row.
        Dim utente As String
        utente = Principale.TextBox6.Text
        utente = utente.Replace("'", "''")


        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")


        ' Ora is hour and minute with no padding, so 9:05 is stored as "9:5". The text names the
        ' contact from TextBox1–TextBox3 and the appointment's date and time.
        query = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" &
          Now.Date & "','" &
          Now.Hour & ":" &
          Now.Minute & "','" &
        "Modificato il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & _
        DateTimePicker5.Value.Date & " Ore:" & ComboBox2.Text.Replace("'", "''") & "','" & utente & "');"
        comando = query

        objcmd = New OleDbCommand(comando, objConnection)
        objDa = objcmd.ExecuteScalar

        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' On success, execution falls through to the label with Err.Number at zero and leaves
        ' through Exit Sub.
        MsgBox("Il Contatto è stato modificato.")
errore:
        ' Any error shows a message and appends one line to Error.log in the program's start
        ' folder, with the date written day/month/year.
        If Err.Number Then
            If escapati Then
                TextBox16.Text = TextBox16.Text.Replace("''", "'")
                TextBox15.Text = TextBox15.Text.Replace("''", "'")
                TextBox14.Text = TextBox14.Text.Replace("''", "'")
                TextBox11.Text = TextBox11.Text.Replace("''", "'")
                TextBox10.Text = TextBox10.Text.Replace("''", "'")
                TextBox4.Text = TextBox4.Text.Replace("''", "'")
            End If
            MsgBox(("Unexpected error" & Err.Number.ToString) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim logErrDescription As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(logFile, logErrDescription)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' elimina reports its own errors and returns normally, so the clearing and reload below run
    ''' whether or not the delete worked.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If MsgBox("Eliminare la scadenza selezionata?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'Aggiorno La cancellazione.
            elimina()
            ' Clearing happens only after elimina, because its log text reads TextBox1–TextBox3,
            ' DateTimePicker5 and ComboBox2 while they still hold the deleted appointment.
            cancellacampi()
            disattivacampi()
            ' The grid is emptied before it is refilled so rows are not listed twice.
            DataGridView4.Rows.Clear()
            riempilistaappuntamenti()
            ' Only Button5 stays usable, and the done check, date and Button6 are hidden until
            ' another row is loaded.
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
    ''' Deletes the Scadenzario row selected in DataGridView4 and then adds an "Eliminato" row to
    ''' Operazioni, using the same fall-through error handling as modifica.
    ''' </summary>
    Private Sub elimina()
        On Error GoTo errore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim numero As Integer

        numero = Int(DataGridView4.CurrentRow.Cells(0).Value.ToString)

        Dim comando As String
        Dim objcmd As OleDbCommand
        Dim objDa As OleDbDataAdapter
        Dim query As String

        ' The ID is an Integer, so it is appended to the SQL directly.
        query = "DELETE FROM Scadenzario WHERE ID=" & numero

        comando = query

        objcmd = New OleDbCommand(comando, objConnection)
        objDa = objcmd.ExecuteScalar


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim utente As String
        utente = Principale.TextBox6.Text

        utente = utente.Replace("'", "''")


        TextBox1.Text = TextBox1.Text.Replace("'", "''")
        TextBox2.Text = TextBox2.Text.Replace("'", "''")
        TextBox3.Text = TextBox3.Text.Replace("'", "''")

        ' The log row has the same shape as the one in modifica, and only its leading words
        ' differ.
        query = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & _
      Now.Date & "','" & _
      Now.Hour & ":" & _
      Now.Minute & "','" & _
    "Eliminato il contatto: " & TextBox1.Text & " " & TextBox2.Text & " " & TextBox3.Text & " Del " & _
    DateTimePicker5.Value.Date & " Ore:" & ComboBox2.Text.Replace("'", "''") & "','" & utente & "');"
        comando = query

        objcmd = New OleDbCommand(comando, objConnection)
        objDa = objcmd.ExecuteScalar

        TextBox1.Text = TextBox1.Text.Replace("''", "'")
        TextBox2.Text = TextBox2.Text.Replace("''", "'")
        TextBox3.Text = TextBox3.Text.Replace("''", "'")

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        MsgBox("Il Contatto è stato eliminato.")

errore:
        If Err.Number Then
            MsgBox(("Unexpected error" & Err.Number.ToString) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim logErrDescription As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(logFile, logErrDescription)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Locks the appointment editing controls so nothing can be typed after a delete until a row is
    ''' loaded again.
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

    ''' <summary>
    ''' Shared by three grids, but riempidatiappuntamento always reads DataGridView4's current row,
    ''' so a click on DataGridView7 or DataGridView10 loads whatever row is current there.
    ''' </summary>
    Private Sub DataGridView4_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellClick, DataGridView10.CellClick, DataGridView7.CellClick
        ' A row index of -1 is a header click, which loads nothing.
        If e.RowIndex <> -1 Then
            riempidatiappuntamento()
            attivacampi()
            Button5.Enabled = True
            Button8.Enabled = True
            Button3.Enabled = True
            Button7.Enabled = True

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Copies one Scadenzario row into the editing controls by column position. 0 is ID, 1 Data, 2
    ''' Orario, 3–5 Campo1–3, 6–9 Nota1–4, 10 Datainserimento, 11 Fatto, 12 DataFatto and 13–15
    ''' Campo4–6.
    ''' </summary>
    Private Sub riempidatiappuntamento()
        On Error GoTo errore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim query As String

        ' SELECT * makes every ordinal below depend on the table's column order.
        query = "SELECT * FROM Scadenzario WHERE ID =" & DataGridView4.CurrentRow.Cells(0).Value

        Dim objCommand As OleDbCommand

        objCommand = New OleDbCommand(query, objConnection)

        Dim objreader As OleDbDataReader
        Dim dataFV As Date

        objreader = objCommand.ExecuteReader()

        objreader.Read()

        IDappuntamento = CType(objreader(0), Integer)

        Dim orario As Object

        ' The stored hour becomes a list item, so 9 turns into "9:00", which is the form modifica
        ' strips back off.
        orario = objreader(2).ToString() & ":00"
        ComboBox2.SelectedItem = orario.ToString()
        ' If no list item matched and the box is blank, the text is written directly so the hour
        ' still shows.
        If ComboBox2.Text = "" Then
            ComboBox2.Text = orario.ToString()
        End If

        TextBox16.Text = objreader(3).ToString()
        TextBox15.Text = objreader(4).ToString()
        TextBox14.Text = objreader(5).ToString()

        TextBox11.Text = objreader(13).ToString()
        TextBox10.Text = objreader(14).ToString()
        TextBox4.Text = objreader(15).ToString()

        ' Rejoins the four note pieces that modifica split apart.
        TextBox26.Text = objreader(6).ToString() & objreader(7).ToString() & objreader(8).ToString() & objreader(9).ToString()

        dataFV = objreader(10)

        DateTimePicker5.Value = CType(objreader(1), Date)

        DateTimePicker4.Value = CType(objreader(10), Date)

        ' A done appointment shows the checked box and its DataFatto date in TextBox12, which
        ' modifica reads back when CheckBox1 is checked.
        If objreader(11).ToString() = "S" Then
            CheckBox1.Visible = True
            TextBox12.Visible = True
            Button6.Visible = False
            CheckBox1.Checked = True
            Dim dataRiport As Date = objreader(12)
            TextBox12.Text = dataRiport.Date
        Else
            CheckBox1.Visible = False
            TextBox12.Visible = False
            Button6.Visible = True
            Button6.Enabled = True
            CheckBox1.Checked = False
            TextBox12.Text = ""
        End If

        ComboBox2.SelectedItem = objreader(2).ToString() & ":00"
        objreader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' The reader and connection are closed here as well, since an error can jump past the normal
' close.
errore:
        If Err.Number Then
            If objreader IsNot Nothing AndAlso Not objreader.IsClosed Then objreader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox(("Unexpected error" & Err.Number.ToString) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim logFile As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            Dim logErrDescription As String = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf
            File.AppendAllText(logFile, logErrDescription)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick, DataGridView10.CellContentClick, DataGridView7.CellContentClick

    End Sub

    'RICERCA PACCHETTO.

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Both readers start as Nothing outside the Try, so Finally can test them whether or not
        ' they were opened.
        Dim objreader As OleDbDataReader = Nothing
        Dim objreader2 As OleDbDataReader = Nothing
        Try

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim query As String
        ' ComboBox4 holds the ID at the same index as the description in ComboBox3. With no
        ' selection, the SQL ends after "ID =", fails, and the Catch shows the message.
        query = "SELECT * FROM Pacchetti WHERE ID =" & ComboBox4.SelectedItem
        Dim objCommand As OleDbCommand
        objCommand = New OleDbCommand(query, objConnection)
        objreader = objCommand.ExecuteReader
        objreader.Read()
        Dim messaggio As String
        ' Column 25 is the package type that decides the layout below, column 1 its code and
        ' column 2 its description.
        messaggio = objreader(25).ToString() & " Codice " & objreader(1).ToString() & vbCr & vbCr
        messaggio = messaggio & "Descrizione : " & objreader(2).ToString() & vbCr & vbCr
        Dim k As Integer
        messaggio = messaggio & "SERVIZI :" & vbCr
        ' Five service slots, each an ID with its count beside it. Slot k=2 reads the ID at column
        ' 9 and the count at column 10, and an empty ID skips the slot.
        For k = 0 To 4
            If objreader(5 + (k * 2)).ToString <> "" Then
                query = "SELECT * FROM ServiziOLD WHERE ID =" & objreader(5 + (k * 2))
                Dim objCommand2 As OleDbCommand
                objCommand2 = New OleDbCommand(query, objConnection)
                objreader2 = objCommand2.ExecuteReader
                objreader2.Read()
                messaggio = messaggio & " - " & objreader2(2).ToString()
                ' For the ABBONAMENTO type, each line shows the duration in months from column 4
                ' instead of the slot's count.
                If objreader(25).ToString() = "ABBONAMENTO" Then
                    messaggio = messaggio & " Durata " & objreader(4).ToString() & " mesi." & vbCr

                Else
                    messaggio = messaggio & " N° " & objreader(6 + (k * 2)).ToString() & vbCr

                End If
                objreader2.Close()

            End If

        Next
        messaggio = messaggio & vbCr
        messaggio = messaggio & "PRODOTTI :" & vbCr
        ' Product slots follow the same pattern from column 15, looked up in Merce, where the name
        ' is column 3.
        For k = 0 To 4
            If objreader(15 + (k * 2)).ToString <> "" Then
                query = "SELECT * FROM Merce WHERE ID =" & objreader(15 + (k * 2))
                Dim objCommand2 As OleDbCommand
                objCommand2 = New OleDbCommand(query, objConnection)
                objreader2 = objCommand2.ExecuteReader
                objreader2.Read()
                messaggio = messaggio & " - " & objreader2(3).ToString()
                If objreader(25).ToString() = "ABBONAMENTO" Then
                    messaggio = messaggio & " Durata " & objreader(4).ToString() & " mesi." & vbCr

                Else
                    messaggio = messaggio & " N° " & objreader(16 + (k * 2)).ToString() & vbCr

                End If
                objreader2.Close()
            End If
        Next
        messaggio = messaggio & vbCr
        ' ABBONAMENTO shows the price from column 26, and any other type shows the discount from
        ' column 27.
        If objreader(25).ToString() = "ABBONAMENTO" Then
            messaggio = messaggio & " Prezzo €" & objreader(26).ToString() & vbCr
        Else
            messaggio = messaggio & " Sconto " & objreader(27).ToString() & "%" & vbCr
        End If
        MsgBox(messaggio, MsgBoxStyle.Information, "Info " & objreader(25).ToString())
        objreader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Catch ex As Exception
            MsgBox("Unexpected error in Form " & Me.Name.ToString & vbCrLf & ex.Message)
        Finally
            ' Runs after success or failure, and the IsClosed and State checks skip anything the
            ' Try already closed.
            If objreader2 IsNot Nothing AndAlso Not objreader2.IsClosed Then objreader2.Close()
            If objreader IsNot Nothing AndAlso Not objreader.IsClosed Then objreader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try
    End Sub
End Class
