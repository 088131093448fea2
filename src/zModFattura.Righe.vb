' Manages the line items of an invoice form. Each line typed into the entry fields becomes a row
' in DataGridView1. Its taxable amount, discount and VAT-inclusive total are then added to the
' DataGridView2 row for its VAT rate (FIVA1 to FIVA4) and to the grand totals in DataGridView3.
' Deleting a line with a right click subtracts the same cells again, and clearing the invoice
' resets every total to "0,00". The ARTIVA flag tracks whether any line has a zero VAT rate, and
' picking a material code fills the description and price from the MySQL Materiale table over the
' shared objConnection.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the last DataGridView1 row to the totals, so it must run only after that row has been
    ''' fully filled in.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo oopsie
        'inserisco i totali nella tabella //////////////////////////////////
        Dim i = 0
        Dim FIVAbase As Integer
        Select Case ComboBox3.Text

            Case Is = FIVA1
                i = 0
                FIVAbase = FIVA1

            Case Is = FIVA2
                i = 1
                FIVAbase = FIVA2

            Case Is = FIVA3
                i = 2
                FIVAbase = FIVA3

            Case Is = FIVA4
                i = 3
                FIVAbase = FIVA4

        End Select

        ' In DataGridView2, column 0 holds the taxable amount, column 2 the discount and column 3
        ' the VAT-inclusive total; column 1 is not touched here.
        DataGridView2.Rows(i).Cells(0).Value = (DataGridView2.Rows(i).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying the cell by 1 turns text such as "2,50" into a Double, so the late-bound +
        ' adds numbers.
        DataGridView2.Rows(i).Cells(2).Value = DataGridView2.Rows(i).Cells(2).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView2.Rows(i).Cells(3).Value = (DataGridView2.Rows(i).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        DataGridView3.Rows(0).Cells(0).Value += DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1
        DataGridView3.Rows(0).Cells(1).Value += DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1
oopsie:
        ' The label is also reached on the normal path, where Err.Number is 0 and nothing is
        ' reported.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Appends one line per error to Error.log beside the executable, in day/month/year and
            ' hour:minute form, with the error number, Erl, form name and description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & _
                                                    Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour _
                                                    & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Builds one DataGridView1 row from the entry fields. Columns: 0 ComboBox2, 1 quantity, 2
    ''' ComboBox5, 3 TextBox11, 4 price to 2 decimals, 5 quantity × price, 6 VAT rate, 7 discount, 8
    ''' VAT-inclusive total, 9 price to 3 decimals.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo oopsie

        Dim t As Object

        ' The row count before the add lets the error handler tell whether a half-filled row must
        ' be removed.
        Dim righe As Integer = DataGridView1.Rows.Count
        DataGridView1.Rows.Add(1)


        ' A price with exactly one comma, such as "12,5", gets no suffix; "12" gets ",00" and
        ' shows as "12,00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            t = ""
        Else
            t = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim nd As Double
        ' If parsing fails, nd stays 0 and the row is stored with a zero price.
        Double.TryParse(TextBox12.Text, nd)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = (Math.Round(nd, 2, MidpointRounding.AwayFromZero).ToString) & t
        ' Column 9 keeps the 3-decimal price; CellClick reloads the price field from this column,
        ' not from column 4.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = (Math.Round(nd, 3, MidpointRounding.AwayFromZero).ToString) & t

        ' A rate of "0" or a non-numeric rate is stored as 0 and marks the invoice as having a
        ' zero-VAT line.
        If ComboBox3.Text = "0" Or Not IsNumeric(ComboBox3.Text) Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            t = ""
        Else
            t = ",00"
        End If

        ' CDbl raises an error on an empty or non-numeric discount, and the handler then drops the
        ' new row.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * CDbl(TextBox14.Text)) & t

        ' Late-bound multiplication of the quantity and the 2-decimal price text; for example, 3 ×
        ' "12,50" gives 37,5.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * _
                                                                          DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value 'quand'è sconto
        Dim Netto As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - _
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value        '(INS.1)

        ' Any non-zero discount, including one below 1 such as 0,50, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then

            Dim cPrezzoBase As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            Dim cSconto As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            Dim cQuantità As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            Dim cIVA As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value
            Dim cTotale As Double = Math.Round(((cPrezzoBase * cQuantità) - cSconto), 2, MidpointRounding.AwayFromZero) 'Totale imponibile compreso lo sconto
            Dim ivaul As Double = Math.Round(cTotale * cIVA / 100, 2, MidpointRounding.AwayFromZero)
            ' Gross = (P + (P − S/Q) × rate/100) × Q − S. With P 10, S 2, Q 2 and rate 22: 10 − 1
            ' = 9, 9 × 0,22 = 1,98, (10 + 1,98) × 2 = 23,96, and 23,96 − 2 = 21,96.
            Dim cIVATot As Object = Math.Round(((cPrezzoBase + (cPrezzoBase - (cSconto / cQuantità)) * cIVA / 100) * cQuantità) - cSconto, 2, _
                                               MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = (cIVATot)

        Else
            ' The price is parsed again and rounded to 3 decimals so that it matches column 9.
            Double.TryParse(TextBox12.Text, nd)
            nd = Math.Round(nd, 3, MidpointRounding.AwayFromZero)
            ' Here the discount is zero, so the unit price plus VAT is multiplied by the quantity,
            ' with rounding to 2 decimals before and after. With price 10, rate 22 and quantity 2:
            ' 10 + 2,2 = 12,2, then 12,2 * 2 = 24,4.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round(nd + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * _
                                                                                  (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100) - _
                                                                                  DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * _
                                                                                  DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

oopsie:

        If Err.Number <> 0 Then
            ' Removes the new row only if Rows.Add succeeded, so a failure never leaves a partly
            ' filled line behind.
            If DataGridView1.Rows.Count > righe Then DataGridView1.Rows.RemoveAt(DataGridView1.Rows.Count - 1)
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & _
                                                    Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour _
                                                    & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Empties the entry fields for the next line; ComboBox5 and the grids are left as they are.
    ''' </summary>
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles DataGridView1.CellClick

        If DataGridView1.RowCount = 0 Then
            Exit Sub
        End If
        ' Copies the current row back into the entry fields. Each cell must hold a value, because
        ' this handler has no error trap around ToString.
        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        ' The price comes from column 9 (3 decimals), so an edited line keeps its full precision.
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
        ' riempiiva is called before ComboBox3.Text is set, so the row's rate is written after
        ' that call.
        riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString
        ' Shows Button2 once a line has been loaded; both the right-click path and cancellafattura
        ' hide it again.
        Button2.Visible = True
    End Sub
    ''' <summary>
    ''' On a right click, deletes CurrentRow rather than the row under the pointer, and reverses its
    ''' contribution to the totals.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles DataGridView1.MouseDown 'elimina riga su click destro del mouse
        On Error GoTo bump
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then

            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = _
                MsgBoxResult.Yes Then
                Dim fiva = 0
                Dim FIVAbase As Integer

                ' The stored rate is compared as text against FIVA1 to FIVA4; if none matches,
                ' fiva stays 0 and the FIVA1 row is reduced.
                Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

                    Case Is = FIVA1
                        fiva = 0
                        FIVAbase = FIVA1

                    Case Is = FIVA2
                        fiva = 1
                        FIVAbase = FIVA2

                    Case Is = FIVA3
                        fiva = 2
                        FIVAbase = FIVA3

                    Case Is = FIVA4
                        fiva = 3
                        FIVAbase = FIVA4

                End Select
                ' The totals are reduced before RemoveAt because they read cells of the row that
                ' is about to be deleted; each result is rounded to 2 decimals.
                DataGridView2.Rows(fiva).Cells(0).Value = Math.Round(DataGridView2.Rows(fiva).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(fiva).Cells(2).Value = Math.Round(DataGridView2.Rows(fiva).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows(fiva).Cells(3).Value = Math.Round(DataGridView2.Rows(fiva).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                'elimino la riga precedentemente selezionata
                If DataGridView1.Rows.Count = 0 Then
                    ' With no lines left, all totals go back to "0,00" and Button6 is disabled.
                    Dim z2 As Integer
                    For z2 = 0 To 3
                        DataGridView2.Rows(z2).Cells(0).Value = "0,00"
                        DataGridView2.Rows(z2).Cells(2).Value = "0,00"
                        DataGridView2.Rows(z2).Cells(3).Value = "0,00"
                    Next z2
                    DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Hidden after any right click on a non-empty grid, whether the deletion was confirmed
            ' or not.
            Button2.Visible = False
        End If

        'una volta cancellata riga di prodotto riprende il suo calcolo totale
        controlloartiva()
        ' This is reached on every mouse press, left clicks included, after controlloartiva has
        ' checked ARTIVA again; sistemadecimaliMOD is skipped when the grid is empty.
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If

bump:

        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & _
                                                    Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour _
                                                    & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Sets ARTIVA to 1 and shows the zero-VAT controls if any row has rate 0; otherwise it sets
    ''' ARTIVA to 0 and hides them. With no rows, the loop never runs and the earlier state stays.
    ''' </summary>
    Private Sub controlloartiva()
        'gestione caso ARTIVA=1 e riga inserita nulla
        Dim z4 As Integer
        'ART 74 SENZA IVA
        For z4 = 0 To DataGridView1.RowCount - 1
            ' A rate stored as the Integer 0 by inserisciriga also matches, because the late-bound
            ' comparison converts "0" to a number.
            If DataGridView1.Rows(z4).Cells(6).Value = "0" Then
                ARTIVA = 1
                ComboBox6.Enabled = False
                ComboBox6.Visible = True
                TextBox13.Visible = True
                Label17.Visible = True
                Label18.Visible = True
                Exit For
            Else
                ' Each non-zero row resets the flag, but the first zero row sets it and exits, so
                ' a zero anywhere wins.
                ARTIVA = 0
                ComboBox6.Enabled = True
                ComboBox6.Visible = False
                TextBox13.Visible = False
                Label17.Visible = False
                Label18.Visible = False
            End If
        Next z4
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If MsgBox("Cancellare tutte le righe della fattura?", MsgBoxStyle.YesNo) = _
            MsgBoxResult.Yes Then
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Clears every line, resets the totals, and empties the customer fields.
    ''' </summary>
    Private Sub cancellafattura()
        Dim sent As Integer
        DataGridView1.Rows.Clear()
        For sent = 0 To 3
            ' The totals are reset as text; the additions and subtractions elsewhere convert it
            ' back to numbers.
            DataGridView2.Rows(sent).Cells(0).Value = "0,00"
            DataGridView2.Rows(sent).Cells(2).Value = "0,00"
            DataGridView2.Rows(sent).Cells(3).Value = "0,00"
        Next sent
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button2.Visible = False

    End Sub

    ''' <summary>
    ''' Blanks the twelve customer and header fields of the invoice.
    ''' </summary>
    Private Sub cancelladaticliente()
        TextBox20.Text = "" 'riserva ordine
        TextBox19.Text = "" 'cod cliente
        TextBox21.Text = "" 'data fattura
        TextBox3.Text = "" 'ragione sociale
        TextBox4.Text = "" 'indirizzo
        TextBox5.Text = "" 'cap
        TextBox7.Text = "" 'città
        TextBox18.Text = "" 'p iva
        TextBox8.Text = "" 'codice fisc
        TextBox9.Text = "" 'tel
        TextBox22.Text = "" 'mail
        TextBox23.Text = "" 'cliente escluso
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every keypress as handled stops typing, so ComboBox4 changes only by picking
        ' from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ComboBox4.SelectedIndexChanged

        ' Button6 is enabled only while both Button3 and Button5 are enabled.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button1.Click
        ' A new PrintDialog replaces the field on each click before it is shown.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub


    ''' <summary>
    ''' Looks up the chosen material code and fills TextBox11 from column 1 and the price field from
    ''' column 3 of the first matching row.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ComboBox5.SelectedIndexChanged
        On Error GoTo oopsie

        ' The shared connection is opened only when it is closed, and it is closed again after the
        ' read.
        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        Dim sql3 As String

        Dim CvsDescrizione = ComboBox5.Text
        sql3 = "SELECT * FROM Materiale WHERE CodInterno=@CodInterno"
        Dim command3 As New MySqlCommand(sql3, objConnection)
        command3.Parameters.AddWithValue("@CodInterno", CvsDescrizione)

        Dim rd3 As MySqlDataReader
        rd3 = command3.ExecuteReader
        ' If no row matches, Read returns False and reading Item raises an error, which goes to
        ' the handler.
        rd3.Read()
        TextBox11.Text = rd3.Item(1).ToString
        TextBox12.Text = rd3.Item(3).ToString
        rd3.Close()
        If objConnection.State = ConnectionState.Open Then

            objConnection.Close()

        End If

oopsie:

        If Err.Number <> 0 Then
            ' On error, the reader and connection are closed if they are still open; rd3 is
            ' Nothing if the failure came before ExecuteReader.
            If rd3 IsNot Nothing AndAlso Not rd3.IsClosed Then rd3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf _
                & "Contattare il Fornitore del Software per segnalare l'errore.")

            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & _
                                                    Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour _
                                                    & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

End Class
