' Loads a saved DDT, chosen by number (ComboBox7) and year (ComboBox1), back into the form, and
' keeps the editing controls consistent while it is changed. riempirighefattura looks up the DDT
' ID and fills DataGridView1 with one row per stored line. As it goes, it adds each line into the
' per-VAT-rate totals in DataGridView2 and the grand totals in DataGridView3. riempicampicliente
' uses the same ID lookup to fill the customer fields. The event handlers enable or disable
' Button3, Button5 and Button6, clamp the day to the month, and convert a gross amount to net.
Imports MySql.Data.MySqlClient, System.IO


Partial Public Class zModDDT
    Inherits System.Windows.Forms.Form


    Private Sub riempirighefattura()
        Dim intIva As Integer
        ' Both the success path and any runtime error reach the errore label; Err.Number is 0 only
        ' on the success path, so the message and the log entry appear only after a failure.
        On Error GoTo errore
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCommand.Connection = objConnection
        Dim strSQL As String


        'Prima di riempire le righe devo fare un controllo per vedere se ci sono righe riferite alla fattura od al DDT cercato.
        strSQL = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim sqAdapterDDT As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        sqAdapterDDT.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        sqAdapterDDT.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim reader1 As MySqlDataReader = sqAdapterDDT.ExecuteReader()
        ' If no DDT has this number and year, reading column 0 raises, and control jumps to errore
        ' before any grid is touched.
        reader1.Read()
        Dim IDFATTURA2 As Integer = reader1(0)
        reader1.Close()




        ' The line count decides how many grid rows are created up front and how many times the
        ' loop below reads, so the two queries must use the same Fattura filter.
        strSQL = "SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & IDFATTURA2 & ""
        Dim sqAdapter2 As MySqlCommand = New MySqlCommand(strSQL, objConnection)
        Dim reader As MySqlDataReader = sqAdapter2.ExecuteReader()
        reader.Read()

        Dim righeiniziale As Integer
        righeiniziale = reader(0)
        reader.Close()

        If righeiniziale > 0 Then

            ' Rows are added before they are filled, because the loop writes by index.
            ' DataGridView2 gets four rows, indexed 0–3 by VAT rate below, and DataGridView3 gets
            ' one row for grand totals.
            DataGridView1.Rows.Add(righeiniziale)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)

            strSQL = "SELECT * FROM ContenutoDDT WHERE Fattura=" & IDFATTURA2 & ""
            Dim Ma As New MySqlCommand(strSQL, objConnection)
            Dim rd As MySqlDataReader = Ma.ExecuteReader


            Dim riga As Integer
            ' The loop reads exactly righeiniziale records, so every row is filled only if the
            ' second query returns as many rows as the count did.
            For riga = 0 To righeiniziale - 1
                rd.Read()


                ' The ContenutoDDT columns are taken by position; grid cells 1, 4 and 7 hold
                ' quantity, unit price and discount, as the arithmetic below shows.
                DataGridView1.Rows(riga).Cells(0).Value = rd(3).ToString
                DataGridView1.Rows(riga).Cells(1).Value = rd(4).ToString
                DataGridView1.Rows(riga).Cells(2).Value = rd(8).ToString
                DataGridView1.Rows(riga).Cells(3).Value = rd(2).ToString
                Dim valore1 As Double = rd(5).ToString
                DataGridView1.Rows(riga).Cells(4).Value = Math.Round(valore1, 2, MidpointRounding.AwayFromZero)
                ' Cell 5 is quantity times unit price before VAT and discount. For example, 2 ×
                ' 10.005 becomes 20.01.
                valore1 = rd(4) * rd(5)
                DataGridView1.Rows(riga).Cells(5).Value = Math.Round(valore1, 2, MidpointRounding.AwayFromZero)
                ' The rate is stored as a fraction and shown as a percentage: 0.2 becomes 20. A
                ' zero rate is written as the string "0".
                If rd(6) = 0 Then
                    DataGridView1.Rows(riga).Cells(6).Value = "0"
                Else
                    DataGridView1.Rows(riga).Cells(6).Value = rd(6) * 100
                End If
                DataGridView1.Rows(riga).Cells(7).Value = rd(7)

                valore1 = (rd(4) * rd(5)) - rd(7) + ((rd(4) * rd(5)) - rd(7)) * rd(6)
                ' Any nonzero discount takes this branch.
                If CDbl(DataGridView1.Rows(riga).Cells(7).Value) <> 0 Then

                    'propongo il valore di imponibile nella cella qui sotto''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    Dim prezzo As Double = DataGridView1.Rows(riga).Cells(4).Value
                    Dim sconto As Double = DataGridView1.Rows(riga).Cells(7).Value
                    Dim quantita As Double = DataGridView1.Rows(riga).Cells(1).Value
                    ' intIva is declared for the whole method, so a rate outside these four keeps
                    ' whatever value an earlier discounted row left, or 0 on the first one.
                    Select Case DataGridView1.Rows(riga).Cells(6).Value
                        Case 0
                            intIva = 0
                        Case 4
                            intIva = 4
                        Case 10
                            intIva = 10
                        Case 20
                            intIva = 20
                    End Select

                    Dim NuovoTotaleRiga As Double = Math.Round((prezzo * quantita) - sconto, 2, MidpointRounding.AwayFromZero)
                    Dim NuovolImponibileRiga As Double = Math.Round((NuovoTotaleRiga * intIva) / 100, 2, MidpointRounding.AwayFromZero)
                    ' This spreads the discount over the units before VAT is applied. For example,
                    ' price 10, quantity 2, discount 4 and VAT 20 give (10 + (10 − 2) × 0.2) × 2 −
                    ' 4 = 19.2.
                    Dim NuovoImporto As Object = Math.Round((prezzo + (prezzo - (sconto / quantita)) * intIva / 100) * quantita - sconto, 2, MidpointRounding.AwayFromZero)

                    DataGridView1.Rows(riga).Cells(8).Value = NuovoImporto

                Else

                    Dim NOTSCONT As String = DataGridView1.Rows(riga).Cells(6).Value.ToString
                    Dim x As Integer
                    Select Case NOTSCONT
                        Case "Esente", "0"
                            x = 0
                        Case "4"
                            x = 4
                        Case "10"
                            x = 10

                        Case "20"
                            x = 20
                    End Select

                    ' With no discount, the VAT-inclusive unit price is rounded and then
                    ' multiplied by quantity. For example, price 10, rate 20 and quantity 2 give
                    ' 12 × 2 = 24.
                    DataGridView1.Rows(riga).Cells(8).Value = Math.Round(DataGridView1.Rows(riga).Cells(4).Value + (DataGridView1.Rows(riga).Cells(4).Value * (x / 100)) - DataGridView1.Rows(riga).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(riga).Cells(1).Value
                End If


                ' indexrate starts at 0, so a "0" rate, which only the Esente case matches by
                ' name, and any unlisted rate are both added into DataGridView2 row 0.
                Dim indexrate As Integer = 0
                Dim rata As Integer
                Dim notscontRata As String = DataGridView1.Rows(riga).Cells(6).Value.ToString
                Select Case notscontRata
                    Case "Esente"
                        indexrate = 0
                        rata = 0
                    Case "4"
                        indexrate = 1
                        rata = 4
                    Case "10"
                        indexrate = 2
                        rata = 10
                    Case "20"
                        indexrate = 3
                        rata = 20
                End Select

                ' Totals for each rate: cell 0 collects the pre-VAT amounts from cell 5, cell 2
                ' the discounts, and cell 3 the final amounts from cell 8.
                DataGridView2.Rows(indexrate).Cells(0).Value = (DataGridView2.Rows(indexrate).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1
                DataGridView2.Rows(indexrate).Cells(2).Value = DataGridView2.Rows(indexrate).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
                DataGridView2.Rows(indexrate).Cells(3).Value = (DataGridView2.Rows(indexrate).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1


                ' DataGridView3 row 0 holds the document-wide total discount and total amount
                ' across all rates.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riga).Cells(8).Value * 1)

            Next
            rd.Close()

        End If



        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim pathFile As String = Application.StartupPath & "\Error.log"

            ' The error is appended to Error.log in the application folder, with the date, the
            ' time and the error's number and description.
            File.AppendAllText(pathFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)

        Else
        End If

    End Sub

    ''' <summary>
    ''' Fills the customer fields of the loaded DDT from ClienteDDT, whose Fattura column is matched
    ''' against the DDT ID found the same way as in riempirighefattura.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo errore
        Dim strSQL As String
        Dim objCommand As New MySqlCommand
        If objConnectionbis.State = ConnectionState.Closed Then
            objConnectionbis.Open()
        End If

        objCommand.Connection = objConnection

        strSQL = "SELECT ID FROM DDT WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim sqAdapterDDT As MySqlCommand = New MySqlCommand(strSQL, objConnectionbis)
        sqAdapterDDT.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        sqAdapterDDT.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim reader1 As MySqlDataReader = sqAdapterDDT.ExecuteReader()
        reader1.Read()
        ' A missing DDT makes this read fail and jumps to errore, so none of the text boxes are
        ' changed.
        Dim DDTID As Integer = reader1(0)
        reader1.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & DDTID & ""
        Dim sqAdapter2 As MySqlCommand = New MySqlCommand(strSQL, objConnectionbis)
        Dim reader As MySqlDataReader = sqAdapter2.ExecuteReader()
        reader.Read()


        TextBox20.Text = reader(0).ToString
        TextBox19.Text = reader(1).ToString
        TextBox21.Text = reader(2).ToString
        TextBox3.Text = reader(6).ToString
        TextBox4.Text = reader(3).ToString
        TextBox5.Text = reader(4).ToString
        TextBox7.Text = reader(5).ToString
        TextBox18.Text = reader(9).ToString
        TextBox8.Text = reader(7).ToString
        TextBox9.Text = reader(8).ToString
        TextBox22.Text = reader(10).ToString
        ' Only an Intestazione value of exactly "R" selects RadioButton1. Any other value,
        ' including an empty one, selects RadioButton2.
        If reader(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else : RadioButton2.Checked = True
        End If

        reader.Close()

        If objConnectionbis.State = ConnectionState.Open Then
            objConnectionbis.Close()
        End If
errore:
        If objConnectionbis.State = ConnectionState.Open Then objConnectionbis.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim pathFile As String = Application.StartupPath & "\Error.log"

            File.AppendAllText(pathFile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - " & "Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description + vbCrLf)

        Else
        End If
    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        ' Button6 needs both a filled ComboBox4 and at least one grid row; each change of
        ' ComboBox8 re-checks this after riempidaticlienti runs.
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else : Button6.Enabled = False
        End If

    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        ' Button3 is enabled whenever ComboBox8 has text, and Button2_Click treats an enabled
        ' Button3 as enough customer data.
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else : Button3.Enabled = False

        End If

    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' The radio buttons are shown only when TextBox20, TextBox19 and TextBox21 are all filled. If
    ''' only TextBox20 is filled, RadioButton1 is forced on while hidden; if TextBox20 is empty,
    ''' RadioButton2 is forced on.
    ''' </summary>
    Private Sub controlloradiobutton()
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then

            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton1.Checked = True

        Else : PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True

        End If
    End Sub


    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Turns the gross amount in TextBox12 into the net amount by dividing out the VAT rate
        ' chosen in ComboBox3. For example, 120 at rate 20 gives 120 / 1.2 = 100. An unlisted rate
        ' leaves intIva at 0, so the amount stays as it is.
        If Not IsNumeric(TextBox12.Text) Then Exit Sub
        Dim importo As Double = TextBox12.Text
        Dim intIva As Integer
        Dim ImpNoIva As Double
        Dim NOTSCONT As String = ComboBox3.Text
        intIva = 0
        Select Case NOTSCONT
            Case "Esente"
                intIva = 0
            Case "4"
                intIva = 4
            Case "10"
                intIva = 10
            Case "20"
                intIva = 20
        End Select
        ImpNoIva = importo / (1 + intIva / 100)
        Math.Round(ImpNoIva, 2, MidpointRounding.AwayFromZero)

        TextBox12.Text = Math.Round(ImpNoIva, 2, MidpointRounding.AwayFromZero)
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ModFornitore.Show()
    End Sub


    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'Permette solo numeri
        On Error Resume Next
        ' Digits and Backspace (code 8) pass through, and every other key is dropped. The
        ' TextChanged handler still clamps pasted or typed values.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then
            e.Handled = True
        End If
    End Sub


    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' The day is capped by the month in ComboBox9: 30 for months 4, 6, 9 and 11, 29 for month
        ' 2, and 31 otherwise. For example, 31 with month 2 becomes "29". Writing the capped text
        ' raises TextChanged again, but the new value is already in range.
        If (ComboBox9.Text = 11 Or ComboBox9.Text = 9 Or ComboBox9.Text = 4 Or ComboBox9.Text = 6) And TextBox1.Text <> "" Then

            If TextBox1.Text > 30 Then TextBox1.Text = "30"

        ElseIf TextBox1.Text <> "" Then
            If ComboBox9.Text = 2 Then
                If Int(TextBox1.Text) > 29 Then TextBox1.Text = "29"


            ElseIf TextBox1.Text > 31 Then
                TextBox1.Text = "31"
            End If

        End If
        'ABBIAMO QUINDI VERIFICATO CHE SE MESE 2 MAX GG SIA 29. SE MESE 11 MAX 30 ecc. ecc.
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' ComboBox4 must be set, and then one of: Button3 enabled, TextBox20 filled, or
        ' (TextBox21 and TextBox19 both filled).
        If ComboBox4.Text <> "" And (Button3.Enabled = True Or TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else : Button6.Enabled = False
        End If




        ' The row edit must succeed before the totals are recalculated for the current row. When
        ' rigaErrore is set, the method stops and Button2 stays visible.
        modificariga()
        If rigaErrore Then Exit Sub
        aggiornatotali(DataGridView1.CurrentRow.Index)
        Button2.Visible = False

        ' From here on, a failed numeric conversion skips its assignment and leaves the value at 0
        ' instead of raising.
        On Error Resume Next
        Dim importo1 As Double = TextBox14.Text * 1
        Dim importo As Double = TextBox12.Text * 1 * TextBox10.Text

        ' Button5 is enabled only when every line field is filled and the TextBox14 amount does
        ' not exceed TextBox12 × TextBox10.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And importo1 <= importo Then
            Button5.Enabled = True

        Else : Button5.Enabled = False
        End If

    End Sub


End Class
