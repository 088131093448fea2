' Edits the line items of an order form. Values typed or looked up in the input controls become a
' row of DataGridView1, and each row's line amount (column 5), discount (column 7) and
' tax-inclusive total (column 8) are added to one of four rate rows of DataGridView2 and to the
' single row of DataGridView3. Deleting a row with a right-click subtracts the same three amounts
' from the same footer cells, so the footers stay the sum of the remaining lines. Clicking a row
' copies it back into the inputs, and choosing a code in ComboBox5 fills description and price
' from the Materiale table over the shared objConnection. Procedures using On Error GoTo L0 report
' any failure in a message box and append it to Error.log in the application folder.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets ComboBox5_SelectedIndexChanged attach through its Handles clause; the text
    ''' chosen here goes into column 2 of each new row and is the CodInterno key for the material
    ''' lookup.
    ''' </summary>
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Cleared together with the other customer fields by cancelladaticliente.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Reads only the last row of DataGridView1, so it belongs after inserisciriga has filled that
    ''' row; it adds column 5 to footer column 0, column 7 to footer column 2 and DataGridView3
    ''' column 0, and column 8 to footer column 3 and DataGridView3 column 1, picking the
    ''' DataGridView2 row from the rate text in ComboBox3.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo L0
        Dim aliquotanum As Integer
        Dim aliquotastr As String
        Dim riganum As Integer = 0

        '/////////////////////////////////////////////////////////////////////////////////////AGGIORNA LE TASSE E IMPONIBILI
        aliquotastr = ComboBox3.Text
        ' FIVA1 to FIVA4 map to footer rows 0 to 3 in order; rate text matching none of them
        ' leaves riganum at 0, so such a line is added to the first footer row.
        Select Case aliquotastr
            Case FIVA1
                riganum = 0
                aliquotanum = FIVA1
            Case FIVA2
                riganum = 1
                aliquotanum = FIVA2
            Case FIVA3
                riganum = 2
                aliquotanum = FIVA3
            Case FIVA4
                riganum = 3
                aliquotanum = FIVA4
        End Select
        '//////////////////////////////////////////////////AGGIORNA TOTale imponibile

        DataGridView2.Rows(riganum).Cells(0).Value = (DataGridView2.Rows(riganum).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        '//////////////////////////////////////////////////AGGIORNA TOTALE IMPONIBILE NETTO
        DataGridView2.Rows(riganum).Cells(2).Value = DataGridView2.Rows(riganum).Cells(2).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        '//////////////////////////////////////////////////AGGIORNA TOTALE iva
        DataGridView2.Rows(riganum).Cells(3).Value = (DataGridView2.Rows(riganum).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        '////////////////////////////////////////////////////////////////////////////////////aggiorna totale sconto
        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        ' Footer cells can hold strings such as "0,00", so a cell is multiplied by 1 to make it
        ' numeric under late binding; adding two string cells without that would join the text
        ' instead of summing it.
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)
' Reached after a normal run too, with Err.Number still 0 so nothing is shown; after a runtime
' error the remaining footer updates are skipped.
L0:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim writer As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(writer, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Appends one row to DataGridView1 from the input controls and computes its amounts,
    ''' addressing the new row as Rows.Count - 1 throughout; footers are left to aggiornatotali,
    ''' which reads this same last row.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo L0
        '/////////////////////////////////////////////////////////////////////////////////////AGGIUNGE RIGA
        Dim rep As Object
        Dim totrg1 As Double
        Dim totrg2 As Double
        Dim ivarg As Integer
        Dim impostarg As Double
        Dim impostarg2 As Double
        Dim imponibilerg As Double
        Dim ivaimportorg As Double
        Dim totalerg As Object
        Dim pesodouble As Double

        DataGridView1.Rows.Add(1)
        ' Only when the typed price has exactly one comma is no suffix added; otherwise ",00" is
        ' appended. Example: "12" becomes "12,00" in column 4, while "12,5" stays "12,5" under a
        ' culture whose decimal separator is the comma.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            rep = ""
        Else
            rep = ",00"
        End If
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        ' If the text does not parse, TryParse leaves pesodouble at 0 and both price columns
        ' become "0,00".
        Double.TryParse(TextBox12.Text, pesodouble)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(pesodouble, 2, MidpointRounding.AwayFromZero).ToString & rep
        ' Column 9 keeps three decimals against two in column 4; the tax computations below and
        ' the row-click copy read column 9, while the line amount uses column 4.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(pesodouble, 3, MidpointRounding.AwayFromZero).ToString & rep
        '//////////////////////////////////////////////////////////////////////////////AGGIUNGE ALIQUOTA
        If ComboBox3.Text = "0" Then
            ' A rate of "0" is stored as the number 0 and sets ARTIVA to 1 with ComboBox6
            ' disabled, the same state controlloartiva sets while any row still has rate 0.
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        '//////////////////////////////////////////////////////////////////////////////SCONTO
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            rep = ""
        Else
            rep = ",00"
        End If
        ' The discount is converted to a number and back, so "5" is stored as "5,00"; empty or
        ' non-numeric text raises an error that jumps to L0, leaving the row partly filled. The
        ' line amount that follows in column 5 is column 1 times column 4, e.g. 3 × "12,00" = 36.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = (1 * TextBox14.Text) & rep
        '//////////////////////////////////////////////////AGGIORNA TOTALE RIGA
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value
        '//////////////////////////////////////////////////////////////////////////////IMPONIBILE

        totrg1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
        '///////////////////////////////////////////////////////////////////////////////IF LO SCONTO è PIU DI ZERO
        If CDbl(TextBox14.Text) <> 0 Then
            ' With a discount, column 8 works out to (column 9 × column 1 − discount) × (1 +
            ' rate/100), the discount being one amount for the whole line. Example: price 10,
            ' column 1 = 3, discount 6, rate 20 gives (10 + (10 − 2) × 0.2) × 3 − 6 = 28.8, equal
            ' to (30 − 6) × 1.2.
            totrg2 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            impostarg2 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            impostarg = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            ' ivarg is an Integer, so the rate text in column 6 is converted here; non-numeric
            ' text raises an error that ends at L0.
            ivarg = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

            imponibilerg = Math.Round(totrg2 * impostarg - impostarg2, 2, MidpointRounding.AwayFromZero)
            ivaimportorg = Math.Round((imponibilerg * ivarg) / 100, 2, MidpointRounding.AwayFromZero)
            totalerg = Math.Round(((totrg2 + (totrg2 - (impostarg2 / impostarg)) * ivarg / 100) * impostarg - impostarg2), 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = totalerg
        Else
            '//////////////////////////////////////////////////SE lo sconto è zero allora

            Double.TryParse(TextBox12.Text, pesodouble)
            ' Without a discount, unit price plus tax is rounded to cents before being multiplied
            ' by column 1. Example: price 10, rate 20, column 1 = 3 gives round(10 + 10 × 0.2 − 0)
            ' × 3 = 36.
            pesodouble = Math.Round(pesodouble, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round((pesodouble + (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100))) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
' Err.Number is 0 on a normal run, so the message and log entry appear only after an error.
L0:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim writer As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(writer, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Empties the line-entry inputs so the next line starts blank.
    ''' </summary>
    Private Sub cancellariga()
        '/////////////////////////////////////////////////////////////////////////////////////CANCELLA RIGA
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        '/////////////////////////////////////////////////////////////////////////////////////COPIA DA DATAGRID A CAMPi DI TESTO
        If DataGridView1.RowCount = 0 Then
        Else
            ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString()
            TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString()
            ' ComboBox5 is set before TextBox11 and TextBox12 because a change of its selection
            ' raises ComboBox5_SelectedIndexChanged, which overwrites those two boxes from the
            ' database; setting them afterwards keeps the row's own values.
            ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString()
            TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString()
            ' TextBox12 receives the three-decimal price from column 9, not the two-decimal column
            ' 4.
            TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString()
            ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString()
            TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString()
            Button2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' MouseDown fires for every button, so the delete prompt is limited to the right button;
    ''' controlloartiva and, when rows remain, sistemadecimaliMOD still run after any press,
    ''' including left clicks and a No answer.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo L0
        Dim rigapiede As String
        Dim riganum As Integer
        Dim riganum2 As Integer
        Dim contariga As Integer
        '/////////////////////////////////////////////////////////////////////////////////////CANCELLA RIGA
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then
            Select Case MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, vbYesNo)
                Case MsgBoxResult.Yes
                    '==========================================================================IF RIMUOVI SOTTRAI A TOTALI PIEDE
                    riganum = 0
                    ' The rate text picks the footer row to subtract from: "Esente" 0, "4" 1, "10"
                    ' 2, "20" 3, and any other text, including a stored 0, falls to row 0.
                    ' Deletion reverses insertion only when this lookup and the FIVA lookup in
                    ' aggiornatotali land on the same row.
                    rigapiede = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Select Case rigapiede
                        Case "Esente"
                            riganum = 0
                            riganum2 = 0
                        Case "4"
                            riganum = 1
                            riganum2 = 4
                        Case "10"
                            riganum = 2
                            riganum2 = 10
                        Case "20"
                            riganum = 3
                            riganum2 = 20
                    End Select
                    '//////////////////////////////////////////////////AGGIORNA TOTale imponibile
                    DataGridView2.Rows(riganum).Cells(0).Value = Math.Round(DataGridView2.Rows(riganum).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    '//////////////////////////////////////////////////AGGIORNA TOTALE IMPONIBILE NETTO
                    DataGridView2.Rows(riganum).Cells(2).Value = Math.Round(DataGridView2.Rows(riganum).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    '//////////////////////////////////////////////////AGGIORNA TOTALE iva
                    DataGridView2.Rows(riganum).Cells(3).Value = Math.Round(DataGridView2.Rows(riganum).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    '//////////////////////////////////////////////////AGGIORNA TOTALE sconto
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    ' Columns 5, 7 and 8 are subtracted from the cells aggiornatotali added them
                    ' to, each result rounded to two decimals; this has to happen before RemoveAt,
                    ' while CurrentRow still points at the row.
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    '//////////////////////////////////////////////////////////////////////////////////////////
                    DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
                    '///////////////////////////////////////////////////////////////////////////////////IF contatore dgv=0 allora azzera
                    If DataGridView1.Rows.Count = 0 Then
                        ' With no rows left, all footers are reset to "0,00" strings instead of
                        ' keeping computed remainders, and Button6 is disabled.
                        For contariga = 0 To 3
                            DataGridView2.Rows(contariga).Cells(0).Value = "0,00"
                            DataGridView2.Rows(contariga).Cells(2).Value = "0,00"
                            DataGridView2.Rows(contariga).Cells(3).Value = "0,00"
                        Next
                        DataGridView3.Rows(0).Cells(0).Value = "0,00"
                        DataGridView3.Rows(0).Cells(1).Value = "0,00"
                        Button6.Enabled = False
                    End If
                Case MsgBoxResult.No
            End Select
            Button2.Visible = False
        End If
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If
L0:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim writer As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(writer, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' The first row with rate "0" sets ARTIVA to 1, shows ComboBox6 disabled with TextBox13,
    ''' Label17 and Label18, and ends the loop; each other row resets ARTIVA to 0 and hides them.
    ''' With no rows the loop does not run and the previous state is kept.
    ''' </summary>
    Private Sub controlloartiva()
        '////////////////////////////////////////////////////////////////////////////////CONTROLLO SE Ce ARI TRAIZIONE
        Dim contadgv As Integer
        For contadgv = 0 To DataGridView1.RowCount - 1
            ' A rate stored as the number 0 by inserisciriga still equals "0" here, because late
            ' binding compares a number with a string numerically.
            If DataGridView1.Rows(contadgv).Cells(6).Value = "0" Then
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

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        '/////////////////////////////////////////////////////////////////////////////////////CANCELLA RIGA
        If MsgBox("Cancellare tutte le righe dell'ordinazione?", vbYesNo) = vbYes Then
            ' Runs only after a Yes answer.
            cancellafattura()
        End If
    End Sub

    ''' <summary>
    ''' Empties the grid, resets the four rate rows and the DataGridView3 row to "0,00" strings,
    ''' clears the customer fields and hides Button2.
    ''' </summary>
    Private Sub cancellafattura()
        '/////////////////////////////////////////////////////////////////////////////////////CANCELLA FATTURA
        DataGridView1.Rows.Clear()
        For i = 0 To 3
            DataGridView2.Rows(i).Cells(0).Value = "0,00"
            DataGridView2.Rows(i).Cells(2).Value = "0,00"
            DataGridView2.Rows(i).Cells(3).Value = "0,00"
        Next
        DataGridView3.Rows(0).Cells(0).Value = "0,00"
        DataGridView3.Rows(0).Cells(1).Value = "0,00"
        cancelladaticliente()
        Button2.Visible = False
    End Sub

    Private Sub cancelladaticliente()
        '/////////////////////////////////////////////////////////////////////////////////////CANCELLa DATI DEL CLIENTE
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

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Marking every key press handled stops typing into ComboBox4, so its value changes only
        ' by choosing from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled at the moment a
        ' ComboBox4 entry is chosen.
        If Button3.Enabled And Button5.Enabled Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A new PrintDialog replaces PrintDialog1 on each click before being shown modally.
        PrintDialog1 = New PrintDialog
        PrintDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens objConnection only if it is closed, reads the first Materiale row whose CodInterno
    ''' matches the chosen code, and copies its columns 1 and 4, by position in SELECT *, into
    ''' TextBox11 and TextBox12, so the table's column order decides what is copied.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo L0
        If (objConnection.State = ConnectionState.Closed) Then
            objConnection.Open()
        End If
        Dim codi As String
        codi = ComboBox5.Text
        Dim sql As String = "SELECT * FROM Materiale WHERE CodInterno=@codi"
        Dim cmd As New MySqlCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@codi", codi)
        Dim dr As MySqlDataReader = cmd.ExecuteReader
        ' If no row matches, Read returns False and reading dr(1) raises an error, sending control
        ' to L0.
        dr.Read()
        TextBox11.Text = dr(1).ToString
        TextBox12.Text = dr(4).ToString
        dr.Close()

        If (objConnection.State = ConnectionState.Open) Then
            objConnection.Close()
        End If
L0:
        If Err.Number Then
            ' dr is Nothing when the error came before ExecuteReader returned, hence the check;
            ' the connection is closed so objConnection is not left open after a failure.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            If (objConnection.State = ConnectionState.Open) Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim writer As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(writer, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '/////////////////////////////////////////////////////////////////////////////////////Modifica ORDINAZIONE
        emettifattura()
        MsgBox("Ordinazione modificata")
    End Sub

End Class
