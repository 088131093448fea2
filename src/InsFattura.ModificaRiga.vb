' Edits the selected invoice line in DataGridView1 from the form's input controls and keeps two
' summaries in step: the per-rate rows in DataGridView2 and the overall totals in DataGridView3.
' The old line's amounts are first taken out of both summaries, while its old VAT rate is still in
' the row. Then the row is rewritten and its net and gross amounts are recomputed. A second
' handler fills TextBox13 with the ARTIVA text for the code picked in ComboBox6, using the shared
' objConnection.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class InsFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any runtime error jumps to errHandler. The function then returns False if the error struck
    ''' before the return value was set to True, and True if it struck after that point.
    ''' </summary>
    Private Function modificariga() As Boolean
        On Error GoTo errHandler

        Dim IVARIGA As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        Dim IVA As Integer
        Dim INDICE As Integer = 0
        ' The old rate in column 6 is matched against the four rates on Principale to pick the
        ' DataGridView2 row. A rate that matches none of them leaves INDICE at 0, so the first
        ' summary row is reduced.
        If IVARIGA = Principale.IVA1.text Then
            INDICE = 0
            IVA = Principale.IVA1.text
        ElseIf IVARIGA = Principale.IVA2.text Then
            INDICE = 1
            IVA = Principale.IVA2.text
        ElseIf IVARIGA = Principale.IVA3.text Then
            INDICE = 2
            IVA = Principale.IVA3.text
        ElseIf IVARIGA = Principale.IVA4.text Then
            INDICE = 3
            IVA = Principale.IVA4.text
        End If

        ' A discount that is no number stops here, before anything changes; False tells Button10
        ' not to add the line to the totals again.
        Dim SCONTORIGA As Double = CDbl(TextBox14.Text)
        modificariga = True

        ' The old row's column 5, 7 and 8 amounts are subtracted from the rate row's columns 0, 2
        ' and 3, with each result rounded to cents and halves rounded away from zero. This must
        ' happen before the row is overwritten below.
        DataGridView2.Rows(INDICE).Cells(0).Value = Math.Round(DataGridView2.Rows(INDICE).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(INDICE).Cells(2).Value = Math.Round(DataGridView2.Rows(INDICE).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(INDICE).Cells(3).Value = Math.Round(DataGridView2.Rows(INDICE).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        ' The overall totals lose the old discount (column 7) and the old gross amount (column 8)
        ' in the same way.
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)


        controlloartiva()

        Dim sp As Object
        ' Text with exactly one comma already shows decimals and gets no suffix. "12" splits into
        ' one part, so UBound is 0 and ",00" is appended to give "12,00", while "12,5" stays as
        ' typed.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            sp = ""
        Else
            sp = ",00"
        End If
        'sostituisco i valori del DataGridView1 con quelli modificati
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text

        Dim PREZZO As Double
        ' A price that does not parse leaves PREZZO at 0 rather than raising an error.
        Double.TryParse(TextBox12.Text, PREZZO)

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(PREZZO, 2, MidpointRounding.AwayFromZero).ToString & sp

        ' Column 9 keeps the price at three decimals, and the gross calculations below read it
        ' instead of column 4.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(PREZZO, 3, MidpointRounding.AwayFromZero).ToString & sp

        ' A rate of "0" or any non-numeric text stores 0 as the rate, sets ARTIVA to 1 and
        ' disables ComboBox6.
        If ComboBox3.Text = "0" Or IsNumeric(ComboBox3.Text) = False Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            sp = ""
        Else
            sp = ",00"
        End If
        ' A non-numeric or empty TextBox14 already raised an error above, before the totals were
        ' reduced.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1.0 * CDbl(TextBox14.Text) & sp
        ' The net amount is quantity times the two-decimal price, converted late-bound from the
        ' cell contents.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value)

        Dim TOTALEDATABELLA As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        ' The whole value is tested, so a discount of 0.5 takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            ' INSERISCO LO SCONTO MAGGIORATO NELLA DATA GRID
            Dim Perc As Double
            Dim SCto As Double
            Dim PrezzoIva As Double
            Dim Sconto As Double
            Dim PU As Double
            Dim x As Integer
            Dim y As Object
            ' Sconto holds the three-decimal price, PrezzoIva the discount, PU the quantity and x
            ' the rate. VAT is charged on the unit price less that unit's share of the discount,
            ' and then the whole discount is taken off the line. For example, price 10, quantity
            ' 2, discount 4 and rate 22 give (10 + (10 - 2) * 0.22) * 2 - 4 = 19.52.
            Sconto = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            PrezzoIva = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            PU = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            x = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value

            PerC = Math.Round(Sconto * PU - PrezzoIva, 2, MidpointRounding.AwayFromZero)
            SCto = Math.Round(PerC * x / 100, 2, MidpointRounding.AwayFromZero)
            'TOTALE = arrotonda(prezzo iva+ (prezzo iva - importo piu iva /prezzo unitario ) * iva /100)*pu - importo piu iva
            y = Math.Round(((Sconto + (Sconto - PrezzoIva / PU) * x / 100)) * PU - PrezzoIva, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = y


        Else

            ' With no discount, the gross is the price plus VAT on the column 9 price, less column
            ' 7, rounded and then multiplied by quantity. Price 10, rate 22 and quantity 3 give
            ' 12.2 * 3 = 36.6.
            Double.TryParse(TextBox12.Text, PREZZO)

            PREZZO = Math.Round(PREZZO, 3, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(((PREZZO + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)


        End If

' A run without errors also reaches this label, so Err.Number tells the two cases apart. On an
' error the user is told, and a dated line with the error number and description is appended to
' Error.log in the startup folder.
errHandler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                     "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim FILELOG As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(FILELOG, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        Else
        End If

    End Function

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' The shared connection is opened only if it is closed, and it is closed again at the end
        ' even if it was already open on entry.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        Dim cmd As OleDbCommand
        Dim drContoCorrente As OleDbDataReader

        Dim riferimento As String = ComboBox6.Text
        ' OleDb binds ? placeholders by position, so the parameter name has no effect. The
        ' CONTENUTO of the first row read is shown.
        Dim sSql = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?"
        cmd = New OleDbCommand(sSql, objConnection)
        cmd.Parameters.AddWithValue("@ARTIVA", riferimento)

        drContoCorrente = cmd.ExecuteReader
        drContoCorrente.Read()

        TextBox13.Text = drContoCorrente(0).ToString
        drContoCorrente.Close()


        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

End Class
