' Wires up several controls of the form. ComboBox10 accepts selection only and refills through
' riempicombofatture. TextBox19, 20 and 21 decide whether PictureBox3, Label28 and the two radio
' buttons are shown, and which radio button is checked. A change in DateTimePicker1 stores day,
' month and year and then runs MODrighe followed by MODrighe2. MODrighe2 walks DataGridView1 and,
' for each row whose percentage in column 6 lies strictly between FIVA2 and FIVA4, swaps it for
' FIVA3 and recomputes column 8. It then moves the row's old values out of the totals in
' DataGridView2 and DataGridView3, puts the new ones in, and rewrites every touched amount as text
' with two digits after the comma.
Imports System.Data.OleDb
Imports System.Data.Common
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Net.Mail
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Marking every keypress handled keeps typed text out of ComboBox10, so its value changes only
    ''' by picking from the list.
    ''' </summary>
    Private Sub ComboBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        riempicombofatture()
    End Sub
    Private Sub TextBox21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        ' There are three outcomes. All three boxes filled shows the picture, label and both radio
        ' buttons. TextBox20 filled with 19 or 21 empty hides them and checks RadioButton1.
        ' TextBox20 empty hides them and checks RadioButton2, whatever 19 and 21 hold.
        ' controlloradiobutton then runs on whichever choice is left.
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
        controlloradiobutton()
    End Sub
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' This runs on every date change, so both row passes repeat each time the picker moves.
        TextBox1.Text = DateTimePicker1.Value.Day
        MESER = DateTimePicker1.Value.Month
        ANNOR = DateTimePicker1.Value.Year
        MODrighe()
        MODrighe2()
    End Sub
    Private Sub MODrighe2()
        ' Any failure jumps to errore. Rows already handled stay changed.
        On Error GoTo errore
        ' With an empty grid control falls straight to errore, where Err.Number is still 0, so
        ' nothing is reported.
        If Not DataGridView1.RowCount <= 0 Then
            Dim eff As Integer = 0
            For i = eff To DataGridView1.RowCount - 1
                ' Only rows whose column 6 value lies strictly between FIVA2 and FIVA4 are
                ' changed; values equal to either bound are left as they are.
                If DataGridView1.Rows(i).Cells(6).Value.ToString > FIVA2 And DataGridView1.Rows(i).Cells(6).Value.ToString < FIVA4 Then
                    Dim k As Integer = 0
                    ' Row 2 of DataGridView2 is the total row that every changed line is moved
                    ' into, whatever percentage it had before.
                    k = 2
                    Dim Cent As Object
                    Dim cento As String
                    Dim cento2 As String
                    Dim antivolleta2 As String
                    Dim cento6 As String
                    Dim cento7 As String
                    Dim Cent7 As Integer
                    Dim Cent5 As Double
                    Dim Cent2 As Double
                    Dim Cent4 As Integer
                    Dim Cent3 As Double
                    Dim Cent6 As Double
                    Dim Cent1 As Object
                    Dim Cent99 As Double
                    Dim ctl As Integer
                    Dim ctr As Integer
                    Dim rte As Integer
                    Cent7 = FIVA3
                    ' Price and quantity are read first, so a bad value stops the pass before the
                    ' totals change.
                    Cent2 = CDbl(DataGridView1.Rows(i).Cells(4).Value)
                    Cent3 = CDbl(DataGridView1.Rows(i).Cells(1).Value)
                    ' The row's old values in columns 5, 7 and 8 are taken out of the totals
                    ' first; after column 8 is recomputed, the same columns are added back below,
                    ' so the totals follow the change.
                    DataGridView2.Rows(k).Cells(0).Value = Math.Round(DataGridView2.Rows(k).Cells(0).Value - DataGridView1.Rows(i).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(2).Value = Math.Round(DataGridView2.Rows(k).Cells(2).Value - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(3).Value = Math.Round(DataGridView2.Rows(k).Cells(3).Value - DataGridView1.Rows(i).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(i).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        Cent = ""
                    Else
                        Cent = ",00"
                    End If
                    ' Writing FIVA3 into column 6 before the recomputation lets the branch for a
                    ' zero column 7 read the new percentage straight from the cell.
                    DataGridView1.Rows(i).Cells(6).Value = FIVA3
                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                        Cent2 = DataGridView1.Rows(i).Cells(4).Value
                        Cent99 = DataGridView1.Rows(i).Cells(7).Value
                        Cent3 = DataGridView1.Rows(i).Cells(1).Value
                        ' Cent4 and Cent7 are Integer, so any fraction in FIVA3 is rounded away in
                        ' this branch, while the other branch uses the cell value.
                        Cent4 = Cent7
                        Cent5 = Math.Round((Cent2 * Cent3) - Cent99, 2, MidpointRounding.AwayFromZero)
                        Cent6 = Math.Round((Cent5 * Cent4) / 100, 2, MidpointRounding.AwayFromZero)
                        ' Worked trace with price 10, quantity 2, column 7 = 4 and percentage 10:
                        ' (10 + (10 − 4/2) × 10/100) × 2 − 4 = 10.8 × 2 − 4 = 17.6.
                        Cent1 = (Math.Round(((Cent2 + (Cent2 - (Cent99 / Cent3)) * Cent4 / 100) * Cent3) - Cent99, 2, MidpointRounding.AwayFromZero))
                        DataGridView1.Rows(i).Cells(8).Value = Cent1
                    Else
                        ' With column 7 at zero, the unit price plus percentage is rounded first
                        ' and only then multiplied by quantity: price 10, percentage 10 and
                        ' quantity 3 give 11 × 3 = 33.
                        DataGridView1.Rows(i).Cells(8).Value = (Math.Round(DataGridView1.Rows(i).Cells(4).Value + (DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100)) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)) * DataGridView1.Rows(i).Cells(1).Value
                    End If
                    ' Column 5 is added back unchanged, so its total only passes through rounding;
                    ' columns 7 and 8 carry the row's change into both totals.
                    DataGridView2.Rows(k).Cells(0).Value = Math.Round((DataGridView2.Rows(k).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(2).Value = Math.Round(DataGridView2.Rows(k).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(k).Cells(3).Value = Math.Round((DataGridView2.Rows(k).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1), 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1), 2, MidpointRounding.AwayFromZero)
                    Cent = ""
                    ' The padding rule is applied to each amount. Exactly one comma with one digit
                    ' after it gets "0" ("12,5" becomes "12,50"). A trailing comma gets "00", and
                    ' two or more digits after the comma are left alone. No comma, or more than
                    ' one, gets ",00" ("12" becomes "12,00").
                    cento = DataGridView1.Rows(i).Cells(4).Value
                    If UBound(Split(cento, ",")) = 1 Then
                        If cento.LastIndexOf(",") = cento.Length - 2 Then
                            Cent = "0"
                        Else
                            If cento.LastIndexOf(",") = cento.Length - 1 Then
                                Cent = "00"
                            Else
                                Cent = ""
                            End If
                        End If
                    Else
                        Cent = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(4).Value = cento & Cent
                    cento2 = DataGridView1.Rows(i).Cells(5).Value
                    Cent = ""
                    If UBound(Split(cento2, ",")) = 1 Then
                        If cento2.LastIndexOf(",") = cento2.Length - 2 Then
                            Cent = "0"
                        Else
                            If cento2.LastIndexOf(",") = cento2.Length - 1 Then
                                Cent = "00"
                            Else
                                Cent = ""
                            End If
                        End If
                    Else
                        Cent = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(5).Value = cento2 & Cent
                    cento6 = DataGridView1.Rows(i).Cells(7).Value
                    Cent = ""
                    If UBound(Split(cento6, ",")) = 1 Then
                        If cento6.LastIndexOf(",") = cento6.Length - 2 Then
                            Cent = "0"
                        Else
                            If cento6.LastIndexOf(",") = cento6.Length - 1 Then
                                Cent = "00"
                            Else
                                Cent = ""
                            End If
                        End If
                    Else
                        Cent = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(7).Value = cento6 & Cent
                    cento7 = DataGridView1.Rows(i).Cells(8).Value
                    Cent = ""
                    If UBound(Split(cento7, ",")) = 1 Then
                        If cento7.LastIndexOf(",") = cento7.Length - 2 Then
                            Cent = "0"
                        Else
                            If cento7.LastIndexOf(",") = cento7.Length - 1 Then
                                Cent = "00"
                            Else
                                Cent = ""
                            End If
                        End If
                    Else
                        Cent = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(8).Value = cento7 & Cent
                    antivolleta2 = ""
                    ' Columns 0, 2 and 3 of the first four DataGridView2 rows are padded again,
                    ' and column 1 is skipped. Strings already ending in two digits are left
                    ' alone, so repeating this for each changed row never piles up zeros.
                    For ctl = 0 To 3
                        For ctr = 0 To 3
                            If ctr <> 1 Then
                                antivolleta2 = DataGridView2.Rows(ctl).Cells(ctr).Value
                                Cent = ""
                                If UBound(Split(antivolleta2, ",")) = 1 Then
                                    If antivolleta2.LastIndexOf(",") = antivolleta2.Length - 2 Then
                                        Cent = "0"
                                    Else
                                        If antivolleta2.LastIndexOf(",") = antivolleta2.Length - 1 Then
                                            Cent = "00"
                                        Else
                                            Cent = ""
                                        End If
                                    End If
                                Else
                                    Cent = ",00"
                                End If
                                DataGridView2.Rows(ctl).Cells(ctr).Value = antivolleta2 & Cent
                            End If
                        Next
                    Next
                    antivolleta2 = ""
                    ' Both total cells in row 0 of DataGridView3 get the same padding after every
                    ' changed row.
                    For rte = 0 To 1
                        antivolleta2 = DataGridView3.Rows(0).Cells(rte).Value
                        Cent = ""
                        If UBound(Split(antivolleta2, ",")) = 1 Then
                            If antivolleta2.LastIndexOf(",") = antivolleta2.Length - 2 Then
                                Cent = "0"
                            Else
                                If antivolleta2.LastIndexOf(",") = antivolleta2.Length - 1 Then
                                    Cent = "00"
                                Else
                                    Cent = ""
                                End If
                            End If
                        Else
                            Cent = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(rte).Value = antivolleta2 & Cent
                    Next
                End If

            Next
        End If
' Normal completion also falls through to this label, so the Err.Number check separates a real
' failure from the end of the pass.
errore:   'GESTIONE ERRORE
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Each failure appends one line to Error.log in the application folder. The line holds
            ' day, month, year, hour and minute, the error number, Err.Erl, the form name and the
            ' description.
            System.IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

End Class
