' Keeps the invoice entry form in step with user input. ComboBox7 accepts a choice only from its
' list, and each new choice calls numerofattura. TextBox19, TextBox20 and TextBox21 together
' decide whether PictureBox3, Label28 and the two radio buttons are shown. A change of date
' rewrites TextBox2 and then runs MODrighe and MODrighe2 in that order. MODrighe2 moves each
' DataGridView1 row whose rate lies between IVA2 and IVA4 to the IVA3 rate and recomputes its
' gross. It takes the row's old amounts out of the totals in DataGridView2 row 2 and DataGridView3
' row 0, adds the new ones back, and pads every touched amount to two comma decimals.
Imports System.Math
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every key press is marked handled, so nothing can be typed into ComboBox7 and its value
    ''' changes only when an item is picked from the list.
    ''' </summary>
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        numerofattura()
    End Sub

    ''' <summary>
    ''' TextBox20 controls the outcome: the extras show only when all three boxes hold text, and the
    ''' radio default depends on whether TextBox20 is filled.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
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
    End Sub

    ''' <summary>
    ''' Same rule as TextBox20's handler, so the result does not depend on which of the three boxes
    ''' changed last; any change must be made in all three copies.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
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
    End Sub

    ''' <summary>
    ''' Third copy of the same visibility rule, kept identical to the two above.
    ''' </summary>
    Private Sub TextBox21_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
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
    End Sub

    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click

    End Sub

    Private Sub TextBox24_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox24.KeyPress

    End Sub

    Private Sub TextBox24_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox24.Leave
        ' TrimEnd(" ") strips trailing spaces only, so a box holding nothing but spaces counts as
        ' blank and takes TextBox1's text.
        If TextBox24.Text.TrimEnd(" ") = "" Then
            TextBox24.Text = TextBox1.Text
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' Day and month are not zero padded, so day 5 of month 3 gives "5/3/" followed by the
        ' year.
        TextBox2.Text = CStr(DateTimePicker1.Value.Day) + "/" + CStr(DateTimePicker1.Value.Month) + "/" + CStr((DateTimePicker1.Value.Year))
        ' MODrighe runs before MODrighe2, so MODrighe2 works on rows and totals as MODrighe leaves
        ' them.
        MODrighe()
        MODrighe2()
    End Sub

    Private Sub MODrighe2()
        ' Any runtime error, such as a non-numeric cell or a missing summary row, jumps to ERR1.
        ' Rows already rewritten before the error keep their changes.
        On Error GoTo ERR1:
        ' With an empty grid nothing is read or written.
        If DataGridView1.RowCount > 0 Then
            Dim inte As Integer
            Dim decimal1 As Object
            Dim stringa As String
            Dim stringa2 As String
            Dim stringa3 As String
            Dim stringa4 As String
            Dim stringa5 As String
            Dim sconto As Integer
            Dim rigasconto As Integer
            Dim numeroconv As Double
            Dim Iva As Integer
            Dim TotProdotto As Double
            Dim ScProdotto As Double
            Dim PrezzoIvato As Object
            Dim TotaleSc, TotaleIva As Double
            Dim RigaSc, RigaIva As Integer
            Dim prezioS As Double
            Dim ScontoP, totP As Double
            Dim nrig As Integer
            Dim sco As Integer
            For inte = 0 To DataGridView1.RowCount - 1
                ' The rate in cell 6 is compared as a number against IVA2 and IVA4, with both bounds
                ' excluded. Only rows that pass are rewritten to the IVA3 rate.
                If CDbl(DataGridView1.Rows(inte).Cells(6).Value.ToString) > CDbl(Principale.IVA2.Text) And CDbl(DataGridView1.Rows(inte).Cells(6).Value.ToString) < CDbl(Principale.IVA4.Text) Then
                    rigasconto = 0
                    ' rigasconto always ends at 2, so only row 2 of DataGridView2 receives this
                    ' row's amounts.
                    rigasconto = 2
                    Iva = CInt(Principale.IVA3.Text)
                    ' The row's current taxable, discount and gross amounts are taken out of the
                    ' totals, each rounded to two decimals, before the rate changes. They are
                    ' added back after cell 8 is recomputed, so the totals end up holding the new
                    ' gross.
                    DataGridView2.Rows(rigasconto).Cells(0).Value = Math.Round(DataGridView2.Rows(rigasconto).Cells(0).Value - DataGridView1.Rows(inte).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(rigasconto).Cells(2).Value = Math.Round(DataGridView2.Rows(rigasconto).Cells(2).Value - DataGridView1.Rows(inte).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(rigasconto).Cells(3).Value = Math.Round(DataGridView2.Rows(rigasconto).Cells(3).Value - DataGridView1.Rows(inte).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    '---- se presenti cespiti accessori
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(inte).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(inte).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    '----------------------
                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        decimal1 = ""
                    Else
                        decimal1 = ",00"
                    End If
                    ' The rate cell takes IVA3's text before cell 8 is recomputed, so the
                    ' no-discount branch below reads the new rate.
                    DataGridView1.Rows(inte).Cells(6).Value = Principale.IVA3.Text
                    ' Cell 4 is used as the unit price, cell 1 as the quantity and cell 7 as the
                    ' discount. A non-zero discount is spread per unit before the rate is applied.
                    If DataGridView1.Rows(inte).Cells(7).Value <> 0 Then
                        TotProdotto = DataGridView1.Rows(inte).Cells(4).Value
                        ScProdotto = DataGridView1.Rows(inte).Cells(7).Value
                        sconto = CInt(Principale.IVA3.Text)
                        prezioS = CDbl(DataGridView1.Rows(inte).Cells(1).Value)
                        ScontoP = Math.Round(TotProdotto * prezioS - ScProdotto, 2, MidpointRounding.AwayFromZero)
                        Dim iv As Double = Math.Round(ScontoP * sconto / 100, 2, MidpointRounding.AwayFromZero)
                        Dim PrezzoUnScont As Double = TotProdotto
                        ' Works out to (price × quantity − discount) × (1 + rate/100). For
                        ' example, price 10, quantity 2, discount 4 and rate 10 give (10 + (10 −
                        ' 2) × 0.1) × 2 − 4 = 17.6.
                        PrezzoIvato = Math.Round(((PrezzoUnScont + (PrezzoUnScont - ScProdotto / prezioS) * sconto / 100) * prezioS - ScProdotto), 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(inte).Cells(8).Value = PrezzoIvato
                    Else
                        ' The unit price is grossed up and rounded before it is multiplied by the
                        ' quantity. For example, price 9.99 at rate 22 gives 12.1878, which rounds
                        ' to 12.19, and times 3 gives 36.57.
                        DataGridView1.Rows(inte).Cells(8).Value = Math.Round(DataGridView1.Rows(inte).Cells(4).Value + DataGridView1.Rows(inte).Cells(4).Value * (DataGridView1.Rows(inte).Cells(6).Value / 100) - DataGridView1.Rows(inte).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(inte).Cells(1).Value
                    End If

                    ' Adds back the unchanged taxable amount together with the discount and the
                    ' recomputed gross, without rounding on this side.
                    DataGridView2.Rows(rigasconto).Cells(0).Value = (DataGridView2.Rows(rigasconto).Cells(0).Value + DataGridView1.Rows(inte).Cells(5).Value) * 1
                    DataGridView2.Rows(rigasconto).Cells(2).Value = DataGridView2.Rows(rigasconto).Cells(2).Value + (DataGridView1.Rows(inte).Cells(7).Value * 1)
                    DataGridView2.Rows(rigasconto).Cells(3).Value = (DataGridView2.Rows(rigasconto).Cells(3).Value + DataGridView1.Rows(inte).Cells(8).Value) * 1
                    '----se presenti cespiti accessori
                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(inte).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(inte).Cells(8).Value * 1)
                    '------------------------
                    decimal1 = ""
                    ' Padding rule used for every amount below. A string with exactly one comma
                    ' gets "0" if one digit follows it and "00" if none follows. A string with no
                    ' comma, or with more than one, gets ",00". For example, "12,5" becomes
                    ' "12,50", "12," becomes "12,00" and "12" becomes "12,00".
                    stringa = DataGridView1.Rows(inte).Cells(4).Value
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(4).Value = stringa & decimal1
                    stringa = DataGridView1.Rows(inte).Cells(5).Value
                    decimal1 = ""
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(5).Value = stringa & decimal1
                    stringa = DataGridView1.Rows(inte).Cells(7).Value
                    decimal1 = ""
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(7).Value = stringa & decimal1

                    stringa = DataGridView1.Rows(inte).Cells(8).Value
                    decimal1 = ""
                    If UBound(Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            decimal1 = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            decimal1 = "00"
                        Else
                            decimal1 = ""
                        End If
                    Else
                        decimal1 = ",00"
                    End If
                    DataGridView1.Rows(inte).Cells(8).Value = stringa & decimal1
                    stringa = ""
                    ' Pads columns 0, 2 and 3 of the first four DataGridView2 rows and leaves
                    ' column 1 alone. The grid must have at least four rows and four columns. This
                    ' runs again for every matching row, so later passes read back amounts already
                    ' padded.
                    For nrig = 0 To 3
                        For sco = 0 To 3
                            If sco <> 1 Then
                                stringa = DataGridView2.Rows(nrig).Cells(sco).Value
                                decimal1 = ""
                                If UBound(Split(stringa, ",")) = 1 Then
                                    If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                                        decimal1 = "0"
                                    ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                                        decimal1 = "00"
                                    Else
                                        decimal1 = ""
                                    End If
                                Else
                                    decimal1 = ",00"
                                End If
                                DataGridView2.Rows(nrig).Cells(sco).Value = stringa & decimal1
                            End If
                        Next
                    Next
                    stringa = ""
                    ' Pads both total cells of DataGridView3 row 0 by the same comma rule.
                    For nrig = 0 To 1 '--cespiti accessori
                        stringa = DataGridView3.Rows(0).Cells(nrig).Value
                        decimal1 = ""
                        If UBound(Split(stringa, ",")) = 1 Then
                            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                                decimal1 = "0"
                            ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                                decimal1 = "00"
                            Else
                                decimal1 = ""
                            End If
                        Else
                            decimal1 = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(nrig).Value = stringa & decimal1
                    Next
                End If
            Next
        End If
        ' Ends a normal run here so that execution does not fall into the error block.
        Exit Sub
ERR1:
        ' Shows the error number and form name to the user, then logs the error. The grid changes
        ' are not undone.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" + Err.Number.ToString + " in Form " + Me.Name.ToString + vbNewLine + "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line to Error.log in the application's startup folder. The line holds
            ' the unpadded day/month/year, the hour and minute, the error number, Erl, the form
            ' name and the description.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString + "/" + Date.Now.Month.ToString + "/" + Date.Now.Year.ToString + " Ora:" + CStr(DateTime.Now.Hour) + ":" + CStr(DateTime.Now.Minute) + " - Error Number: " + CStr(Err.Number) + " Line:" + CStr(Err.Erl) + " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
        End If
    End Sub


End Class
