' Handles the item rows of this form's grid and keeps its totals in step with them. inserisciriga
' turns the input fields into a new DataGridView1 row, aggiornatotali adds that row to the totals,
' and the right-click handler subtracts a row before deleting it. The totals are DataGridView2,
' with one row per rate in Principale.IVA1 to IVA4, and DataGridView3 row 0. Clicking a row copies
' it back into the input fields. Each routine with a handler shows a message and appends a dated
' entry to Error.log in the startup folder.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Supplies cell 2 of a new row and is set back from that cell when a row is clicked.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox

    '=============================================================================================
    'ATTENZIONE ARTIVA è INVERTITA!!! 1 vuol dire che è soggetto esente.
    '=============================================================================================

    '=======================================================================================
    'Routine di Aggiornamento dei Totali
    '=======================================================================================
    Private Sub aggiornatotali()
        ' Adds the last row of DataGridView1 to the totals, so it must run right after
        ' inserisciriga has filled that row.
        On Error GoTo Err_aggiornatotali
        'Aggiornamento Totali
        Dim Rigaiva As Integer = 0
        Dim DFIVA As Integer

        ' Converting cell 6 to Integer raises an error if the cell is not numeric, which jumps to
        ' the handler before any total changes.
        DFIVA = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

        ' Picks the DataGridView2 row whose rate text equals the ComboBox3 text. If nothing
        ' matches, Rigaiva stays 0 and the amounts go to the first rate row.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                Rigaiva = 0

            Case Principale.IVA2.Text
                Rigaiva = 1

            Case Principale.IVA3.Text
                Rigaiva = 2

            Case Principale.IVA4.Text
                Rigaiva = 3

        End Select

        ' Rate row columns: cell 0 sums cell 5 (quantity times price), cell 2 sums cell 7 and cell
        ' 3 sums cell 8. Column 1 is left unchanged.
        DataGridView2.Rows(Rigaiva).Cells(0).Value = (DataGridView2.Rows(Rigaiva).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying by 1 makes the operand numeric, so + adds the values instead of joining two
        ' strings.
        DataGridView2.Rows(Rigaiva).Cells(2).Value = DataGridView2.Rows(Rigaiva).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(Rigaiva).Cells(3).Value = (DataGridView2.Rows(Rigaiva).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        ' DataGridView3 holds the totals over all rates: cell 0 for cell 7 and cell 1 for cell 8.
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

        Exit Sub

Err_aggiornatotali:
        ' Err.Number is nonzero only after an error, so the message and log entry appear only when
        ' an error has happened.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strPAR_PATH As String
            ' The log is appended to and never rewritten. Each entry holds the day, month, year,
            ' hour and minute, then the error number, form name and description.
            strPAR_PATH = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(strPAR_PATH, Date.Now.Day.ToString & "/" & _
            Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & _
            Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    '=======================================================================================
    'Routine di Aggiornamento dei Totali in Modifica
    '=======================================================================================
    Private Sub aggiornatotaliMOD()
        ' Same totals as aggiornatotali, but it reads the grid's current row instead of the last
        ' one. It only adds that row's values and does not subtract what the row held before.
        On Error GoTo Err_aggiornatotaliMOD
        'Aggiornamento Totali
        Dim Rigaiva As Integer = 0
        Dim DFIVA As Integer

        ' The rate row is picked from the ComboBox3 text, not from the row's cell 6, so the field
        ' and the row must agree.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                Rigaiva = 0
                DFIVA = Principale.IVA1.Text

            Case Principale.IVA2.Text
                Rigaiva = 1
                DFIVA = Principale.IVA2.Text

            Case Principale.IVA3.Text
                Rigaiva = 2
                DFIVA = Principale.IVA3.Text

            Case Principale.IVA4.Text
                Rigaiva = 3
                DFIVA = Principale.IVA4.Text

        End Select

        ' CurrentRow is Nothing when no row is current, which raises an error and goes to the
        ' handler.
        DataGridView2.Rows(Rigaiva).Cells(0).Value = (DataGridView2.Rows(Rigaiva).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(Rigaiva).Cells(2).Value = DataGridView2.Rows(Rigaiva).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows(Rigaiva).Cells(3).Value = (DataGridView2.Rows(Rigaiva).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

        Exit Sub

Err_aggiornatotaliMOD:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strPAR_PATH As String
            strPAR_PATH = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(strPAR_PATH, Date.Now.Day.ToString & "/" & _
            Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & _
            Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    '=======================================================================================
    'Routine di inserimento Riga
    '=======================================================================================
    Private Sub inserisciriga()
        ' Builds one DataGridView1 row from the input fields, filling every cell that the totals
        ' and the click handler read later.
        On Error GoTo Err_inserisciriga

        ' Every later step addresses this row as Rows.Count - 1. An error part way takes it out
        ' of the grid again.
        Dim rigaaggiunta As Boolean = False
        DataGridView1.Rows.Add(1)
        rigaaggiunta = True

        Dim U = Split(TextBox12.Text, ",")
        Dim lunghezza_arr As Integer
        ' UBound of the comma split is 1 only when the text has exactly one comma. Example: "12"
        ' gives 0, so ",00" is appended to show "12,00". "12,5" gives 1, so nothing is appended.
        lunghezza_arr = UBound(U)

        Dim Decimali
        If lunghezza_arr = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text 'codice
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text

        Dim Prezzo As Double
        Double.TryParse(TextBox12.Text, Prezzo)
        ' If the price text does not parse, TryParse leaves Prezzo at 0. Cell 4 keeps 2 decimals
        ' for the line amount, and cell 9 keeps 3 decimals for the tax formulas and for refilling
        ' TextBox12 on click.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(Prezzo, 2, MidpointRounding.AwayFromZero).ToString & Decimali
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(Prezzo, 3, MidpointRounding.AwayFromZero).ToString & Decimali

        ' A rate of "0" stores 0 in cell 6, sets ARTIVA and disables ComboBox6. Any other rate
        ' text is stored as typed.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False

        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text 'Valore Ivato
        End If

        U = Split(TextBox14.Text, ",")
        lunghezza_arr = UBound(U)
        If lunghezza_arr = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If

        ' An empty or non-numeric TextBox14 makes this multiplication fail. The handler then
        ' removes the half-filled row.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = ((1 * TextBox14.Text)) & Decimali

        ' Cell 5 is cell 1 times cell 4. Example: 3 times "10,00" gives 30.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        Dim PRIMA As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value

        ' When cell 7 is nonzero, it is subtracted from the row total and the rate applies to the
        ' unit price after cell 7 is spread over cell 1. Otherwise the rate applies straight to
        ' the unit price.
        If CDbl(TextBox14.Text) <> 0 Then

            Dim DF As Double
            Dim QTAS As Double
            Dim PREZZOS As Double
            Dim QTA As Integer
            Dim IMPON As Double
            Dim IMPONA As Double
            Dim IMPOST As Double

            DF = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            QTAS = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            PREZZOS = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            QTA = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

            IMPON = Math.Round(((DF * PREZZOS) - QTAS), 2, MidpointRounding.AwayFromZero)

            IMPOST = Math.Round((((IMPON * QTA)) / 100), 2, MidpointRounding.AwayFromZero)

            ' IMPONA = (DF + (DF - QTAS/PREZZOS) * QTA/100) * PREZZOS - QTAS. Example: DF 10, QTAS
            ' 2, PREZZOS 3, QTA 22 gives (10 + 9.3333 * 0.22) * 3 - 2 = 34.16.
            IMPONA = (((DF + (((DF - (QTAS / PREZZOS)) * QTA) / 100)) * PREZZOS) - QTAS)

            ' Only IMPONA reaches the grid. Cell 8 is the rounded total including the rate.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(IMPONA, 2, MidpointRounding.AwayFromZero)

        Else
            Double.TryParse(TextBox12.Text, Prezzo)
            Prezzo = Math.Round(Prezzo, 3, MidpointRounding.AwayFromZero)
            ' Cell 8 = round(round(Prezzo + cell 9 * rate/100 - cell 7, 2) * cell 1, 2). Example:
            ' price 10, rate 22, cell 7 of 0 and cell 1 of 3 give 12.2 * 3 = 36.6.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(((Prezzo + ((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

        Exit Sub

Err_inserisciriga:
        If Err.Number Then
            ' Removes the row only if Rows.Add succeeded, so an error leaves no partial row for
            ' aggiornatotali to add.
            If rigaaggiunta Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strPAR_PATH As String
            strPAR_PATH = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(strPAR_PATH, Date.Now.Day.ToString & "/" & _
            Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & _
            Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    '=======================================================================================
    'Routine di cancellazione campi o righe inserite erroneamente
    '=======================================================================================
    Private Sub cancellariga()

        ' Clears only the input fields. Grid rows and totals stay as they are.
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""

    End Sub
    '=======================================================================================
    'Aggiorna la stessa form da due punti
    '=======================================================================================
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Stops here when the grid is empty, since the lines below read the current row.
        If DataGridView1.RowCount = 0 Then
            Exit Sub
        End If

        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        ' The price field is refilled from cell 9, the 3-decimal value, not from the 2-decimal
        ' cell 4.
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString

        ' The rate goes back into ComboBox3 as text, which is the text that aggiornatotaliMOD
        ' matches against the Principale rates.
        ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString

        ' Button10 stays visible until a right click on the grid hides it.
        Button10.Visible = True

    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo Err_DataGridView1_MouseDown

        ' Only a right click on a grid with rows asks to delete. controlloartiva further down runs
        ' on every mouse button.
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Dim risposta As Microsoft.VisualBasic.MsgBoxResult

            ' The prompt shows the current row's cell 2.
            risposta = MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo)

            If risposta = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                Dim Rigaiva As Integer = 0
                Dim DFIVA As Integer

                ' Finds the rate row from the row's own cell 6. If nothing matches, the amounts
                ' come off the first rate row.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        Rigaiva = 0
                        DFIVA = Principale.IVA1.Text

                    Case Principale.IVA2.Text
                        Rigaiva = 1
                        DFIVA = Principale.IVA2.Text

                    Case Principale.IVA3.Text
                        Rigaiva = 2
                        DFIVA = Principale.IVA3.Text

                    Case Principale.IVA4.Text
                        Rigaiva = 3
                        DFIVA = Principale.IVA4.Text

                End Select
                ' Subtracts the same three cells that aggiornatotali added, rounding each total to
                ' 2 decimals. This must run before RemoveAt, because it reads the row being
                ' deleted.
                DataGridView2.Rows(Rigaiva).Cells(0).Value = Math.Round((DataGridView2.Rows(Rigaiva).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(Rigaiva).Cells(2).Value = Math.Round((DataGridView2.Rows(Rigaiva).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(Rigaiva).Cells(3).Value = Math.Round((DataGridView2.Rows(Rigaiva).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

                ' Removes the current row, which is the one whose values were just subtracted.
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' Once the grid is empty, all four rate rows and the grand totals are reset to the
                ' text "0,00". This clears any rounding remainder left by the subtractions, and
                ' Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    Dim riga As Integer
                    riga = 0
                    Do
                        DataGridView2.Rows(riga).Cells(0).Value = "0,00"
                        DataGridView2.Rows(riga).Cells(2).Value = "0,00"
                        DataGridView2.Rows(riga).Cells(3).Value = "0,00"
                        riga = riga + 1
                    Loop Until riga > 3

                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Button10 is hidden whether the user answered Yes or No.
            Button10.Visible = False
        End If

        ' Runs after any mouse press on the grid. sistemadecimaliMOD runs only if rows remain.
        controlloartiva()

        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If

        Exit Sub
Err_DataGridView1_MouseDown:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & Chr(13) & Chr(10) & _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim strPAR_PATH As String
            strPAR_PATH = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(strPAR_PATH, Date.Now.Day.ToString & "/" & _
            Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & _
            Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & _
            Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & _
            " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

End Class
