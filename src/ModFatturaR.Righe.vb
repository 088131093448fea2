' Keeps an invoice's line grid (DataGridView1) and its two totals grids in step. inserisciriga
' appends a line built from the input controls and works out its per-line tax in cell 8.
' aggiornatotali reads the last row and adds its cells 5, 7 and 8 into the DataGridView2 row for
' that rate and into DataGridView3, so it only covers a new line if it is called after the row is
' added. A right-click subtracts the same cells and removes the line; cancellafattura zeroes
' everything; after both, controlloartiva sets ARTIVA and the ComboBox6 group from whether any
' line has rate "0". Picking a code in ComboBox5 loads its description and price from the
' Materiale table over objConnection, and clicking a row copies it back into the input controls.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Microsoft.Office.Interop


Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Totals are cumulative: each call adds the last row once more, so running it twice for the
    ''' same row counts that row twice. If ComboBox3 matches none of FIVA1 to FIVA4, tipoaliquota
    ''' stays 0 and row 0 gets the amounts. Example: last row cell 5 = 10, cell 7 = 2, cell 8 = 1,76
    ''' with a rate matching FIVA2 raises row 1 cells 0, 2 and 3 by 10, 2 and 1,76.
    ''' </summary>
    Private Sub aggiornatotali()
        ' Normal flow also falls through into ErroreH, where Err.Number is 0, so the handler only
        ' reports when an error really happened.
        On Error GoTo ErroreH

        Dim tipoaliquota As Integer
        Dim aliquota As Integer
        Select Case ComboBox3.Text
            Case FIVA1
                tipoaliquota = 0
                aliquota = FIVA1
            Case FIVA2
                tipoaliquota = 1
                aliquota = FIVA2
            Case FIVA3
                tipoaliquota = 2
                aliquota = FIVA3
            Case FIVA4
                tipoaliquota = 3
                aliquota = FIVA4
        End Select
        DataGridView2.Rows(tipoaliquota).Cells(0).Value = (DataGridView2.Rows(tipoaliquota).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1 'imponibile
        ' Multiplying the row value by 1 turns it into a number, so the late-bound + adds instead
        ' of joining two strings.
        DataGridView2.Rows(tipoaliquota).Cells(2).Value = DataGridView2.Rows(tipoaliquota).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1) 'totale iva
        DataGridView2.Rows(tipoaliquota).Cells(3).Value = (DataGridView2.Rows(tipoaliquota).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' Column 0 takes the line's cell 7 and column 1 its cell 8, summed over every line
        ' regardless of rate.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1) 'totale fattura'imponibilescorporato
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1) 'totale conto'ivascorporata

ErroreH:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String
            filelog = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine))
        Else
        End If
    End Sub

    ''' <summary>
    ''' righe keeps the count from before the Add so the error handler can remove the half-filled
    ''' row.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo ErroreH

        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)


        Dim sc
        ' Exactly one comma means the text already has a decimal part. Otherwise ",00" is appended
        ' to the rounded value: "12" gives UBound 0 and shows "12,00"; "12,5" gives UBound 1 and
        ' stays "12,5".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            sc = ""
        Else
            sc = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text 'in base a mW_materiale 
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text 'moltiplicatore
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text 'id materiale
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text 'descrizione materiale hidden
        Dim prezzoivata As Double
        ' TryParse uses the current culture and leaves 0 when the text does not parse.
        Double.TryParse(TextBox12.Text, prezzoivata)
        ' Cell 4 gets the price at 2 decimals and cell 9 at 3. For "12,3456", cell 4 is "12,35"
        ' and cell 9 is "12,346". Cell 9 is the one the tax formulas and the row-click reload use.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(prezzoivata, 2, MidpointRounding.AwayFromZero).ToString & sc 'prezzo per unita di materiale' IVATO
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(prezzoivata, 3, MidpointRounding.AwayFromZero).ToString & sc 'hidden per controllo decimali' IVATO

        'iva
        If ComboBox3.Text = "0" Then
            ' A zero-rate line stores the Integer 0 in cell 6, sets ARTIVA to 1 and locks
            ' ComboBox6. Any other rate keeps ComboBox3's text.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False

        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        ' Same comma test as above, applied to the discount text in TextBox14.
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            sc = ""
        Else
            sc = ",00"
        End If
        ' 1 * text forces a numeric conversion; empty or non-numeric text raises an error, and the
        ' handler removes the new row. "2" becomes "2,00".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & sc 'scontovarioibile' NUMERO SPECIALE
        'attenzione a cambiare indici se modifichi la posizione colonne
        'imponibile
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value) 'scontata ivata
        Dim imponibilescorporato As Double = CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)

        ' Any non-zero discount, including one below 1 such as 0,50, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim prezzounitario, moltiplicatore, sconto, plivato, imponibilescorp, ivascorporata As Double
            Dim iva As Integer
            ' The 3-decimal price, discount, multiplier and rate come back out of the cells as
            ' strings and convert on assignment to Double or Integer.
            prezzounitario = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value 'iva 3 decimali
            imponibilescorp = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'imponibile su cui calcolare lo sconto 3dec
            moltiplicatore = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            iva = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            sconto = Math.Round(((prezzounitario * moltiplicatore) - imponibilescorp), 2, MidpointRounding.AwayFromZero)
            ivascorporata = Math.Round((sconto * iva / 100), 2, MidpointRounding.AwayFromZero)
            ' Tax = ((p + (p − d/m) × iva/100) × m) − d, rounded to 2. Example: p = 10, m = 2, d =
            ' 4, iva = 22 gives d/m = 2, 8 × 0,22 = 1,76, (11,76 × 2) − 4 = 19,52, stored in cell
            ' 8.
            plivato = Math.Round(((prezzounitario + ((prezzounitario - (imponibilescorp / moltiplicatore)) * iva / 100)) * moltiplicatore) - imponibilescorp, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = plivato 'IVA PER OGNI RIGHA della fattura
        Else
            Double.TryParse(TextBox12.Text, prezzoivata)
            prezzoivata = Math.Round(prezzoivata, 3, MidpointRounding.AwayFromZero) 'hidden per controllo decimali' IVATO
            ' Without a discount, cell 7 is "0,00" and the unit figure p + p × iva/100 is rounded
            ' before multiplying. Example: p = 10, iva = 22, m = 3 gives 12,20 × 3 = 36,60. The
            ' re-read prezzoivata equals the value in cell 9.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(prezzoivata + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

ErroreH:
        If Err.Number Then
            ' The row is removed only if the Add above actually ran, so a failure before it leaves
            ' the grid untouched.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String
            filelog = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine))
        Else
        End If
    End Sub

    ''' <summary>
    ''' Clears the line input controls. ComboBox5 keeps its value.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = "" 'iva' don ivato
        TextBox14.Text = "" 'sconto
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Reloads the input controls from the current row. TextBox12 gets the 3-decimal price from
    ''' cell 9, not the 2-decimal one shown in cell 4. Button2 is shown for the selected line.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If Me.DataGridView1.RowCount <> 0 Then
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
            Button2.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo ErroreH

        ' Only a right button press on a non-empty grid asks for deletion. The prompt and the
        ' removal act on CurrentRow, not on the row under the pointer.
        If e.Button = Windows.Forms.MouseButtons.Right = True And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'punto
                Dim tipoaliquota As Integer
                Dim aliquota As Integer
                ' The totals row comes from the line's own stored rate in cell 6, with the same
                ' mapping aggiornatotali uses for ComboBox3.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case FIVA1
                        tipoaliquota = 0
                        aliquota = FIVA1
                    Case FIVA2
                        tipoaliquota = 1
                        aliquota = FIVA2
                    Case FIVA3
                        tipoaliquota = 2
                        aliquota = FIVA3
                    Case FIVA4
                        tipoaliquota = 3
                        aliquota = FIVA4
                End Select
                'punto

                DataGridView2.Rows(tipoaliquota).Cells(0).Value = Math.Round(DataGridView2.Rows(tipoaliquota).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                ' Each subtraction undoes what aggiornatotali added for this line and rounds the
                ' result to 2 decimals.
                DataGridView2.Rows(tipoaliquota).Cells(2).Value = Math.Round(DataGridView2.Rows(tipoaliquota).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(tipoaliquota).Cells(3).Value = Math.Round(DataGridView2.Rows(tipoaliquota).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                'totale fattura scorporata
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                'totale conto
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                ' Removal comes after the subtractions because they read the values from this row.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' Once the last line is gone, all four rate rows and both grand totals reset to
                ' the text "0,00", and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For RowCount As Integer = 0 To 3
                        DataGridView2.Rows(RowCount).Cells(0).Value = "0,00"
                        DataGridView2.Rows(RowCount).Cells(2).Value = "0,00"
                        DataGridView2.Rows(RowCount).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Button2 is hidden on every right-click, even when the user answers No.
            Button2.Visible = False
        End If

        ' These run on every mouse press, left clicks included. sistemadecimaliMOD is called only
        ' while lines remain.
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If


ErroreH:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String
            filelog = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine))
        Else
        End If
    End Sub

    Private Sub controlloartiva()
        ' Stops at the first zero-rate line, so ARTIVA is 0 only when no line has rate "0". With
        ' no rows the state is set as for a grid without zero-rate lines.
        If DataGridView1.RowCount = 0 Then
            ARTIVA = 0
            ComboBox6.Enabled = True
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        For RowCount As Integer = 0 To DataGridView1.RowCount - 1 Step 1
            ' Zero-rate lines hold the Integer 0 in cell 6. With one numeric operand, the
            ' late-bound = compares as numbers, so it still matches "0".
            If DataGridView1.Rows(RowCount).Cells(6).Value = "0" Then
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

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Rows are cleared first so that controlloartiva sees an empty grid and resets the ComboBox6
    ''' group. The input controls are not cleared here.
    ''' </summary>
    Private Sub cancellafattura()
        DataGridView1.Rows.Clear()
        controlloartiva()
        For RowCount As Integer = 0 To 3
            DataGridView2.Rows(RowCount).Cells(0).Value = "0,00"
            DataGridView2.Rows(RowCount).Cells(2).Value = "0,00"
            DataGridView2.Rows(RowCount).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button2.Visible = False
    End Sub

    ''' <summary>
    ''' Empties the customer detail fields only. The line grid and totals are handled by the caller.
    ''' </summary>
    Private Sub cancelladaticliente()
        TextBox20.Text = ""
        TextBox19.Text = ""
        TextBox21.Text = "" 'pec
        TextBox3.Text = "" 'codice fiscale
        TextBox4.Text = "" 'partiva
        TextBox5.Text = "" 'codice destinatario
        TextBox7.Text = "" 'citta
        TextBox18.Text = "" 'cap
        TextBox8.Text = "" 'indirizzo
        TextBox9.Text = "" 'prov
        TextBox22.Text = "" 'nazione
        TextBox23.Text = "" 'telefono
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Discards every typed character, so ComboBox4 can change only by picking an item from its
        ' list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled at the moment the
        ' selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new PrintDialog instance replaces PrintDialog1 on each click before it is shown.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErroreH

        ' The shared connection is opened only if it is closed, and it is closed again at the end,
        ' so each lookup leaves it closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        '------------- di nuovo il riferimento anche qui all'oggetto
        Dim mycommand As OleDbCommand
        Dim dr As OleDbDataReader
        Dim sql As String
        Dim fcliente As String
        fcliente = ComboBox5.Text
        sql = "SELECT * FROM Materiale WHERE CodEsterno=?"
        mycommand = New OleDbCommand(sql, objConnection)
        ' OleDb binds ? placeholders by position, so only the order of parameters matters, not the
        ' "@CodEsterno" name.
        mycommand.Parameters.AddWithValue("@CodEsterno", fcliente)
        dr = mycommand.ExecuteReader()
        ' If no row matches, Read returns False and dr(1) raises an error; the handler then closes
        ' the reader and the connection.
        dr.Read()
        'ATTENZIONE IL VALORE DELLe CELLe LEGGE TUTTO MAXIMO I TRE DECIMALI
        TextBox11.Text = dr(1).ToString  'descrizione estesa
        TextBox12.Text = dr(4).ToString  'prezzo del codice

        dr.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close() 'close the connection
        End If

ErroreH:
        If Err.Number Then
            ' Closing the reader and the connection here keeps a failed lookup from leaving
            ' objConnection open for the next selection.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filelog As String
            filelog = Application.StartupPath & "\Error.log"
            File.AppendAllText(filelog, (Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine))
        Else
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The confirmation appears after emettifattura returns.
        emettifattura()
        MsgBox("Fattura modificata")
    End Sub
End Class
