' Handles editing one line of the receipt and the checks and output around it. Button10 drives an
' edit. modificariga takes the old line's amounts out of the per-rate totals in DataGridView2 and
' the grand totals in DataGridView3. It then rewrites the line from the input controls, after
' which aggiornatotaliMOD and sistemadecimaliMOD run. VAT rates are matched against the four IVA
' text boxes on the Principale form, and their order fixes the DataGridView2 row. Amounts live in
' grid cells as comma-decimal strings and are converted implicitly whenever arithmetic uses them.
Imports System
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class zInsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes TextBox12 times TextBox10 as a percentage of TextBox14 and writes the rounded result
    ''' back into TextBox14. It then enables Button5 only when that amount plus its VAT does not
    ''' exceed TextBox12 times TextBox10. Example: TextBox12 10, TextBox10 2, TextBox14 5 gives
    ''' 10*2/100*5 = 1,00. At rate 22, 1 + 0,22 = 1,22 is not above 20, so Button5 is enabled.
    ''' Button9 disables itself after one run.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        'calcola IVA
        Dim TTX As Integer
        Dim imponibileX As Double
        Dim TOTALEIVA As Double
        Dim IVA As Double
        Dim PREZZOUNITARIO As Double
        Dim QUANTITA As Double
        PREZZOUNITARIO = TextBox14.Text
        QUANTITA = TextBox10.Text
        TOTALEIVA = TextBox12.Text
        IVA = Math.Round(TOTALEIVA * QUANTITA / 100 * PREZZOUNITARIO, 2, MidpointRounding.AwayFromZero)
        TextBox14.Text = IVA
        ' TTX stays 0 when ComboBox3 matches none of the four rates, so no VAT is added below.
        Select Case ComboBox3.Text
            Case My.Forms.Principale.IVA1.Text
                TTX = My.Forms.Principale.IVA1.Text
            Case My.Forms.Principale.IVA2.Text
                TTX = My.Forms.Principale.IVA2.Text
            Case My.Forms.Principale.IVA3.Text
                TTX = My.Forms.Principale.IVA3.Text
            Case My.Forms.Principale.IVA4.Text
                TTX = My.Forms.Principale.IVA4.Text
        End Select

        imponibileX = (TextBox14.Text * 1) + (TextBox14.Text * 1 / 100 * TTX)
        ' IVA is reused here for the plain product of TextBox12 and TextBox10.
        IVA = (TextBox12.Text * 1) * TextBox10.Text
        ' Not applies only to the first comparison, so the whole test amounts to imponibileX <=
        ' IVA.
        If Not imponibileX > IVA Or imponibileX = IVA Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        Button9.Enabled = False
    End Sub
    ''' <summary>
    ''' Asks once and, on Yes, sets NumeroRighe and NumPagine at 20 rows per page. It then prints
    ''' PrintDocument2 twice straight to the printer; the preview dialog only holds the document and
    ''' is not shown.
    ''' </summary>
    Sub richiedistampa()
        If MsgBox("Si desidera stampare 2 copie della Rivevuta Fiscale appena emessa?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'CALCOLA NUMERO RIGHE
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Subtracting 0,01 stops exact multiples of 20 from adding a page: 20 rows gives
                ' Int(1,99) = 1, 21 rows Int(2,04) = 2, 40 rows Int(2,99) = 2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If

            PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog

            PrintPreviewDialog1.Document = PrintDocument2
            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()
        End If
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        'MODIFICA RIGA
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And Not TextBox19.Text = "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Order matters: sistemadecimaliMOD runs last so it pads the values modificariga has just
        ' written.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' Pads amounts to two comma decimals. With exactly one comma, one digit after it gets "0" and
    ''' none gets "00"; any other comma count gets ",00" appended. So "12,5" becomes "12,50", "12,"
    ''' and "12" become "12,00", and "12,345" is left unchanged. It covers cells 4, 5, 7 and 8 of
    ''' the current line, DataGridView2 rows 0 to 3 and both cells of DataGridView3's first row.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim ST As Object
        Dim STRINGA As String
        ST = ""
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = STRINGA & ST

        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        ST = ""
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = STRINGA & ST
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        ST = ""
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = STRINGA & ST
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        ST = ""
        If UBound(Split(STRINGA, ",")) = 1 Then
            If STRINGA.LastIndexOf(",") = STRINGA.Length - 2 Then
                ST = "0"
            ElseIf STRINGA.LastIndexOf(",") = STRINGA.Length - 1 Then
                ST = "00"
            Else
                ST = ""
            End If
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = STRINGA & ST
        Dim str As String
        str = ""
        '-------------------------------------------------------------------------------------------
        For I = 0 To 3
            For J = 0 To 3
                ' Column 1 of DataGridView2 is skipped and never padded.
                If J <> 1 Then
                    str = DataGridView2.Rows(I).Cells(J).Value
                    ST = ""
                    If UBound(Split(str, ",")) = 1 Then
                        If str.LastIndexOf(",") = str.Length - 2 Then
                            ST = "0"
                        ElseIf str.LastIndexOf(",") = str.Length - 1 Then
                            ST = "00"
                        Else
                            ST = ""
                        End If
                    Else
                        ST = ",00"
                    End If
                    DataGridView2.Rows(I).Cells(J).Value = str & ST
                End If
            Next
        Next
        str = ""
        For I = 0 To 1
            str = DataGridView3.Rows(0).Cells(I).Value
            ST = ""
            If UBound(Split(str, ",")) = 1 Then
                If str.LastIndexOf(",") = str.Length - 2 Then
                    ST = "0"
                ElseIf str.LastIndexOf(",") = str.Length - 1 Then
                    ST = "00"
                Else
                    ST = ""
                End If
            Else
                ST = ",00"
            End If
            DataGridView3.Rows(0).Cells(I).Value = str & ST
        Next
        '-------------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Edits the selected line in place. Its old amounts are subtracted from the totals first, then
    ''' its cells are refilled and the gross in cell 8 is recomputed. Any runtime error jumps to
    ''' errore. If that happens after the subtractions, the totals stay reduced while the line keeps
    ''' its old values.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo errore
        Dim SCELTA As String
        SCELTA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        Dim PEX As Integer
        Dim COLONNA As Integer
        Dim R As Double
        ' The rate in cell 6 selects the DataGridView2 row in the order of the four IVA boxes.
        ' With no match, COLONNA stays 0 and the first row is reduced.
        If SCELTA = My.Forms.Principale.IVA1.Text Then
            COLONNA = 0
            PEX = My.Forms.Principale.IVA1.Text
        ElseIf SCELTA = My.Forms.Principale.IVA2.Text Then
            COLONNA = 1
            PEX = My.Forms.Principale.IVA2.Text
        ElseIf SCELTA = My.Forms.Principale.IVA3.Text Then
            COLONNA = 2
            PEX = My.Forms.Principale.IVA3.Text
        ElseIf SCELTA = My.Forms.Principale.IVA4.Text Then
            COLONNA = 3
            PEX = My.Forms.Principale.IVA4.Text
        End If

        ' Cells 5, 7 and 8 come off columns 0, 2 and 3 of that row, and cells 7 and 8 come off the
        ' grand totals, so the line can be re-added with its new values.
        DataGridView2.Rows(COLONNA).Cells(0).Value = Math.Round((DataGridView2.Rows(COLONNA).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(COLONNA).Cells(2).Value = Math.Round((DataGridView2.Rows(COLONNA).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(COLONNA).Cells(3).Value = Math.Round((DataGridView2.Rows(COLONNA).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
        controlloartiva()
        Dim ST As Object
        ' ST follows the typed text, not the rounded number: "10" is stored as "10,00" in cells 4
        ' and 9, while "10,5" gets nothing added.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            ST = ""
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        ' TryParse leaves R at 0 when the text is not a number. Cell 4 keeps two decimals and cell
        ' 9 keeps three, and cell 9 feeds the tax calculation below.
        Double.TryParse(TextBox12.Text, R)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(R, 2, MidpointRounding.AwayFromZero).ToString & ST
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(R, 3, MidpointRounding.AwayFromZero).ToString & ST

        ' A rate of "0" stores 0 in cell 6, sets ARTIVA to 1 and locks ComboBox6.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            ST = ""
        Else
            ST = ",00"
        End If
        ' Multiplying by 1 turns the text into a number before concatenation; cell 5 then becomes
        ' cell 1 times cell 4.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & ST
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        Dim IMPONIBILE As Double
        Dim PRETAX As Double
        Dim TOT As Object
        Dim K, QUAN, PRU, TOTXQUAN As Double
        Dim TASSA As Integer
        IMPONIBILE = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        If CDbl(TextBox14.Text) <> 0 Then
            PRETAX = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            PRU = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            QUAN = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            TASSA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            TOTXQUAN = Math.Round(PRETAX * QUAN - PRU, 2, MidpointRounding.AwayFromZero)
            K = Math.Round((TOTXQUAN * TASSA / 100), 2, MidpointRounding.AwayFromZero)
            ' TOT equals (cell 9 × cell 1 − cell 7) × (1 + rate/100), so tax applies after cell 7
            ' is deducted. Example: cell 9 10, cell 1 4, cell 7 2, rate 22 gives 38 × 1,22 =
            ' 46,36. TOTXQUAN and K are computed but only TOT is stored.
            TOT = Math.Round(((PRETAX + ((PRETAX - PRU / QUAN) * TASSA / 100)) * QUAN) - PRU, 2, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = TOT
        Else
            ' With TextBox14 at zero, the one-unit gross (R plus cell 9's tax less cell 7) is
            ' rounded to two decimals before multiplying by cell 1. Example: R 10, rate 22, cell 1
            ' 3 gives 12,20 × 3 = 36,60.
            Double.TryParse(TextBox12.Text, R)
            R = Math.Round(R, 3, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(R + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
        Exit Sub
errore:
        ' Shows the error number and form name. It then appends a dated line with number, Err.Erl
        ' and description to Error.log in the startup folder, and the edit stops there.
        If Err.Number <> 0 Then 'in caso di errore...
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    'in base al codice della merce prelevo la descrizione
    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        ' State 0 is Closed and 1 is Open, so the shared connection is opened only when needed and
        ' closed again after the reader.
        If objConnection.State = 0 Then objConnection.Open()
        Dim strSQL As String
        Dim comando As MySqlCommand
        Dim dataReader As MySqlDataReader
        Dim codice2 As String
        codice2 = ComboBox6.Text
        ' The code is passed as a parameter rather than spliced into the SQL; only the first
        ' column of the first row read reaches TextBox13.
        strSQL = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@codice"
        comando = New MySqlCommand(strSQL, objConnection)
        comando.Parameters.AddWithValue("@codice", codice2)
        dataReader = comando.ExecuteReader
        dataReader.Read()
        TextBox13.Text = dataReader.Item(0).ToString
        dataReader.Close()
        If objConnection.State = 1 Then objConnection.Close()
    End Sub

End Class
