' Edits one invoice line of this form and keeps its totals grids in step with the edit. Button9
' turns a percentage in TextBox14 into an amount. Button10 then removes the current DataGridView1
' row's old amounts from the per-rate totals in DataGridView2 (rows 0-3 follow
' Principale.IVA1-IVA4) and from the overall totals in DataGridView3. It then rewrites the row
' from the input controls, recomputes the row total and pads every touched figure to two comma
' decimals. Printing runs two copies, with the layout chosen by TextBox11.MaxLength. ComboBox6
' fills TextBox13 through the shared objConnection.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts the percentage in TextBox14 into an amount and writes the amount back into
    ''' TextBox14. Button5 is enabled only if that amount plus its VAT does not exceed TextBox12
    ''' times TextBox10.
    ''' </summary>
    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        Dim aliquota As Integer
        Dim ecu As Double
        Dim ecu2 As Double
        Dim acq As Double
        Dim qta As Double

        ecu = TextBox14.Text

        acq = TextBox10.Text
        qta = TextBox12.Text

        ' Example: TextBox12 = 2, TextBox10 = 10 and TextBox14 = 5 give 2 * 10 / 100 * 5 = 1.00.
        ecu2 = Math.Round(qta * acq / 100 * ecu, 2, MidpointRounding.AwayFromZero)

        TextBox14.Text = ecu2

        ' If ComboBox3 matches none of the four rates, aliquota stays 0 and the check below
        ' compares the amount without VAT.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                aliquota = Principale.IVA1.Text
            Case Principale.IVA2.Text
                aliquota = Principale.IVA2.Text
            Case Principale.IVA3.Text
                aliquota = Principale.IVA3.Text
            Case Principale.IVA4.Text
                aliquota = Principale.IVA4.Text
        End Select

        ' Multiplying by 1 forces the text to a number. Continuing the example at a rate of 22: 1
        ' + 1 / 100 * 22 = 1.22 is compared with 2 * 10 = 20.
        ecu = TextBox14.Text * 1 + TextBox14.Text * 1 / 100 * aliquota
        acq = TextBox12.Text * 1 * TextBox10.Text

        ' Not is applied before Or, so the whole test means ecu <= acq.
        If Not ecu > acq Or ecu = acq Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Disabled so the conversion cannot run again on a value that is already an amount.
        Button9.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks a Yes/No question (style 4). On Yes it prints the chosen document twice, first setting
    ''' the printer named in Principale.TextBox8 when that box is filled. NumPagine and NumeroRighe
    ''' are set first, for the print handlers.
    ''' </summary>
    Private Sub richiedistampa()

        If MsgBox("Si desidera stampare 2 copie della fattura appena registrata?", 4) = MsgBoxResult.Yes Then
            ' A MaxLength of 36 selects the one-line-a-row layout of PrintDocument2, as the preview
            ' does. Any other value selects the wrapped layout of PrintDocument1.
            If TextBox11.MaxLength = 36 Then
                If Me.DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = Me.DataGridView1.Rows.Count
                    ' Subtracting 0.01 before Int rounds whole row counts up to full pages: 20
                    ' rows give Int(1.99) = 1 page and 21 rows give Int(2.04) = 2.
                    NumPagine = Int(1 + ((Me.DataGridView1.Rows.Count / 20) - 0.01))
                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
            Else
                ' These form-level counters are zeroed once, before both copies are printed.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0
                If Me.DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = 0
                    For i As Integer = 0 To Me.DataGridView1.Rows.Count - 1
                        ' Each row counts one printed line for every started 35 characters of cell
                        ' 3: 34 characters give 1 line, 70 give Int(2) + 1 = 3.
                        NumeroRighe = NumeroRighe + Int(Me.DataGridView1.Rows.Item(i).Cells(3).Value.ToString.Length / 35) + 1
                    Next
                    ' When no description wraps, 20 lines fit a page; otherwise 14. Example:
                    ' descriptions of 100, 10 and 10 characters give 3 + 1 + 1 = 5 lines for 3
                    ' rows, so 14 per page and Int(1 + 5 / 14 - 0.01) = 1 page.
                    If NumeroRighe = Me.DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If

                    NumPagine = Int(1 + ((NumeroRighe / RigheAssegnatePerPagina) - 0.01))

                End If
                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
                If Principale.TextBox8.Text <> "" Then
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If
                PrintPreviewDialog1.Document.Print()
            End If

        End If
    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        ' And binds tighter than Or. The test reads (Button3.Enabled And ComboBox4 filled) Or
        ' TextBox20 filled Or (TextBox21 And TextBox19 both filled).
        If Button3.Enabled And ComboBox4.Text <> "" Or _
            (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Order matters. modificariga removes the old amounts and rewrites the row,
        ' aggiornatotaliMOD follows, and the padding runs last so it formats the final values.
        ' Button10 is then hidden, so a second click cannot repeat the sequence on the same row.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button10.Visible = False
    End Sub

    ''' <summary>
    ''' Pads each value the same way, counting commas with UBound(Split). With exactly one comma,
    ''' one decimal digit gets "0" ("12,5" becomes "12,50") and a trailing comma gets "00" ("12,"
    ''' becomes "12,00"). With no comma, or more than one, ",00" is appended ("12" becomes "12,00").
    ''' Values with two or more decimals are left as they are. The current row's cells 4, 5, 7 and 8
    ''' are padded, then the totals grids.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim msg
        Dim numeroc As String
        Dim i As Integer
        Dim h As Integer

        msg = ""
        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value


        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = numeroc & msg

        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        msg = ""
        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = numeroc & msg

        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        msg = ""
        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = numeroc & msg

        numeroc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        msg = ""
        If UBound(Split(numeroc, ",", -1)) = 1 Then
            If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                msg = "0"
            ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                msg = "00"
            Else
                msg = ""
            End If
        Else
            msg = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = numeroc & msg
        numeroc = ""

        ' Column 1 of DataGridView2 is skipped. Only cells 0, 2 and 3 of its four rows, the ones
        ' modificariga adjusts, are padded.
        For i = 0 To 3
            For h = 0 To 3
                If h = 1 Then Continue For
                numeroc = DataGridView2.Rows(i).Cells(h).Value
                msg = ""
                If UBound(Split(numeroc, ",", -1)) = 1 Then
                    If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                        msg = "0"
                    ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                        msg = "00"
                    Else
                        msg = ""
                    End If
                Else
                    msg = ",00"
                End If
                DataGridView2.Rows(i).Cells(h).Value = numeroc & msg
            Next
        Next
        numeroc = ""
        For h = 0 To 1
            numeroc = DataGridView3.Rows(0).Cells(h).Value
            msg = ""
            If UBound(Split(numeroc, ",", -1)) = 1 Then
                If numeroc.LastIndexOf(",") = numeroc.Length - 2 Then
                    msg = "0"
                ElseIf numeroc.LastIndexOf(",") = numeroc.Length - 1 Then
                    msg = "00"
                Else
                    msg = ""
                End If
            Else
                msg = ",00"
            End If
            DataGridView3.Rows(0).Cells(h).Value = numeroc & msg
        Next

    End Sub
    ''' <summary>
    ''' Replaces the current DataGridView1 row with the input controls' values. Its old amounts come
    ''' out of the totals first, and cell 8 is then recomputed as the row total with VAT.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo L0
        Dim stringaIVA As String
        Dim aliquota As Integer
        Dim soldo As Double
        Dim acq As Double
        Dim aliquota3 As Integer
        Dim msg
        Dim differenzaimponibili As Double
        Dim diffe2 As Double
        Dim iniza As Integer
        Dim riiva As Double
        Dim sconto2 As Double
        Dim totriga2 As Object
        stringaIVA = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value.ToString

        ' If cell 6 matches none of the four rates, iniza stays 0 and row 0 of DataGridView2 is
        ' adjusted.
        If stringaIVA = Principale.IVA1.Text Then
            iniza = 0
            aliquota = Principale.IVA1.Text
        ElseIf stringaIVA = Principale.IVA2.Text Then
            iniza = 1
            aliquota = Principale.IVA2.Text
        ElseIf stringaIVA = Principale.IVA3.Text Then
            iniza = 2
            aliquota = Principale.IVA3.Text
        ElseIf stringaIVA = Principale.IVA4.Text Then
            iniza = 3
            aliquota = Principale.IVA4.Text
        End If


        ' These subtractions must run before the row's cells are overwritten, because they take
        ' out the row's old cells 5, 7 and 8 from its rate row and cells 7 and 8 from
        ' DataGridView3.
        DataGridView2.Rows(iniza).Cells(0).Value = Math.Round(DataGridView2.Rows(iniza).Cells(0).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(iniza).Cells(2).Value = Math.Round(DataGridView2.Rows(iniza).Cells(2).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(iniza).Cells(3).Value = Math.Round(DataGridView2.Rows(iniza).Cells(3).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
        controlloartiva()
        ' The suffix depends on the commas in the TextBox12 text, not on the rounded number: one
        ' comma adds nothing, any other count adds ",00".
        If UBound(Split(TextBox12.Text, ",", -1)) = 1 Then
            msg = ""
        Else
            msg = ",00"
        End If

        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        Dim U As Double
        ' TryParse leaves U at 0 when the text does not parse. Example: "3,4567" stores "3,46" in
        ' cell 4 and "3,457" in cell 9, while "3" stores "3,00" in both.
        Double.TryParse(TextBox12.Text, U)
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(U, 2, MidpointRounding.AwayFromZero).ToString & msg
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(U, 3, MidpointRounding.AwayFromZero).ToString & msg
        ' A rate of "0" stores 0 in cell 6, sets ARTIVA to 1 and disables ComboBox6.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",", -1)) = 1 Then
            msg = ""
        Else
            msg = ",00"
        End If
        ' Multiplying by 1 turns TextBox14 into a number before the suffix is added, so "05"
        ' becomes "5,00".
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & msg
        ' Cell 5 is cell 1 times cell 4 and is stored unrounded.
        DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value
        diffe2 = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value


        ' With an amount in TextBox14, VAT is charged on cell 4 less the amount's share per unit
        ' of cell 1. Example: cell 4 = 10, cell 1 = 2, cell 7 = 4, rate 22 gives 10 - 4 / 2 = 8
        ' and 8 * 22 / 100 = 1.76. Then (10 + 1.76) * 2 - 4 = 19.52, which equals (20 - 4) * 1.22.
        If CDbl(TextBox14.Text) <> 0 Then
            soldo = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value
            sconto2 = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value
            acq = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value
            aliquota3 = DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value
            differenzaimponibili = Math.Round(soldo * acq - sconto2, 2, MidpointRounding.AwayFromZero)
            riiva = Math.Round(differenzaimponibili * aliquota3 / 100, 2, MidpointRounding.AwayFromZero)


            totriga2 = Math.Round(((soldo + (soldo - (sconto2 / acq)) * aliquota3 / 100) * acq) - sconto2, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value = totriga2
        Else
            ' Without an amount, the unit value comes again from TextBox12, rounded to three
            ' decimals as in cell 9.
            Double.TryParse(TextBox12.Text, U)
            U = Math.Round(U, 3, MidpointRounding.AwayFromZero)


            ' The per-unit amount with VAT is rounded before multiplying by cell 1, and the
            ' discount is taken off with its VAT. Example: cell 4 = 10, rate 22, discount 0, cell
            ' 1 = 2 gives 12.20 * 2 = 24.40.
            DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(U + (DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value / 100)), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value - DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value * (1 + DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value / 100), 2, MidpointRounding.AwayFromZero)
        End If
        ' Keeps the normal path out of the error handler below.
        Exit Sub
' On any error the procedure shows a message, appends a line to Error.log in the startup folder
' and ends. Changes made before the error, such as the subtracted totals, stay in the grids.
L0:
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & _
               "Contattare il Fornitore del Software per segnalare l'errore.")
        File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

    End Sub
    ''' <summary>
    ''' Looks up CONTENUTO for the selected key. The shared connection is opened if closed and
    ''' always closed afterwards, so a connection already open on entry is closed on exit.
    ''' </summary>
    Private Sub ComboBox6_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ''''' ARTICOLI
        Dim CERCA As String
        CERCA = ComboBox6.Text
        Dim SqlArt = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?"
        Dim commandogruppo As New OleDbCommand(SqlArt, objConnection)
        ' OleDb binds parameters by position to the ? marker, so the name given here has no
        ' effect.
        commandogruppo.Parameters.AddWithValue("@ARTIVA", CERCA)
        Dim ReaderArt As OleDbDataReader = commandogruppo.ExecuteReader()
        ' With no matching row, Read returns False and ReaderArt(0) raises an exception.
        ReaderArt.Read()
        TextBox13.Text = ReaderArt(0).ToString
        ReaderArt.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

End Class
