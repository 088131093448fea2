' Edits an existing quote row in this form. Button9 turns the percentage in TextBox14 into an
' amount and checks it against quantity times price. Button10 then calls modificariga,
' aggiornatotaliMOD and sistemadecimaliMOD in that order. modificariga takes the current row's old
' amounts out of the per-rate totals in DataGridView2 (one row for each of Principale.IVA1 to
' IVA4) and out of the overall totals in DataGridView3, then rewrites the row from the input
' controls. sistemadecimaliMOD pads the affected amounts as comma-decimal text with two digits.
' Other handlers print two copies, load an ARTIVA text from MySQL when ComboBox6 changes, and show
' a hint when the empty grid is clicked.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zInsPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts TextBox14 from a percentage of quantity times price into an amount and writes it
    ''' back, e.g. TextBox12 2, TextBox10 10 and 15 give 2*10/100*15 = 3. The button is disabled at
    ''' the end, which keeps the percentage from being applied again to an amount that is already
    ''' converted.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim numero, numero1 As Double
        Dim ivacalc As Integer
        Dim totalepagato As Double
        totalepagato = TextBox14.Text
        Dim qta, prezzo As Double
        Dim totaleNETTO As Double
        prezzo = TextBox10.Text
        qta = TextBox12.Text
        totaleNETTO = Math.Round(qta * prezzo / 100 * totalepagato, 2, MidpointRounding.AwayFromZero)

        TextBox14.Text = totaleNETTO

        ' A ComboBox3 value that matches none of the four rates leaves ivacalc at 0, so the check
        ' below then compares the discount without VAT.
        Select Case ComboBox3.Text
            Case Principale.IVA1.Text
                ivacalc = Principale.IVA1.Text

            Case Principale.IVA2.Text
                ivacalc = Principale.IVA2.Text

            Case Principale.IVA3.Text
                ivacalc = Principale.IVA3.Text

            Case Principale.IVA4.Text
                ivacalc = Principale.IVA4.Text

        End Select

        ' The discount plus its VAT is compared with the gross quantity times price, e.g. 3 at 22
        ' gives 3,66 against 20, so Button5 gets enabled.
        numero = TextBox14.Text * 1 + (TextBox14.Text * 1 / 100 * ivacalc)
        numero1 = TextBox12.Text * 1 * (TextBox10.Text)

        ' Not binds looser than the comparison, so this holds whenever numero is not greater than
        ' numero1.
        If Not numero > numero1 Or numero = numero1 Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If

        Button9.Enabled = False
    End Sub

    Private Sub richiedistampa()
        ' On Yes the document goes straight to the printer twice; the preview dialog only holds
        ' PrintDocument1 and is never shown.
        If MsgBox("Si desidera stampare 2 copie del preventivo appena emesso?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            '//STAMPA//
            If DataGridView1.Rows.Count = 0 Then
                NumPagine = 1
                NumeroRighe = 0
            Else
                NumeroRighe = DataGridView1.Rows.Count
                ' Pages hold 20 rows, and the -0,01 keeps exact multiples from gaining a page: 20
                ' rows give Int(1,99) = 1, and 21 rows give Int(2,04) = 2. An empty grid still
                ' counts as one page.
                NumPagine = Int(1 + (DataGridView1.Rows.Count / 20 - 0.01))
            End If
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.Document.Print()
            PrintPreviewDialog1.Document.Print()
            '//FINE STAMPA//
        End If

    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' And binds tighter than Or, so the second group is TextBox20 filled, or both TextBox21
        ' and TextBox19 filled.
        If (Button3.Enabled = True And ComboBox4.Text <> "") Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If '1) qui controllo che ci sia il codice articolo 2)  controllo che il prezzo e lo sconto siano in uno dei modi corretti  

        ' modificariga must run first, while the row still holds the old values it takes out of
        ' the totals; the padding runs last so it formats what the earlier steps wrote.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()

        Button10.Visible = False

    End Sub

    ''' <summary>
    ''' With exactly one comma, text ending in one digit after it gets "0" and text ending on the
    ''' comma gets "00"; with no comma (or several), ",00" is appended. So "12,5" becomes "12,50",
    ''' "12" becomes "12,00", and "12,345" stays unchanged.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim elem As Object = ""
        Dim dato1, dato2, dato3, dato4 As String

        dato1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(dato1, ",")) = 1 Then
            If dato1.LastIndexOf(",") = dato1.Length - 2 Then
                elem = "0"
            Else
                If dato1.LastIndexOf(",") = dato1.Length - 1 Then
                    elem = "00"
                Else
                    elem = ""
                End If
            End If
        Else
            elem = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = dato1 & elem

        dato2 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        elem = ""
        If UBound(Split(dato2, ",")) = 1 Then
            If dato2.LastIndexOf(",") = dato2.Length - 2 Then
                elem = "0"
            Else
                If dato2.LastIndexOf(",") = dato2.Length - 1 Then
                    elem = "00"
                Else
                    elem = ""
                End If
            End If
        Else
            elem = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = dato2 & elem

        dato3 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        elem = ""
        If UBound(Split(dato3, ",")) = 1 Then
            If dato3.LastIndexOf(",") = dato3.Length - 2 Then
                elem = "0"
            Else
                If dato3.LastIndexOf(",") = dato3.Length - 1 Then
                    elem = "00"
                Else
                    elem = ""
                End If
            End If
        Else
            elem = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = dato3 & elem

        dato4 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        elem = ""
        If UBound(Split(dato4, ",")) = 1 Then
            If dato4.LastIndexOf(",") = dato4.Length - 2 Then
                elem = "0"
            Else
                If dato4.LastIndexOf(",") = dato4.Length - 1 Then
                    elem = "00"
                Else
                    elem = ""
                End If
            End If
        Else
            elem = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = dato4 & elem

        Dim dato As String = ""

        Dim nr As Integer = 0
        Dim nr1 As Integer = 0
        ' Walks rows 0 to 3 and cells 0, 2 and 3 of DataGridView2, skipping cell 1; the grid must
        ' have at least four rows of four cells.
        Do
            nr1 = 0
            Do
                If nr1 <> 1 Then
                    dato = DataGridView2.Rows(nr).Cells(nr1).Value
                    elem = ""
                    If UBound(Split(dato, ",")) = 1 Then
                        If dato.LastIndexOf(",") = dato.Length - 2 Then
                            elem = "0"
                        Else
                            If dato.LastIndexOf(",") = dato.Length - 1 Then
                                elem = "00"
                            Else
                                elem = ""
                            End If
                        End If
                    Else
                        elem = ",00"
                    End If
                    DataGridView2.Rows(nr).Cells(nr1).Value = dato & elem
                End If
                nr1 += 1
            Loop While nr1 <> 4
            nr += 1
        Loop While nr <> 4

        dato = ""
        nr = 0
        ' Only cells 0 and 1 of the first DataGridView3 row are padded.
        Do
            dato = DataGridView3.Rows(0).Cells(nr).Value
            elem = ""
            If UBound(Split(dato, ",")) = 1 Then
                If dato.LastIndexOf(",") = dato.Length - 2 Then
                    elem = "0"
                Else
                    If dato.LastIndexOf(",") = dato.Length - 1 Then
                        elem = "00"
                    Else
                        elem = ""
                    End If
                End If
            Else
                elem = ",00"
            End If
            DataGridView3.Rows(0).Cells(nr).Value = dato & elem
            nr += 1
        Loop While nr <> 2
    End Sub

    Private Sub modificariga()
        ' Any runtime error jumps to Error_Handler; normal flow also falls through to that label,
        ' where Err.Number is 0 and nothing happens.
        On Error GoTo Error_Handler


        Dim subtot As Double
        Dim ivacalc As Integer
        Dim tagliosubtot As Integer
        ' The row's stored rate selects its DataGridView2 totals row, IVA1 to IVA4 mapping to rows
        ' 0 to 3; an unmatched rate leaves tagliosubtot at its default 0.
        Select Case DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value.ToString
            Case Principale.IVA1.Text
                tagliosubtot = 0
                ivacalc = Principale.IVA1.Text
            Case Principale.IVA2.Text
                tagliosubtot = 1
                ivacalc = Principale.IVA2.Text
            Case Principale.IVA3.Text
                tagliosubtot = 2
                ivacalc = Principale.IVA3.Text
            Case Principale.IVA4.Text
                tagliosubtot = 3
                ivacalc = Principale.IVA4.Text
        End Select

        ' Old amounts leave the totals before the cells are overwritten below: row cells 5, 7 and
        ' 8 come off cells 0, 2 and 3 of that rate's row, and cells 7 and 8 also come off the
        ' DataGridView3 totals.
        DataGridView2.Rows(tagliosubtot).Cells(0).Value = Math.Round(DataGridView2.Rows(tagliosubtot).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(tagliosubtot).Cells(2).Value = Math.Round(DataGridView2.Rows(tagliosubtot).Cells(2).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
        DataGridView2.Rows(tagliosubtot).Cells(3).Value = Math.Round(DataGridView2.Rows(tagliosubtot).Cells(3).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        '-------------------------------------------------------------------------------------------------

        DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero)

        DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value, 2, MidpointRounding.AwayFromZero)

        Call controlloartiva()

        Dim elem As Object = ""

        ' The choice of elem depends only on whether TextBox12 contains a comma, not on the
        ' rounded text it is appended to.
        If UBound(Split(TextBox12.Text, ",")) = 1 Then
            elem = ""
        Else
            elem = ",00"
        End If

        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value = ComboBox2.Text ' codice
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value = TextBox10.Text ' importo un
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(2).Value = ComboBox5.Text ' sconto
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(3).Value = TextBox11.Text ' qta
        Dim finale As Double
        ' A failed parse leaves finale at 0; cell 4 keeps two decimals and cell 9 three.
        Double.TryParse(TextBox12.Text, finale)
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = Math.Round(finale, 2, MidpointRounding.AwayFromZero).ToString & elem ' prezzo di lista
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(9).Value = Math.Round(finale, 3, MidpointRounding.AwayFromZero).ToString & elem ' prezzo reale al totale

        ' A rate of "0" stores 0, sets ARTIVA to 1 and disables ComboBox6; any other text is
        ' stored as typed.
        If ComboBox3.Text = "0" Then
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = 0
            ARTIVA = 1
            ComboBox6.Enabled = False
        Else
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value = ComboBox3.Text
        End If

        If UBound(Split(TextBox14.Text, ",")) = 1 Then
            elem = ""
        Else
            elem = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = (1) * TextBox14.Text & elem ' sconto

        ' Cell 5 is cell 1 times cell 4, recomputed from the values just written.
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value

        subtot = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        ' Any non-zero discount, including one below 1 (for example 0,50), takes this branch.
        If CDbl(TextBox14.Text) <> 0 Then
            Dim sconto As Double
            Dim prezzolistaq As Double
            Dim numero, numero1 As Double
            Dim finale1 As Double

            sconto = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
            numero = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
            numero1 = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
            ivacalc = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value

            prezzolistaq = Math.Round(sconto * numero1 - numero, 2, MidpointRounding.AwayFromZero)
            finale1 = Math.Round(prezzolistaq * ivacalc / 100, 2, MidpointRounding.AwayFromZero)

            ' This equals (cell4*cell1 - cell7)*(1 + rate/100): with cell 4 at 10, cell 1 at 2, a
            ' discount of 3 and rate 22, (10 + (10 - 1,5)*0,22)*2 - 3 = 20,74, which is 17 net
            ' plus 3,74 VAT.
            Dim lastRow As Object = Math.Round((sconto + (sconto - (numero / numero1)) * ivacalc / 100) * numero1 - numero, 2, MidpointRounding.AwayFromZero)

            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = lastRow 'setto il Totalè

        Else
            ' Without a discount the total is (TextBox12 + cell4*rate/100 - cell7)*cell1, rounded
            ' to two decimals both before and after multiplying, e.g. 10 at 22 times 2 gives
            ' 12,2*2 = 24,4.
            Double.TryParse(TextBox12.Text, finale)
            finale = Math.Round(finale, 3, MidpointRounding.AwayFromZero)
            DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = Math.Round(Math.Round(finale + DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value * (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(6).Value / 100) - DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
        End If

Error_Handler:
        ' On an error a message box shows the number, and a line with date, time, number, Erl and
        ' description is appended to Error.log in the startup folder.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day & "/" & Date.Now.Month & "/" & Date.Now.Year & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If


    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged

        ' The shared connection is opened only when closed and is closed at the end, so it is left
        ' closed whatever its prior state.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim queryArt As String
        Dim cmd As MySqlCommand
        Dim adpt As MySqlDataReader

        Dim cams As String
        cams = ComboBox6.Text

        ' The ComboBox6 text is passed as a parameter rather than joined into the SQL.
        queryArt = "SELECT CONTENUTO FROM ARTIVA WHERE ARTIVA=@artiva"
        cmd = New MySqlCommand(queryArt, objConnection)
        cmd.Parameters.AddWithValue("@artiva", cams)
        adpt = cmd.ExecuteReader
        ' Only the first returned row is read, so the code relies on a matching ARTIVA row
        ' existing.
        adpt.Read()
        TextBox13.Text = adpt.Item(0).ToString
        adpt.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


    End Sub

    Private Sub DataGridView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.Click


        ' Clicking a grid that has rows does nothing here; only the empty grid shows the hint
        ' about the input fields.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Per inserire una riga usare gli appositi campi in basso e poi premere il tasto ""inserisci riga""." _
                   , MsgBoxStyle.Information)
        End If

    End Sub

End Class
