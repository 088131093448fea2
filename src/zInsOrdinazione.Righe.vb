' Builds and edits the lines of an order in DataGridView1 and keeps two summary grids in step with
' them. DataGridView2 has one row per VAT rate, matched against Principale's IVA1 to IVA4 fields,
' holding amount, discount and taxed total in columns 0, 2 and 3; DataGridView3 row 0 holds the
' overall discount and taxed total. inserisciriga fills a new last row from the entry controls,
' and aggiornatotali then reads that last row, so it depends on inserisciriga having run first. A
' right-click deletion subtracts a line from the same summary cells. ARTIVA and several extra
' controls track whether any line has rate 0.
Imports MySql.Data.MySqlClient
Imports System.Math

Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown and hidden together with ComboBox6 by controlloartiva, and visible only while some
    ''' line has rate 0.
    ''' </summary>
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label

    ''' <summary>
    ''' Adds the last line of DataGridView1 to the totals: column 5 goes to the rate row's column 0,
    ''' column 7 to its column 2 and to DataGridView3 column 0, and column 8 to its column 3 and to
    ''' DataGridView3 column 1. The rate row comes from ComboBox3, not from the line's column 6, so
    ''' the combo must still hold the rate the line was inserted with.
    ''' </summary>
    Private Sub aggiornatotali()
        On Error GoTo Swart

        Dim st As Integer
        Dim ivast As Integer = 0

        st = CInt(DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value)
        ' Compares the ComboBox3 text with IVA1 to IVA4; when nothing matches, ivast keeps its
        ' initial 0 and the line is added to the first row.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                ivast = 0
            Case Principale.IVA2.Text
                ivast = 1
            Case Principale.IVA3.Text
                ivast = 2
            Case Principale.IVA4.Text
                ivast = 3
        End Select

        DataGridView2.Rows.Item(ivast).Cells(0).Value = (DataGridView2.Rows.Item(ivast).Cells(0).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value) * 1
        ' Multiplying by 1 turns the cell value into a number before +=, so a text cell such as
        ' "4,00" is added numerically.
        DataGridView2.Rows.Item(ivast).Cells(2).Value += (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView2.Rows.Item(ivast).Cells(3).Value = (DataGridView2.Rows.Item(ivast).Cells(3).Value + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value) * 1
        DataGridView3.Rows.Item(0).Cells(0).Value += (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value * 1)
        DataGridView3.Rows.Item(0).Cells(1).Value += (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value * 1)

' On success, execution falls through to this label with Err.Number 0 and nothing happens. After
' an error it shows the number and appends one line with the date, hour:minute, error number and
' description to Error.log in the startup folder. Cells updated before the failing statement keep
' their new values.
Swart:
        If Err.Number <> Nothing Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sPath As String
            sPath = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(sPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & CStr(Date.Now.Hour) & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If


    End Sub

    ''' <summary>
    ''' Does the same additions as aggiornatotali, but from DataGridView1's current row, so the
    ''' selected line must be the one to add. A rate text that CInt cannot convert raises an error
    ''' in the Select, before any total changes.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo Swart
        Dim aliqIVA As Integer
        Dim ivast As Integer = 0

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                ivast = 0
                aliqIVA = CInt(Principale.IVA1.Text)

            Case Principale.IVA2.Text
                ivast = 1
                aliqIVA = CInt(Principale.IVA2.Text)
            Case Principale.IVA3.Text
                ivast = 2
                aliqIVA = CInt(Principale.IVA3.Text)
            Case Principale.IVA4.Text
                ivast = 3
                aliqIVA = CInt(Principale.IVA4.Text)
        End Select

        DataGridView2.Rows.Item(ivast).Cells(0).Value = (DataGridView2.Rows.Item(ivast).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows.Item(ivast).Cells(2).Value += (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows.Item(ivast).Cells(3).Value = (DataGridView2.Rows.Item(ivast).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows.Item(0).Cells(0).Value += (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows.Item(0).Cells(1).Value += (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

Swart:
        If Err.Number <> Nothing Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sPath As String
            sPath = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(sPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & CStr(Date.Now.Hour) & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If


    End Sub


    ''' <summary>
    ''' Appends one row and fills it from the entry controls. Column 1 holds the quantity, 2 the
    ''' description, 4 and 9 the TextBox12 price rounded to 2 and 3 places, 5 the quantity times
    ''' column 4, 6 the rate, 7 the discount and 8 the taxed line total. It does not touch the
    ''' summary grids.
    ''' </summary>
    Private Sub inserisciriga()
        On Error GoTo Swart
        DataGridView1.Rows.Add(1)

        Dim _ultimareg
        ' Split gives two parts (UBound 1) only when the price text has exactly one comma, and
        ' only then is ",00" left off. For example, "12" becomes "12,00", and "12,5" stays "12,5"
        ' with a comma decimal separator. Text with no comma or with two commas gets the suffix.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            _ultimareg = ""
        Else
            _ultimareg = ",00"
        End If

        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Dim tmpPre As Double
        ' A price that fails to parse leaves tmpPre at 0, so columns 4 and 9 hold a zero value
        ' instead of raising an error.
        Double.TryParse(TextBox12.Text, tmpPre)
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value = Math.Round(tmpPre, 2, MidpointRounding.AwayFromZero).ToString() & _ultimareg
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value = Math.Round(tmpPre, 3, MidpointRounding.AwayFromZero).ToString() & _ultimareg
        ' A rate of "0" stores the integer 0, sets ARTIVA to 1 and disables ComboBox6, which is
        ' the same state controlloartiva sets when it finds such a line.
        If Me.ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            Me.ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If


        ' Applies the same one-comma test to the discount text in TextBox14.
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            _ultimareg = ""
        Else
            _ultimareg = ",00"
        End If

        ' Multiplying by 1 converts the discount to a number. An empty or non-numeric TextBox14
        ' raises an error here, so the handler runs while the new row holds only columns 0 to 4, 6
        ' and 9.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value = CDbl(1 * TextBox14.Text) & _ultimareg

        ' Multiplies the quantity text by the price text with late binding; with comma decimals,
        ' "3" and "10,00" give 30.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value * DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Value

        'importo senza sconto
        Dim Tot1 As Double
        Tot1 = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Value - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value


        'CALCOLO iva
        If CDbl(TextBox14.Text) <> 0 Then

            Dim ivadopo As Double
            Dim prezzoUn As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value
            Dim scontoRiga As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value
            Dim qta As Double = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value
            Dim aliquota As Integer = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value

            ivadopo = prezzoUn * qta - scontoRiga
            Dim ivacalcolo1 As Double = Math.Round(ivadopo, 2, MidpointRounding.AwayFromZero)
            Dim ivacalcolo2 As Double = Math.Round(((ivacalcolo1) * aliquota / 100), 2, MidpointRounding.AwayFromZero)


            ' With a discount, the rate is applied to the discounted net, because (price + (price
            ' - discount/qty) * rate/100) * qty - discount equals (price*qty - discount) * (1 +
            ' rate/100). For example, price 10, qty 2, discount 4 and rate 22 give (10 + 8*0.22)*2
            ' - 4 = 19.52, which is 16 net plus 3.52 VAT.
            Dim ivacalcolo3 As Object = Math.Round(((prezzoUn + ((prezzoUn - (scontoRiga / qta)) * aliquota) / 100) * qta - scontoRiga), 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = ivacalcolo3
        Else
            'IVA PREZZO UNITARIO Es 1x11,15=12,2
            'calcolo iva se sconto=0
            Double.TryParse(TextBox12.Text, tmpPre)
            ' Without a discount, the taxed unit price is rounded to 2 places first, then
            ' multiplied by the quantity and rounded again. For example, price 10 at rate 22 gives
            ' 12.20, and times 3 that is 36.60. Rounding per unit can differ by a cent from
            ' rounding the line total.
            Dim newPre As Double = Math.Round(tmpPre, 3, MidpointRounding.AwayFromZero)
            Dim _iva As Double = newPre
            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round(Math.Round((CDbl(_iva) + DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(9).Value * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * (DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value), 2, MidpointRounding.AwayFromZero)
        End If

Swart:
        If Err.Number <> Nothing Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sPath As String
            sPath = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(sPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & CStr(Date.Now.Hour) & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If


    End Sub

    ''' <summary>
    ''' Clears the entry fields for the next line; ComboBox5 keeps its value.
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
    ''' Copies the current row back into the entry controls and shows Button10. The price comes from
    ''' column 9, the 3-place value rather than the 2-place column 4. The rate comes from column 6,
    ''' which reads "0" for a rate-0 line.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If DataGridView1.RowCount = 0 Then Exit Sub

        ComboBox2.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        TextBox12.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value.ToString
        ComboBox3.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        TextBox14.Text = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value.ToString

        Button10.Visible = True


    End Sub

    ''' <summary>
    ''' A right-click with at least one row asks for confirmation and then reverses the totals for
    ''' the current line. It subtracts columns 5, 7 and 8 from the rate row and from DataGridView3,
    ''' rounds each result to 2 places, and removes the line. Here the rate row comes from the
    ''' line's own column 6, not from ComboBox3.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo Swart
        If e.Button = Windows.Forms.MouseButtons.Right And DataGridView1.Rows.Count > 0 Then

            If MsgBox("Eliminare la riga selezionata? " & vbCrLf & "Descrizione: " & DataGridView1.CurrentRow.Cells(2).Value, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim ivaC As Integer
                Dim _ivint As Integer = 0

                ' Buckets here come from the IVA1..IVA4 fields, as when totals were added. An
                ' unmatched rate subtracts from the first row.
                Select Case DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
                    Case Principale.IVA1.Text
                        _ivint = 0
                        ivaC = 0

                    Case Principale.IVA2.Text
                        _ivint = 1
                        ivaC = 4
                    Case Principale.IVA3.Text
                        _ivint = 2
                        ivaC = 10
                    Case Principale.IVA4.Text
                        _ivint = 3
                        ivaC = 20

                End Select

                DataGridView2.Rows.Item(_ivint).Cells(0).Value = Math.Round((DataGridView2.Rows.Item(_ivint).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows.Item(_ivint).Cells(2).Value = Math.Round((DataGridView2.Rows.Item(_ivint).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView2.Rows.Item(_ivint).Cells(3).Value = Math.Round((DataGridView2.Rows.Item(_ivint).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

                DataGridView3.Rows.Item(0).Cells(0).Value = Math.Round((DataGridView3.Rows.Item(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
                DataGridView3.Rows.Item(0).Cells(1).Value = Math.Round((DataGridView3.Rows.Item(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)

                ' When the last line is gone, all four rate rows and both totals are reset to the
                ' text "0,00" rather than relying on the subtractions to reach zero, and Button6
                ' is disabled.
                If DataGridView1.Rows.Count = 0 Then

                    Dim zz As Integer
                    For zz = 0 To 3
                        DataGridView2.Rows.Item(zz).Cells(0).Value = "0,00"
                        DataGridView2.Rows.Item(zz).Cells(2).Value = "0,00"
                        DataGridView2.Rows.Item(zz).Cells(3).Value = "0,00"

                    Next
                    DataGridView3.Rows.Item(0).Cells(0).Value = "0,00"
                    DataGridView3.Rows.Item(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Hidden after any right-click, whether or not the deletion was confirmed.
            Button10.Visible = False
        End If

        ' Runs on every mouse-down with any button, so the rate-0 controls follow the remaining
        ' lines after each click.
        controlloartiva()
        If DataGridView1.Rows.Count > 0 Then
            sistemadecimaliMOD()
        End If


Swart:
        If Err.Number <> Nothing Then

            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim sPath As String
            sPath = Application.StartupPath & "\Error.log"
            IO.File.AppendAllText(sPath, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & CStr(Date.Now.Hour) & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub


    ''' <summary>
    ''' Shows the extra fields and disables ComboBox6 as soon as one line has rate 0, and otherwise
    ''' hides them. With no lines the check before the loop hides them.
    ''' </summary>
    Private Sub controlloartiva()

        Dim i As Integer
        If DataGridView1.RowCount = 0 Then
            ARTIVA = 0
            ComboBox6.Enabled = True
            ComboBox6.Visible = False
            TextBox13.Visible = False
            Label17.Visible = False
            Label18.Visible = False
        End If
        For i = 0 To DataGridView1.RowCount - 1
            ' The comparison is late-bound, so both the integer 0 stored by inserisciriga and the
            ' text "0" count as rate 0.
            If DataGridView1.Rows(i).Cells(6).Value = "0" Then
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
        Next i
    End Sub

    ''' <summary>
    ''' Clears the whole order only after a Yes, calling numerofattura before cancellatutto.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If MsgBox("Cancellare tutte le righe dell'ordinazione?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            numerofattura()
            cancellatutto()
        End If
    End Sub

End Class
