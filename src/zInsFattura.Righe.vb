' Handles the line items of an invoice form, where each line is one row of DataGridView1 with a
' fixed cell layout, numbered 0 to 9. inserisciriga builds a new last row from the entry controls
' and computes its amount cells. aggiornatotali then adds that last row's cells 5, 7 and 8 into
' one of the four VAT-rate rows of DataGridView2 and into the single row of DataGridView3;
' aggiornatotaliMOD does the same for the current row. A right-click deletion subtracts the same
' cells again, and a cell click loads a row back into the entry controls. Every rate lookup
' matches text against Principale.IVA1 to IVA4.
Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text becomes cell 2 of a new row, a cell click sets its SelectedItem back from cell 2,
    ''' and cell 2 is shown in the delete prompt.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    '##########################################################################################
    '## FUNZIONE AGGIORNAMENTO TOTALI 
    '##########################################################################################
    Private Sub aggiornatotali()
        ' The normal path also reaches Mess_Error by falling through; Err.Number is then zero, so
        ' nothing is reported.
        On Error GoTo Mess_Error
        'DEFINIZIONE DELLE VARIABILI
        Dim indice, aliq As Integer

        indice = 0
        ' CInt raises on cell 6 text that is not numeric, which sends control to Mess_Error before
        ' any total changes.
        aliq = CInt(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value)

        'DETERMINO LA PERCENTUALE DELL'IVA
        Select Case (ComboBox3.Text)
            ' Matches the rate text to rows 0 to 3 of DataGridView2; text that matches none of the
            ' four controls leaves indice at 0, so the line is counted in the first rate's row.
            Case Principale.IVA1.Text
                indice = 0
            Case Principale.IVA2.Text
                indice = 1
            Case Principale.IVA3.Text
                indice = 2
            Case Principale.IVA4.Text
                indice = 3
        End Select

        'AGGIORNO LA TABELLA GENERALE
        DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1 'imponibile
        ' Multiplying the Object cell by 1 turns it into a number, so the late-bound + adds it
        ' rather than joining text.
        DataGridView2.Rows(indice).Cells(2).Value = DataGridView2.Rows(indice).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1) 'totale accomagnamento
        DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1 'totale totale

        'AGGIORNO LA TABELLA IVA
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1) 'imponibile
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1) 'totale totale 

Mess_Error:
        ' On error, shows a message and appends one line to Error.log in the startup folder, with
        ' day/month/year and hour:minute, none of them zero-padded, plus Err.Number, Err.Erl and
        ' the description.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        'END mess_error
    End Sub

    '##########################################################################################
    '## FUNZIONE AGGIORNAMENTO TOTALI 
    '##########################################################################################
    Private Sub aggiornatotaliMOD()
        On Error GoTo Mess_Error
        'DEFINIZIONE DELLE VARIABILI
        Dim indice, aliq As Integer
        ' Same steps as aggiornatotali, but it reads DataGridView1's current row instead of the
        ' last one.
        indice = 0

        'DETERMINO LA PERCENTUALE DELL'IVA
        Select Case (ComboBox3.Text)
            Case Principale.IVA1.Text
                indice = 0
                ' Here aliq comes from the matched IVA control's text, so CInt raises when that
                ' text is not a whole number.
                aliq = CInt(Principale.IVA1.Text)
            Case Principale.IVA2.Text
                indice = 1
                aliq = CInt(Principale.IVA2.Text)
            Case Principale.IVA3.Text
                indice = 2
                aliq = CInt(Principale.IVA3.Text)
            Case Principale.IVA4.Text
                indice = 3
                aliq = CInt(Principale.IVA4.Text)
        End Select

        'AGGIORNO LA TABELLA GENERALE
        DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1 'imponibile
        DataGridView2.Rows(indice).Cells(2).Value = DataGridView2.Rows(indice).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1) 'totale accompagnamento
        DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1 'totale

        'AGGIORNO LA TABELLA IVA
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1) 'imponibile
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1) 'totale IVa

Mess_Error:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        'END mess_error
    End Sub

    '##########################################################################################
    '## FUNZIONE INSERISCI RIGA
    '##########################################################################################
    Private Sub inserisciriga()
        On Error GoTo Mess_Error
        'AGGIUNGO LA RIGA AL DATAGIRDVIEW
        ' The row is added before any cell is filled, so an error in a later step takes it out
        ' again at Mess_Error.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim seq As Object
        Dim sequenza, codice, descr, um, prezzo, netto, totale, iva As String
        Dim quantita As Double
        Dim c As Double
        Dim n1, n2, prezzoa, ivadue As Double
        Dim copiaprima As Double
        Dim indice_1, indice_2, indice_3 As Integer
        Dim imponibile, totale_1 As Double
        Dim iva_1, tot As Object
        Dim iva1, iva2 As Double

        'INSERISCO A DOPPIO .00
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            ' seq is the suffix for the shown price: text with exactly one comma keeps its own
            ' decimals, otherwise ",00" is appended, so with a comma-decimal culture "12" shows as
            ' "12,00" and "12,5" as "12,5".
            seq = ""
        Else : seq = ",00" '10.00
        End If

        'SETTO LA CELLA ALFANUMERICA
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text 'SEQ COD
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text 'COD_ART
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text 'DESCR
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text 'UM


        Dim prezzotxt As Double
        ' TryParse leaves prezzotxt at 0 on unparsable text, so a bad price gives "0,00" instead
        ' of an error.
        Double.TryParse(TextBox12.Text, prezzotxt)
        ' Cell 4 keeps two decimals and feeds the line amount; cell 9 keeps three and feeds the
        ' VAT-inclusive total, e.g. "2,125" gives "2,13" here and "2,125" below.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(prezzotxt, 2, MidpointRounding.AwayFromZero).ToString() & seq 'PREZZO AL PEZZO
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(prezzotxt, 3, MidpointRounding.AwayFromZero).ToString() & seq 'PREZZO AL PEZZO senza IVA - Serve per Calcolare Ingrosso

        ' A rate of "0" or non-numeric text stores 0, sets ARTIVA to 1 and disables ComboBox6; any
        ' other rate is stored as the combo's text.
        If ComboBox3.Text = "0" Or Not IsNumeric(ComboBox3.Text) Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0 'IVA
            ARTIVA = 1
            ComboBox6.Enabled = False

        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text 'IVA
        End If

        '========================================================================================================================
        'SETTO LA CELLA NUMERICA
        '========================================================================================================================
        If UBound(Split(TextBox14.Text, ",")) = 1 Then 'NUMERO DI RIGHE
            seq = ""
        Else
            seq = ",00" '10.00
        End If
        ' CDbl raises on empty or non-numeric text. The row is already added; Mess_Error takes
        ' it out again.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * CDbl(TextBox14.Text) & seq 'NUMERO DI RIGHE 
        ' Cell 1, filled from TextBox10, is used as the quantity; late binding converts both texts
        ' to numbers, and non-numeric text raises, so the new row is removed.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value 'PRODOTTO : QT X PREZZO
        c = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'SOTTOTOTALE

        ' Any nonzero discount, including one below 1 such as "0,75", takes this branch; the Else
        ' branch handles a zero discount.
        If CDbl(TextBox14.Text) <> 0 Then 'SE AL NETTO DI IVA C'e' la frazione
            ' Reads back the row's own cells: the three-decimal price, the TextBox14 amount, the
            ' quantity and the rate.
            prezzoa = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value 'prezzo senza iva
            imponibile = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value 'imponibile
            quantita = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value 'quantita
            indice_1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value 'IVA aliquota
            iva1 = Math.Round((prezzoa * quantita) - imponibile, 2, MidpointRounding.AwayFromZero)
            totale_1 = Math.Round(iva1 * indice_1 / 100, 2, MidpointRounding.AwayFromZero)
            ' Equals (price × quantity − amount) × (1 + rate/100), rounded once: price 10,
            ' quantity 2, amount 4, rate 22 gives (10 + 8 × 0,22) × 2 − 4 = 19,52, which is 16 ×
            ' 1,22.
            tot = Math.Round(((prezzoa + ((prezzoa - imponibile / quantita) * indice_1 / 100)) * quantita) - imponibile, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = tot 'totale totale - Iva Compresa

        Else 'SE AL NETTO IVA E' RIPORTATO IL .00

            ' The price is parsed again and rounded to three decimals, matching cell 9.
            Double.TryParse(TextBox12.Text, prezzotxt)
            prezzotxt = Math.Round(prezzotxt, 3, MidpointRounding.AwayFromZero)
            ' Adds the VAT on cell 9 to the unit price, rounds to cents, then multiplies by
            ' quantity and rounds again: price 10 at 22% with quantity 3 gives 12,20 × 3 = 36,60.
            ' Cell 7 is zero here, so subtracting it changes nothing.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(prezzotxt + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

Mess_Error:
        If Err.Number Then
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        'END mess_error
    End Sub

    '##########################################################################################
    '## FUNZIONE CANCELLA RIGA
    '##########################################################################################
    Private Sub cancellariga()
        ' Clears the entry controls that inserisciriga reads, except ComboBox5, so the description
        ' stays.
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    '##########################################################################################
    '## FUNZIONE CLICK DATAGRID PER AGGIORNARE TOTALI
    '##########################################################################################
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Loads the grid's current row, not e.RowIndex, into the entry controls, so the controls
        ' hold the values inserisciriga stored.
        If DataGridView1.RowCount <> 0 Then
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString()
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString()
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString()
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString()
            'PREZZO VIENE CONSIDERATO AL PEZZO SENZA IVA
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString()
            ' A row whose rate was stored as 0 shows "0" here rather than the combo's earlier
            ' text.
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString()
            ' Cell 7 comes back with the ",00" suffix that inserisciriga may have added.
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString()

            ' Button10 stays visible until a right-click in the grid hides it.
            Button10.Visible = True
        End If
    End Sub

    '##########################################################################################
    '## FUNZIONE ELIMINA RIGA CLICK DESTRO
    '##########################################################################################
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo Mess_Error

        ' And evaluates both operands; the prompt appears only for the right button when rows
        ' exist.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then

            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                'DEFINIAMO LE VARIABILI
                Dim offset, riga As Integer
                Dim iva As String
                offset = 0 'la settiamo a zero
                ' The rate is read from the row's own cell 6, not from ComboBox3 as aggiornatotali
                ' does, so the row leaves the same DataGridView2 row it joined only if the combo
                ' text matched cell 6 when it was added.
                iva = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString()

                'TROVO L'INDICE DELL' IVA DA TOGLIERE DAL DATAGRIDVIEW 2 
                Select Case (iva)
                    Case Principale.IVA1.Text
                        offset = 0
                        riga = CInt(Principale.IVA1.Text)
                    Case Principale.IVA2.Text
                        offset = 1
                        riga = CInt(Principale.IVA2.Text)
                    Case Principale.IVA3.Text
                        offset = 2
                        riga = CInt(Principale.IVA3.Text)
                    Case Principale.IVA4.Text
                        offset = 3
                        riga = CInt(Principale.IVA4.Text)
                End Select

                'RIPRISTINO I VALORI AI PREZZI ANTECEDENTI
                DataGridView2.Rows(offset).Cells(0).Value = Math.Round(DataGridView2.Rows(offset).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(offset).Cells(2).Value = Math.Round(DataGridView2.Rows(offset).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(offset).Cells(3).Value = Math.Round(DataGridView2.Rows(offset).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                'ELIMINO LA RIGA
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                'PULISCO I VALORI DEL DATAGRIDVIEW GENERALE
                If DataGridView1.Rows.Count = 0 Then
                    ' With no rows left, all four rate rows and DataGridView3 are reset to the
                    ' text "0,00", which drops any rounding residue, and Button6 is disabled.
                    For x As Integer = 0 To 3
                        DataGridView2.Rows(x).Cells(0).Value = "0,00"
                        DataGridView2.Rows(x).Cells(2).Value = "0,00"
                        DataGridView2.Rows(x).Cells(3).Value = "0,00"
                    Next

                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"

                    Button6.Enabled = False
                End If
            End If
            ' Button10 is hidden on any right-click over a non-empty grid, whether or not the
            ' deletion was confirmed.
            Button10.Visible = False
        End If

        'CONTROLLO DELL'IVA ART1234
        controlloartiva()

        'CONTROLLO SULLA PRESENZA DI ARTICOLI
        If DataGridView1.Rows.Count > 0 Then
            ' This call and controlloartiva run on every mouse press over the grid, with any
            ' button; sistemadecimaliMOD only while rows remain.
            sistemadecimaliMOD()
        End If


Mess_Error:
        ' Same error report as in the other methods; no rows are restored here.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
        'END mess_error

    End Sub

End Class
