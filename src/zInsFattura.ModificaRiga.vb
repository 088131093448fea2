' Edits the selected invoice line and keeps the form's totals in step with it. Button4 removes VAT
' from a gross unit price, and Button9 turns a percentage discount in TextBox14 into an amount.
' Button10 then calls modificariga. That method subtracts the row's old amounts from the per-rate
' totals in DataGridView2 and the grand totals in DataGridView3, rewrites the row in DataGridView1
' and recomputes its VAT-inclusive total; sistemadecimaliMOD then pads the amounts to two
' decimals. Amounts are kept as comma-decimal text in grid cells, and a VAT rate is found by
' matching its text against Principale.IVA1 to IVA4. richiedistampa counts pages and prints the
' invoice twice, and ComboBox6 loads CONTENUTO from the ARTIVA table.
Imports MySql.Data.MySqlClient

Partial Public Class zInsFattura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turns the gross unit price in TextBox12 into a net price by dividing by 1 plus the rate. For
    ''' example, 122 at a rate of 22 gives 122 / 1,22 = 100.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Valore_senza_Iva As Double
        Dim Valore_Lordo As Double = TextBox12.Text
        ' Stays 0 when ComboBox3 matches none of the four rates, and then the price is divided by
        ' 1 and is left unchanged.
        Dim Valore_Iva As Integer
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                Valore_Iva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                Valore_Iva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                Valore_Iva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                Valore_Iva = Principale.IVA4.Text
        End Select

        Valore_senza_Iva = Valore_Lordo / (1 + Valore_Iva / 100)
        Math.Round(Valore_senza_Iva, 2, MidpointRounding.AwayFromZero)
        ' Three decimals are kept here; modificariga later rounds this value to 2 decimals for
        ' cell 4 and to 3 decimals for cell 9.
        TextBox12.Text = Math.Round(Valore_senza_Iva, 3, MidpointRounding.AwayFromZero)

        ' Disabled so that a second click cannot divide the already net price again.
        Button4.Enabled = False

    End Sub


    ''' <summary>
    ''' Reads TextBox14 as a percentage and replaces it with the discount amount for the whole line.
    ''' It then checks that this discount plus its VAT does not exceed the line's value plus VAT.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        Dim msc As Double
        Dim Aiva As Integer
        Dim Ariga As Double
        Dim Totarrivo As Double
        Dim Totpartenza As Double
        '1 calcolo imponibile totale

        Dim pr As Double = TextBox14.Text
        Dim qt As Double = TextBox10.Text
        Dim un As Double = TextBox12.Text

        ' For example, unit 10, quantity 3 and 10 percent give 10 * 3 / 100 * 10 = 3, rounded to 2
        ' decimals.
        Ariga = Math.Round(((un * qt / 100) * pr), 2, MidpointRounding.AwayFromZero)
        TextBox14.Text = Ariga

        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                Aiva = Principale.IVA1.Text
            Case Principale.IVA2.Text
                Aiva = Principale.IVA2.Text
            Case Principale.IVA3.Text
                Aiva = Principale.IVA3.Text
            Case Principale.IVA4.Text
                Aiva = Principale.IVA4.Text
        End Select

        'CALCOLO SE IL VALORE MSC E' VICINO ALL'UNITARIO PARTENDO DA NON SCONTATO IMPONIBILE 
        Totarrivo = TextBox14.Text * 1 + TextBox14.Text * 1 / 100 * Aiva

        ' Totarrivo above reads TextBox14 after it was overwritten, so it compares the discount
        ' amount, not the percentage, against unit times quantity.
        Totpartenza = TextBox12.Text * 1 * TextBox10.Text + TextBox12.Text * 1 * TextBox10.Text / 100 * Aiva


        ' Button5 stays enabled only when the discount plus its VAT does not exceed unit times
        ' quantity plus its VAT. The equal case is enabled.
        If Totarrivo > Totpartenza And Not Totarrivo = Totpartenza Then
            Button5.Enabled = False
        Else
            Button5.Enabled = True
        End If
        ' Disabled because TextBox14 now holds an amount, and a second click would treat that
        ' amount as a percentage.
        Button9.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks whether to print, then sends the document straight to the printer twice without showing
    ''' a preview. A TextBox11 MaxLength of 36 selects PrintDocument2 with 20 rows per page; any
    ''' other length selects PrintDocument1, where long descriptions wrap.
    ''' </summary>
    Private Sub richiedistampa()
        If MsgBox("Si desidera stampare 2 copie della fattura appena emessa?", MsgBoxStyle.YesNo) = vbYes Then
            'istruzioni di stampa

            If TextBox11.MaxLength = 36 Then

                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1

                    NumeroRighe = 0
                Else


                    NumeroRighe = DataGridView1.Rows.Count

                    ' The -0.01 makes an exact multiple of 20 fill the last page. For example, 20
                    ' rows give Int(1,99) = 1 page, 21 rows give Int(2,04) = 2 pages and 40 rows
                    ' give 2 pages.
                    NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))

                End If

                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument2

                If Principale.TextBox8.Text <> "" Then

                    ' The printer name is set only when Principale.TextBox8 has text; otherwise
                    ' the document keeps its current printer.
                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If


                PrintPreviewDialog1.Document.Print()

                'istruzini di stampa simultanee

                If Principale.TextBox8.Text <> "" Then

                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If


                PrintPreviewDialog1.Document.Print()


            Else ' stampa in modalita descrizioni

                ' These counters are zeroed before each description-mode print run.
                STARTC = 0
                ENDC = 0
                RIGHEfatte = 0
                RigaI = 0

                If DataGridView1.Rows.Count = 0 Then
                    NumPagine = 1

                    NumeroRighe = 0
                Else

                    NumeroRighe = 0
                    For X As Integer = 0 To DataGridView1.Rows.Count - 1

                        ' Each description takes one printed line per started group of 35
                        ' characters, at least one. For example, 70 characters take 2 lines.
                        NumeroRighe = NumeroRighe + (Fix((DataGridView1.Rows(X).Cells(3).Value.ToString.Length - 1) / 35) + 1)

                    Next

                    ' Twenty lines per page are used only when every description fits on a single
                    ' line; with any wrapping, 14 are used.
                    If NumeroRighe = DataGridView1.Rows.Count Then
                        RigheAssegnatePerPagina = 20
                    Else
                        RigheAssegnatePerPagina = 14
                    End If

                    ' For example, 30 printed lines at 14 per page give Int(1 + 2,14 - 0,01) = 3
                    ' pages.
                    NumPagine = Int(1 + (NumeroRighe / RigheAssegnatePerPagina - 0.01))

                End If

                PrintPreviewDialog1 = New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1


                If Principale.TextBox8.Text <> "" Then

                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If

                PrintPreviewDialog1.Document.Print()

                'istruzii di stampa simultanea

                If Principale.TextBox8.Text <> "" Then

                    PrintPreviewDialog1.Document.PrinterSettings.PrinterName = Principale.TextBox8.Text
                End If

                PrintPreviewDialog1.Document.Print()

            End If

        End If

    End Sub


    ''' <summary>
    ''' Applies the edits to the selected row and refreshes the totals. Button6 is enabled when
    ''' Button3 is enabled and ComboBox4 has text, or when TextBox20 has text, or when both
    ''' TextBox21 and TextBox19 have text, because And binds tighter than Or.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        'apporto richieste modifiche su riga originale

        If Button3.Enabled = True And Not ComboBox4.Text = "" Or (Not TextBox20.Text = "" Or Not TextBox21.Text = "" And Not TextBox19.Text = "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If

        ' aggiornatotaliMOD runs only when modificariga reports success. sistemadecimaliMOD always
        ' runs last, after the cells have been rewritten from Double values that can lose trailing
        ' zeros.
        If modificariga() Then aggiornatotaliMOD()
        sistemadecimaliMOD()


        ' Hidden so the same edit cannot be applied twice to the totals.
        Button10.Visible = False

    End Sub

    ''' <summary>
    ''' Pads comma-decimal texts to two decimals. It covers cells 4, 5, 7 and 8 of the current row,
    ''' columns 0, 2 and 3 of the first four DataGridView2 rows, and both cells of DataGridView3's
    ''' first row.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim p As Object = ""
        Dim testo As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        ' With exactly one comma, "12,5" becomes "12,50" and "12," becomes "12,00", while "12,345"
        ' stays as it is; a text with no comma, such as "12", becomes "12,00".
        If UBound(Split(testo, ",")) = 1 Then
            If testo.LastIndexOf(",") = testo.Length - 2 Then
                p = "0"
            ElseIf testo.LastIndexOf(",") = testo.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = testo & p

        Dim testo1 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        p = ""
        If UBound(Split(testo1, ",")) = 1 Then
            If testo1.LastIndexOf(",") = testo1.Length - 2 Then
                p = "0"
            ElseIf testo1.LastIndexOf(",") = testo1.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = testo1 & p


        Dim testo2 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        p = ""
        If UBound(Split(testo2, ",")) = 1 Then
            If testo2.LastIndexOf(",") = testo2.Length - 2 Then
                p = "0"
            ElseIf testo2.LastIndexOf(",") = testo2.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = testo2 & p


        Dim testo3 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        p = ""
        If UBound(Split(testo3, ",")) = 1 Then
            If testo3.LastIndexOf(",") = testo3.Length - 2 Then
                p = "0"
            ElseIf testo3.LastIndexOf(",") = testo3.Length - 1 Then
                p = "00"
            Else
                p = ""
            End If
        Else
            p = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = testo3 & p


        Dim DD As String = ""
        For X As Integer = 0 To 3
            For Y = 0 To 3
                ' Column 1 of DataGridView2 is skipped, so it is left as it is.
                If Not Y = 1 Then
                    DD = DataGridView2.Rows(X).Cells(Y).Value
                    p = ""
                    If UBound(Split(DD, ",")) = 1 Then
                        If DD.LastIndexOf(",") = DD.Length - 2 Then
                            p = "0"
                        ElseIf DD.LastIndexOf(",") = DD.Length - 1 Then
                            p = "00"
                        Else
                            p = ""
                        End If
                    Else
                        p = ",00"
                    End If

                    DataGridView2.Rows(X).Cells(Y).Value = DD & p

                End If

            Next

        Next

        DD = ""
        For X As Integer = 0 To 1
            DD = DataGridView3.Rows(0).Cells(X).Value
            p = ""
            If UBound(Split(DD, ",")) = 1 Then
                If DD.LastIndexOf(",") = DD.Length - 2 Then
                    p = "0"
                ElseIf DD.LastIndexOf(",") = DD.Length - 1 Then
                    p = "00"
                Else
                    p = ""
                End If
            Else
                p = ",00"
            End If

            DataGridView3.Rows(0).Cells(X).Value = DD & p
        Next


    End Sub


    ''' <summary>
    ''' Returns True once the discount text has parsed as a number. After that it removes the row's
    ''' old amounts from the totals and rewrites the row from the edit controls.
    ''' </summary>
    Private Function modificariga() As Boolean

        On Error GoTo L0

        Dim IV As Integer
        Dim IVc As Integer = 0

        ' The row's old VAT text picks the DataGridView2 row to correct; a rate matching none of
        ' the four leaves IVc at 0.
        Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            Case Principale.IVA1.Text
                IVc = 0
                IV = Principale.IVA1.Text
            Case Principale.IVA2.Text
                IVc = 1
                IV = Principale.IVA2.Text
            Case Principale.IVA3.Text
                IVc = 2
                IV = Principale.IVA3.Text
            Case Principale.IVA4.Text
                IVc = 3
                IV = Principale.IVA4.Text
        End Select

        ' A discount that is no number stops here, before anything changes; False tells Button10
        ' not to add the line to the totals again.
        Dim SCONTORIGA As Double = CDbl(TextBox14.Text)
        modificariga = True

        ' The old taxable amount, discount and gross total are subtracted before the row is
        ' overwritten, so that the totals update can add the new values without counting this line
        ' twice.
        DataGridView2.Rows(IVc).Cells(0).Value = Math.Round(DataGridView2.Rows(IVc).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView2.Rows(IVc).Cells(2).Value = Math.Round(DataGridView2.Rows(IVc).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView2.Rows(IVc).Cells(3).Value = Math.Round(DataGridView2.Rows(IVc).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        'SE IL PRODOTTO NON HA IVA
        controlloartiva()

        Dim comba As String
        ' The ",00" suffix is added only when TextBox12 has no single comma, and
        ' sistemadecimaliMOD completes the padding afterwards.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            comba = ""
        Else
            comba = ",00"
        End If


        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text

        Dim asd As Double
        Double.TryParse(TextBox12.Text, asd)

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(asd, 2, MidpointRounding.AwayFromZero).ToString & comba


        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(asd, 3, MidpointRounding.AwayFromZero).ToString & comba

        ' A rate of "0", or any text that is not a number, stores 0 as the VAT and sets ARTIVA to
        ' 1. It also disables ComboBox6.
        If ComboBox3.Text = "0" Or Not IsNumeric(ComboBox3.Text) Then

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0

            ARTIVA = 1 ' VARIABILE PER PASSAGGI DI STAMPA

            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If


        If UBound(Split(TextBox14.Text, ",")) = 1 Then

            comba = ""
        Else
            comba = ",00"

        End If


        ' Multiplying by 1 turns the text into a number before it is stored back as text.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = 1 * TextBox14.Text & comba


        'calcola implicitamente il prezzo scontato del prodotto rispetto all' imponibile di vendita
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value  ' riga_scontata

        'calcolo imponibile totale provvisorio

        Dim A As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value

        'da questo valore calcolare
        'valore msc riga prezzo unitario imponibile

        ' Any nonzero discount, including one below 1 such as 0,5, takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then

            ' Here cell 9 holds the unit price at 3 decimals.
            Dim pr As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value
            Dim msc As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            Dim qt As Double = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            Dim aiv As Integer = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value


            Dim B = Math.Round((pr * qt) - msc, 2, MidpointRounding.AwayFromZero)
            Dim c = Math.Round((B * aiv) / 100, 2, MidpointRounding.AwayFromZero)
            ' D works out to (pr * qt - msc) * (1 + aiv / 100). For example, pr 10, qt 3, msc 3
            ' and aiv 22 give (10 + 9 * 22 / 100) * 3 - 3 = 32,94.
            Dim D = Math.Round((pr + ((pr - (msc / qt)) * aiv) / 100) * qt - msc, 2, MidpointRounding.AwayFromZero)



            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = D

        Else
            Double.TryParse(TextBox12.Text, asd)
            Dim B As Double = Math.Round(asd, 3, MidpointRounding.AwayFromZero)
            ' With no discount, the gross unit price is rounded to 2 decimals before it is
            ' multiplied by the quantity. For example, unit 10 at 22 percent gives 12,20 * 3 =
            ' 36,60.
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(B + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)

        End If

' This label is also reached when no error occurs; Err.Number is then 0 and nothing is shown or
' logged.
L0:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & _
                  vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' LOG PER LINE CON EVENTUALE SCRITTURA SU LOG
            System.IO.File.AppendAllText(Application.StartupPath & _
            "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & _
            " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & _
             " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " _
            & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End If

    End Function


    ''' <summary>
    ''' Looks up CONTENUTO for the selected ARTIVA code with a parameterised query and shows it in
    ''' TextBox13.
    ''' </summary>
    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim rr As String = ComboBox6.Text
        Dim Istruzione3 As String
        Istruzione3 = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@artiva"

        Dim SQLcomando3 As MySqlCommand = New MySqlCommand(Istruzione3, objConnection)
        SQLcomando3.Parameters.AddWithValue("@artiva", rr)
        Dim SQLReader3 As MySqlDataReader = SQLcomando3.ExecuteReader

        ' Only the first returned row is read.
        SQLReader3.Read()
        TextBox13.Text = SQLReader3(0).ToString
        SQLReader3.Close()

        ' The shared connection is closed afterwards, even when it was already open when the
        ' handler started.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub
End Class
