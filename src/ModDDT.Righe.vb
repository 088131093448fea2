' Manages the line items of a DDT form. inserisciriga builds a line from the entry fields, works
' out its amounts and appends it to DataGridView1. Clicking a line copies it back into the fields.
' Right-clicking deletes it and subtracts its amounts from the per-rate grid DataGridView2 and the
' totals grid DataGridView3. controlloartiva re-derives ARTIVA and the exempt-only fields from the
' rows after each deletion, clear or failed insert. Selecting a product code fills the description
' and price from the Materiale table.
Imports System.Data.OleDb

Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 while an exempt line exists and 0 otherwise, by inserisciriga and controlloartiva.
    ''' </summary>
    Private ARTIVA As Object

    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog


    Private Sub inserisciriga()
        On Error GoTo Err_

        ' The row is added before any value is converted, so an error further down removes the
        ' partly filled row from the grid again.
        Me.DataGridView1.Rows.Add(1)
        Dim intscrivicent As Object
        ' Split on comma gives UBound 1 only for exactly one comma. "12,5" is kept as typed, while
        ' "12" becomes "12,00"; text with two commas also gets ",00".
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            intscrivicent = ""
        Else
            intscrivicent = ",00"
        End If
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(0).Value = ComboBox2.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(1).Value = TextBox10.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(2).Value = ComboBox5.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(3).Value = TextBox11.Text
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(4).Value = TextBox12.Text & intscrivicent
        ' An exempt line stores the number 0 in the rate cell, which CellClick and controlloartiva
        ' both read back as exempt.
        If ComboBox3.Text = "Esente" Then
            Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        End If
        If ComboBox3.Text = "4" Or ComboBox3.Text = "10" Or ComboBox3.Text = "20" Then
            Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(6).Value = ComboBox3.Text
        End If
        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            intscrivicent = ""
        Else
            intscrivicent = ",00"
        End If
        ' Multiplying by 1 converts the deduction to a number first, so an empty or non-numeric
        ' entry raises an error and jumps to Err_. The number is then joined back as text, so "3"
        ' is stored as "3,00".
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value = 1 * TextBox14.Text & intscrivicent
        ' The late-bound multiplication converts both text cells, quantity and unit price, to
        ' numbers to give the taxable amount.
        Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(5).Value = (Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(1).Value * Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(4).Value)
        Dim scrivi As Double
        scrivi = (Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(5).Value - Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value)
        ' Any nonzero deduction, including one below 1 such as 0,50, takes the per-line formula
        ' below.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim artket As Double
            Dim artkil As Double
            Dim residore As Double
            Dim iva As Integer
            Dim ivavx As Double
            Dim kg As Double
            artkil = Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(4).Value
            residore = Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value
            kg = Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(1).Value
            ' A rate outside this list leaves iva at 0, so no tax is added.
            Select Case ComboBox3.Text
                Case "Esente"
                    iva = 0
                Case "4"
                    iva = 4
                Case "10"
                    iva = 10
                Case "20"
                    iva = 20
            End Select
            artket = Math.Round(artkil * kg - residore, 2, MidpointRounding.AwayFromZero)
            ivavx = Math.Round(artket * iva / 100, 2, MidpointRounding.AwayFromZero)
            ' The tax is charged on the unit price less the deduction's share per unit, and the
            ' deduction is then subtracted once. For price 2, quantity 10, deduction 5 and rate
            ' 10: (2 + (2 − 0,5) × 0,10) × 10 − 5 = 16,50.
            scrivi = Math.Round((artkil + (artkil - residore / kg) * iva / 100) * kg - residore, 2, MidpointRounding.AwayFromZero)
            Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(8).Value = scrivi
        Else
            ' With no deduction, the unit price plus its rate is rounded to cents and then
            ' multiplied by the quantity, and the product is not rounded again. For price 2, rate
            ' 10 and quantity 3: 2,20 × 3 = 6,6.
            Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(8).Value = Math.Round((Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(4).Value + Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(4).Value * (Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(6).Value / 100)) - Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * Me.DataGridView1.Rows(Me.DataGridView1.Rows.Count - 1).Cells(1).Value
        End If

' Normal completion also reaches this label, and Err.Number is 0 then.
Err_:
        If Err.Number <> 0 Then
            Me.DataGridView1.Rows.RemoveAt(Me.DataGridView1.Rows.Count - 1)
            ' Before the failure, the exempt branch may already have set ARTIVA to 1 and disabled
            ' ComboBox6, so the state is rebuilt from the remaining rows.
            controlloartiva()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub
    Private Sub cancellariga()
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        ComboBox2.Text = ""
        ComboBox3.Text = ""
    End Sub
    'Seleziona la riga sul dataGrid
    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If Me.DataGridView1.RowCount = 0 Then Exit Sub
        ComboBox2.SelectedItem = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(0).Value.ToString
        TextBox10.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(1).Value.ToString
        ComboBox5.SelectedItem = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(2).Value.ToString
        TextBox11.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(3).Value.ToString
        TextBox12.Text = Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(4).Value.ToString
        ' A stored rate of 0 is mapped back to "Esente" so the rate list gets its own item.
        ComboBox3.SelectedItem = If(Convert.ToString(Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value) = "0", "Esente", Convert.ToString(Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value))
        TextBox14.Text = Convert.ToString(Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value)
        ' Button2 stays visible while a line is loaded; a right-click or cancellafattura hides it.
        Button2.Visible = True
    End Sub

    'Cancella riga con muose destro
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        On Error GoTo errore
        If e.Button = System.Windows.Forms.MouseButtons.Right And Me.DataGridView1.Rows.Count > 0 Then
            If MsgBox("Eliminare la riga selezionata? " & vbNewLine & "Descrizione: " & Me.DataGridView1.CurrentRow.Cells(3).Value, vbYesNo) = vbYes Then
                Dim variva As Integer = 0
                Dim intvar As Integer
                Dim iva As String
                Dim ivanum As Integer
                ' An exempt line stores 0, which matches none of the cases, so variva keeps its
                ' initial 0. The first summary row, which is the exempt group, is therefore used;
                ' rows 1 to 3 hold 4, 10 and 20.
                iva = Convert.ToString(Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(6).Value)
                Select Case iva
                    Case "Esente"
                        variva = 0
                        ivanum = 0
                    Case "4"
                        variva = 1
                        ivanum = 4
                    Case "10"
                        variva = 2
                        ivanum = 10
                    Case "20"
                        variva = 3
                        ivanum = 20
                End Select
                ' The line's taxable amount (cell 5), deduction (cell 7) and total (cell 8) come
                ' off its rate group, and the deduction and total also come off the grand totals.
                ' Cell 1 of the summary is left as it is.
                Me.DataGridView2.Rows(variva).Cells(0).Value = Me.DataGridView2.Rows(variva).Cells(0).Value - Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(5).Value
                Me.DataGridView2.Rows(variva).Cells(2).Value = Me.DataGridView2.Rows(variva).Cells(2).Value - Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value
                Me.DataGridView2.Rows(variva).Cells(3).Value = Me.DataGridView2.Rows(variva).Cells(3).Value - Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value
                Me.DataGridView3.Rows(0).Cells(0).Value = Me.DataGridView3.Rows(0).Cells(0).Value - Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(7).Value
                Me.DataGridView3.Rows(0).Cells(1).Value = Me.DataGridView3.Rows(0).Cells(1).Value - Me.DataGridView1.Rows(Me.DataGridView1.CurrentRow.Index).Cells(8).Value
                ' The line is removed only after the subtractions, because they read their amounts
                ' from the current row.
                Me.DataGridView1.Rows.RemoveAt(Me.DataGridView1.CurrentRow.Index)
                If Me.DataGridView1.Rows.Count = 0 Then
                    ' Once no lines remain, every total is written back as the text "0,00" rather
                    ' than left as the result of the subtractions.
                    For intvar = 0 To 3
                        Me.DataGridView2.Rows(intvar).Cells(0).Value = "0,00"
                        Me.DataGridView2.Rows(intvar).Cells(2).Value = "0,00"
                        Me.DataGridView2.Rows(intvar).Cells(3).Value = "0,00"
                    Next
                    Me.DataGridView3.Rows(0).Cells(0).Value = "0,00"
                    Me.DataGridView3.Rows(0).Cells(1).Value = "0,00"
                    Button6.Enabled = False
                End If
            End If
            ' Button2 is hidden after any right-click, even when the user answers No.
            Button2.Visible = False
        End If
        ' This runs for every mouse button press on the grid, left clicks included, so the exempt
        ' fields are refreshed each time.
        controlloartiva()
errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first row with rate "0", leaving ARTIVA at 1 and the exempt fields shown. Only
    ''' when no row matches does the last pass leave them hidden. With no rows the loop does not
    ''' run, and the fields stay hidden with ARTIVA at 0.
    ''' </summary>
    Private Sub controlloartiva()
        Dim intnriga As Integer
        ARTIVA = 0
        ' ComboBox6 is locked only while an exempt line exists, matching inserisciriga, which
        ' disables it when one is added.
        ComboBox6.Enabled = True
        ComboBox6.Visible = False
        TextBox13.Visible = False
        Label17.Visible = False
        Label18.Visible = False
        For intnriga = 0 To Me.DataGridView1.RowCount - 1
            ' The exempt value is the number 0, and the late-bound comparison with "0" matches it;
            ' the text rates "4", "10" and "20" do not.
            If Me.DataGridView1.Rows(intnriga).Cells(6).Value = "0" Then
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

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If (MsgBox("Cancellare tutte le righe del DDT?", MsgBoxStyle.YesNo)) = vbYes Then
            ' Besides the lines, this also resets all totals and clears the customer fields.
            cancellafattura()
        End If
    End Sub

    Private Sub cancellafattura()
        Me.DataGridView1.Rows.Clear()
        controlloartiva()
        Dim iva As Integer
        ' DataGridView2 must have at least four rows, one per rate group in the order Esente, 4,
        ' 10, 20, which is the same order the right-click deletion uses.
        For iva = 0 To 3
            Me.DataGridView2.Rows(iva).Cells(0).Value = "0,00"
            Me.DataGridView2.Rows(iva).Cells(2).Value = "0,00"
            Me.DataGridView2.Rows(iva).Cells(3).Value = "0,00"
        Next
        Me.DataGridView3.Rows(0).Cells(0).Value = "0,00"
        Me.DataGridView3.Rows(0).Cells(1).Value = "0,00"
        ' TextBox23 is cleared together with the lines, and the customer fields are cleared right
        ' after.
        TextBox23.Text = ""
        cancelladaticliente()
        Button2.Visible = False
    End Sub

    Private Sub cancelladaticliente()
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
    End Sub

    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        ' Typed characters are discarded, so the value changes only by picking an item from the
        ' list.
        e.Handled = True
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Button6 is enabled only when Button3 and Button5 are both enabled at the moment the
        ' selection changes.
        If Button3.Enabled = True And Button5.Enabled = True Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDialog1 = New PrintDialog()
        PrintDialog1.ShowDialog()
    End Sub


    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        On Error GoTo Err_
        Dim myreader As OleDbDataReader
        Dim mycommand As OleDbCommand
        Dim myStr As String

        ' An already open connection is reused rather than opened again.
        If Me.objConnection.State = ConnectionState.Closed Then
            Me.objConnection.Open()
        End If

        Dim cercast As String
        cercast = ComboBox5.Text
        ' OleDb binds "?" placeholders by position, so the parameter name is ignored and only the
        ' order of added parameters matters.
        myStr = "SELECT * FROM Materiale WHERE CodInterno=?"
        mycommand = New OleDbCommand(myStr, Me.objConnection)
        mycommand.Parameters.AddWithValue("@CodInterno", cercast)
        myreader = mycommand.ExecuteReader()
        ' When no product matches, the fields are left as they are and the Close calls below
        ' still run.
        If myreader.Read() Then
            ' The columns are read by position: column 1 gives the description and column 3 the
            ' unit price, so this depends on the table's column order.
            TextBox11.Text = myreader.Item(1).ToString
            TextBox12.Text = myreader.Item(3).ToString
        End If
        myreader.Close()
        ' The connection is closed even if it was already open on entry, so a caller that had it
        ' open finds it closed.
        If Me.objConnection.State = ConnectionState.Open Then
            Me.objConnection.Close()
        End If
Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Salvato is read only after emettifattura returns, and the confirmation appears only when
        ' it is true.
        emettifattura()
        ' A failed save has shown its error; nothing below follows it.
        If Not Salvato Then Exit Sub
        MsgBox("DDT modificato")
    End Sub

End Class
