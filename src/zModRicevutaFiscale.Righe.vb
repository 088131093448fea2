' Handles the line items and totals of the receipt editing form. The entry controls fill a new
' DataGridView1 row, and a cell click copies a row back into them. DataGridView2 keeps running
' totals in four rows, one per rate matched against FIVA1 to FIVA4, and DataGridView3 row 0 keeps
' the totals over all rates. Adding a row and deleting one with a right-click change these totals
' by the same columns in opposite directions. The shared ARTIVA flag and the visibility of
' ComboBox6 follow whether any row has rate "0". Article data come from the Materiale table over
' the form's objConnection, and several handlers log their errors to Error.log.
Imports MySql.Data.MySqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.IO
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds columns 5, 7 and 8 of the last DataGridView1 row into the DataGridView2 row for the
    ''' rate in ComboBox3. It reads only the last row, so it totals whichever row was appended most
    ''' recently. The right-click handler subtracts the same three columns when a row is removed.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo bye

        ' Row starts at 0, so a ComboBox3 value that matches none of FIVA1 to FIVA4 adds to the
        ' first rate row.
        Dim row As Integer = 0
        Dim flag1 As Integer

        Select Case ComboBox3.Text
            Case FIVA1
                row = 0
                flag1 = FIVA1
            Case FIVA2
                row = 1
                flag1 = FIVA2
            Case FIVA3
                row = 2
                flag1 = FIVA3
            Case FIVA4
                row = 3
                flag1 = FIVA4
        End Select

        ' Multiplying by 1 makes the late-bound Object cell values convert to a number before the
        ' result is stored.
        DataGridView2.Rows(row).Cells(0).Value = (DataGridView2.Rows(row).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1  'Valore tot
        DataGridView2.Rows(row).Cells(2).Value = DataGridView2.Rows(row).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1) 'Imponibile scontato
        DataGridView2.Rows(row).Cells(3).Value = (DataGridView2.Rows(row).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1  'Iva totale

        ' DataGridView3 row 0 holds the totals over all rates. Cell 0 accumulates column 7 and
        ' cell 1 accumulates column 8, the same amounts added to the rate row above.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

' Any runtime error above jumps here. The message is shown and a line with the date, time, error
' number and description is appended to Error.log in the startup folder. Cells already changed
' keep their new values.
bye:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Appends one DataGridView1 row from the entry controls and computes its total in column 5 and
    ''' its amount with rate in column 8. The price is kept with two decimals in column 4 and with
    ''' three in column 9. Column 9 is the value a cell click reloads into TextBox12.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo bye

        DataGridView1.Rows.Add(1)
        Dim zeri As Object
        ' Split gives an upper bound of 1 only when the text has exactly one comma, such as
        ' "12,5", and then no suffix is added. Other text, such as "12", gets ",00" appended, so
        ' the cell shows "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            zeri = ""
        Else
            zeri = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text 'COLONNA 0 - qt
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text 'COLONNA 1 - cod
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text 'COLONNA 2 - descrizione
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text 'COLONNA 3 - cod interno

        Dim price As Double
        ' TryParse follows the current culture and leaves price at 0 when the text is not a
        ' number, so a bad price gives a zero row instead of an error.
        Double.TryParse(TextBox12.Text, price)

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(price, 2, MidpointRounding.AwayFromZero).ToString & zeri 'COLONNA 4 - Prezzo netto 
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(price, 3, MidpointRounding.AwayFromZero).ToString & zeri 'COLONNA 9 - Prezzo netto nell'origine del file...
        ' A zero rate stores the number 0, sets ARTIVA to 1 and disables ComboBox6, the same state
        ' controlloartiva sets when it finds a "0" row.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0 'COLONNA 6 - iva
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text 'COLONNA 6 - iva
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            zeri = ""
        Else
            zeri = ",00"
        End If

        ' The "1 *" converts TextBox14 to a number before the suffix is concatenated. A
        ' non-numeric discount raises an error here and jumps to bye, leaving the half-filled row
        ' in the grid.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & zeri 'COLONNA 7 - sconto 

        ' Column 5 is column 1 times column 4, so column 1 acts as the multiplier in every amount
        ' computed for the row. For example, 2 times "10,00" gives 20.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value 'COLONNA 5 - totale
        Dim imponibile As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'COLONNA 7 - imponibile
        Dim pzz As Double
        Dim sc As Double
        Dim qt As Double
        Dim aliquota As Integer
        Dim valoreunitarioivazero As Double
        Dim valoreunitarioconsconto As Object
        Dim ivaunita As Double

        ' Any non-zero discount, including one below 1 (for example "0,50"), takes this branch. A
        ' non-numeric discount raises an error and jumps to bye.
        If CDbl(TextBox14.Text) <> 0 Then 'COLONNA 7 - sconto IN convertita in EURO

            ' This branch starts from the three-decimal price in column 9, treats column 7 as an
            ' amount taken off the line total, and reads the rate as an integer.
            pzz = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            sc = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            qt = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            aliquota = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

            valoreunitarioivazero = Math.Round(pzz * qt - sc, 2, MidpointRounding.AwayFromZero)
            ivaunita = Math.Round((valoreunitarioivazero * aliquota) / 100, 2, MidpointRounding.AwayFromZero) 'COLONNA 8 - iva totale

            ' The formula equals (price × qty − discount) × (1 + rate / 100), rounded once. For
            ' price 10, qty 2, discount 2 and rate 22: 10 − 2 / 2 = 9, then 9 × 22 / 100 = 1.98,
            ' and (10 + 1.98) × 2 − 2 = 21.96, the same as 18 × 1.22.
            valoreunitarioconsconto = Math.Round((pzz + (pzz - (sc / qt)) * aliquota / 100) * qt - sc, 2, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = valoreunitarioconsconto

        Else 'COLONNA 7 - sconto IN %

            ' With no discount the price is parsed again from TextBox12 and rounded to three
            ' decimals, matching what column 9 holds.
            Double.TryParse(TextBox12.Text, price)
            price = Math.Round(price, 3, MidpointRounding.AwayFromZero)
            ' Here the unit amount with rate is rounded to two decimals before it is multiplied by
            ' column 1. For 10 at rate 22 and qty 2: round(10 + 2.2 − 0, 2) = 12.2, and 12.2 × 2 =
            ' 24.40. Because of this, the result can differ by cents from the single rounding in
            ' the other branch.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round((price + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If

bye:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Clears the row entry fields after use. ComboBox5 keeps its text.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the current row back into the entry controls and shows Button2. TextBox12 gets the
    ''' three-decimal price from column 9 instead of the displayed column 4.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount <> 0 Then
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString()
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString()
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString()
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString()
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString() 'Modifichiamo il prezzo unitario visibile modifica ricevuta
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString()
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString()
            Button2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' On a confirmed right-click, subtracts the current row's columns 5, 7 and 8 from its rate row
    ''' and from DataGridView3, reversing what aggiornatotali added, and then removes the row.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo bye

        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                Dim row As Integer = 0
                Dim flag1 As Integer
                Dim xx As Integer

                ' If column 6 matches none of FIVA1 to FIVA4, row stays 0 and the first rate row
                ' is adjusted.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString()
                    Case FIVA1
                        row = 0
                        flag1 = FIVA1
                    Case FIVA2
                        row = 1
                        flag1 = FIVA2
                    Case FIVA3
                        row = 2
                        flag1 = FIVA3
                    Case FIVA4
                        row = 3
                        flag1 = FIVA4
                End Select

                ' Rounding each difference to two decimals keeps binary floating-point remainders
                ' out of the displayed totals after rows are added and removed.
                DataGridView2.Rows(row).Cells(0).Value = Math.Round(DataGridView2.Rows(row).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero) 'Valore tot
                DataGridView2.Rows(row).Cells(2).Value = Math.Round(DataGridView2.Rows(row).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) 'Imponibile scontato
                DataGridView2.Rows(row).Cells(3).Value = Math.Round(DataGridView2.Rows(row).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero) 'Iva totale

                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' When the last row goes, totals are reset to the text "0,00" and Button6, which
                ' calls emettifattura, is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For xx = 0 To 3
                        DataGridView2.Rows(xx).Cells(0).Value = "0,00" 'Totale pagamento
                        DataGridView2.Rows(xx).Cells(2).Value = "0,00" 'Imponibile
                        DataGridView2.Rows(xx).Cells(3).Value = "0,00" 'Iva
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00" 'Totale pagamento
                    DataGridView3.Rows(0).Cells(1).Value = "0,00" 'Iva
                    Button6.Enabled = False
                End If

            End If
            ' Button2, shown by a cell click, is hidden after any right-click, whether or not the
            ' row was deleted.
            Button2.Visible = False
        End If

        ' These calls sit outside the right-button test, so every mouse press on the grid
        ' re-checks the zero-rate state. sistemadecimaliMOD runs only while rows remain.
        Call controlloartiva()

        If DataGridView1.Rows.Count > 0 Then
            Call sistemadecimaliMOD()
        End If

bye:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The first row with rate "0" sets ARTIVA to 1, shows ComboBox6 disabled with TextBox13,
    ''' Label17 and Label18, and stops. If no row has rate "0", the last pass leaves ARTIVA at 0 and
    ''' those controls hidden. With rows rated 22 then 0, the first pass hides them and the second
    ''' shows them. An empty grid makes no pass and keeps the previous state.
    ''' </summary>
    Private Sub controlloartiva()
        Dim counter As Integer
        For counter = 0 To DataGridView1.RowCount - 1
            ' The comparison is late-bound, so both the number 0 stored by inserisciriga and the
            ' text "0" match.
            If DataGridView1.Rows(counter).Cells(6).Value = "0" Then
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
    ''' The whole receipt is cleared only after a Yes answer.
    ''' </summary>
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della Ricevuta Fiscale?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Call cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Empties DataGridView1, resets the four rate rows and the overall totals to "0,00", clears
    ''' the customer fields and hides Button2. Button6 and ARTIVA keep their current values.
    ''' </summary>
    Private Sub cancellafattura()
        Dim counter As Integer

        DataGridView1.Rows.Clear()

        For counter = 0 To 3
            DataGridView2.Rows(counter).Cells(0).Value = "0,00" 'Totale pagamento
            DataGridView2.Rows(counter).Cells(2).Value = "0,00" 'Imponibile
            DataGridView2.Rows(counter).Cells(3).Value = "0,00" 'Iva
        Next

        DataGridView3.Rows(0).Cells(0).Value = "0,00" 'Totale pagamento
        DataGridView3.Rows(0).Cells(1).Value = "0,00" 'Iva

        Call cancelladaticliente()

        Button2.Visible = False
    End Sub

    ''' <summary>
    ''' Blanks the customer and payment text boxes. The row entry controls are not touched.
    ''' </summary>
    Private Sub cancelladaticliente()
        TextBox20.Text = "" 'CodiceFiscale
        TextBox19.Text = "" 'Annotazioni
        TextBox21.Text = "" 'Pagamento

        TextBox3.Text = "" 'ragione sociale
        TextBox4.Text = "" 'Indirizzo
        TextBox5.Text = "" 'Cap
        TextBox7.Text = "" 'Citta
        TextBox18.Text = "" 'Parita iva
        TextBox8.Text = "" 'Telefono
        TextBox9.Text = "" 'Mail

        TextBox22.Text = "" 'Città
        TextBox23.Text = "" 'Codice fiscale
    End Sub

    ''' <summary>
    ''' Marking every key as handled blocks typing, so ComboBox4 changes only by picking from its
    ''' list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Picking a value enables Button6 only when Button3 and Button5 are both enabled, and disables
    ''' it otherwise.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        If Button3.Enabled And Button5.Enabled Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each click stores a new PrintDialog in PrintDialog1, so the dialog opens with default
    ''' settings instead of the previous choices.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        'FINESTRA PER LA STAMPA...
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Looks up the Materiale row whose CodInterno equals the ComboBox5 text and copies its second
    ''' and fourth columns into TextBox11 and TextBox12. The text is passed as a parameter, not
    ''' placed in the SQL string.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo bye

        ' objConnection belongs to the form, so it is opened here only when closed and closed
        ' again after the read.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim strCercaNegozio As String
        Dim mySelectCommand As MySql.Data.MySqlClient.MySqlCommand
        Dim myReader As MySql.Data.MySqlClient.MySqlDataReader
        Dim NCampo As String

        NCampo = ComboBox5.Text
        strCercaNegozio = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"

        mySelectCommand = New MySql.Data.MySqlClient.MySqlCommand(strCercaNegozio, objConnection)
        mySelectCommand.Parameters.AddWithValue("@CodInterno", NCampo)

        myReader = mySelectCommand.ExecuteReader()

        ' Only the first matching row is read. When none matches, Read returns False, indexing the
        ' reader raises an error, and the handler below closes the reader and the connection
        ' before logging.
        myReader.Read()

        ' Positions 1 and 3 depend on the column order of Materiale, because the query selects
        ' every column.
        TextBox11.Text = myReader(1).ToString()
        TextBox12.Text = myReader(3).ToString()

        myReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

bye:
        If Err.Number <> 0 Then
            If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The confirmation is shown unconditionally once emettifattura returns.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Call emettifattura()

        MsgBox("Ricevuta Fiscale modificata")
    End Sub
End Class
