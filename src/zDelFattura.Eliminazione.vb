' Deletes a saved invoice, and edits or clears the invoice loaded on the form. The invoice lines
' sit in DataGridView1, the totals per VAT rate in rows 0 to 3 of DataGridView2, and the grand
' totals in row 0 of DataGridView3. Removing a line subtracts its amounts from both totals grids.
' Clearing the form resets both grids to "0,00" text. Button6 confirms and then calls
' eliminafattura, which finds the invoice by number, year and numbering, then deletes its lines,
' its header and its Table01 notes, and writes a row to Operazioni. Each database step opens the
' shared objConnection when it is closed and closes it afterwards, and most handlers send errors
' to a common block that appends to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are the rates tested against column 6 of each line, mapping in order to rows 0 to 3 of
    ''' DataGridView2.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    ''' <summary>
    ''' ComboBox10 supplies the Numerazione value that, with the number in ComboBox7 and the year in
    ''' ComboBox1, identifies the invoice that eliminafattura deletes.
    ''' </summary>
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' A right click removes the current invoice line after a prompt, and keeps the totals grids in
    ''' step with the remaining lines.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown

        ' Any error jumps to ErrHandl. The normal path also falls through to that label, where
        ' Err.Number is 0, so nothing is shown or logged then.
        On Error GoTo ErrHandl

        ' The handler acts on DataGridView1.CurrentRow. It does not look for the row under the
        ' pointer.
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then 'tasto destro
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, vbYesNo) = vbYes Then
                Dim IndiceIVA, AV4 As Integer
                Dim Riga As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

                ' The VAT rate in column 6 is matched as text against FIVA1 to FIVA4, in that
                ' order, to pick rows 0 to 3 of DataGridView2. If two rates are equal, the first
                ' one wins. If none matches, IndiceIVA keeps its default of 0.
                If Riga = CStr(FIVA1) Then
                    IndiceIVA = 0
                    AV4 = FIVA1
                ElseIf Riga = CStr(FIVA2) Then
                    IndiceIVA = 1
                    AV4 = FIVA2
                ElseIf Riga = CStr(FIVA3) Then
                    IndiceIVA = 2
                    AV4 = FIVA3
                ElseIf Riga = CStr(FIVA4) Then
                    IndiceIVA = 3
                    AV4 = FIVA4
                End If

                ' Column 5 of the line is subtracted from VAT column 0, column 7 from column 2 and
                ' column 8 from column 3. The totals grid loses the same columns 7 and 8. For
                ' example, a line with 10,00 and 2,20 turns totals of 100,00 and 22,00 into 90,00
                ' and 19,80.
                DataGridView2.Rows(IndiceIVA).Cells(0).Value = DataGridView2.Rows(IndiceIVA).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(IndiceIVA).Cells(2).Value = DataGridView2.Rows(IndiceIVA).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(IndiceIVA).Cells(3).Value = DataGridView2.Rows(IndiceIVA).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                ' The row is removed only after all five subtractions, because each one reads the
                ' amounts through CurrentRow, which would point at another row once this one is
                ' gone.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' When the last line goes, the totals are set back to the literal "0,00" rather
                ' than left as the results of the subtractions, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    Dim esci As Integer
                    For esci = 0 To 3
                        DataGridView2.Rows(esci).Cells(0).Value = "0,00"
                        DataGridView2.Rows(esci).Cells(2).Value = "0,00"
                        DataGridView2.Rows(esci).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
        End If

        ' Runs on every mouse-down, including left clicks and refused prompts, so the controls for
        ' zero-rate lines always match the lines that remain.
        controlloartiva()

' Shows the error number and appends one line to Error.log in the startup folder. Date and time
' parts are not zero-padded, so 09:05 on 3 March is written as "3/3/... Ora:9:5".
ErrHandl:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim log As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(log, DateTime.Now().Day.ToString & "/" & DateTime.Now().Month.ToString & "/" & DateTime.Now().Year.ToString & " Ora:" & DateTime.Now().Hour & ":" & DateTime.Now().Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' ARTIVA is set to 1 and the extra controls are shown as soon as any line has "0" in column 6;
    ''' otherwise it ends at 0, also with no lines, and the controls are hidden.
    ''' </summary>
    Private Sub controlloartiva()

        ' The hidden state is set first, so an empty grid never enters the loop and leaves the
        ' controls hidden.
        Dim i As Integer = 0
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False

        For i = 0 To DataGridView1.RowCount - 1
            ' The else branch reapplies the hidden state for each row that is not "0". Exit For
            ' stops at the first "0" so that no later row can undo it.
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
            Else
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Clears the whole form only after a Yes answer. Nothing is deleted from the database here.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = vbYes Then
            Call cancellafattura()
        End If

    End Sub
    ''' <summary>
    ''' Empties the lines, resets the four VAT rows and the grand totals to "0,00", clears TextBox23
    ''' and then the customer fields. ComboBox1 also calls it, without a prompt, when a year is
    ''' chosen.
    ''' </summary>
    Private Sub cancellafattura()

        On Error GoTo ErrHandl

        DataGridView1.Rows.Clear()

        Dim intX As Integer = 0

        For intX = 0 To 3
            DataGridView2.Rows(intX).Cells(0).Value = "0,00"
            DataGridView2.Rows(intX).Cells(2).Value = "0,00"
            DataGridView2.Rows(intX).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"

        TextBox23.Text = ""

        Call cancelladaticliente()

ErrHandl:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim log As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(log, DateTime.Now().Day.ToString & "/" & DateTime.Now().Month.ToString & "/" & DateTime.Now().Year.ToString & " Ora:" & DateTime.Now().Hour & ":" & DateTime.Now().Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Blanks the customer fields on screen only, with no database access.
    ''' </summary>
    Private Sub cancelladaticliente()

        ComboBox8.Text = ""
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox18.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox22.Text = ""

    End Sub

    ''' <summary>
    ''' Marking every key as handled blocks typing, so the value can change only by choosing from
    ''' the list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Button6 becomes usable only while both Button3 and Button5 are enabled.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged

        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' A new PrintDialog replaces the form's instance on each click before it is shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        PrintDialog1 = New PrintDialog()

        PrintDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Looks up the material whose CodInterno equals the text of ComboBox5, and fills its
    ''' description and list price into TextBox11 and TextBox12.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErrHandl

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim objCommand As MySqlCommand
        Dim objReader As MySqlDataReader
        Dim stringa, sql As String


        stringa = ComboBox5.Text

        sql = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        objCommand = New MySqlCommand(sql, objConnection)
        objCommand.Parameters.AddWithValue("@CodInterno", stringa)

        objReader = objCommand.ExecuteReader()

        ' Columns are read by position from SELECT *, so indices 1 and 5 depend on the column
        ' order of Materiale. If no row matches, the fields are left as they are and the closes
        ' below still run.
        If objReader.Read() Then
            TextBox11.Text = (objReader(1)).ToString 'Descrizione
            TextBox12.Text = (objReader(5)).ToString 'PrezzoListino
        End If
        objReader.Close()

        ' The connection is closed here only on the normal path.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

ErrHandl:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim log As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(log, DateTime.Now().Day.ToString & "/" & DateTime.Now().Month.ToString & "/" & DateTime.Now().Year.ToString & " Ora:" & DateTime.Now().Hour & ":" & DateTime.Now().Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Deletes the invoice after confirmation. Any TextBoxFOL value other than 0 takes the online
    ''' path, which ends by closing the form.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If MsgBox("Eliminare la Fattura N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", vbYesNo) = vbYes Then
            Call eliminafattura()

            If Principale.TextBoxFOL.Text <> 0 Then
                Call UpFatturaOnLine()
            End If

            If Principale.TextBoxFOL.Text <> 0 Then
                ' SbloccaFattureOnline is called only when neither zModFattura nor zInsFattura is
                ' visible.
                If zModFattura.Visible = False And zInsFattura.Visible = False Then
                    ' SbloccaFattureOnline runs before Me.Close while the form is still open.
                    Call SbloccaFattureOnline()
                End If

                ' Exit Sub skips the control resets below, because the form is closing.
                Me.Close()
                Exit Sub
            Else
                ' On the offline path the form stays open, and riempicombofatture runs before the
                ' controls are reset.
                Call riempicombofatture()
            End If

        End If

        ' These resets run both after an offline deletion and when the user answers No.
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False

    End Sub
    ''' <summary>
    ''' Deletes one invoice and everything tied to its ID in order: content lines, header, Table01
    ''' notes. It then logs the action in Operazioni and reports the result in a message box.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo ErrHandl

        Dim objCommand1, objCommand2, objCommand3, objCommand4 As MySqlCommand
        Dim objReader1, objReader2 As MySqlDataReader
        Dim objDataSet1, objDataSet2 As MySqlDataAdapter
        Dim ObjCommand As New MySqlCommand
        Dim sql As String
        Dim giorno, mese, anno As Integer
        Dim datafatt As Date
        Dim fattura, contenutofatture As Integer
        Dim valore

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ObjCommand.Connection = objConnection

        'CALCOLO CONTA ROWS ---------------------------------------------------------------
        Dim Oggi As DateTime = DateTime.Now
        datafatt = Oggi.Date
        giorno = datafatt.Day
        mese = datafatt.Month
        anno = datafatt.Year

        ' Counting first means a missing invoice gives a warning instead of a read from an empty
        ' reader. count(*) always returns one row, so the Read below has a value.
        sql = "SELECT count(*) FROM Fatture" & _
            " WHERE Numero=@Numero" & _
            " AND Anno=@Anno" & _
            " AND Numerazione=@Numerazione"

        objCommand1 = New MySqlCommand(sql, objConnection)
        objCommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        objReader1 = objCommand1.ExecuteReader

        objReader1.Read()
        valore = objReader1.Item(0)
        objReader1.Close()

        ' valore is an untyped Object, so this comparison is resolved at run time.
        If valore > 0 Then

            'CANCELLAZIONE DATABASE -------------------------------------------------------------
            sql = "SELECT ID FROM Fatture" & _
               " WHERE Numero=@Numero" & _
               " AND Anno=@Anno" & _
               " AND Numerazione=@Numerazione"

            objCommand1 = New MySqlCommand(sql, objConnection)
            objCommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
            objCommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            objCommand1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            objReader1 = objCommand1.ExecuteReader

            objReader1.Read()
            fattura = objReader1.Item(0)
            objReader1.Close()

            ' The content lines go before the header that they reference by Fattura. For example,
            ' ID 57 removes every ContenutoFattura row with Fattura=57, then Fatture row 57.
            sql = "DELETE FROM ContenutoFattura WHERE Fattura=" & fattura & ""
            objCommand3 = New MySqlCommand(sql, objConnection)
            objDataSet1 = objCommand3.ExecuteScalar()

            sql = "DELETE FROM Fatture WHERE ID=" & fattura & ""
            objCommand4 = New MySqlCommand(sql, objConnection)
            objDataSet2 = objCommand4.ExecuteScalar()

            'VERIFICO SE CI SONO ANNOTAZIONI ---------------------------------------------------
            sql = "SELECT count(CampoA2) FROM Table01" & _
                   " WHERE CampoA1='" & fattura & "'"
            objCommand2 = New MySqlCommand(sql, objConnection)
            objReader2 = objCommand2.ExecuteReader
            objReader2.Read()
            contenutofatture = objReader2.Item(0)
            objReader2.Close()

            ' The DELETE is sent only when at least one note exists.
            If contenutofatture > 0 Then
                sql = "DELETE FROM Table01 WHERE CampoA1='" & fattura & "'"
                objCommand2 = New MySqlCommand(sql, objConnection)
                objDataSet2 = objCommand2.ExecuteScalar()
            End If

            ' The connection is closed and then opened again before the log insert.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' SCRIVO NELLA TABELLA OPERAZIONI--------------------------------------------------
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            Dim Stringa1 As String
            Stringa1 = Principale.TextBox6.Text

            ' Data and Ora both come from Principale.DataMySql with "D". Ora adds unpadded time,
            ' such as "... 14:5:3". Testo and Utente go in as parameters, with the user taken from
            ' Principale.TextBox6.
            sql = "INSERT INTO Operazioni " & _
                "(Data,Ora,Testo,Utente) VALUES ('" & _
                Principale.DataMySql(DateAndTime.Now.Date, "D") & "','" & _
                Principale.DataMySql(DateAndTime.Now.Date, "D") & " " & DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute & ":" & DateAndTime.Now.Second & "'," & _
                "@Testo,@Utente);"

            objCommand1 = New MySqlCommand(sql, objConnection)
            objCommand1.Parameters.AddWithValue("@Testo", "Eliminata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
            objCommand1.Parameters.AddWithValue("@Utente", Stringa1)
            objDataSet1 = objCommand1.ExecuteScalar()

            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

            ' The success message appears only after the log row is written. An error at any
            ' earlier step goes to the handler instead.
            MsgBox("Fattura eliminata")
        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If

ErrHandl:
        If Err.Number Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim log As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(log, DateTime.Now().Day.ToString & "/" & DateTime.Now().Month.ToString & "/" & DateTime.Now().Year.ToString & " Ora:" & DateTime.Now().Hour & ":" & DateTime.Now().Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Lets through only digits, backspace (code 8) and the comma (code 44) used as the decimal
    ''' separator. For example, "12,50" can be typed, but a "." is dropped. TextBox16 and TextBox17
    ''' use the same rule.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' A click clears only the exact placeholder "0,00", so a real amount already entered stays.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick

        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If

    End Sub
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick

        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If

    End Sub
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress

        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick

        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' Typing is blocked, so the year can change only by picking from the list.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' "Selezionare un Anno." and "Nessuna fattura emessa" are list entries rather than years. A
    ''' real year enables the month list, empties the number list and clears the form. "Nessuna
    ''' fattura emessa" disables the month, number and customer lists. The prompt entry changes
    ''' nothing.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna fattura emessa" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            ' The form is cleared here without asking, unlike the path through Button8.
            Call cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna fattura emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False

            ComboBox8.Enabled = False
        End If

    End Sub

End Class
