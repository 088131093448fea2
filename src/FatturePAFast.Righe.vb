' Manages the invoice line grid of the form. inserisciriga appends a row built from the input
' boxes, and DataGridView1_CellClick loads the selected row back into those boxes. modificariga
' first takes that row's old amounts out of the summary grids DataGridView2 and DataGridView3,
' then rewrites the row. A right-click deletes the row, and any mouse press then has
' sistemadecimaliMOD pad the current row and the summaries to two decimals before
' VisualizzazioneXML runs. Numbers become comma-decimal text before CDbl and Double.TryParse, so
' parsing assumes a culture whose decimal separator is the comma.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Web

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    Private Sub inserisciriga()
        ' Converting dots to commas first lets the comma count below, and the later CDbl and
        ' Double.TryParse calls, read the price in comma form.
        TextBox162.Text = TextBox162.Text.Replace(".", ",")
        ' Any runtime error jumps to Errore. On success the code also falls through to that label,
        ' where Err.Number is zero and nothing happens.
        On Error GoTo Errore
        DataGridView1.Rows.Add(1)
        Dim Decimali As Object
        ' A price with exactly one comma, e.g. "10,5", gets no suffix. One with no comma ("10") or
        ' several commas gets ",00" appended to the strings built below.
        If UBound(Split(TextBox162.Text, ",")) = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If

        ' The new row is the last one, so Rows.Count - 1 addresses it. Cell 0 takes TextBox158,
        ' cell 1 the quantity, cell 3 the description shown when deleting, and cell 10 TextBox168.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = TextBox158.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = ControlloDecimali(TextBox157.Text)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ""
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox156.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(10).Value = TextBox168.Text

        Dim totriga As Double
        Double.TryParse(TextBox162.Text, totriga)
        ' Cell 4 keeps the price rounded to two decimals and cell 9 to three. Cell 9 is what
        ' CellClick puts back into TextBox162, so an edit starts from the finer price.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(totriga, 2, MidpointRounding.AwayFromZero).ToString & Decimali
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(totriga, 3, MidpointRounding.AwayFromZero).ToString & Decimali
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox4.Text

        ' "0,00" always splits into two parts, so Decimali is always empty here and cell 7 is
        ' stored as "0". Cell 7 is subtracted in the line total below.
        If UBound(Split("0,00", ",")) = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = 0 & Decimali
        ' Cell 5 is quantity times price, rounded to two decimals and stored with dots. For
        ' example, quantity 2 and price 10,5 give 21 before ControlloDecimali formats it.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = ControlloDecimali(Math.Round((CDbl(TextBox157.Text.Replace(".", ",")) * 1) * (CDbl(TextBox162.Text) * 1), 2, MidpointRounding.AwayFromZero)).Replace(",", ".")

        Double.TryParse(TextBox162.Text, totriga)
        Dim pippo = Math.Round(totriga, 3, MidpointRounding.AwayFromZero)
        ' Decimali is empty at this point, so totriga goes to text and back to Double, still
        ' holding the price rounded to three decimals.
        totriga = pippo.ToString & Decimali

        ' Cell 8 is the tax-inclusive line total: round(price + cell 9 × rate/100 − cell 7, 2) ×
        ' quantity, rounded again and stored with a dot. Example: price 10, rate 22 and quantity 2
        ' give (10 + 2,2 − 0) × 2 = "24.4".
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round((totriga + ((DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value.ToString.Replace(".", ",")) * ((CDbl(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value.ToString.Replace(".", ","))) / 100))) - (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value.ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".")

Errore:
        ' The user is told, and a line with date, time, error number, form name and description is
        ' appended to Error.log in the startup folder. The row added by Rows.Add stays in the grid
        ' with only the cells filled before the error.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim myPathg As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(myPathg, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Resets the inputs to an empty line with zero quantity and price and the first rate.
    ''' ComboBox4 must hold at least one item, or setting SelectedIndex throws.
    ''' </summary>
    Private Sub cancellariga()
        TextBox157.Text = "0.00"
        TextBox156.Text = ""
        TextBox162.Text = "0.00"
        TextBox158.Text = ""
        ComboBox4.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Must run while the current row still holds its old values. Those values are first subtracted
    ''' from the summary grids, and only then is the row overwritten from the input boxes.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo Errore
        Dim Decimali As Object
        Dim pippo As Double
        Dim valoreiva As Integer
        Dim indexiva As Integer = 0

        ' The row's rate text picks the DataGridView2 row: the first of Principale.IVA1 to IVA4
        ' that matches gives index 0 to 3. With no match, indexiva stays 0, so summary row 0 is
        ' changed.
        Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString.ToString.Replace(".", ",")
            Case Principale.IVA1.Text
                indexiva = 0
                valoreiva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                indexiva = 1
                valoreiva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                indexiva = 2
                valoreiva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                indexiva = 3
                valoreiva = Principale.IVA4.Text
        End Select

        'SOTTRAGGO DALLA TABELLA LE MODIFICHE' PRECEDENTI
        DataGridView2.Rows(indexiva).Cells(0).Value = Math.Round(CDbl((DataGridView2.Rows(indexiva).Cells(0).Value.ToString.Replace(".", ","))) - (CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value.ToString.Replace(".", ","))), 2, MidpointRounding.AwayFromZero)
        ' Together with the line above, DataGridView2 columns 0, 2 and 3 lose the row's cells 5, 7
        ' and 8. Each result is rounded to two decimals, and column 1 is left as is.
        DataGridView2.Rows(indexiva).Cells(2).Value = Math.Round(CDbl((DataGridView2.Rows(indexiva).Cells(2).Value.ToString.Replace(".", ","))) - CDbl((DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString.Replace(".", ","))), 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(indexiva).Cells(3).Value = Math.Round(CDbl((DataGridView2.Rows(indexiva).Cells(3).Value.ToString.Replace(".", ","))) - (CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value.ToString.Replace(".", ","))), 2, MidpointRounding.AwayFromZero)

        ' In DataGridView3 row 0, column 0 loses the row's cell 7 and column 1 loses its cell 8,
        ' so the overall totals no longer include this row.
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(CDbl((DataGridView3.Rows(0).Cells(0).Value.ToString.Replace(".", ","))) - CDbl((DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString.Replace(".", ","))), 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(CDbl((DataGridView3.Rows(0).Cells(1).Value.ToString.Replace(".", ","))) - (CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value.ToString.Replace(".", ","))), 2, MidpointRounding.AwayFromZero)

        TextBox162.Text = TextBox162.Text.Replace(".", ",")
        If UBound(Split(TextBox162.Text, ",")) = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = TextBox158.Text.ToString.Replace(".", ",")
        ' Unlike inserisciriga, the quantity is stored as typed, without passing through
        ' ControlloDecimali.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox157.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ""
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox156.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(10).Value = TextBox168.Text

        Dim totriga As Double
        Double.TryParse(TextBox162.Text, totriga)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = (Math.Round(totriga, 2, MidpointRounding.AwayFromZero).ToString & Decimali).ToString.Replace(".", ",")
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = (Math.Round(totriga, 3, MidpointRounding.AwayFromZero).ToString & Decimali).ToString.Replace(".", ",")
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox4.Text

        If UBound(Split("0,00", ",")) = 1 Then
            Decimali = ""
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 0 & Decimali

        ' Here cell 5 is quantity times the two-decimal price in cell 4, with no rounding. It can
        ' carry more decimals than in inserisciriga: 1,5 × 10,33 gives 15,495, which the padding
        ' routine keeps unchanged.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString.Replace(".", ",")) * CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value.ToString.Replace(".", ","))
        pippo = CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value.ToString.Replace(".", ",")) - CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString.Replace(".", ","))

        Double.TryParse(TextBox162.Text.Replace(".", ","), totriga)
        totriga = Math.Round(totriga, 3, MidpointRounding.AwayFromZero).ToString & Decimali

        ' Same tax-inclusive formula as in inserisciriga, but it reads cells 6, 7, 9 and 1 as just
        ' rewritten from the inputs.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round((totriga + (CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString.Replace(".", ",")) * (CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString.Replace(".", ",")) / 100))) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString.Replace(".", ","), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".")

Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim myPathg As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(myPathg, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Pads amounts to two decimals in the current row and in both summary grids. Each value
    ''' follows the rule shown for the quantity.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim Decimali As Object = ""
        ' Quantity, taxable amount (cell 5) and line total (cell 8) are switched from dot to comma
        ' before padding. Cells 4 and 7 are padded as stored.
        Dim qta = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString.Replace(".", ",")
        ' With exactly one comma, one digit after it gets "0" ("12,5" to "12,50") and a trailing
        ' comma gets "00" ("12," to "12,00"). Two or more digits after the comma are kept
        ' ("12,345" stays). With no comma or several commas, ",00" is appended ("12" to "12,00").
        If UBound(Split(qta, ",")) = 1 Then
            If qta.LastIndexOf(",") = qta.Length - 2 Then
                Decimali = "0"
            ElseIf qta.LastIndexOf(",") = qta.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = qta & Decimali

        Dim val As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(val, ",")) = 1 Then
            If val.LastIndexOf(",") = val.Length - 2 Then
                Decimali = "0"
            ElseIf val.LastIndexOf(",") = val.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = val & Decimali

        Dim Prezzo As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value.ToString.Replace(".", ",")
        Decimali = ""
        If UBound(Split(Prezzo, ",")) = 1 Then
            If Prezzo.LastIndexOf(",") = Prezzo.Length - 2 Then
                Decimali = "0"
            ElseIf Prezzo.LastIndexOf(",") = Prezzo.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = Prezzo & Decimali

        Dim source As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        Decimali = ""
        If UBound(Split(source, ",")) = 1 Then
            If source.LastIndexOf(",") = source.Length - 2 Then
                Decimali = "0"
            ElseIf source.LastIndexOf(",") = source.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = source & Decimali

        Dim pippo As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value.ToString.Replace(".", ",")
        Decimali = ""
        If UBound(Split(pippo, ",")) = 1 Then
            If pippo.LastIndexOf(",") = pippo.Length - 2 Then
                Decimali = "0"
            ElseIf pippo.LastIndexOf(",") = pippo.Length - 1 Then
                Decimali = "00"
            Else
                Decimali = ""
            End If
        Else
            Decimali = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = pippo & Decimali

        'RIEPILOGO
        Dim source2 As String = ""
        ' DataGridView2 must have at least four rows and four columns. Column 1 is skipped, so
        ' only columns 0, 2 and 3 are padded.
        For rows As Integer = 0 To 3
            For columns As Integer = 0 To 3
                If columns <> 1 Then
                    source2 = DataGridView2.Rows(rows).Cells(columns).Value
                    Decimali = ""
                    If UBound(Split(source2, ",")) = 1 Then
                        If source2.LastIndexOf(",") = source2.Length - 2 Then
                            Decimali = "0"
                        ElseIf source2.LastIndexOf(",") = source2.Length - 1 Then
                            Decimali = "00"
                        Else
                            Decimali = ""
                        End If
                    Else
                        Decimali = ",00"
                    End If
                    DataGridView2.Rows(rows).Cells(columns).Value = source2 & Decimali
                End If
            Next
        Next
        source2 = ""
        ' Both total cells of DataGridView3 row 0 get the same padding rule, so that grid needs at
        ' least one row and two columns.
        For columns As Integer = 0 To 1
            source2 = DataGridView3.Rows(0).Cells(columns).Value
            Decimali = ""
            If UBound(Split(source2, ",")) = 1 Then
                If source2.LastIndexOf(",") = source2.Length - 2 Then
                    Decimali = "0"
                ElseIf source2.LastIndexOf(",") = source2.Length - 1 Then
                    Decimali = "00"
                Else
                    Decimali = ""
                End If
            Else
                Decimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(columns).Value = source2 & Decimali
        Next

    End Sub
    ''' <summary>
    ''' Loads the clicked row into the input boxes so that modificariga can later rewrite it.
    ''' Nothing happens on an empty grid.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount <> 0 Then
            TextBox158.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
            TextBox157.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString.Replace(".", ",")
            TextBox156.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
            ' The three-decimal price from cell 9 is loaded, not the two-decimal cell 4.
            TextBox162.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
            ' TextBox5 gets the tax-inclusive unit price, the line total divided by the quantity.
            ' With the earlier example, 24.4 / 2 gives 12,2.
            TextBox5.Text = Math.Round(CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value.ToString.Replace(".", ",")) / CDbl(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero)
            ComboBox4.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            ' Button10 is shown only after a row has been loaded, and a right-click in MouseDown
            ' hides it again.
            Button10.Visible = True
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    ''' <summary>
    ''' Only a hint shown for an empty grid, since rows are added through the input fields.
    ''' </summary>
    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every mouse press over the grid, not only on right-clicks. The padding and the XML
    ''' refresh below happen for any button.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo Errore
        ' A right-click asks for confirmation, showing the row's description from cell 3.
        ' AggiornaTotaliAssoluta is called only after the row is gone, and Button10 is hidden
        ' whether or not the user confirms.
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & DataGridView1.CurrentRow.Cells(3).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                AggiornaTotaliAssoluta()
            End If
            Button10.Visible = False
        End If

        ' Padding works on the current row, so it is skipped once the last row has been deleted.
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If

        VisualizzazioneXML()

Errore:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim myPathg As String = Application.StartupPath & "\" & "Error.log"
            File.AppendAllText(myPathg, DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Colours TextBox6 by whether its length fits the transmission type, and refreshes the XML
    ''' view on every change.
    ''' </summary>
    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        If TipoTrasmissione = "PA12" Then
            ' With TipoTrasmissione "PA12", any six-character text is white (e.g. "ABC123"), while
            ' "ABC12" is red. Otherwise seven characters are needed, so "1234567" is white.
            If TextBox6.Text <> "999999" And TextBox6.Text.Length() <> 6 Then
                TextBox6.BackColor = Color.Red
            Else
                TextBox6.BackColor = Color.White
            End If
        Else
            If TextBox6.Text <> "0000000" And TextBox6.Text.Length() <> 7 Then
                TextBox6.BackColor = Color.Red
            Else
                TextBox6.BackColor = Color.White
            End If
        End If
        VisualizzazioneXML()
    End Sub

End Class
