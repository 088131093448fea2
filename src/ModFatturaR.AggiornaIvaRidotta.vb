' Handles input events on the ModFatturaR form: it keeps ComboBox10 list-only, shows or hides a
' rate choice based on three text boxes, and splits a picked date into day, month and year before
' recalculating rows. MODrighe2 re-prices each DataGridView1 row whose column 6 value falls
' between FIVA2 and FIVA4 at the rate FIVA3. For each such row it takes the old amounts out of
' summary row 2 of DataGridView2 and row 0 of DataGridView3, then adds the new amounts back. It
' then rewrites the touched cells as text with two comma decimals, and logs any failure to
' Error.log.
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marking each key press handled stops typed characters from reaching ComboBox10, so its value
    ''' changes only by choosing from the list.
    ''' </summary>
    Private Sub ComboBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Each new selection in ComboBox10 refreshes through riempicombofatture.
    ''' </summary>
    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged

        riempicombofatture()
    End Sub


    ''' <summary>
    ''' The result depends on TextBox20, TextBox19 and TextBox21, but only edits to TextBox21
    ''' trigger it. PictureBox3, Label28 and both radio buttons are shown only when all three boxes
    ''' are filled. If TextBox20 is filled but either other box is empty, the controls hide and
    ''' RadioButton1 is selected. If TextBox20 is empty, they hide and RadioButton2 is selected.
    ''' </summary>
    Private Sub TextBox21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged

        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True

        Else
            PictureBox3.Visible = False
            Label28.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
        ' controlloradiobutton runs in all three cases, after the checked button has been set, so
        ' it sees the final choice.
        controlloradiobutton()

    End Sub

    ''' <summary>
    ''' The picked date is split into the day, shown in TextBox1, and the MESER and ANNOR values
    ''' before the rows are recalculated.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        TextBox1.Text = DateTimePicker1.Value.Day
        MESER = DateTimePicker1.Value.Month
        ANNOR = DateTimePicker1.Value.Year
        ' MODrighe runs before MODrighe2, so MODrighe2 starts from whatever MODrighe left in the
        ' grids.
        MODrighe()
        MODrighe2()
    End Sub
    ''' <summary>
    ''' Keeps the running totals in step with each re-priced row. The row's old columns 5, 7 and 8
    ''' are subtracted from DataGridView2 row 2 columns 0, 2 and 3, and its old columns 7 and 8 from
    ''' DataGridView3 row 0. The new amounts are then added back. Column 5 is not rewritten in
    ''' between, so its total changes only by rounding.
    ''' </summary>
    Private Sub MODrighe2()
        ' Any failure jumps to errore with earlier rows already rewritten. The normal path also
        ' falls through into errore.
        On Error GoTo errore

        If DataGridView1.RowCount > 0 Then
            For ABC As Integer = 0 To DataGridView1.RowCount - 1
                ' Only rows whose column 6 value lies strictly above FIVA2 and below FIVA4 are
                ' touched; the cell is passed through ToString before both comparisons.
                If DataGridView1.Rows(ABC).Cells(6).Value.ToString > FIVA2 And DataGridView1.Rows(ABC).Cells(6).Value.ToString < FIVA4 Then
                    Dim VERIFICA01, VERIFICA02, VERIFICA03, VERIFICA04 As String
                    Dim DECIMALI As Object
                    Dim FIVA, PUNTO As Integer
                    Dim PAZZO As Double
                    Dim PARZIALE, PARZIALE2 As Double
                    Dim FORZA As Integer
                    Dim BANANA, QUANTITA As Double
                    Dim TOTALERIGA As Object
                    Dim X, Y, Z As Integer

                    FORZA = 0
                    ' Summary row index 2 of DataGridView2 is the one adjusted for every matching
                    ' row.
                    FORZA = 2
                    FIVA = FIVA3
                    ' Price and quantity are read first, so a bad value stops the pass before the
                    ' totals change.
                    PAZZO = CDbl(DataGridView1.Rows(ABC).Cells(4).Value)
                    QUANTITA = CDbl(DataGridView1.Rows(ABC).Cells(1).Value)
                    ' From here on, a failure leaves the summary cells with this row's old amounts
                    ' removed and the new ones not yet added.
                    DataGridView2.Rows(FORZA).Cells(0).Value = Math.Round(DataGridView2.Rows(FORZA).Cells(0).Value - DataGridView1.Rows(ABC).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(FORZA).Cells(2).Value = Math.Round(DataGridView2.Rows(FORZA).Cells(2).Value - DataGridView1.Rows(ABC).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(FORZA).Cells(3).Value = Math.Round(DataGridView2.Rows(FORZA).Cells(3).Value - DataGridView1.Rows(ABC).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(ABC).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(ABC).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                    If UBound(Split(TextBox12.Text, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                        DECIMALI = ""
                    Else
                        DECIMALI = ",00"
                    End If
                    ' The new rate goes into column 6 first, so the branch used when column 7 is
                    ' zero reads the new rate back from the cell.
                    DataGridView1.Rows(ABC).Cells(6).Value = FIVA3
                    ' When column 7 is nonzero, it is subtracted from the row total and also
                    ' spread per unit before the rate is applied.
                    If DataGridView1.Rows(ABC).Cells(7).Value <> 0 Then
                        PAZZO = DataGridView1.Rows(ABC).Cells(4).Value
                        BANANA = DataGridView1.Rows(ABC).Cells(7).Value
                        QUANTITA = DataGridView1.Rows(ABC).Cells(1).Value
                        PUNTO = FIVA3

                        PARZIALE = Math.Round(PAZZO * QUANTITA - BANANA, 2, MidpointRounding.AwayFromZero) 'RICAVO SENZA FIVA
                        PARZIALE2 = Math.Round(PARZIALE * PUNTO / 100, 2, MidpointRounding.AwayFromZero) 'RICAVO FIVA

                        ' Example: price 10, quantity 2, column 7 = 4, rate 10 gives (10 + (10 -
                        ' 4/2) * 10/100) * 2 - 4 = 10.8 * 2 - 4 = 17.6, which is the net 16 plus
                        ' 1.6 of rate.
                        TOTALERIGA = Math.Round(((PAZZO + ((PAZZO - BANANA / QUANTITA) * PUNTO / 100)) * QUANTITA) - BANANA, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(ABC).Cells(8).Value = TOTALERIGA
                    Else
                        ' With column 7 at zero, the unit price plus rate is rounded to two
                        ' decimals before it is multiplied by quantity, and the product is not
                        ' rounded again. For example, price 10,333 at rate 10 gives 11,3663, which
                        ' rounds to 11,37 per unit and is then multiplied by quantity.
                        DataGridView1.Rows(ABC).Cells(8).Value = Math.Round((DataGridView1.Rows(ABC).Cells(4).Value + (DataGridView1.Rows(ABC).Cells(4).Value * (DataGridView1.Rows(ABC).Cells(6).Value / 100)) - DataGridView1.Rows(ABC).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(ABC).Cells(1).Value
                    End If
                    ' Adds the recalculated values back to the same summary row, rounded to two
                    ' decimals. The padding below fills in missing trailing zeros.
                    DataGridView2.Rows(FORZA).Cells(0).Value = Math.Round((DataGridView2.Rows(FORZA).Cells(0).Value + DataGridView1.Rows(ABC).Cells(5).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(FORZA).Cells(2).Value = Math.Round(DataGridView2.Rows(FORZA).Cells(2).Value + (DataGridView1.Rows(ABC).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(FORZA).Cells(3).Value = Math.Round((DataGridView2.Rows(FORZA).Cells(3).Value + DataGridView1.Rows(ABC).Cells(8).Value) * 1, 2, MidpointRounding.AwayFromZero)

                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(ABC).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(ABC).Cells(8).Value * 1), 2, MidpointRounding.AwayFromZero)

                    DECIMALI = ""
                    ' A value with exactly one comma gets "00" if the comma is last and "0" if it
                    ' is second to last; otherwise nothing is added. A value with no comma, or
                    ' several, gets ",00". So "12" becomes "12,00", "12,5" becomes "12,50", "12,"
                    ' becomes "12,00", and "12,345" stays unchanged. After this the cell holds
                    ' text.
                    VERIFICA01 = DataGridView1.Rows(ABC).Cells(4).Value
                    If UBound(Split(VERIFICA01, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                        If VERIFICA01.LastIndexOf(",") = VERIFICA01.Length - 2 Then
                            DECIMALI = "0"
                        ElseIf VERIFICA01.LastIndexOf(",") = VERIFICA01.Length - 1 Then
                            DECIMALI = "00"
                        Else
                            DECIMALI = ""
                        End If
                    Else
                        DECIMALI = ",00"
                    End If
                    DataGridView1.Rows(ABC).Cells(4).Value = VERIFICA01 & DECIMALI

                    ' Column 5, and columns 7 and 8 below, get the same padding as column 4.
                    VERIFICA02 = DataGridView1.Rows(ABC).Cells(5).Value
                    DECIMALI = ""
                    If UBound(Split(VERIFICA02, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                        If VERIFICA02.LastIndexOf(",") = VERIFICA02.Length - 2 Then
                            DECIMALI = "0"
                        ElseIf VERIFICA02.LastIndexOf(",") = VERIFICA02.Length - 1 Then
                            DECIMALI = "00"
                        Else
                            DECIMALI = ""
                        End If
                    Else
                        DECIMALI = ",00"
                    End If
                    DataGridView1.Rows(ABC).Cells(5).Value = VERIFICA02 & DECIMALI


                    VERIFICA03 = DataGridView1.Rows(ABC).Cells(7).Value
                    DECIMALI = ""
                    If UBound(Split(VERIFICA03, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                        If VERIFICA03.LastIndexOf(",") = VERIFICA03.Length - 2 Then
                            DECIMALI = "0"
                        ElseIf VERIFICA03.LastIndexOf(",") = VERIFICA03.Length - 1 Then
                            DECIMALI = "00"
                        Else
                            DECIMALI = ""
                        End If
                    Else
                        DECIMALI = ",00"
                    End If
                    DataGridView1.Rows(ABC).Cells(7).Value = VERIFICA03 & DECIMALI

                    VERIFICA04 = DataGridView1.Rows(ABC).Cells(8).Value
                    DECIMALI = ""
                    If UBound(Split(VERIFICA04, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                        If VERIFICA04.LastIndexOf(",") = VERIFICA04.Length - 2 Then
                            DECIMALI = "0"
                        ElseIf VERIFICA04.LastIndexOf(",") = VERIFICA04.Length - 1 Then
                            DECIMALI = "00"
                        Else
                            DECIMALI = ""
                        End If
                    Else
                        DECIMALI = ",00"
                    End If
                    DataGridView1.Rows(ABC).Cells(8).Value = VERIFICA04 & DECIMALI

                    'scrittura decimali solo 2 

                    Dim VERIFICA As String = ""
                    ' Pads columns 0, 2 and 3 of all four DataGridView2 rows, not just row 2, and
                    ' skips column 1. It reruns for every matching row, but an already padded
                    ' value such as "12,50" has its comma third from the end, so nothing more is
                    ' added.
                    For X = 0 To 3
                        For Y = 0 To 3
                            If Y <> 1 Then
                                VERIFICA = DataGridView2.Rows(X).Cells(Y).Value
                                DECIMALI = ""
                                If UBound(Split(VERIFICA, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                                    If VERIFICA.LastIndexOf(",") = VERIFICA.Length - 2 Then
                                        DECIMALI = "0"
                                    ElseIf VERIFICA.LastIndexOf(",") = VERIFICA.Length - 1 Then
                                        DECIMALI = "00"
                                    Else
                                        DECIMALI = ""
                                    End If
                                Else
                                    DECIMALI = ",00"
                                End If
                                DataGridView2.Rows(X).Cells(Y).Value = VERIFICA & DECIMALI
                            End If
                        Next
                    Next

                    VERIFICA = ""
                    ' The two DataGridView3 totals in row 0 get the same padding.
                    For Z = 0 To 1
                        VERIFICA = DataGridView3.Rows(0).Cells(Z).Value
                        DECIMALI = ""
                        If UBound(Split(VERIFICA, ",")) = 1 Then 'MOD 14/10/2011 DECIMALI NOK = UN SOLO PER LINEA
                            If VERIFICA.LastIndexOf(",") = VERIFICA.Length - 2 Then
                                DECIMALI = "0"
                            ElseIf VERIFICA.LastIndexOf(",") = VERIFICA.Length - 1 Then
                                DECIMALI = "00"
                            Else
                                DECIMALI = ""
                            End If
                        Else
                            DECIMALI = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(Z).Value = VERIFICA & DECIMALI
                    Next

                End If
            Next
        End If
errore:

        ' Err.Number is nonzero only when an error led here. The Sub then ends without resuming,
        ' so rows after the failing one keep their old values.
        If Err.Number <> 0 Then
            'Unexpected error
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
                   "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim logname As String
            ' The log lives in Application.StartupPath, and AppendAllText creates it if it is
            ' absent. Each error adds one line with day/month/year, hour:minute without zero
            ' padding, the error number, Err.Erl, the form name and the description.
            logname = System.Windows.Forms.Application.StartupPath + "\Error.log"
            System.IO.File.AppendAllText( _
                logname, _
                Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & _
                " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
End Class
