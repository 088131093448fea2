' Loads a saved invoice into the form for display. Each loader first finds the Fatture ID from the
' number, year and numbering series chosen in ComboBox7, ComboBox1 and ComboBox10, then reads the
' dependent rows keyed by that ID. riempirighefattura fills the line grid DataGridView1 from
' ContenutoFattura and adds each line's amounts into the four-row DataGridView2 and the one-row
' DataGridView3. After each line it calls sistemadecimaliLOAD to pad the money cells to two
' decimals. riempicampicliente fills the customer boxes and radio buttons from ClienteFattura;
' both loaders open the shared objConnection if closed and close it at the end or in their error
' handler, which shows a message and appends to Error.log.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zDelFattura
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label28 As System.Windows.Forms.Label

    ''' <summary>
    ''' Writes grid rows by index from 0 after appending them, so DataGridView1, DataGridView2 and
    ''' DataGridView3 should be empty on entry or the values land in older rows.
    ''' </summary>
    Private Sub riempirighefattura()
        ' Any failure jumps to Err_; the success path also falls through to that label, where
        ' Err.Number is 0 and nothing happens.
        On Error GoTo Err_
        Dim anno As Integer
        Dim scontoperc As Double = 0
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        ' Only the first matching row is read; if none matches, reading objReader9(0) raises and
        ' control goes to the handler with the grids untouched.
        Dim selectSQL As String = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim objCommand9 As New MySqlCommand(selectSQL, objConnection)
        objCommand9.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand9.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand9.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader9 As MySqlDataReader
        objReader9 = objCommand9.ExecuteReader()
        objReader9.Read()
        ' Despite its name, anno holds the Fatture ID, which is the key of
        ' ContenutoFattura.Fattura below.
        anno = objReader9(0)
        objReader9.Close()
        'conto le righe
        Dim righe As Integer
        ' The count is taken first so all grid rows can be added in one call and the loop below
        ' knows how many rows to read.
        selectSQL = "SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & anno & ""
        Dim objCommand6 As New MySqlCommand(selectSQL, objConnection)
        Dim objReader6 As MySqlDataReader
        objReader6 = objCommand6.ExecuteReader()
        objReader6.Read()
        righe = objReader6(0)
        objReader6.Close()

        If righe > 0 Then
            DataGridView1.Rows.Add(righe)
            ' Four summary rows, one for each FIVA case in the Select below, and a single
            ' grand-total row; sistemadecimaliLOAD indexes exactly these rows.
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            selectSQL = "SELECT * FROM ContenutoFattura WHERE Fattura=" & anno & ""
            Dim objCommand7 As New MySqlCommand(selectSQL, objConnection)
            Dim objReader7 As MySqlDataReader
            objReader7 = objCommand7.ExecuteReader()
            Dim aliquota As Integer
            For x As Integer = 0 To righe - 1
                objReader7.Read()
                ' Columns are read by position from SELECT *, so the table's column order must
                ' stay as used here: columns 3, 4, 8 and 2 go to cells 0 to 3, and column 4 (cell
                ' 1) is also the multiplier for the base and the divisor in the discount formula.
                DataGridView1.Rows(x).Cells(0).Value = objReader7(3).ToString
                DataGridView1.Rows(x).Cells(1).Value = objReader7(4).ToString
                DataGridView1.Rows(x).Cells(2).Value = objReader7(8).ToString
                DataGridView1.Rows(x).Cells(3).Value = objReader7(2).ToString
                '----DA QUI IN POI RIGA DEL PREZZO
                'cella col Prezzo netto con iva
                Dim prezzo As Double = objReader7(9).ToString
                'cella prezzo netto senza iva
                Dim prezzo4 As Double = objReader7(9).ToString
                'cella prezzo unitario
                DataGridView1.Rows(x).Cells(4).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero)
                'cella base
                prezzo = objReader7(4) * objReader7(9)
                ' Base is column 4 times column 9, e.g. 3 × 2.5 = 7.50.
                DataGridView1.Rows(x).Cells(5).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero)
                '--DA QUI IN POI RIGA DELLO SCONTO
                'cella sconto percentuale
                If objReader7(6) = 0 Then
                    DataGridView1.Rows(x).Cells(6).Value = "0"
                    scontoperc = 0
                Else
                    ' Column 6 holds a fraction that is shown as a percentage (0.1 shows as 10),
                    ' while scontoperc keeps the fraction for the formulas below.
                    DataGridView1.Rows(x).Cells(6).Value = objReader7(6) * 100
                    scontoperc = objReader7(6)
                End If
                'cella sconto in soldi
                DataGridView1.Rows(x).Cells(7).Value = objReader7(7)
                'cella con prezzo senza iva scontato
                prezzo = objReader7(4) * objReader7(5) - objReader7(7) + (objReader7(4) * objReader7(5) - objReader7(7)) * objReader7(6)
                'cella con totale senza iva
                If DataGridView1.Rows(x).Cells(7).Value <> 0 Then
                    ' Branch taken when the line has a money discount in cell 7.
                    Dim prezzo10 As Double
                    Dim prezzo20 As Double
                    Dim prezzo30 As Double
                    Dim sconto10 As Integer
                    Dim sconto20 As Double
                    Dim prezzo40 As Double
                    'sconto map
                    prezzo10 = prezzo4
                    'sconto in soldi
                    prezzo20 = DataGridView1.Rows(x).Cells(7).Value
                    'totale
                    prezzo30 = DataGridView1.Rows(x).Cells(1).Value
                    'scontoprec
                    sconto10 = scontoperc * 100
                    'totale originale senza iva
                    sconto20 = Math.Round(prezzo10 * prezzo30 - prezzo20, 2, MidpointRounding.AwayFromZero)
                    'totale sconto map
                    prezzo40 = Math.Round(sconto20 * sconto10 / 100, 2, MidpointRounding.AwayFromZero)
                    'totale iva inclusa
                    Dim SY As Object
                    ' The money discount is spread over the quantity, the percentage is applied to
                    ' the reduced unit price, and the discount is then subtracted again. E.g.
                    ' prezzo10=10, prezzo20=5, prezzo30=2, sconto10=10: 5/2=2.5, 10−2.5=7.5,
                    ' ×10/100=0.75, 10+0.75=10.75, ×2=21.5, −5=16.50. sconto10 is an Integer, so a
                    ' fractional percentage is rounded first.
                    SY = Math.Round(((prezzo10 + (prezzo10 - (prezzo20 / prezzo30)) * sconto10 / 100) * prezzo30) - prezzo20, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(x).Cells(8).Value = SY
                Else
                    Dim sconto100 As Integer
                    sconto100 = scontoperc * 100
                    ' With no money discount the percentage is added to the unit price, the result
                    ' is rounded, and only then multiplied by the quantity. E.g. prezzo4=10,
                    ' sconto100=10, quantity 2: 10+1=11, −0, ×2=22.
                    DataGridView1.Rows(x).Cells(8).Value = Math.Round((prezzo4 + (prezzo4 * (sconto100 / 100))) - DataGridView1.Rows(x).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(x).Cells(1).Value
                End If
                ' indice starts at 0, so a line whose cell 6 text matches none of FIVA1 to FIVA4
                ' is added into summary row 0.
                Dim indice As Integer = 0

                Select Case DataGridView1.Rows(x).Cells(6).Value.ToString
                    Case FIVA1
                        indice = 0
                        aliquota = FIVA1
                    Case FIVA2
                        indice = 1
                        aliquota = FIVA2
                    Case FIVA3
                        indice = 2
                        aliquota = FIVA3
                    Case FIVA4
                        indice = 3
                        aliquota = FIVA4
                End Select
                ' Running totals for the chosen summary row: cell 0 sums the bases, cell 2 the
                ' money discounts, and cell 3 the cell 8 totals; cell 1 is never touched.
                DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(x).Cells(5).Value) * 1
                ' After the first line these cells hold padded text such as "12,00". Multiplying
                ' the new operand by 1 makes it numeric, so late-bound + converts the text with
                ' the current culture and adds instead of joining two strings.
                DataGridView2.Rows(indice).Cells(2).Value = DataGridView2.Rows(indice).Cells(2).Value + DataGridView1.Rows(x).Cells(7).Value * 1
                DataGridView2.Rows(indice).Cells(3).Value = (DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(x).Cells(8).Value) * 1
                ' Grand totals in DataGridView3: cell 0 sums the money discounts and cell 1 sums
                ' cell 8 over all lines.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(x).Cells(7).Value * 1
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(x).Cells(8).Value * 1
                ' Padding runs after every line, so the next iteration reads the totals back as
                ' padded text.
                Call sistemadecimaliLOAD(x)
            Next
            objReader7.Close()
        End If
        ' On success the connection is closed here and execution then passes through Err_ with no
        ' error set.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            Dim comments As String = Application.StartupPath & "\Error.log"
            ' Hour and minute are not zero-padded, so 9:05 is logged as 9:5.
            File.AppendAllText(comments, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Pads a line's cells 4, 5, 7 and 8, then every summary and total cell, to two decimals,
    ''' treating the comma as the decimal separator.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        'se prezzo unitario senza spesso non contiene la virgola la aggiungo
        Dim aggcifra As Object = ""
        ' The numeric cell value becomes text through the current culture, so the comma test only
        ' works where that culture writes a decimal comma.
        Dim Su As String = DataGridView1.Rows(riga).Cells(4).Value
        ' With exactly one comma, "12,5" gets "0", "12," gets "00", and "12,50" or "12,345" stays
        ' as it is. With no comma, or with more than one, ",00" is appended, so "12" becomes
        ' "12,00".
        If UBound(Split(Su, ",")) = 1 Then
            If Su.LastIndexOf(",") = Su.Length - 2 Then
                aggcifra = "0"
            ElseIf Su.LastIndexOf(",") = Su.Length - 1 Then
                aggcifra = "00"
            Else
                aggcifra = ""
            End If
            'se prezzo senza iva sconto e spesso non contiene la virgola la aggiungo
        Else
            aggcifra = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = Su & aggcifra
        Su = DataGridView1.Rows(riga).Cells(5).Value
        aggcifra = ""
        If UBound(Split(Su, ",")) = 1 Then
            If Su.LastIndexOf(",") = Su.Length - 2 Then
                aggcifra = "0"
            ElseIf Su.LastIndexOf(",") = Su.Length - 1 Then
                aggcifra = "00"
            Else
                aggcifra = ""
            End If
        Else
            aggcifra = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = Su & aggcifra
        Su = DataGridView1.Rows(riga).Cells(7).Value
        aggcifra = ""
        If UBound(Split(Su, ",")) = 1 Then
            If Su.LastIndexOf(",") = Su.Length - 2 Then
                aggcifra = "0"
            ElseIf Su.LastIndexOf(",") = Su.Length - 1 Then
                aggcifra = "00"
            Else
                aggcifra = ""
            End If
        Else
            aggcifra = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = Su & aggcifra
        Su = DataGridView1.Rows(riga).Cells(8).Value
        aggcifra = ""
        If UBound(Split(Su, ",")) = 1 Then
            If Su.LastIndexOf(",") = Su.Length - 2 Then
                aggcifra = "0"
            ElseIf Su.LastIndexOf(",") = Su.Length - 1 Then
                aggcifra = "00"
            Else
                aggcifra = ""
            End If
        Else
            aggcifra = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = Su & aggcifra
        Dim X As String = ""
        ' Summary rows 0 to 3, cells 0, 2 and 3; cell 1 is skipped because riempirighefattura
        ' never fills it.
        For p = 0 To 3
            For i = 0 To 3
                If i <> 1 Then
                    X = DataGridView2.Rows(p).Cells(i).Value
                    aggcifra = ""
                    If UBound(Split(X, ",")) = 1 Then
                        If X.LastIndexOf(",") = X.Length - 2 Then
                            aggcifra = "0"
                        ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                            aggcifra = "00"
                        Else
                            aggcifra = ""
                        End If
                    Else
                        aggcifra = ",00"
                    End If
                    DataGridView2.Rows(p).Cells(i).Value = X & aggcifra
                End If
            Next
        Next
        X = ""
        ' Both grand-total cells of DataGridView3 row 0.
        For p = 0 To 1
            X = DataGridView3.Rows(0).Cells(p).Value
            aggcifra = ""
            If UBound(Split(X, ",")) = 1 Then
                If X.LastIndexOf(",") = X.Length - 2 Then
                    aggcifra = "0"
                ElseIf X.LastIndexOf(",") = X.Length - 1 Then
                    aggcifra = "00"
                Else
                    aggcifra = ""
                End If
            Else
                aggcifra = ",00"
            End If
            DataGridView3.Rows(0).Cells(p).Value = X & aggcifra
        Next
    End Sub
    ''' <summary>
    ''' Same ID lookup as riempirighefattura; only the first row from either query is used.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Err_
        Dim anno As Integer
        Dim objCommand As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCommand.Connection = objConnection
        ' Like the lookup in riempirighefattura, this one also filters by Numerazione. Only
        ' the first row read is used.
        Dim selectSQL As String = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        Dim objCommand9 As New MySqlCommand(selectSQL, objConnection)
        objCommand9.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCommand9.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objCommand9.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        Dim objReader9 As MySqlDataReader
        objReader9 = objCommand9.ExecuteReader()
        objReader9.Read()
        anno = objReader9(0)
        objReader9.Close()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' Readers below index into this column list, e.g. position 6 (Città) goes to TextBox3 and
        ' position 9 (Stato) goes to TextBox18.
        selectSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & anno & ""
        Dim objCommand10 As New MySqlCommand(selectSQL, objConnection)
        Dim objReader10 As MySqlDataReader
        objReader10 = objCommand10.ExecuteReader()
        objReader10.Read()
        ' Setting TextBox20 and TextBox19 fires their TextChanged handlers, which check a radio
        ' button, so the stored Intestazione is applied afterwards to have the last word.
        TextBox20.Text = objReader10(0).ToString
        TextBox19.Text = objReader10(1).ToString
        TextBox21.Text = objReader10(2).ToString
        TextBox3.Text = objReader10(6).ToString
        TextBox4.Text = objReader10(3).ToString
        TextBox5.Text = objReader10(4).ToString
        TextBox7.Text = objReader10(5).ToString
        TextBox18.Text = objReader10(9).ToString
        TextBox8.Text = objReader10(7).ToString
        TextBox9.Text = objReader10(8).ToString
        TextBox22.Text = objReader10(10).ToString
        ' "R" checks RadioButton1; any other value, including empty, checks RadioButton2.
        If objReader10(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        objReader10.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim comments As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(comments, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
            ' Closes any reader left open by the failure before the shared connection is closed.
            If objReader9 IsNot Nothing AndAlso Not objReader9.IsClosed Then objReader9.Close()
            If objReader10 IsNot Nothing AndAlso Not objReader10.IsClosed Then objReader10.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Else

        End If
    End Sub
    ''' <summary>
    ''' Button6 is enabled only when the line grid has rows and ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Button3.Enabled = True
        Call riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        ' Three cases: all three name boxes filled shows the picture, label and radios; TextBox20
        ' filled but another one empty hides them and checks RadioButton1; TextBox20 empty hides
        ' them and checks RadioButton2.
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
        ' controlloradiobutton repeats the same test, toggling Label29 instead of Label28.
        Call controlloradiobutton()
    End Sub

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
        Call controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Same three-way rule as the name-box handlers, applied to Label29, PictureBox3 and the two
    ''' radio buttons.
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
        Else
            PictureBox3.Visible = False
            Label29.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ' Both texts are placeholders. A real year enables the month combo, while "Nessuna fattura
        ' emessa" disables the dependent combos; "Selezionare un Anno." changes nothing.
        If ComboBox1.Text <> "Selezionare un Anno." And ComboBox1.Text <> "Nessuna fattura emessa" Then
            ComboBox9.Enabled = True
            Call riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            ' Choosing a year clears the invoice-number selection and calls cancellafattura after
            ' the months are refilled.
            cancellafattura()
        ElseIf ComboBox1.Text = "Nessuna fattura emessa" Then
            ComboBox9.Enabled = False
            ComboBox7.Enabled = False
            ComboBox8.Enabled = False
        End If
    End Sub

End Class
