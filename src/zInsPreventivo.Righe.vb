' Manages the item rows of a quote form across three grids. inserisciriga turns the entry boxes
' into a new last row of DataGridView1 and computes its cells 4 to 9. aggiornatotali and
' aggiornatotaliMOD add a row's cells 5, 7 and 8 into one of four rate rows of DataGridView2 and
' into the single row of DataGridView3, and the right-click handler subtracts the same cells
' before removing the row, so DataGridView2 needs at least four rows. Clicking a row copies its
' cells back into the entry boxes, and controlloartiva sets the ARTIVA field and several controls'
' visibility from whether any row has rate "0". The methods that trap errors with On Error show a
' message and append a line to Error.log in the startup folder.
Imports System.Windows.Forms.UserControl
Imports System.Windows.Forms.Control


Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the last row of DataGridView1 into the running totals, so it belongs after
    ''' inserisciriga has filled that row; calling it twice for the same row counts that row twice.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo err
        Dim aliquota As Integer
        Dim RIGA As Integer = 0

        ' Cell 6 is converted to Integer here; a value that does not convert jumps to the handler
        ' before any total changes.
        aliquota = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

        ' ComboBox3 text is compared in order with the four rate boxes of Principale; the first
        ' equal one picks the DataGridView2 row, and no match leaves row 0.
        Select Case ComboBox3.Text
            Case Is = Principale.IVA1.Text
                RIGA = 0
            Case Is = Principale.IVA2.Text
                RIGA = 1
            Case Is = Principale.IVA3.Text
                RIGA = 2
            Case Is = Principale.IVA4.Text
                RIGA = 3
        End Select

        ' Cell 5 goes into column 0, cell 7 into column 2 and cell 8 into column 3 of the chosen
        ' rate row; column 1 is never touched here.
        DataGridView2.Rows(RIGA).Cells(0).Value = (DataGridView2.Rows(RIGA).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Here * 1 binds only to the row cell, making it a number so the late-bound + adds rather
        ' than joining two strings.
        DataGridView2.Rows(RIGA).Cells(2).Value = DataGridView2.Rows(RIGA).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(RIGA).Cells(3).Value = (DataGridView2.Rows(RIGA).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' Row 0 of DataGridView3 holds the totals across all rates: column 0 sums cell 7 and
        ' column 1 sums cell 8 of each row passed through here.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1

' A run without error also falls through to this label; Err.Number is then 0 and nothing is
' reported.
err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILELOG As String = Application.StartupPath & "\Error.log"
            ' Date and time parts are joined without zero padding, so minute 7 is written as 7,
            ' not 07; AppendAllText creates the log file when it is absent.
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Same accumulation as aggiornatotali, but for the row under DataGridView1.CurrentRow, with
    ''' the rate row taken from ComboBox3 alone.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo err
        Dim aliquota As Integer
        Dim RIGA As Integer = 0

        Select Case ComboBox3.Text
            Case Is = Principale.IVA1.Text
                RIGA = 0
                ' Converting the matched rate box text to Integer raises an error when that text
                ' is not a whole number, which stops the update before any total changes.
                aliquota = Principale.IVA1.Text
            Case Is = Principale.IVA2.Text
                RIGA = 1
                aliquota = Principale.IVA2.Text
            Case Is = Principale.IVA3.Text
                RIGA = 2
                aliquota = Principale.IVA3.Text
            Case Is = Principale.IVA4.Text
                RIGA = 3
                aliquota = Principale.IVA4.Text
        End Select

        ' Reads through CurrentRow, so the selection must still be on the edited row; with no
        ' current row the handler runs instead.
        DataGridView2.Rows(RIGA).Cells(0).Value = (DataGridView2.Rows(RIGA).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(RIGA).Cells(2).Value = DataGridView2.Rows(RIGA).Cells(2).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView2.Rows(RIGA).Cells(3).Value = (DataGridView2.Rows(RIGA).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1

err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILELOG As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Appends one row to DataGridView1 from the entry boxes and fills its cells 0 to 9; it does
    ''' not update DataGridView2 or DataGridView3.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo err

        Dim TESTO1 As Object

        DataGridView1.Rows.Add(1)

        ' Text with exactly one comma keeps its own decimals; any other text gets ",00" appended,
        ' so "12" becomes "12,00" and unparsable text without a comma becomes "0,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            TESTO1 = ""
        Else
            TESTO1 = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text 'Categoria
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text 'Codice
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text ' Descrizione
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text ' Unita di Misura

        Dim copiaimporto As Double
        ' A failed parse leaves copiaimporto at 0 without raising an error.
        Double.TryParse(TextBox12.Text, copiaimporto)

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(copiaimporto, 2, MidpointRounding.AwayFromZero).ToString & TESTO1

        ' Cell 9 holds the price to three decimals; the rate calculations below read this cell,
        ' while cell 5 uses cell 4.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(copiaimporto, 3, MidpointRounding.AwayFromZero).ToString & TESTO1


        ' Rate "0" stores the number 0, sets ARTIVA to 1 and disables ComboBox6; any other rate is
        ' stored as typed, and controlloartiva later recomputes ARTIVA from every row.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0 'IVa
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text 'IVa
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            TESTO1 = ""
        Else
            TESTO1 = ",00"
        End If

        ' * binds before &, so the text becomes a Double and the suffix is appended after: "3"
        ' gives "3,00". Empty or non-numeric text raises an error here, leaving the new row with
        ' only the cells set so far.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 1.0 * TextBox14.Text & TESTO1  ' qta


        ' Cell 5 is cell 1 times cell 4, each converted from its stored text.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value 'TOTALE IMPONIBILE
        Dim FINE As Double = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)

        Dim TOTIVA As Double
        Dim TOTRIGA As Double
        Dim TOTIMPONIBILE As Double
        Dim PREZZOLISTINO As Double
        Dim ALIQUOTA As Integer

        ' Any non-zero discount, including one below 1 such as "0,5", takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then

            PREZZOLISTINO = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            TOTIMPONIBILE = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            TOTRIGA = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value

            ALIQUOTA = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

            TOTIVA = Math.Round(((PREZZOLISTINO * TOTRIGA) - TOTIMPONIBILE), 2, MidpointRounding.AwayFromZero)
            Dim TOTALERIGAIVA As Double = Math.Round(((TOTIVA * ALIQUOTA) / 100), 2, MidpointRounding.AwayFromZero)
            ' Cell 8 here is round(((P + (P − T/R) × A / 100) × R) − T, 2), with P cell 9, T cell
            ' 7, R cell 1 and A cell 6. Example P 10, T 2, R 3, A 22: T/R 0.6667, P minus that
            ' 9.3333, times 22 over 100 gives 2.0533, plus P 12.0533, times R 36.16, minus T
            ' 34.16. A zero R divides Doubles by zero and yields NaN instead of an error.
            Dim TOTPROVA As Object = Math.Round(((((PREZZOLISTINO) + ((PREZZOLISTINO - TOTIMPONIBILE / TOTRIGA) * ALIQUOTA) / 100) * TOTRIGA) - TOTIMPONIBILE), 2, MidpointRounding.AwayFromZero)


            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = TOTPROVA 'TOTALE IVA


        Else

            ' In this branch cell 7 comes from the same zero text, so cell 8 is round(round(P +
            ' cell 9 × cell 6 / 100, 2) × cell 1, 2) with P the entry price rounded to 3 decimals.
            ' Example P 10, rate 22, cell 1 equal to 3: 10 + 2.2 = 12.2, times 3 gives 36.6.
            Double.TryParse(TextBox12.Text, copiaimporto)
            copiaimporto = Math.Round(copiaimporto, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(copiaimporto + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * ((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value) / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If


err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILELOG As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub
    ''' <summary>
    ''' Empties the entry boxes for the next row; ComboBox5 keeps its text.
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
    ''' Loads the current row back into the entry boxes; the price box receives cell 9, the
    ''' three-decimal value, rather than cell 4.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        If DataGridView1.RowCount = 0 Then
            Exit Sub
        End If

        ' Each copied cell must hold a value, because ToString on an empty cell throws and this
        ' handler has no error trap.
        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString ' CATEGORIA
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString ' CODICE
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString ' DESCRIZIONE

        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString ' UNITA DI MISURA


        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString ' LISTINO
        ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString 'IVA
        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString ' QUANTITA

        ' Button10 stays visible until a right-click in the grid hides it.
        Button10.Visible = True

    End Sub

    ''' <summary>
    ''' A right-click with rows present offers to delete the current row, subtracting its cells 5, 7
    ''' and 8 from the same totals aggiornatotali added them to, each result rounded to 2 decimals.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo err

        'Cancella riga Tasto Destro
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = vbYes Then 'NON POSSO MODIFICARE TRAMITE DB

                Dim RIGA As Integer = 0
                Dim IVA As Integer

                ' The rate row is chosen as in aggiornatotali. Any other rate leaves RIGA at 0.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString ' IVA
                    Case Is = Principale.IVA1.Text : RIGA = 0 : IVA = 0
                    Case Is = Principale.IVA2.Text : RIGA = 1 : IVA = 4
                    Case Is = Principale.IVA3.Text : RIGA = 2 : IVA = 10
                    Case Is = Principale.IVA4.Text : RIGA = 3 : IVA = 20
                End Select

                ' Subtraction has to precede RemoveAt because it reads the row being removed; the
                ' rate row comes from that row's cell 6, not from ComboBox3.
                DataGridView2.Rows(RIGA).Cells(0).Value = Math.Round((DataGridView2.Rows(RIGA).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(RIGA).Cells(2).Value = Math.Round((DataGridView2.Rows(RIGA).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(RIGA).Cells(3).Value = Math.Round((DataGridView2.Rows(RIGA).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' Once the grid is empty every total is reset to the text "0,00", dropping any
                ' leftover rounding remainder, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    For X As Integer = 0 To 3
                        DataGridView2.Rows(X).Cells(0).Value = "0,00"
                        DataGridView2.Rows(X).Cells(2).Value = "0,00"
                        DataGridView2.Rows(X).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If

            End If

            ' Button10 is hidden on every right-click with rows, whether or not the deletion was
            ' confirmed.
            Button10.Visible = False
        End If

        ' These run on any mouse press in the grid, not only after a deletion; sistemadecimaliMOD
        ' is skipped when no rows remain.
        controlloartiva()
        If DataGridView1.Rows.Count >= 1 Then
            sistemadecimaliMOD()
        End If

err:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILELOG As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub

    ''' <summary>
    ''' The first row with rate "0" sets ARTIVA to 1, shows ComboBox6 disabled with TextBox13,
    ''' Label17 and Label18, and stops the loop; if no row has it, ARTIVA ends at 0 and those
    ''' controls are hidden. An empty grid skips the loop and leaves everything as it was.
    ''' </summary>
    Private Sub controlloartiva()

        For X As Integer = 0 To DataGridView1.RowCount - 1
            ' The comparison is late-bound, so the number 0 written by inserisciriga matches the
            ' text "0" as well.
            If DataGridView1.Rows(X).Cells(6).Value = "0" Then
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
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click

        ' Nothing changes unless the user answers Yes; numerofattura is then called before
        ' cancellatutto.
        If MsgBox("Cancellare tutte le righe del preventivo?", MsgBoxStyle.YesNo) = vbYes Then 'NON POSSO MODIFICARE TRAMITE DB

            numerofattura()
            cancellatutto()
        End If

    End Sub

End Class
