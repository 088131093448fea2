' Recalculates line rows in DataGridView1 and keeps two summary grids in step with them:
' DataGridView2, with four rows for the rates FIVA1 to FIVA4, and DataGridView3, with one row.
' Button2_Click drives a single edit. modificariga changes the row and sets rigaErrore when it
' fails. aggiornatotaliMOD then adds the current row's columns 5, 7 and 8 into the summary row
' chosen by ComboBox3 and into DataGridView3, and sistemadecimaliMOD rewrites those cells as
' comma-decimal text. MODrighe makes a pass over every row: each row whose rate is above 19 moves
' to FIVA4, with its amounts taken out of summary row 3, recomputed and added back. Amounts live
' in the cells as strings such as "12,50", so each sum converts them to numbers and each step ends
' by padding them to two decimals again.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.IO
Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ' Set by modificariga when the row could not be changed.
    Private rigaErrore As Boolean

    ''' <summary>
    ''' Walks every row and, for rows whose rate is above 19, sets the rate to FIVA4 and rebuilds
    ''' column 8 and the totals; rows at or below 19 are left as they are. Any error ends the whole
    ''' pass at that row, so earlier rows keep their new values and later rows are not reached.
    ''' </summary>
    Private Sub MODrighe()
        On Error GoTo errore
        Dim Stringa As String
        Dim Stringa2 As String
        Dim CMODATO As Double
        Dim C As Integer
        If DataGridView1.RowCount > 0 Then


            For C = 0 To DataGridView1.RowCount - 1
                Dim IVA As Integer
                Dim IVAesenzione As Integer
                ' The cell text is compared as a number, so "22" passes and "4" does not; text
                ' that does not convert to a number raises an error and sends control to the
                ' handler.
                If DataGridView1.Rows(C).Cells(6).Value.ToString() > 19 Then
                    Dim I As Integer
                    I = 0
                    Dim B As Integer
                    B = 0

                    IVA = 0

                    ' Index 3 is the summary row that aggiornatotaliMOD uses for FIVA4, so the
                    ' rebuilt row's amounts are booked there.
                    I = 3
                    IVA = FIVA4
                    ' The row's current amounts come out of summary row 3 and the grand total
                    ' before anything changes, and go back in once recalculated, so the summaries
                    ' move by the difference. Example: a summary total of 100,00 with a row total
                    ' of 12,00 drops to 88,00 here, and a new row total of 12,20 brings it back up
                    ' to 100,20.
                    DataGridView2.Rows(I).Cells(0).Value = Math.Round(DataGridView2.Rows(I).Cells(0).Value - DataGridView1.Rows(C).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(I).Cells(2).Value = Math.Round(DataGridView2.Rows(I).Cells(2).Value - DataGridView1.Rows(C).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView2.Rows(I).Cells(3).Value = Math.Round(DataGridView2.Rows(I).Cells(3).Value - DataGridView1.Rows(C).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(C).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(C).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

                    If UBound(Split(TextBox12.Text, ",")) = 1 Then
                        Stringa2 = ""
                    Else
                        Stringa2 = ",00"
                    End If

                    ' The new rate is written before the total is rebuilt because the no-discount
                    ' formula below reads the rate back from column 6.
                    DataGridView1.Rows(C).Cells(6).Value = FIVA4
                    ' With a discount in column 7, VAT is charged on the unit price less the
                    ' discount per unit, and the whole discount is then taken off the gross.
                    ' Example: Prezzo 10, dblqta 2, Importosconto 4, rate 22: (10 - 2) * 22 / 100
                    ' = 1,76, then 10 + 1,76 = 11,76, times 2 gives 23,52, and less 4 leaves
                    ' 19,52.
                    If DataGridView1.Rows(C).Cells(7).Value <> 0 Then

                        Dim Prezzo As Double
                        Prezzo = DataGridView1.Rows(C).Cells(4).Value


                        Dim Importosconto As Double
                        Importosconto = DataGridView1.Rows(C).Cells(7).Value
                        Dim dblqta As Double
                        dblqta = DataGridView1.Rows(C).Cells(1).Value
                        Dim fwiva As Integer
                        fwiva = FIVA4
                        Dim Scontodecurtato As Double
                        Scontodecurtato = Math.Round((Prezzo * dblqta - Importosconto), 2, MidpointRounding.AwayFromZero)
                        Dim Importoiva As Double
                        Importoiva = Math.Round((Scontodecurtato * fwiva) / 100, 2, MidpointRounding.AwayFromZero)
                        Dim Totale As Object
                        Totale = Math.Round((Prezzo + ((Prezzo - (Importosconto / dblqta)) * fwiva) / 100) * dblqta - (Importosconto), 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(C).Cells(8).Value() = Totale
                    Else
                        ' The unit price with VAT is rounded before it is multiplied by the
                        ' quantity, and the product is rounded to cents again. Example at a rate
                        ' of 10: 3.33 becomes 3.663, rounds to 3.66, and times 3 gives 10.98
                        ' rather than 10.99.
                        DataGridView1.Rows(C).Cells(8).Value() = Math.Round(Math.Round((DataGridView1.Rows(C).Cells(4).Value() + (DataGridView1.Rows(C).Cells(4).Value() * (DataGridView1.Rows(C).Cells(6).Value() / 100))) - DataGridView1.Rows(C).Cells(7).Value(), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(C).Cells(1).Value(), 2, MidpointRounding.AwayFromZero)
                    End If


                    DataGridView2.Rows(I).Cells(0).Value = (DataGridView2.Rows(I).Cells(0).Value + DataGridView1.Rows(C).Cells(5).Value) * 1
                    ' Multiplying the row's value by 1 turns it into a number, so + adds it to the
                    ' summary cell's text instead of joining two strings.
                    DataGridView2.Rows(I).Cells(2).Value = DataGridView2.Rows(I).Cells(2).Value + (DataGridView1.Rows(C).Cells(7).Value) * 1
                    DataGridView2.Rows(I).Cells(3).Value = (DataGridView2.Rows(I).Cells(3).Value + DataGridView1.Rows(C).Cells(8).Value) * 1

                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(C).Cells(7).Value) * 1
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(C).Cells(8).Value) * 1

                    ' Pads column 4 to two decimals with a comma separator. "12" becomes "12,00",
                    ' "12,5" becomes "12,50" and "12," becomes "12,00", while "12,50" and "1,234"
                    ' stay as they are. Text with two commas does not count as having one, so it
                    ' gets ",00" appended.
                    Stringa2 = ""
                    Stringa = DataGridView1.Rows(C).Cells(4).Value
                    If UBound(Split(Stringa, ",")) = 1 Then
                        If Stringa.LastIndexOf(",") = Stringa.Length - 2 Then
                            Stringa2 = "0"
                        Else
                            If Stringa.LastIndexOf(",") = Stringa.Length - 1 Then
                                Stringa2 = "00"
                            Else
                                Stringa2 = ""
                            End If
                        End If
                    Else
                        Stringa2 = ",00"
                    End If
                    ' The padded text goes back into the cell, so every later sum has to convert
                    ' it from text again.
                    DataGridView1.Rows(C).Cells(4).Value = Stringa & Stringa2

                    ' Columns 5, 7 and 8 get the same padding as column 4.
                    Dim Stringa3 As String
                    Stringa3 = DataGridView1.Rows(C).Cells(5).Value
                    Stringa2 = ""


                    If UBound(Split(Stringa3, ",")) = 1 Then
                        If Stringa3.LastIndexOf(",") = Stringa3.Length - 2 Then
                            Stringa2 = "0"
                        Else
                            If Stringa3.LastIndexOf(",") = Stringa3.Length - 1 Then
                                Stringa2 = "00"
                            Else
                                Stringa2 = ""
                            End If
                        End If
                    Else
                        Stringa2 = ",00"
                    End If
                    DataGridView1.Rows(C).Cells(5).Value = Stringa3 & Stringa2

                    Dim Stringa4 As String
                    Stringa4 = DataGridView1.Rows(C).Cells(7).Value
                    Stringa2 = ""
                    If UBound(Split(Stringa4, ",")) = 1 Then
                        If Stringa4.LastIndexOf(",") = Stringa4.Length - 2 Then
                            Stringa2 = "0"
                        Else
                            If Stringa4.LastIndexOf(",") = Stringa4.Length - 1 Then
                                Stringa2 = "00"
                            Else
                                Stringa2 = ""
                            End If
                        End If
                    Else
                        Stringa2 = ",00"
                    End If
                    DataGridView1.Rows(C).Cells(7).Value = Stringa4 & Stringa2
                    Dim Stringa5 As String
                    Stringa5 = DataGridView1.Rows(C).Cells(8).Value
                    Stringa2 = ""
                    If UBound(Split(Stringa5, ",")) = 1 Then
                        If Stringa5.LastIndexOf(",") = Stringa5.Length - 2 Then
                            Stringa2 = "0"
                        Else
                            If Stringa5.LastIndexOf(",") = Stringa5.Length - 1 Then
                                Stringa2 = "00"
                            Else
                                Stringa2 = ""
                            End If
                        End If
                    Else
                        Stringa2 = ",00"
                    End If
                    DataGridView1.Rows(C).Cells(8).Value = Stringa5 & Stringa2

                    ' Every summary cell except column 1 is padded again for each rebuilt row.
                    ' Repeating this is harmless because a value that already has two decimals
                    ' gets nothing appended.
                    Dim Strin As String
                    Strin = ""
                    Dim I1 As Integer
                    Dim B1 As Integer
                    For I1 = 0 To 3
                        For B1 = 0 To 3
                            If B1 <> 1 Then
                                Strin = DataGridView2.Rows(I1).Cells(B1).Value
                                Stringa2 = ""
                                If UBound(Split(Strin, ",")) = 1 Then
                                    If Strin.LastIndexOf(",") = Strin.Length - 2 Then
                                        Stringa2 = "0"
                                    Else
                                        If Strin.LastIndexOf(",") = Strin.Length - 1 Then
                                            Stringa2 = "00"
                                        Else
                                            Stringa2 = ""
                                        End If
                                    End If
                                Else
                                    Stringa2 = ",00"
                                End If
                                DataGridView2.Rows(I1).Cells(B1).Value = Strin & Stringa2
                            End If
                        Next
                    Next

                    ' The two grand-total cells get the same padding.
                    Dim Strin2 As String
                    Strin2 = ""
                    Dim B2 As Integer
                    For B2 = 0 To 1
                        Strin2 = DataGridView3.Rows(0).Cells(B2).Value
                        Stringa2 = ""
                        If UBound(Split(Strin2, ",")) = 1 Then
                            If Strin2.LastIndexOf(",") = Strin2.Length - 2 Then
                                Stringa2 = "0"
                            Else
                                If Strin2.LastIndexOf(",") = Strin2.Length - 1 Then
                                    Stringa2 = "00"
                                Else
                                    Stringa2 = ""
                                End If
                            End If
                        Else
                            Stringa2 = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(B2).Value = Strin2 & Stringa2

                    Next
                End If

            Next C

        End If

        Exit Sub
' Reports the error, then appends a line with the date, time, error number and description to
' Error.log in the start-up folder. The sub then ends, so the rest of the pass is skipped.
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errore_Data As String
            Errore_Data = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(Errore_Data, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Applies an edit to the current row, refreshes the totals, and then decides whether Button5
    ''' and Button6 may be used.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' And binds tighter than Or. Button6 is therefore enabled when Button3 is enabled with
        ' ComboBox4 filled, or when TextBox20 is filled, or when both TextBox21 and TextBox19 are
        ' filled.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' The order matters. When modificariga sets rigaErrore, the totals are left alone and
        ' Button2 stays visible; otherwise the current row's amounts are added to its rate's
        ' summary row and every shown amount is padded.
        modificariga()
        If rigaErrore Then Exit Sub
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button2.Visible = False

        ' From here on, errors are skipped: a text box that fails to convert leaves APre or QT at
        ' what it held before, which is 0 at first.
        On Error Resume Next

        Dim APre As Double
        APre = TextBox14.Text * 1

        Dim QT As Double
        QT = TextBox12.Text
        ' QT is TextBox12 times TextBox10. With "2" and "5" it is 10, so an APre of 8 enables
        ' Button5 and an APre of 12 does not.
        QT = QT * TextBox10.Text

        ' Button5 is enabled only when all six fields have text and APre does not exceed QT; every
        ' other case falls through to the line that disables it.
        If TextBox10.Text <> "" And _
        TextBox11.Text <> "" And _
        TextBox12.Text <> "" And _
        TextBox14.Text <> "" And _
        ComboBox2.Text <> "" And _
        ComboBox3.Text <> "" And _
        APre <= QT Then
            Button5.Enabled = True
            Exit Sub
        End If

        Button5.Enabled = False

    End Sub

    ''' <summary>
    ''' Adds the current row's columns 5, 7 and 8 into the summary row for the rate in ComboBox3,
    ''' and its columns 7 and 8 into the grand total. It only adds, so calling it twice for one row
    ''' counts that row twice. It needs a current row; without one, the error goes to the handler.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo errore
        Dim ANumber As Integer
        ANumber = 0
        Dim IVA As Integer
        IVA = 0
        Dim APercentuale As String
        APercentuale = ComboBox3.Text

        ' Maps the rate text to a summary row, FIVA1 to 0 through FIVA4 to 3. Text that matches
        ' none of them leaves ANumber at 0, so the amounts land in the first row.
        Select Case APercentuale
            Case FIVA1
                ANumber = 0
                IVA = FIVA1
            Case FIVA2
                ANumber = 1
                IVA = FIVA2
            Case FIVA3
                ANumber = 2
                IVA = FIVA3
            Case FIVA4
                ANumber = 3
                IVA = FIVA4
        End Select

        DataGridView2.Rows(ANumber).Cells(0).Value = (DataGridView2.Rows(ANumber).Cells(0).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value) * 1
        DataGridView2.Rows(ANumber).Cells(2).Value = DataGridView2.Rows(ANumber).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value) * 1
        DataGridView2.Rows(ANumber).Cells(3).Value = (DataGridView2.Rows(ANumber).Cells(3).Value + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value) * 1
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value) * 1


        Exit Sub
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Errore_Data As String
            Errore_Data = System.Windows.Forms.Application.StartupPath & "\Error.log"
            File.AppendAllText(Errore_Data, Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString & " Ora:" & Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Pads the current row's columns 4, 5, 7 and 8, summary columns 0, 2 and 3 of all four rates,
    ''' and both grand-total cells to two comma decimals, by the same rules as MODrighe. It has no
    ''' error handler of its own, so a failure such as having no current row is raised to the
    ''' caller.
    ''' </summary>
    Private Sub sistemadecimaliMOD()

        Dim Stringa2 As String
        Dim Stringa As String
        Dim Stringa3 As Object
        Dim Stringa4 As String
        Dim Stringa5 As String

        Stringa3 = ""

        Stringa = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(Stringa, ",")) = 1 Then
            If Stringa.LastIndexOf(",") = Stringa.Length - 2 Then
                Stringa3 = "0"
            Else
                If Stringa.LastIndexOf(",") = Stringa.Length - 1 Then
                    Stringa3 = "00"
                Else
                    Stringa3 = ""
                End If
            End If
        Else
            Stringa3 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Stringa & Stringa3

        Stringa2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        Stringa3 = ""


        If UBound(Split(Stringa2, ",")) = 1 Then
            If Stringa2.LastIndexOf(",") = Stringa2.Length - 2 Then
                Stringa3 = "0"
            Else
                If Stringa2.LastIndexOf(",") = Stringa2.Length - 1 Then
                    Stringa3 = "00"
                Else
                    Stringa3 = ""
                End If
            End If
        Else
            Stringa3 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = Stringa2 & Stringa3

        Stringa4 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        Stringa3 = ""
        If UBound(Split(Stringa4, ",")) = 1 Then
            If Stringa4.LastIndexOf(",") = Stringa4.Length - 2 Then
                Stringa3 = "0"
            Else
                If Stringa4.LastIndexOf(",") = Stringa4.Length - 1 Then
                    Stringa3 = "00"
                Else
                    Stringa3 = ""
                End If
            End If
        Else
            Stringa3 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = Stringa4 & Stringa3

        Stringa5 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        Stringa3 = ""
        If UBound(Split(Stringa5, ",")) = 1 Then
            If Stringa5.LastIndexOf(",") = Stringa5.Length - 2 Then
                Stringa3 = "0"
            Else
                If Stringa5.LastIndexOf(",") = Stringa5.Length - 1 Then
                    Stringa3 = "00"
                Else
                    Stringa3 = ""
                End If
            End If
        Else
            Stringa3 = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Stringa5 & Stringa3

        Dim Strin As String
        Strin = ""
        Dim I1 As Integer
        Dim B1 As Integer
        For I1 = 0 To 3
            For B1 = 0 To 3
                ' Column 1 of the summary grid is skipped here, as in MODrighe, so only columns 0,
                ' 2 and 3 are padded.
                If B1 <> 1 Then
                    Strin = DataGridView2.Rows(I1).Cells(B1).Value
                    Stringa3 = ""
                    If UBound(Split(Strin, ",")) = 1 Then
                        If Strin.LastIndexOf(",") = Strin.Length - 2 Then
                            Stringa3 = "0"
                        Else
                            If Strin.LastIndexOf(",") = Strin.Length - 1 Then
                                Stringa3 = "00"
                            Else
                                Stringa3 = ""
                            End If
                        End If
                    Else
                        Stringa3 = ",00"
                    End If
                    DataGridView2.Rows(I1).Cells(B1).Value = Strin & Stringa3
                End If
            Next
        Next

        Dim Strin2 As String
        Strin2 = ""
        Dim B2 As Integer
        For B2 = 0 To 1
            Strin2 = DataGridView3.Rows(0).Cells(B2).Value
            Stringa3 = ""
            If UBound(Split(Strin2, ",")) = 1 Then
                If Strin2.LastIndexOf(",") = Strin2.Length - 2 Then
                    Stringa3 = "0"
                Else
                    If Strin2.LastIndexOf(",") = Strin2.Length - 1 Then
                        Stringa3 = "00"
                    Else
                        Stringa3 = ""
                    End If
                End If
            Else
                Stringa3 = ",00"
            End If
            DataGridView3.Rows(0).Cells(B2).Value = Strin2 & Stringa3

        Next

    End Sub

End Class
