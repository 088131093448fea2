' Edits an existing receipt line and supports that edit: it turns a percentage discount into an
' amount, rewrites the selected grid row, keeps the per-rate totals in DataGridView2 and the
' overall totals in DataGridView3 in step, pads amounts to two decimals, loads a text from the
' ARTIVA table and prints two copies. An edit runs modificariga, which takes the row's old amounts
' out of the totals and rewrites the row from the entry fields, then aggiornatotaliMOD, which adds
' the new amounts back, then sistemadecimaliMOD. All three address DataGridView1's current row, so
' that row must not change between the calls. Amounts are kept as comma-decimal text and rely on
' late-bound conversion for arithmetic.
Imports System.IO
Imports System.Data.OleDb
Partial Public Class InsRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declining the prompt leaves NumPagine, NumeroRighe and the dialog untouched and prints
    ''' nothing.
    ''' </summary>
    Sub richiedistampa()
        If MsgBox("Si desidera stampare 2 copie della Rivevuta Fiscale appena emessa?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'CALCOLA NUMERO RIGHE
            If DataGridView1.Rows.Count = 0 Then
                ' An empty grid still counts as one page.
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Rounds up to whole pages of 20 rows: 20 rows give Int(1,99) = 1, 21 rows give
                ' Int(2,04) = 2.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If

            ' A new dialog is created on each request and replaces whatever PrintPreviewDialog1
            ' held before.
            PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog

            PrintPreviewDialog1.Document = PrintDocument2
            ' Each Print call prints one copy, so the two calls give the two copies. The preview
            ' dialog is never shown and only holds the document.
            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()
        End If
    End Sub
    ''' <summary>
    ''' Turns the percentage typed in TextBox14 into a discount amount for the whole line. Button5
    ''' is then enabled only when that amount plus its VAT does not exceed price × quantity.
    ''' Example: price 10, quantity 2 and 10% give 10 × 2 / 100 × 10 = 2. At rate 22 the check
    ''' compares 2.44 with 20, so Button5 is enabled.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        'calcola IVA
        Dim TTX As Integer
        Dim imponibileX As Double
        Dim TOTALEIVA As Double
        Dim IVA As Double
        Dim PREZZOUNITARIO As Double
        Dim QUANTITA As Double
        ' Empty or non-numeric text in any of these three boxes raises an error, and nothing in
        ' this handler catches it.
        PREZZOUNITARIO = TextBox14.Text
        QUANTITA = TextBox10.Text
        TOTALEIVA = TextBox12.Text
        IVA = Math.Round(TOTALEIVA * QUANTITA / 100 * PREZZOUNITARIO, 2, MidpointRounding.AwayFromZero)
        TextBox14.Text = IVA
        ' A rate that matches none of the four IVA texts leaves TTX at 0, so the check adds no
        ' VAT.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                TTX = Principale.IVA1.Text
            Case Principale.IVA2.Text
                TTX = Principale.IVA2.Text
            Case Principale.IVA3.Text
                TTX = Principale.IVA3.Text
            Case Principale.IVA4.Text
                TTX = Principale.IVA4.Text
        End Select

        imponibileX = (TextBox14.Text * 1) + (TextBox14.Text * 1 / 100 * TTX)
        IVA = (TextBox12.Text * 1) * TextBox10.Text
        ' Not binds tighter than Or, so this reads as imponibileX <= IVA.
        If Not imponibileX > IVA Or imponibileX = IVA Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Button9 disables itself, so the percentage is converted only once until something
        ' enables the button again.
        Button9.Enabled = False
    End Sub
    ''' <summary>
    ''' And binds tighter than Or, so Button6 is enabled when Button3 is enabled with ComboBox4
    ''' filled, or when TextBox20 is filled, or when TextBox21 and TextBox19 are both filled.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        'MODIFICA RIGA
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And Not TextBox19.Text = "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button10.Visible = False
    End Sub
    ''' <summary>
    ''' The subtractions must come before any cell is rewritten, because they read the row's old
    ''' values from cells 5, 7 and 8. The rate row is chosen from the stored rate, so the amounts
    ''' come off the same row they were added to.
    ''' </summary>
    Private Sub modificariga()
        On Error GoTo errore
        Dim SCELTA As String
        SCELTA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
        Dim COLONNA As Integer
        Dim R As Double
        ' A stored rate that matches none of the four IVA texts leaves COLONNA at 0.
        If SCELTA = Principale.IVA1.Text Then
            COLONNA = 0
        ElseIf SCELTA = Principale.IVA2.Text Then
            COLONNA = 1
        ElseIf SCELTA = Principale.IVA3.Text Then
            COLONNA = 2
        ElseIf SCELTA = Principale.IVA4.Text Then
            COLONNA = 3
        End If

        DataGridView2.Rows(COLONNA).Cells(0).Value = Math.Round((DataGridView2.Rows(COLONNA).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(COLONNA).Cells(2).Value = Math.Round((DataGridView2.Rows(COLONNA).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(COLONNA).Cells(3).Value = Math.Round((DataGridView2.Rows(COLONNA).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
        DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)
        controlloartiva()
        Dim ST As Object
        ' The suffix follows the typed text, not the rounded number. "12,50" parses to 12.5 and is
        ' written "12,5" with no suffix, and sistemadecimaliMOD later pads it to "12,50".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            ST = ""
        Else
            ST = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        Double.TryParse(TextBox12.Text, R)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(R, 2, MidpointRounding.AwayFromZero).ToString & ST
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(R, 3, MidpointRounding.AwayFromZero).ToString & ST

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
        ' The & binds looser than *, so the text becomes a number and back before the suffix.
        ' "4,50" is stored as "4,5" and padded later.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & ST
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        Dim PRETAX As Double
        Dim QUAN, PRU As Double
        Dim TASSA As Integer
        ' CDbl raises an error on empty discount text. By then the totals are already reduced and
        ' part of the row is rewritten, and the handler below only reports the error.
        If CDbl(TextBox14.Text) <> 0 Then
            PRETAX = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            PRU = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            QUAN = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            ' TASSA is an Integer, so a fractional rate is rounded to a whole number before use.
            TASSA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value
            ' Expanded, this is (price × quantity − discount) × (1 + rate / 100). Example: price
            ' 8, quantity 3, discount 4 and rate 10 give 20 × 1.1 = 22.00.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(((PRETAX + ((PRETAX - PRU / QUAN) * TASSA / 100)) * QUAN) - PRU, 2, MidpointRounding.AwayFromZero)
        Else
            Double.TryParse(TextBox12.Text, R)
            R = Math.Round(R, 3, MidpointRounding.AwayFromZero)
            ' With no discount, VAT is added to each unit and rounded to cents, and the result is
            ' then multiplied by quantity. Example: price 3,33 at rate 10 gives 3.663, rounded to
            ' 3.66, × 3 = 10.98.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(R + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If
        Exit Sub
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub
    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As New OleDbCommand("SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=?", objConnection)
        comando.Parameters.AddWithValue("@codice", ComboBox6.Text)
        Dim dataReader As OleDbDataReader = comando.ExecuteReader
        dataReader.Read()
        TextBox13.Text = dataReader.Item(0).ToString
        dataReader.Close()
        ' The shared connection ends closed, even if it was already open when the handler started.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    Private Sub sistemadecimaliMOD()
        Dim ST As Object
        Dim STRINGA As String
        ST = ""
        ' The checks look only for a comma. Values held as Double, such as cell 5's product, rely
        ' on the culture writing decimals with a comma, so 24 becomes "24,00". Text with two
        ' commas counts as having none and also gets ",00".
        STRINGA = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        ' Pads to two decimals after a comma. "12,5" becomes "12,50", "12," becomes "12,00" and
        ' "12" becomes "12,00". A value that already has two decimals is left unchanged.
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
                ' Rows 0 to 3 are the four tax rates. Column 1 is skipped, as modificariga never
                ' changes it.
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
        ' Only row 0 of DataGridView3 holds totals, in cells 0 and 1.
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

End Class
