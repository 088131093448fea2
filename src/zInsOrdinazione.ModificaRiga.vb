' Edits, totals and issues an order on this form, with the order lines held in DataGridView1,
' per-VAT-rate subtotals in the first four rows of DataGridView2 and document totals in row 0 of
' DataGridView3. VAT rates are picked by matching text against the four rate fields on Principale,
' and amounts are kept in the grids as comma-decimal strings. To change a line, Button10 runs
' modificariga, then aggiornatotaliMOD, then sistemadecimaliMOD. modificariga takes the line's old
' amounts out of the subtotal and total grids and rewrites the line from the input controls, and
' sistemadecimaliMOD pads the affected cells to two decimals. Button2 calls emettifattura, offers
' printing, and only then resets the form.
Imports MySql.Data.MySqlClient

Partial Public Class zInsOrdinazione
    Inherits System.Windows.Forms.Form

    'Variabili per la stampa
    Dim Immediata As Integer
    '*************************

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Clears the zero placeholder on click so the user can type a value straight away; any
        ' other content is left alone.
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Shown fires after the form is first displayed, so controlloDS runs once the controls are
    ''' visible.
    ''' </summary>
    Private Sub zInsOrdinazione_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        controlloDS()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Set before printing can start, in the field grouped with the print variables.
        Immediata = 1
        ' And binds tighter than Or, so the test needs at least one grid row, ComboBox4 filled,
        ' and either TextBox20 filled or both TextBox19 and TextBox21 filled.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And (ComboBox4.Text <> "") Then
            emettifattura()
            MsgBox("Ordinazione emessa", vbOKOnly)
            ' Printing comes before cancellatutto because richiedistampa counts the rows of
            ' DataGridView1, which the reset then clears.
            richiedistampa()

            cancellatutto()
            riempicomboclienti()
            numerofattura()
        Else
            MsgBox("Dati insufficienti per emettere l'Ordinazione!!!", vbCritical)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        RicavaIva()
    End Sub

    Private Sub RicavaIva()
        ' TextBox12 is read as a gross amount that includes VAT, using implicit string-to-Double
        ' conversion.
        Dim ImportoTotaleDocIva As Double = TextBox12.Text

        Dim calcolaIva As Integer
        Dim qualeiva As String = ComboBox3.Text
        ' If ComboBox3 matches none of the four rates, calcolaIva stays 0 and the division leaves
        ' the amount unchanged.
        Select Case qualeiva

            Case Principale.IVA1.Text
                calcolaIva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                calcolaIva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                calcolaIva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                calcolaIva = Principale.IVA4.Text
        End Select

        ' Removes VAT from the gross amount, e.g. 122 at rate 22 gives 122 / 1.22 = 100.
        Dim ImportoSenzaIva As Double = ((ImportoTotaleDocIva) / (1 + (calcolaIva / 100)))
        Math.Round(ImportoSenzaIva, 2, MidpointRounding.AwayFromZero)
        TextBox12.Text = Math.Round(ImportoSenzaIva, 3, MidpointRounding.AwayFromZero)
        ' Disabled after one use, because a second press would divide the already-net amount
        ' again.
        Button4.Enabled = False
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim ScontoRiga As Double = TextBox14.Text
        Dim PrezzoUnitario As Double = TextBox10.Text
        Dim Qta As Double = TextBox12.Text
        Dim CalcoloSconto As Double
        ' Turns the percentage in TextBox14 into an amount, e.g. quantity 3, price 10 and 10
        ' percent give 3 * 10 / 100 * 10 = 3.00; TextBox14 then holds this amount.
        CalcoloSconto = Math.Round((Qta * PrezzoUnitario / 100 * ScontoRiga), 2, MidpointRounding.AwayFromZero)
        TextBox14.Text = CalcoloSconto
        Dim intIVA As Integer

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                intIVA = Principale.IVA1.Text
            Case Principale.IVA2.Text
                intIVA = Principale.IVA2.Text
            Case Principale.IVA3.Text
                intIVA = Principale.IVA3.Text
            Case Principale.IVA4.Text
                intIVA = Principale.IVA4.Text

        End Select
        ' Multiplying by 1 forces the TextBox text to be converted to a number.
        Dim PrezzouvS As Double = TextBox14.Text * 1
        Dim IVAS As Double = TextBox14.Text * 1 / 100 * intIVA
        Dim PrezzoascontoS As Double = (TextBox12.Text * 1) * (TextBox10.Text)
        Dim Totsconto As Double = PrezzouvS + IVAS


        ' Reduces to Totsconto <= PrezzoascontoS, e.g. 3.00 discount plus 0.66 VAT at 22 stays
        ' within 30 (3 * 10), so Button5 is enabled.
        If Not Totsconto > PrezzoascontoS Or Totsconto = PrezzoascontoS Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
        ' Disabled so the conversion is not applied again, since a second press would read the
        ' amount as a percentage.
        Button9.Enabled = False
    End Sub
    Private Sub richiedistampa()
        Select Case MsgBox("Si desidera stampare 2 copie dell'ordinazione appena emessa?", vbYesNo)
            Case MsgBoxResult.Yes


                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1
                    NumeroRighe = 0
                Else
                    NumeroRighe = DataGridView1.Rows.Count
                    ' Twenty lines per page, with the 0.01 keeping exact multiples on the lower
                    ' page count: 20 rows give Int(1.99) = 1 page, 21 rows give Int(2.04) = 2
                    ' pages.
                    NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
                End If
                PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()


                PrintPreviewDialog1.Document = PrintDocument1
                ' Print is called twice to produce the two copies offered in the prompt; the
                ' preview dialog is never shown.
                PrintPreviewDialog1.Document.Print()

                PrintPreviewDialog1.Document.Print()
        End Select

    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' As in Button2, And binds before Or, so TextBox21 and TextBox19 must both be filled
        ' unless TextBox20 is.
        If (Button3.Enabled = True And ComboBox4.Text <> "") Or
            (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        modificariga()
        aggiornatotaliMOD()
        ' Padding runs last, after the totals are updated, so it formats the final values of the
        ' edited row and of DataGridView2 and DataGridView3.
        sistemadecimaliMOD()

        ' Hidden after one change; it must be made visible again before the next edit.
        Button10.Visible = False
        Exit Sub
    End Sub
    Private Sub sistemadecimaliMOD()
        Dim valore As Object = ""

        Dim ImportoUnitario As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        ' Padding rule for comma-decimal text: one comma with one digit after it gets "0" ("12,5"
        ' becomes "12,50"), a trailing comma gets "00", two or more digits are left as they are,
        ' and no comma gets ",00" ("12" becomes "12,00").
        If UBound(Split(ImportoUnitario, ",")) = 1 Then
            If ImportoUnitario.LastIndexOf(",") = ImportoUnitario.Length() - 2 Then
                valore = "0"
            ElseIf ImportoUnitario.LastIndexOf(",") = ImportoUnitario.Length() - 1 Then
                valore = "00"
            Else
                valore = ""
            End If
        Else
            ' Text with two or more commas also lands here, because UBound of the split is then
            ' above 1.
            valore = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = ImportoUnitario & valore

        Dim ImportoCorrispettivo As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value

        valore = ""
        If UBound(Split(ImportoCorrispettivo, ",")) = 1 Then
            If ImportoCorrispettivo.LastIndexOf(",") = ImportoCorrispettivo.Length() - 2 Then
                valore = "0"
            ElseIf ImportoCorrispettivo.LastIndexOf(",") = ImportoCorrispettivo.Length() - 1 Then
                valore = "00"
            Else
                valore = ""
            End If
        Else
            valore = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = ImportoCorrispettivo & valore

        Dim Sconto As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        valore = ""
        If UBound(Split(Sconto, ",")) = 1 Then
            If Sconto.LastIndexOf(",") = Sconto.Length() - 2 Then
                valore = "0"
            ElseIf Sconto.LastIndexOf(",") = Sconto.Length() - 1 Then
                valore = "00"
            Else
                valore = ""
            End If
        Else
            valore = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = Sconto & valore


        Dim Totale As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value

        valore = ""
        If UBound(Split(Totale, ",")) = 1 Then
            If Totale.LastIndexOf(",") = Totale.Length() - 2 Then
                valore = "0"
            ElseIf Totale.LastIndexOf(",") = Totale.Length() - 1 Then
                valore = "00"
            Else
                valore = ""
            End If
        Else
            valore = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Totale & valore

        Dim Corr As String = ""


        ' Covers the four VAT-rate rows of DataGridView2 and skips column 1, so only columns 0, 2
        ' and 3 are padded.
        For cont1 = 0 To 3
            For cont2 = 0 To 3
                If cont2 <> 1 Then



                    Corr = DataGridView2.Rows(cont1).Cells(cont2).Value
                    valore = ""
                    If UBound(Split(Corr, ",")) = 1 Then
                        If Corr.LastIndexOf(",") = Corr.Length() - 2 Then
                            valore = "0"
                        ElseIf Corr.LastIndexOf(",") = Corr.Length() - 1 Then
                            valore = "00"
                        Else
                            valore = ""
                        End If
                    Else
                        valore = ",00"
                    End If

                    DataGridView2.Rows(cont1).Cells(cont2).Value = Corr & valore

                End If
            Next
        Next

        Corr = ""

        ' Pads both totals in row 0 of DataGridView3, the discount and the document total.
        For contAppoggio = 0 To 1


            Corr = DataGridView3.Rows(0).Cells(contAppoggio).Value
            valore = ""
            If UBound(Split(Corr, ",")) = 1 Then
                If Corr.LastIndexOf(",") = Corr.Length() - 2 Then
                    valore = "0"
                ElseIf Corr.LastIndexOf(",") = Corr.Length() - 1 Then
                    valore = "00"
                Else
                    valore = ""
                End If
            Else
                valore = ",00"
            End If

            DataGridView3.Rows(0).Cells(contAppoggio).Value = Corr & valore

        Next

    End Sub

    Private Sub modificariga()
        Dim i As Integer
        Dim arIVA As Integer
        ' Any runtime error below jumps to Fine; a run without errors also falls through to Fine,
        ' where Err.Number is 0 and nothing happens.
        On Error GoTo Fine

        ' The rate in cell 6 of the current line picks its subtotal row i in DataGridView2; a rate
        ' that matches none of the four leaves i at 0.
        Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            Case Principale.IVA1.Text
                i = 0
                arIVA = Principale.IVA1.Text
            Case Principale.IVA2.Text
                i = 1
                arIVA = Principale.IVA2.Text
            Case Principale.IVA3.Text
                i = 2
                arIVA = Principale.IVA3.Text
            Case Principale.IVA4.Text
                i = 3
                arIVA = Principale.IVA4.Text
        End Select

        'vecchio
        '**********************************************************************
        'taglio importo CORRISPETTIVO (vecchio)
        DataGridView2.Rows(i).Cells(0).Value = Math.Round((DataGridView2.Rows(i).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value), 2, MidpointRounding.AwayFromZero)
        'taglio importo TOTALE SCONTO (vecchio)
        DataGridView2.Rows(i).Cells(2).Value = Math.Round((DataGridView2.Rows(i).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
        'taglio importo TOTALE (vecchio)
        DataGridView2.Rows(i).Cells(3).Value = Math.Round((DataGridView2.Rows(i).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)


        'modifico gli elementi della griglia TOTALI per eliminare il vecchio riportando i nuovi
        'nuovo
        '**********************************************************************
        'agg importo SCONTO
        DataGridView3.Rows(0).Cells(0).Value = Math.Round((DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value), 2, MidpointRounding.AwayFromZero)
        'agg importo TOTALE DOCUMENTO
        DataGridView3.Rows(0).Cells(1).Value = Math.Round((DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value), 2, MidpointRounding.AwayFromZero)


        ' Runs after the old amounts are subtracted and before the line is overwritten from the
        ' input controls.
        controlloartiva()
        'aggiorno i dati
        Dim valore As Object
        ' valore adds ",00" only when TextBox12 has no single decimal comma; a rounded value whose
        ' text loses a trailing zero is padded later by sistemadecimaliMOD.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            valore = ""
        Else
            valore = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text
        Dim valo As Double
        Double.TryParse(TextBox12.Text, valo)
        ' Cell 4 keeps the unit price rounded to 2 decimals, while cell 9 keeps the same price
        ' rounded to 3.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(valo, 2, MidpointRounding.AwayFromZero).ToString() & valore
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(valo, 3, MidpointRounding.AwayFromZero).ToString() & valore

        ' A rate of "0" stores 0 in cell 6, sets the shared ARTIVA flag and disables ComboBox6.
        If ComboBox3.Text = "0" Then

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If


        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            valore = ""
        Else
            valore = ",00"
        End If

        ' The line discount is stored as an amount, so it should already have been converted by
        ' Button9 when it started as a percentage.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & valore
        ' Line amount before discount: cell 1 (TextBox10) times cell 4, the unit price.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        'FORMULA ccorretta
        Dim TOTALE1, Sconto, PrezzoUnitario, ImportoLordoUnitario, Qta As Double
        Dim IvaR As Integer

        TOTALE1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        ' Any non-zero discount, including one below 1 such as 0,50, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            PrezzoUnitario = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            Sconto = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Qta = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            IvaR = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value

            ' Sconto a riga per testata()
            Dim Scontoriga4 As Double
            Scontoriga4 = Math.Round(PrezzoUnitario * Qta - Sconto, 2, MidpointRounding.AwayFromZero)
            Dim Ivariga4 As Double
            Ivariga4 = Math.Round((Scontoriga4 * IvaR / 100), 2, MidpointRounding.AwayFromZero)
            Dim importolordoriga As Object
            ' Gross line total: VAT is charged on the price less the per-unit share of the
            ' discount, e.g. price 10, quantity 2, discount 4, rate 22 give (10 + (10 - 2) * 0.22)
            ' * 2 - 4 = 19.52, the same as 16 net plus 3.52 VAT.
            importolordoriga = Math.Round((PrezzoUnitario + (PrezzoUnitario - Sconto / Qta) * IvaR / 100) * Qta - Sconto, 2, MidpointRounding.AwayFromZero)


            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = importolordoriga

        Else
            ' Without a discount the total is (price + price * rate / 100) * quantity, with an
            ' inner rounding, e.g. 10 at 22 percent with quantity 3 gives 12.20 * 3 = 36.60.
            Double.TryParse(TextBox12.Text, valo)
            valo = Math.Round(valo, 3, MidpointRounding.AwayFromZero)
            'FORMULA imcorretta
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(valo + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If


Fine:
        'SE SI E' PRESO UN ESCEZIONE STAMPA DI AVVISO
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Appends one line per error to Error.log in the application's startup folder, giving
            ' the day/month/year, the time, the error number and its description.
            IO.File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            Exit Sub
        End If
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged

        ' Opens the shared connection only when it is closed, and closes it again at the end.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim valore As String = ComboBox6.Text

        Dim StrSQL1 As Object
        ' Fetches the CONTENUTO text for the chosen ARTIVA code through a parameter rather than
        ' string concatenation.
        StrSQL1 = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@artiva"

        Dim objCommand = New MySqlCommand(StrSQL1, objConnection)
        objCommand.Parameters.AddWithValue("@artiva", valore)

        Dim objDataReader As MySqlDataReader
        objDataReader = objCommand.ExecuteReader()

        objDataReader.Read()
        ' Only the first column of the first returned row is used.
        TextBox13.Text = objDataReader(0).ToString

        objDataReader.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        ' Clicking an empty grid shows a hint that lines are added from the input fields below the
        ' grid.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga"".", MsgBoxStyle.Information)
        End If
    End Sub
End Class
