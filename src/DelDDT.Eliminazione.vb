' Builds and edits the row grid of a DDT form and deletes a saved DDT from the database. New rows
' are computed from the input controls into DataGridView1. A right-click removes a row and
' subtracts its amounts from the per-rate totals in DataGridView2 (rows 0 to 3) and the grand
' totals in DataGridView3. After that, controlloartiva works out ARTIVA again and shows or hides
' the exempt fields. Database methods open the shared objConnection when it is closed and close it
' when done. Each error handler shows a message and appends a dated line to Error.log in the
' startup folder.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class DelDDT
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Adds one row to DataGridView1 from the input controls and computes its derived cells 5 and
    ''' 8. If any step raises an error, the handler takes the new row out again, so the grid never
    ''' keeps a half-filled row.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo Gestore
        'Inserimento della riga

        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)

        Dim decimali
        ' Exactly one comma (UBound = 1) means the text already has decimals. Otherwise ",00" is
        ' appended, so "12" becomes "12,00" while "12,5" stays as typed.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & decimali


        ' An exempt rate is stored as the number 0 in cell 6, not as the text "Esente". It also
        ' sets ARTIVA to 1 and locks ComboBox6.
        If ComboBox3.Text = "Esente" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        ' Any rate other than Esente, 4, 10 or 20 leaves cell 6 unset.
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If


        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        ' Multiplying by 1 turns the text into a number before it is formatted, so "05" is stored
        ' as "5,00". Non-numeric text raises an error and jumps to Gestore, which takes the row
        ' just added out again.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * TextBox14.Text) & decimali
        'Totale = Imponibile + (Imponibile * Perc Iva / 100)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        ' Cell 5 is cell 1 times cell 4, and f1 is that product minus cell 7. The comma-decimal
        ' strings are converted by late binding under the current culture. Example: cell 1 = 2 and
        ' cell 4 = "10,00" give cell 5 = 20; with cell 7 = "5,00", f1 = 15.
        Dim f1 As Double
        f1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        ' Adds the rate percentage to f1 and rounds to two decimals, with halves going away from
        ' zero. With f1 = 15 and rate 10, 15 + 1.5 = 16.5 goes into cell 8. A result of 16.125
        ' would be stored as 16.13.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Round((f1 + (f1 * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))), 2, MidpointRounding.AwayFromZero)

        Exit Sub
Gestore:
        ' Rows.Add may or may not have run when the error hits, so the row is removed only when
        ' the count grew past righe.
        If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            'Data e Ora 
            System.IO.File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            'Correct Code not reached
        End If
        Return
    End Sub

    ''' <summary>
    ''' Empties the row input controls so the next row can be typed from scratch.
    ''' </summary>
    Private Sub cancellariga()
        'Svuotamento delle textbox
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

#Region "- Contextmenu per eliminazione riga"
    ''' <summary>
    ''' A right-click on a non-empty grid offers to delete a row. The row deleted is the current
    ''' row, not necessarily the one under the mouse pointer.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo Gestore
        If e.Button = Windows.Forms.MouseButtons.Right And Me.DataGridView1.Rows.Count > 0 Then
            Dim riga As Integer
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim totale As Integer
                '****CHIDERE NEL CASO DEVI SCERGLIERE DUE CASELLE QUINDI SE LO USI PER INSERIRE
                '****LA RIGA CI DEVI SCEGLIERE L'ENTEREP.
                riga = 0
                ' Maps the rate text in cell 6 to a DataGridView2 row: Esente 0, 4 to 1, 10 to 2,
                ' 20 to 3. Rows added as exempt hold 0, which matches no case. They still land on
                ' row 0 because riga was set to 0 just above.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case "Esente"
                        riga = 0
                        totale = 0
                    Case "4"
                        riga = 1
                        totale = 4
                    Case "10"
                        riga = 2
                        totale = 10
                    Case "20"
                        riga = 3
                        totale = 20
                End Select
                ' Takes the row's amounts back out of the totals: cell 5 from column 0, cell 7
                ' from column 2 and cell 8 from column 3 of its rate row. In DataGridView3, cell 7
                ' comes out of column 0 and cell 8 out of column 1. Example: a row with cell 8 =
                ' 16.5 lowers DataGridView3 column 1 from 50 to 33.5.
                DataGridView2.Rows(riga).Cells(0).Value = DataGridView2.Rows(riga).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
                DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView2.Rows(riga).Cells(3).Value = DataGridView2.Rows(riga).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
                ' The row is removed only after the subtractions, because they read its cells
                ' through CurrentRow.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' Once the last row is gone, every total is written back as the text "0,00"
                ' instead of keeping the subtraction results, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For I = 0 To 3
                        DataGridView2.Rows(I).Cells(0).Value = "0,00"
                        DataGridView2.Rows(I).Cells(2).Value = "0,00"
                        DataGridView2.Rows(I).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
        End If
        ' Runs on every mouse-down that gets here, including left clicks and answers of No, so
        ' ARTIVA and the exempt fields always match the grid's current rows.
        controlloartiva()
        Exit Sub
Gestore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            'Data e Ora 
            System.IO.File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            'Correct Code not reached
        End If
        Return
    End Sub

    ''' <summary>
    ''' Recomputes ARTIVA and the exempt fields from the rows alone, without using the previous
    ''' value.
    ''' </summary>
    Private Sub controlloartiva()
        Dim I As Integer
        If DataGridView1.RowCount = 0 Then ARTIVA = 0 : ComboBox6.Enabled = True
        For I = 0 To DataGridView1.RowCount - 1
            ' Exempt rows hold 0 in cell 6. The first one found sets ARTIVA to 1, shows the exempt
            ' fields and stops. Otherwise the last row leaves ARTIVA at 0 and the fields hidden.
            ' With an empty grid the loop does not run; the line above sets ARTIVA to 0 and
            ' enables ComboBox6.
            If DataGridView1.Rows(I).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit Sub
            Else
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
    ''' Asks for confirmation before clearing the whole form.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Clears all rows, resets the four rate rows and both grand totals to "0,00", then clears
    ''' TextBox23 and the customer fields. The row input controls that cancellariga empties are not
    ''' touched.
    ''' </summary>
    Private Sub cancellafattura()
        Dim I As Integer
        'Classica pulizia della maschera 
        DataGridView1.Rows.Clear()
        For I = 0 To 3
            DataGridView2.Rows(I).Cells(0).Value = "0,00"
            DataGridView2.Rows(I).Cells(2).Value = "0,00"
            DataGridView2.Rows(I).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        'Resetto il tipo fattura
        TextBox23.Text = ""
        'resetto i dati del cliente
        cancelladaticliente()
    End Sub

    ''' <summary>
    ''' Empties the customer text boxes.
    ''' </summary>
    Private Sub cancelladaticliente()
        'Svuotamento delle textbox e combobox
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

#End Region

    ''' <summary>
    ''' Marking every key press as handled blocks typing, so ComboBox4 changes only through
    ''' selection.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled.
        If Button3.Enabled And Button5.Enabled Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new dialog is created on every click, and the ShowDialog result is not used here.
        Me.PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Loads the item whose CodInterno equals ComboBox5's text and copies columns 1 and 3 of the
    ''' first match into TextBox11 and TextBox12.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo gestore
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim Query As String
        Dim _matricola As String = ComboBox5.Text
        ' Doubling each single quote keeps the code a literal inside the quoted SQL string; for
        ' example, A'B becomes A''B.
        _matricola = _matricola.Replace("'", "''")
        Query = "SELECT * FROM Materiale WHERE CodInterno='" & _matricola & "'"
        objCommand = New OleDbCommand(Query, objConnection)
        objDataReader = objCommand.ExecuteReader()
        ' The result of Read is not checked. When no row matches, reading column 1 raises an error
        ' and control moves to the handler.
        objDataReader.Read()
        TextBox11.Text = objDataReader(1).ToString
        TextBox12.Text = objDataReader(3).ToString
        objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub
gestore:
        ' The handler closes the reader and the connection before reporting, so the next call
        ' starts with a closed connection.
        If objDataReader IsNot Nothing AndAlso Not objDataReader.IsClosed Then objDataReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            'Data e Ora 
            System.IO.File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            'Correct Code not reached
        End If
        Return
    End Sub

    ''' <summary>
    ''' On Yes, the DDT with number ComboBox7 and year ComboBox1 is deleted and riempicombofatture
    ''' is called. ComboBox7 and Button6 are disabled whatever the answer.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If MsgBox("Eliminare il DDT N°" & ComboBox7.Text & " dell'anno " & ComboBox1.Text & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            eliminafattura()
            riempicombofatture()
        End If
        ComboBox7.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Deletes a DDT in a fixed order: count the matches, read the ID of the first one, delete its
    ''' ContenutoDDT rows, then the DDT row, then any Table02 rows with CampoA1 equal to that ID. It
    ''' ends by writing a line to Operazioni.
    ''' </summary>
    Private Sub eliminafattura()
        On Error GoTo Gestore
        Dim cmdConnessione As New OleDbCommand
        Dim objcommand, objcommand2, objCommand3, objCommand4 As OleDbCommand
        Dim objdataadapter, objdataadapter2, objdataadapter3, objdataadapter4, objdataadapter5 As OleDbDataAdapter
        Dim Query As String
        Dim objDataReader, objDataReader2 As OleDbDataReader
        Dim numerospese As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmdConnessione.Connection = objConnection
        Dim totnumfac As Object
        Dim annocorrente As Integer
        Dim mesecorrente As Integer
        Dim giornocorrente As Integer
        Dim datacorrente As Date = DateTime.Now.Date
        annocorrente = datacorrente.Year
        mesecorrente = datacorrente.Month
        giornocorrente = datacorrente.Day
        Query = "SELECT count(*) FROM DDT WHERE Numero=? AND Anno=?"
        objcommand = New OleDbCommand(Query, objConnection)
        ' OleDb matches ? markers by position, so the number parameter must be added before the
        ' year. CInt raises an error on non-numeric combo text, which jumps to Gestore.
        objcommand.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        objcommand.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        objDataReader = objcommand.ExecuteReader()
        objDataReader.Read()
        totnumfac = objDataReader(0)
        objDataReader.Close()
        Dim numerofattura As Integer
        ' A count of zero skips all deletes and only shows a warning.
        If totnumfac > 0 Then

            'Devo identificare il numero della fattura
            Query = "SELECT ID FROM DDT WHERE Numero=? AND Anno=?"
            objcommand = New OleDbCommand(Query, objConnection)
            objcommand.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
            objcommand.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
            objDataReader = objcommand.ExecuteReader()
            objDataReader.Read()
            ' If several rows share the same number and year, only the first ID read is deleted,
            ' together with its contents and Table02 rows.
            numerofattura = objDataReader(0)
            objDataReader.Close()


            'Inizio eliminazione della riga dalla tabella contenuto delle fatture
            Query = "DELETE FROM ContenutoDDT WHERE Fattura=" & numerofattura & ""
            objcommand2 = New OleDbCommand(Query, objConnection)
            objdataadapter = objcommand2.ExecuteScalar
            'fine

            'Elimino la Fattura
            Query = "DELETE FROM DDT WHERE ID=" & numerofattura & ""
            objCommand3 = New OleDbCommand(Query, objConnection)
            objdataadapter2 = objCommand3.ExecuteScalar
            'fine

            'Controllo le spese accessorie
            Query = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1=" & numerofattura & ""
            objCommand4 = New OleDbCommand(Query, objConnection)
            objDataReader2 = objCommand4.ExecuteReader()
            objDataReader2.Read()
            numerospese = objDataReader2(0)
            objDataReader2.Close()
            If numerospese > 0 Then
                'Elimino le spese
                Query = "DELETE FROM Table02 WHERE CampoA1=" & numerofattura & ""
                Dim objCommand41 As OleDbCommand
                Dim objdataadapter41 As OleDbDataAdapter
                objCommand41 = New OleDbCommand(Query, objConnection)
                objdataadapter41 = objCommand41.ExecuteScalar
            End If

            ' The connection is closed and reopened before the log insert.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            Dim descrizione As String = Principale.TextBox6.Text
            descrizione = descrizione.Replace("'", "''")
            ' The log line holds today's date, hour and minute joined without padding (9:05 is
            ' written as "9:5"), and the number and year. The user text from Principale.TextBox6
            ' has its quotes doubled.
            Query = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Eliminata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text & "','" & descrizione & "');"
            Dim objCommand5 As OleDbCommand
            Dim objdataadapter5ok As OleDbDataAdapter
            objCommand5 = New OleDbCommand(Query, objConnection)
            objdataadapter5ok = objCommand5.ExecuteScalar
            If objConnection.State = ConnectionState.Open Then objConnection.Close()

            MsgBox("DDT eliminato")

        Else
            MsgBox("Nessun dato da eliminare", MsgBoxStyle.Exclamation)
        End If
        Exit Sub
Gestore:
        If Err.Number <> 0 Then
            ' Str puts a leading space before a positive error number, unlike ToString in the
            ' other handlers.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorso As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            'Data e Ora 
            System.IO.File.AppendAllText(percorso, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            'Correct Code not reached
        End If
        Return
    End Sub

End Class
