' Handles the screen that deletes a received invoice. It also handles editing that invoice's lines
' in DataGridView1, where each line's amounts are also summed per VAT rate in the four rows of
' DataGridView2 and as invoice totals in DataGridView3. Removing a line subtracts its amounts from
' both grids, and controlloartiva then re-decides which VAT-related controls show. Choosing a year
' fills the month list through riempimesi and clears the form through cancellafattura. Button6
' runs eliminafattura, which deletes the invoice from the database, updates the register and logs
' the operation. The database methods share objConnection, opening it when closed and closing it
' on the normal path; each error handler shows a message and appends a line to Error.log in the
' startup folder.
Imports System.Data.OleDb
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math

Partial Public Class DelFatturaR

    ''' <summary>
    ''' Acts only on a right click while the grid has rows. The row removed is
    ''' DataGridView1.CurrentRow, the row already selected, which need not be the row under the
    ''' pointer.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' Any runtime error jumps to err_, skipping the remaining steps including controlloartiva.
        On Error GoTo err_
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count() > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                Dim IVA As Integer
                Dim riga As Integer = 0
                Dim a As Integer
                ' Maps the line's VAT rate (cell 6) to its row in DataGridView2: Esente or FIVA1 is
                ' row 0, FIVA2 row 1, FIVA3 row 2, FIVA4 row 3, as when the line was added.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    ' FIVA1 to FIVA4 are turned into strings to compare with the cell text. A rate
                    ' that matches no case leaves riga at 0, so row 0 is adjusted.
                    Case "Esente", CStr(FIVA1)
                        riga = 0
                        IVA = FIVA1
                    Case CStr(FIVA2)
                        riga = 1
                        IVA = FIVA2
                    Case CStr(FIVA3)
                        riga = 2
                        IVA = FIVA3
                    Case CStr(FIVA4)
                        riga = 3
                        IVA = FIVA4
                End Select
                ' The removed line's gross (cell 5), discount (cell 7) and total (cell 8) are taken
                ' off its VAT row's columns 0, 2 and 3, and discount and total off the invoice
                ' totals. For example, a line whose cell 7 is 2,00 lowers its row's column 2 and
                ' DataGridView3 column 0 by 2,00 each.
                DataGridView2.Rows(riga).Cells(0).Value = DataGridView2.Rows(riga).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(riga).Cells(3).Value = DataGridView2.Rows(riga).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' Cells reset to "0,00" hold strings, and the late-bound subtraction converts them
                ' to numbers with the current culture, so a comma decimal separator is assumed
                ' throughout.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

                ' Removal has to follow the subtractions, because they read the row through
                ' CurrentRow.Index. Removing it first would make them read a different row.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' Once the last line is gone, the totals are set straight to "0,00" instead of
                ' keeping the subtraction results. Button6 is disabled until ComboBox4 enables it
                ' again.
                If DataGridView1.Rows.Count() = 0 Then
                    For a = 0 To 3
                        DataGridView2.Rows(a).Cells(0).Value = "0,00"
                        DataGridView2.Rows(a).Cells(2).Value = "0,00"
                        DataGridView2.Rows(a).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If

            End If
        End If
        ' Runs after every mouse-down that raises no error, including left clicks and declined
        ' prompts, because it sits outside both Ifs.
        controlloartiva()
' The label is also reached on the normal path, where Err.Number is 0 and nothing happens. The log
' line records day/month/year, hour:minute, the error number, Erl and the description.
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim DateStamp As String = String.Concat(Application.StartupPath, "\Error.log")
            System.IO.File.AppendAllText(DateStamp, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The extra controls show, with ComboBox6 locked, only while some line has rate cell "0".
    ''' ARTIVA mirrors that state as 1 or 0.
    ''' </summary>
    Private Sub controlloartiva()
        ' A single line whose cell 6 is "0" sets ARTIVA to 1 and stops the scan. Otherwise the
        ' last line checked leaves ARTIVA at 0. On an empty grid ARTIVA is 0 and the controls are
        ' hidden.
        ARTIVA = 0
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For I = 0 To (DataGridView1.RowCount() - 1)
            If DataGridView1.Rows(I).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
                ' Repeats the reset state set before the loop, so a line that doesn't match leaves
                ' everything hidden.
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears only the form after confirmation; nothing is removed from the database here.
    ''' </summary>
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Resets the line grid, the four VAT rows and the totals to "0,00", then clears TextBox23 and
    ''' the customer fields. DataGridView2 needs at least four rows, or the error handler runs.
    ''' </summary>
    Private Sub cancellafattura()
        On Error GoTo err_
        DataGridView1.Rows().Clear()
        Dim I As Integer
        For I = 0 To 3
            DataGridView2.Rows(I).Cells(0).Value = "0,00"
            DataGridView2.Rows(I).Cells(2).Value = "0,00"
            DataGridView2.Rows(I).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        TextBox23.Text = ""
        cancelladaticliente()
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim DateStamp As String = String.Concat(Application.StartupPath, "\Error.log")
            System.IO.File.AppendAllText(DateStamp, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Blanks ComboBox8 and eleven text boxes; no control is disabled.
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
    ''' Swallowing every key leaves selection from the list as the only way to change ComboBox4.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' = binds tighter than And, so this reads as Button3.Enabled And (Button5.Enabled = True).
        ' Button6 is enabled only when both buttons are enabled.
        If Button3.Enabled And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' A new dialog each click, so settings chosen in an earlier showing are not carried over.
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills TextBox11 and TextBox12 from columns 1 and 4 of the first Materiale row whose
    ''' CodEsterno equals the chosen text. With no match, Read returns False, the Item call raises
    ''' an error and the handler runs.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo err_
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim c As String = ComboBox5.Text
        ' Doubling quotes keeps the value inside the SQL literal. For example, ab'c becomes
        ' CodEsterno='ab''c'.
        c = c.Replace("'", "''")
        Dim sql As String = "SELECT * FROM Materiale WHERE CodEsterno='" & c & "'"
        Dim cmd1 As New OleDb.OleDbCommand(sql, objConnection)
        Dim ds1 As OleDb.OleDbDataReader
        ds1 = cmd1.ExecuteReader
        ds1.Read()
        TextBox11.Text = ds1.Item(1).ToString
        TextBox12.Text = ds1.Item(4).ToString
        ds1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim DateStamp As String = String.Concat(Application.StartupPath, "\Error.log")
            System.IO.File.AppendAllText(DateStamp, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Whatever the answer, ComboBox7, ComboBox9 and Button6 end disabled, so a year and month must
    ''' be chosen again before another deletion.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        If MsgBox("Eliminare la Fattura N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            eliminafattura()
            riempicombofatture()
        End If
        ComboBox7.Enabled = False
        ComboBox9.Enabled = False
        Button6.Enabled = False
    End Sub
    ''' <summary>
    ''' Steps run in a fixed order: check the invoice exists, take its ID, delete its content rows
    ''' and then its header, adjust Protocollo, and finally insert a log row in Operazioni.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo err_
        Dim select1 As String
        Dim cmd1 As OleDbCommand
        Dim Adesso As DateTime = DateTime.Now
        Dim DataStampa As Date
        Dim GiornoStampa As Integer
        Dim MeseStampa As Integer
        Dim AnnoStampa As Integer
        DataStampa = Adesso.Date
        GiornoStampa = DataStampa.Day
        MeseStampa = DataStampa.Month
        AnnoStampa = DataStampa.Year


        Dim cmd As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        ' Only invoices with an empty Numerazione are matched. OleDb binds ? parameters by
        ' position and ignores the names, so Numero must be added before Anno. CInt raises an
        ' error if a combo holds non-numeric text.
        select1 = "SELECT count(*) FROM FattureR WHERE Numero=? AND Anno=? AND Numerazione=''"
        cmd1 = New OleDbCommand(select1, objConnection)
        cmd1.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        cmd1.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        Dim ds1 As OleDbDataReader
        ds1 = cmd1.ExecuteReader
        ds1.Read()
        Dim koe As Object = ds1.Item(0)
        ds1.Close()
        ' koe is an Object, so the comparison is late-bound. A count of 0 leads to the "Nessun
        ' dato da eliminare" message.
        If koe > 0 Then

            ' Only the first matching row is read, so if several invoices share number and year,
            ' only that one ID is deleted.
            select1 = "SELECT ID FROM FattureR WHERE Numero=? AND Anno=? AND Numerazione=''"
            cmd1 = New OleDbCommand(select1, objConnection)
            cmd1.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
            cmd1.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
            Dim ds2 As OleDbDataReader
            ds2 = cmd1.ExecuteReader
            ds2.Read()
            Dim num As Integer = ds2.Item(0)
            ds2.Close()


            ' Content rows, linked by Fattura = ID, are deleted before the FattureR row itself.
            ' num is an Integer, so it is concatenated as a plain numeric literal.
            select1 = "DELETE FROM ContenutoFatturaR WHERE Fattura=" & num & ""
            cmd1 = New OleDbCommand(select1, objConnection)
            Dim dra As OleDbDataAdapter
            dra = cmd1.ExecuteScalar

            select1 = "DELETE FROM FattureR WHERE ID=" & num & ""
            cmd1 = New OleDbCommand(select1, objConnection)
            Dim dra1 As OleDbDataAdapter
            dra1 = cmd1.ExecuteScalar

            ' The connection is closed and reopened before the register lookup, and again before
            ' logging.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            select1 = "SELECT NumProtocollo FROM Protocollo WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & num
            cmd1 = New OleDbCommand(select1, objConnection)
            Dim ds3 As OleDbDataReader
            ds3 = cmd1.ExecuteReader
            ' With no register row for this ID, the register step is skipped and the deletion is
            ' still recorded in Operazioni.
            If Not ds3.Read() Then
                ds3.Close()
                GoTo logoperazione
            End If
            Dim numprot1 As Integer = ds3.Item(0)
            ds3.Close()
            ' The highest number in the whole register decides whether this invoice's entry was
            ' the last one issued.
            select1 = "SELECT max(NumProtocollo) FROM Protocollo"
            cmd1 = New OleDbCommand(select1, objConnection)
            Dim ds4 As OleDbDataReader
            ds4 = cmd1.ExecuteReader
            ds4.Read()
            Dim numprot2 As Integer = ds4.Item(0)
            ds4.Close()
            ' The last entry is deleted outright; any earlier entry keeps its row, relabelled
            ' 'Documento Rimosso' with an empty Nota. For example, with entries 1 to 10, number 10
            ' is deleted, while number 7 stays so that 8 to 10 keep an unbroken sequence.
            If numprot1 = numprot2 Then
                select1 = "DELETE FROM Protocollo WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & num
                cmd1 = New OleDbCommand(select1, objConnection)
                Dim dra2 As OleDbDataAdapter
                dra2 = cmd1.ExecuteScalar
            Else
                select1 = "UPDATE Protocollo SET Descrizione='Documento Rimosso',Nota='' WHERE Provenienza='FattureRicevute' AND IDProvenienza=" & num
                cmd1 = New OleDbCommand(select1, objConnection)
                Dim dra2 As OleDbDataAdapter
                dra2 = cmd1.ExecuteScalar
            End If

' Reached both after the register step and by the jump taken when the invoice had no register row.
logoperazione:
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            ' The operator's name from Principale.TextBox6 has its quotes doubled for the SQL
            ' literal.
            Dim Operatore As String = Principale.TextBox6.Text
            Operatore = Operatore.Replace("'", "''")
            ' Hour and minute are joined without padding, so 9:05 is stored as "9:5". The text
            ' names the invoice by ComboBox7 and ComboBox1.
            select1 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminata la Fattura(R) N°" & ComboBox7.Text & " del " & ComboBox1.Text & "','" & Operatore & "');"
            cmd1 = New OleDbCommand(select1, objConnection)
            Dim ris1 As OleDbDataAdapter
            ris1 = cmd1.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
            ' Shown only after every step, the log insert included, has run without error.
            MsgBox("Fattura eliminata")
        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim DateStamp As String = String.Concat(Application.StartupPath, "\Error.log")
            System.IO.File.AppendAllText(DateStamp, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through digits, backspace (8) and comma (44) and swallows other keys. A comma may
        ' be typed more than once.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the "0,00" placeholder on click so typing starts from an empty box.
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    Private Sub TextBox16_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox16_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub
    Private Sub TextBox17_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox17_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    ''' <summary>
    ''' Swallowing keys leaves selection from the list as the only way to change ComboBox1.
    ''' </summary>
    Private Sub ComboBox1_KeyPress1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' A real year refills the months, disables and empties the invoice-number combo and clears
        ' the form. "Nessuna fattura registrata" disables the three combos, and "Selezionare un
        ' Anno." changes nothing.
        If Not ComboBox1.Text = "Selezionare un Anno." And Not ComboBox1.Text = "Nessuna fattura registrata" Then
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna fattura registrata" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counts the distinct months for the chosen year first, then reads exactly that many months
    ''' from a second query with the same filter. The count also decides whether ComboBox9 is
    ''' enabled.
    ''' </summary>
    Private Sub riempimesi()
        On Error GoTo err_
        Dim cmd As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection

        Dim num As Integer
        Dim sql As String
        sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=? AND Numerazione='')"
        Dim cmd1 As New OleDb.OleDbCommand(sql, objConnection)
        cmd1.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        Dim ds1 As OleDb.OleDbDataReader
        ds1 = cmd1.ExecuteReader
        ds1.Read()
        num = ds1.Item(0)
        ds1.Close()
        ComboBox9.Items.Clear()
        If num <> 0 Then
            sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=? AND Numerazione='')"
            Dim cmd2 As New OleDb.OleDbCommand(sql, objConnection)
            cmd2.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
            Dim ds2 As OleDb.OleDbDataReader
            ds2 = cmd2.ExecuteReader

            ' Reading num rows depends on the second query returning as many rows as the count,
            ' which holds because both use the same filter and parameter.
            For i = 0 To num - 1
                ds2.Read()
                ComboBox9.Items.Add(ds2.Item(0))
            Next
            ds2.Close()
            ' The text "Selezionare" is set after the items are added, so no month starts out
            ' chosen.
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ' A year with no matching invoices leaves an empty, disabled list showing "Nessuna
            ' fattura".
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Same handler as the other methods; when an error jumps here, the connection is left in whatever
' state it had.
err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim DateStamp As String = String.Concat(Application.StartupPath, "\Error.log")
            System.IO.File.AppendAllText(DateStamp, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
