' Manages the invoice line grid of this form and keeps two summary grids in step with it.
' inserisciriga builds a row in DataGridView1 from the entry controls, working out the taxable
' amount, the discount and the VAT-inclusive total. aggiornatotali then adds that last row's
' figures to one VAT bucket in DataGridView2 and to the grand totals in DataGridView3, so it
' depends on the new row already being last. Right-click deletion subtracts the same cells before
' removing the row, and clearing the invoice resets every total to "0,00". Choosing a material
' code fills description and price from the Materiale table through the shared OleDb connection.
Imports System.Data.OleDb
Imports System.IO.File
Imports System.Math
Imports System.IO
Imports System.Data.SqlClient
Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the newest row of DataGridView1 to the running totals. Row cells 5, 7 and 8 (taxable
    ''' amount, discount, total) go to DataGridView2 columns 0, 2 and 3 of the matching VAT row.
    ''' Cells 7 and 8 also go to DataGridView3 row 0.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo ErrorHandler
        Dim iva As Integer
        Dim rigaiva As Integer = 0
        ' Maps the selected rate to one of the four VAT summary rows. A rate matching none of
        ' FIVA1 to FIVA4 leaves rigaiva at 0, so its amounts land in the first row.
        Select Case ComboBox3.Text
            Case FIVA1
                rigaiva = 0
                iva = FIVA1
            Case FIVA2
                rigaiva = 1
                iva = FIVA2
            Case FIVA3
                rigaiva = 2
                iva = FIVA3
            Case FIVA4
                rigaiva = 3
                iva = FIVA4
        End Select
        DataGridView2.Rows(rigaiva).Cells(0).Value = (DataGridView2.Rows(rigaiva).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying the cell by 1 turns it into a Double, so the + adds numbers instead of
        ' joining two strings.
        DataGridView2.Rows(rigaiva).Cells(2).Value = DataGridView2.Rows(rigaiva).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows(rigaiva).Cells(3).Value = (DataGridView2.Rows(rigaiva).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

' Normal flow also falls through to this label, so the Err.Number check keeps a successful call
' from logging anything.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each failure is appended as one line to Error.log in the program's start folder,
            ' with the date, error number, line and description.
            Dim Path As String = Application.StartupPath & "\Error.log"
            Dim ErrorString As String
            ErrorString = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(Path, ErrorString)
        Else
        End If
    End Sub

    Private Sub inserisciriga()
        On Error GoTo ErrorHandler
        ' The row count before the Add lets the error handler tell whether a half-built row must
        ' be removed.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)
        Dim decimali As Object
        ' Text holding exactly one comma is taken as already having decimals; otherwise ",00" is
        ' appended to the stored price string.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim prezzounitati As Double
        Double.TryParse(TextBox12.Text, prezzounitati)
        ' Cell 4 keeps the price rounded to 2 places for display and the taxable amount. Cell 9
        ' keeps it to 3 places for the VAT calculation and for reloading into the editor.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(prezzounitati, 2, MidpointRounding.AwayFromZero).ToString & decimali
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(prezzounitati, 3, MidpointRounding.AwayFromZero).ToString & decimali

        ' A zero or non-numeric rate is stored as 0 and sets ARTIVA to 1, the same flag
        ' controlloartiva raises when any row has rate "0".
        If ComboBox3.Text = "0" Or Not IsNumeric(ComboBox3.Text) Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            decimali = ""
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (CDbl(1 * TextBox14.Text) & decimali)
        ' Taxable amount is quantity times the 2-decimal unit price, before any discount.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        Dim SCONTO As Object = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value)
        Dim prezzo As Double
        Dim sconto1 As Double
        Dim aliquota As Integer
        Dim prezzofinale, prezzoscontato, importo, iniziale As Double
        ' Any non-zero discount, including one below 1 such as 0,50, takes this branch. Empty or
        ' non-numeric text raises an error and jumps to ErrorHandler.
        If CDbl(TextBox14.Text) <> 0 Then
            prezzo = (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value)
            sconto1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            iniziale = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            aliquota = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            prezzoscontato = Math.Round(((prezzo * iniziale) - sconto1), 2, MidpointRounding.AwayFromZero)
            importo = Math.Round(((prezzoscontato * aliquota) / 100), 2, MidpointRounding.AwayFromZero)
            ' Algebraically this equals (price × quantity − discount) × (1 + rate/100), rounded to
            ' 2 places. Example: price 10, quantity 2, discount 2, rate 22 gives (10 + 9 × 0,22) ×
            ' 2 − 2 = 21,96.
            prezzofinale = Math.Round(((((prezzo + (prezzo - sconto1 / iniziale) * aliquota / 100)) * iniziale) - sconto1), 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = prezzofinale
        Else
            Double.TryParse(TextBox12.Text, prezzounitati)
            prezzounitati = Math.Round(prezzounitati, 3, MidpointRounding.AwayFromZero)
            ' In this branch the discount is zero, so the unit price plus VAT is multiplied by the
            ' quantity. Example: price 10, quantity 2, rate 22 gives round(10 + 2,2) * 2
            ' = 24,40.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(prezzounitati + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            ' Removes the row added at the start so no incomplete line stays in the grid after a
            ' failure.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            Dim ErrorString As String
            ErrorString = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(Path, ErrorString)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Clears the line entry fields after a row is handled; the material code in ComboBox5 is left
    ''' as it was.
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
    ''' Reloads the clicked row into the entry controls for editing. Cell 9 is read for the price,
    ''' not cell 4, so the 3-decimal value comes back.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount <> 0 Then
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
            ' The VAT list is filled before ComboBox3.Text is set, so the row's rate is put into a
            ' combo that already holds the four rates.
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
            Button2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A right-click with at least one row asks to delete the current row. If confirmed, that row's
    ''' amounts are taken off the summaries before the row is removed, because they are read from
    ''' CurrentRow.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo ErrorHandler
        If e.Button = MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Dim risposta As MsgBoxResult = MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo)
            If risposta = MsgBoxResult.Yes Then
                Dim iva As Integer
                Dim rigaiva As Integer = 0
                ' Picks the VAT summary row the same way aggiornatotali does, so the subtraction
                ' reverses the earlier addition. An unmatched rate falls back to row 0.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case FIVA1
                        rigaiva = 0
                        iva = FIVA1
                    Case FIVA2
                        rigaiva = 1
                        iva = FIVA2
                    Case FIVA3
                        rigaiva = 2
                        iva = FIVA3
                    Case FIVA4
                        rigaiva = 3
                        iva = FIVA4
                End Select
                ' Each subtraction is rounded to 2 places so repeated add and delete cycles do not
                ' leave floating-point residue in the totals.
                DataGridView2.Rows(rigaiva).Cells(0).Value = Math.Round(DataGridView2.Rows(rigaiva).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(rigaiva).Cells(2).Value = Math.Round(DataGridView2.Rows(rigaiva).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(rigaiva).Cells(3).Value = Math.Round(DataGridView2.Rows(rigaiva).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                ' When the last line goes, the totals are reset to the "0,00" text instead of
                ' keeping computed values, and Button6 is disabled.
                If DataGridView1.Rows.Count = 0 Then
                    Dim e2 As Integer
                    For e2 = 0 To 3
                        DataGridView2.Rows(e2).Cells(0).Value = "0,00"
                        DataGridView2.Rows(e2).Cells(2).Value = "0,00"
                        DataGridView2.Rows(e2).Cells(3).Value = "0,00"
                    Next
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Hidden after every right-click on a non-empty grid, whether or not the deletion was
            ' confirmed.
            Button2.Visible = False
        End If
        ' Runs on every mouse button press, not only after a deletion, so the zero-VAT controls
        ' always reflect the current rows.
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            Dim ErrorString As String
            ErrorString = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(Path, ErrorString)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Shows the zero-VAT controls and sets ARTIVA to 1 if any row has rate "0". Otherwise it hides
    ''' them and sets ARTIVA to 0. The loop stops at the first zero-rate row, so the state from
    ''' earlier non-zero rows is overwritten. With an empty grid the loop does not run and the
    ''' previous state stays.
    ''' </summary>
    Private Sub controlloartiva()
        Dim e2 As Integer
        For e2 = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(e2).Cells(6).Value = "0" Then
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
        Next
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim risposta As MsgBoxResult = MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo)
        If risposta = MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Empties the line grid, sets all four VAT rows and both grand totals to "0,00", and clears
    ''' the customer fields.
    ''' </summary>
    Private Sub cancellafattura()
        DataGridView1.Rows.Clear()
        Dim e2 As Integer
        For e2 = 0 To 3
            DataGridView2.Rows(e2).Cells(0).Value = "0,00"
            DataGridView2.Rows(e2).Cells(2).Value = "0,00"
            DataGridView2.Rows(e2).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button2.Visible = False
    End Sub

    Private Sub cancelladaticliente()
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
        TextBox23.Text = ""
    End Sub

    ''' <summary>
    ''' Marking every key press as handled blocks typing, so ComboBox4 can only change by picking
    ''' from its list.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when both Button3 and Button5 are enabled at the moment the
        ' selection changes.
        If (Button3.Enabled And Button5.Enabled = True) Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new PrintDialog is created on each click and shown modally.
        PrintDialog1 = New System.Windows.Forms.PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub


    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo ErrorHandler
        ' The connection is shared; State 0 is Closed, so it is opened only when not already open,
        ' and closed at the end only if State is 1 (Open).
        If objConnection.State = 0 Then
            objConnection.Open()
        End If
        Dim strInsert As String
        Dim InserisciDatiDBCommand As OleDbCommand
        Dim OleDbDataReader1 As OleDbDataReader
        Dim stringa As String = ComboBox5.Text

        ' OleDb binds parameters by position to the ?, so the name given in AddWithValue does not
        ' affect the match.
        strInsert = "SELECT * FROM Materiale WHERE CodInterno=?"
        InserisciDatiDBCommand = New OleDbCommand(strInsert, objConnection)
        InserisciDatiDBCommand.Parameters.AddWithValue("@CodInterno", stringa)
        OleDbDataReader1 = InserisciDatiDBCommand.ExecuteReader()

        ' Only the first matching row is used. If no row matches, Read returns False and reading a
        ' column raises an error, which leads to the handler.
        OleDbDataReader1.Read()

        ' Column 1 fills the description and column 3 the unit price that inserisciriga later
        ' parses.
        TextBox11.Text = OleDbDataReader1(1).ToString
        TextBox12.Text = OleDbDataReader1(3).ToString

        OleDbDataReader1.Close()

        If objConnection.State = 1 Then
            objConnection.Close()
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            ' The reader and connection are closed here too, so a failed lookup does not leave the
            ' shared connection open for the next call.
            If OleDbDataReader1 IsNot Nothing AndAlso Not OleDbDataReader1.IsClosed Then
                OleDbDataReader1.Close()
            End If
            If objConnection.State = 1 Then
                objConnection.Close()
            End If
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Path As String = Application.StartupPath & "\Error.log"
            Dim ErrorString As String
            ErrorString = Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine
            File.AppendAllText(Path, ErrorString)
        Else
        End If
    End Sub

End Class
