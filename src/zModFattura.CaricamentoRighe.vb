' Loads a saved invoice's item rows and customer data from MySQL into the form, pads the amounts
' to two comma decimals, and keeps buttons, labels and radio buttons in step with what the user
' types. The two loaders each first look up the invoice ID from ComboBox7, ComboBox1 and
' ComboBox10, then query ContenutoFattura or ClienteFattura by that ID. riempirighefattura fills
' DataGridView1 with one row per item, adds running subtotals into the four DataGridView2 rows and
' grand totals into DataGridView3, and calls sistemadecimaliLOAD after every row. Both loaders
' share objConnection: they open it if it is closed and close it at the end or in their error
' block. The error block shows a message and appends a line to Error.log.
Imports MySql.Data.MySqlClient

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are written from index 0 after Rows.Add, so the three grids are expected to start
    ''' empty. If the combo boxes match no invoice, reading the ID fails and control jumps to
    ''' errlabel.
    ''' </summary>
    Private Sub riempirighefattura()
        ' Any runtime error skips the rest of the loading and jumps to errlabel, where the reader
        ' and connection are closed before the message and log entry.
        On Error GoTo errlabel
        'PRODOTTI INSERITI' CARICAMENTO RIGHE PRODOTTI'
        Dim conta As Integer
        Dim cmd As New MySqlCommand
        Dim myReader As MySqlDataReader
        Dim cmd2 As MySqlCommand
        Dim myReader2 As MySqlDataReader
        Dim stringasql As String
        Dim numerofattura As Integer
        ' Holds reader column 6 of the current row and feeds score, the whole-number percent used
        ' in the cell 8 formulas.
        Dim scontoperc As Double = 0.0
        ' The connection is opened only if it is closed, and it is closed again before the method
        ' returns.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd.Connection = objConnection
        '-------------------------
        stringasql = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        cmd2 = New MySqlCommand(stringasql, objConnection)
        cmd2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmd2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        ' Read's result is not checked, so a missing invoice makes myReader2(0) raise an error
        ' that goes to errlabel.
        myReader2 = cmd2.ExecuteReader()
        myReader2.Read()
        numerofattura = myReader2(0)
        myReader2.Close()

        ' The count sizes DataGridView1 before any rows are read. numerofattura is an Integer, so
        ' concatenating it yields plain digits.
        stringasql = "SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & numerofattura & ""
        cmd2 = New MySqlCommand(stringasql, objConnection)
        myReader2 = cmd2.ExecuteReader()
        myReader2.Read()
        conta = myReader2(0)
        myReader2.Close()


        If conta > 0 Then
            ' DataGridView1 gets one row per item, DataGridView2 gets four rows (one per FIVA1 to
            ' FIVA4 case) and DataGridView3 gets a single totals row.
            DataGridView1.Rows.Add(conta)

            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)

            ' With SELECT *, the column ordinals read below follow the table's column order.
            stringasql = "SELECT * FROM ContenutoFattura WHERE Fattura=" & numerofattura & ""
            cmd2 = New MySqlCommand(stringasql, objConnection)
            myReader2 = cmd2.ExecuteReader()
            Dim i As Integer
            Dim appoggio1, appoggio2, appoggio3 As Double
            Dim riga As Integer
            Dim riga2, riga3 As Integer
            Dim calcolototalemerce As Double
            Dim fatIVA As Integer
            Dim tottotlibera, libonly, soloiva As Double
            Dim appenzo As Integer
            Dim totsomma As Double
            Dim tottot As Object
            Dim totlibera, libonly2, totsconto As Double
            Dim controlloiva As Integer
            For i = 0 To conta - 1
                myReader2.Read()
                ' Cells 0, 1, 2, 3 and 9 take reader columns 3, 4, 8, 2 and 9 as text.
                DataGridView1.Rows(i).Cells(0).Value = myReader2(3).ToString
                DataGridView1.Rows(i).Cells(1).Value = myReader2(4).ToString
                DataGridView1.Rows(i).Cells(2).Value = myReader2(8).ToString
                DataGridView1.Rows(i).Cells(3).Value = myReader2(2).ToString
                DataGridView1.Rows(i).Cells(9).Value = myReader2(9).ToString
                ' Both variables receive column 9 converted from text under the current culture.
                ' appoggio3 keeps it unchanged for the cell 8 formulas, while appoggio1 is reused.
                appoggio1 = myReader2(9).ToString
                appoggio3 = myReader2(9).ToString
                ' Cell 4 is column 9 rounded to two decimals with midpoints away from zero, so
                ' 1.125 becomes 1.13.
                DataGridView1.Rows(i).Cells(4).Value = Math.Round(appoggio1, 2, MidpointRounding.AwayFromZero)
                ' Cell 5 is column 4 times column 9, for example 3 × 1.125 = 3.375, which shows as
                ' 3.38.
                appoggio1 = (myReader2(4)) * (myReader2(9))
                DataGridView1.Rows(i).Cells(5).Value = Math.Round(appoggio1, 2, MidpointRounding.AwayFromZero)


                ' Column 6 is stored as a fraction and shown in cell 6 multiplied by 100. The
                ' Select Case below matches this cell's text.
                DataGridView1.Rows(i).Cells(6).Value = myReader2(6) * 100
                scontoperc = myReader2(6)

                DataGridView1.Rows(i).Cells(7).Value = myReader2(7)
                '----------------------------------------------------'

                appoggio1 = (myReader2(4)) * (myReader2(5)) - myReader2(7) + (((myReader2(4)) * (myReader2(5)) - myReader2(7)) * myReader2(6))

                ' Any non-zero cell 7 amount, including one below 1 such as 0,50, takes this branch.
                If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                    Dim Prezzoscontato, CalcolaScontoInEuro, Prezzoscontatoeuro As Double
                    Dim SCONTO, Q, TOT As Double
                    Dim score As Integer
                    Prezzoscontato = appoggio3
                    CalcolaScontoInEuro = DataGridView1.Rows(i).Cells(7).Value
                    Q = DataGridView1.Rows(i).Cells(1).Value

                    ' CInt rounds to the nearest integer, with ties going to even, so a fraction
                    ' of 0.22 gives a score of 22.
                    score = CInt(scontoperc * 100)

                    SCONTO = Math.Round((Prezzoscontato * Q) - CalcolaScontoInEuro, 2, MidpointRounding.AwayFromZero)
                    Prezzoscontatoeuro = Math.Round((SCONTO * score) / 100, 2, MidpointRounding.AwayFromZero)
                    ' Equivalent to (P·Q − D)·(1 + score/100), where P is appoggio3, Q is cell 1
                    ' and D is cell 7. For P=10, Q=2, D=4, score=22: 10 + (10 − 2)·0.22 = 11.76,
                    ' then ×2 = 23.52, then −4 = 19.52. A zero Q makes D/Q non-finite instead of
                    ' raising an error.
                    tottot = Math.Round(((Prezzoscontato + ((Prezzoscontato - (CalcolaScontoInEuro / Q)) * score) / 100) * Q) - CalcolaScontoInEuro, 2, MidpointRounding.AwayFromZero)

                    DataGridView1.Rows(i).Cells(8).Value = tottot

                Else

                    Dim score As Integer
                    score = CInt(scontoperc * 100)


                    ' With cell 7 at zero, the price plus percent is rounded per unit and then
                    ' multiplied by the quantity. For P=1.125 and score 22: 1.3725 rounds to 1.37,
                    ' and ×3 = 4.11. The other branch rounds the line total instead.
                    DataGridView1.Rows(i).Cells(8).Value = Math.Round(((appoggio3) + (appoggio3 * (score / 100))) - (DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * (DataGridView1.Rows(i).Cells(1).Value)
                End If

                ' Resetting to 0 means a cell 6 value that matches none of the FIVA constants is
                ' summed into DataGridView2 row 0.
                riga = 0
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString() 'controllo iva'
                    Case FIVA1
                        riga = 0
                        fatIVA = FIVA1
                    Case FIVA2
                        riga = 1
                        fatIVA = FIVA2
                    Case FIVA3
                        riga = 2
                        fatIVA = FIVA3
                    Case FIVA4
                        riga = 3
                        fatIVA = FIVA4
                End Select
                'SOTTOTOTALI TAB----------'
                DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
                ' Each DataGridView2 row keeps running sums of cells 5, 7 and 8 in its cells 0, 2
                ' and 3, and cell 1 is left alone. From the second item on, these cells hold
                ' strings padded by sistemadecimaliLOAD. The additions therefore rely on
                ' late-bound conversion of those strings back to numbers under the current
                ' culture.
                DataGridView2.Rows(riga).Cells(2).Value = DataGridView2.Rows(riga).Cells(2).Value + DataGridView1.Rows(i).Cells(7).Value * 1
                DataGridView2.Rows(riga).Cells(3).Value = (DataGridView2.Rows(riga).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1
                'VVVVVVVVVVVVVVVVVVVVVVVVV si calcola la merce e l'iva del totale----VVVVVVVVVVVVVVVVVVVVVVVVV'

                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value) * 1
                ' DataGridView3 row 0 totals cell 7 into cell 0 and cell 8 into cell 1 across all
                ' items.
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(i).Cells(8).Value * 1
                'sistemadecimali
                sistemadecimaliLOAD(i)
            Next
            myReader2.Close()
        End If
        ' On the normal path the connection is closed here and execution falls into errlabel,
        ' where Err.Number is 0 and nothing else runs.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errlabel:   'VECCHIO MODO DI GESTIONEDEGLI ERRORI'
        If Err.Number <> 0 Then
            ' myReader2 is Nothing if the error happened before the first ExecuteReader.
            If myReader2 IsNot Nothing AndAlso Not myReader2.IsClosed Then myReader2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString _
                   & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' The log sits in the application folder, and AppendAllText creates it if it does not
            ' exist.
            Dim str As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(str, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Pads the comma-decimal text of one DataGridView1 row, and of every subtotal and total, to
    ''' two decimals. For example "3,4" becomes "3,40", "3," becomes "3,00", "3" becomes "3,00", and
    ''' "3,38" stays as it is. Only a comma counts as the separator, so text with none or with more
    ''' than one comma gets ",00" appended. An empty string becomes ",00". Because this runs after
    ''' every item, the DataGridView2 and DataGridView3 cells are reformatted each time.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim valore As String
        Dim concatvalore As Object = ""
        '--------------------------------------'
        valore = DataGridView1.Rows(riga).Cells(4).Value
        ' UBound of the split is 1 only when the text has exactly one comma.
        If UBound(Split(valore, ",")) = 1 Then
            If valore.LastIndexOf(",") = valore.Length - 2 Then
                concatvalore = "0"
            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                concatvalore = "00"
            Else
                concatvalore = ""
            End If
        Else
            concatvalore = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = valore & concatvalore
        '----------------------------------------------------------------------------------'
        valore = DataGridView1.Rows(riga).Cells(5).Value
        concatvalore = ""
        If UBound(Split(valore, ",")) = 1 Then
            If valore.LastIndexOf(",") = valore.Length - 2 Then
                concatvalore = "0"
            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                concatvalore = "00"
            Else
                concatvalore = ""
            End If
        Else
            concatvalore = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = valore & concatvalore
        '----------------------------------------------------------------------------------'
        valore = DataGridView1.Rows(riga).Cells(7).Value
        concatvalore = ""
        If UBound(Split(valore, ",")) = 1 Then
            If valore.LastIndexOf(",") = valore.Length - 2 Then
                concatvalore = "0"
            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                concatvalore = "00"
            Else
                concatvalore = ""
            End If
        Else
            concatvalore = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = valore & concatvalore
        '----------------------------------------------------------------------------------'
        valore = DataGridView1.Rows(riga).Cells(8).Value
        concatvalore = ""
        If UBound(Split(valore, ",")) = 1 Then
            If valore.LastIndexOf(",") = valore.Length - 2 Then
                concatvalore = "0"
            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                concatvalore = "00"
            Else
                concatvalore = ""
            End If
        Else
            concatvalore = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = valore & concatvalore
        '----------------------------------------------------------------------------------'
        Dim valore2 As String = ""
        ' Covers all four DataGridView2 rows and skips cell 1, which the loader never fills.
        For i = 0 To 3
            For ih = 0 To 3
                If ih <> 1 Then
                    valore2 = DataGridView2.Rows(i).Cells(ih).Value
                    concatvalore = ""
                    If UBound(Split(valore2, ",")) = 1 Then
                        If valore2.LastIndexOf(",") = valore2.Length - 2 Then
                            concatvalore = "0"
                        ElseIf valore2.LastIndexOf(",") = valore2.Length - 1 Then
                            concatvalore = "00"
                        Else
                            concatvalore = ""
                        End If
                    Else
                        concatvalore = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(ih).Value = valore2 & concatvalore
                End If
            Next
        Next
        '----------------------------------------------------------------------------------'
        valore2 = ""
        ' Only cells 0 and 1 of the single DataGridView3 row hold totals.
        For iv = 0 To 1
            valore2 = DataGridView3.Rows(0).Cells(iv).Value
            concatvalore = ""
            If UBound(Split(valore2, ",")) = 1 Then
                If valore2.LastIndexOf(",") = valore2.Length - 2 Then
                    concatvalore = "0"
                ElseIf valore2.LastIndexOf(",") = valore2.Length - 1 Then
                    concatvalore = "00"
                Else
                    concatvalore = ""
                End If
            Else
                concatvalore = ",00"
            End If
            DataGridView3.Rows(0).Cells(iv).Value = valore2 & concatvalore
            '----------------------------------------------------------------------------------'
        Next

    End Sub

    ''' <summary>
    ''' Fills the customer fields from the one ClienteFattura row of the resolved invoice, and uses
    ''' the same connection handling and error block as riempirighefattura.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo errlabel
        Dim cmd2 As MySqlCommand
        Dim myReader2 As MySqlDataReader
        Dim cmd As MySqlCommand
        Dim myReader As MySqlDataReader
        Dim cmd3 As New MySqlCommand
        Dim stringasql As String
        Dim numerofattura As Integer

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        cmd3.Connection = objConnection
        '-------------------------
        stringasql = "SELECT ID FROM Fatture WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione)"
        cmd2 = New MySqlCommand(stringasql, objConnection)
        cmd2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmd2.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        myReader2 = cmd2.ExecuteReader()
        myReader2.Read()
        numerofattura = myReader2(0)
        myReader2.Close()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The reader ordinals follow this SELECT list. For example, ordinal 6 is Città and goes to
        ' TextBox3, and ordinal 11 is Intestazione.
        stringasql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & numerofattura & ""
        cmd = New MySqlCommand(stringasql, objConnection)
        myReader = cmd.ExecuteReader()
        myReader.Read()
        TextBox20.Text = myReader(0).ToString
        TextBox19.Text = myReader(1).ToString
        TextBox21.Text = myReader(2).ToString
        TextBox3.Text = myReader(6).ToString
        TextBox4.Text = myReader(3).ToString
        TextBox5.Text = myReader(4).ToString
        TextBox7.Text = myReader(5).ToString
        TextBox18.Text = myReader(9).ToString
        TextBox8.Text = myReader(7).ToString
        TextBox9.Text = myReader(8).ToString
        TextBox22.Text = myReader(10).ToString
        ' Setting TextBox20 and TextBox19 above fires their TextChanged handlers, which can change
        ' the radio selection. Choosing the radio button last keeps the stored value: "R" selects
        ' RadioButton1 and anything else selects RadioButton2.
        If myReader(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        myReader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
errlabel:   'VECCHIO MODO DI GESTIONEDEGLI ERRORI'
        If Err.Number <> 0 Then
            If myReader2 IsNot Nothing AndAlso Not myReader2.IsClosed Then myReader2.Close()
            ' Either reader may still be Nothing, depending on where the error happened.
            If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString _
                   & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            Dim str As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(str, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' After riempidaticlienti runs, Button6 is enabled only when DataGridView1 has rows and
    ''' ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then Button6.Enabled = True Else Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Button3 is enabled exactly when ComboBox8 has text.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox8.TextChanged
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' There are three states. If TextBox20, TextBox19 and TextBox21 are all filled, the controls
    ''' are shown. If TextBox20 is filled but another box is empty, they are hidden and RadioButton1
    ''' is checked. If TextBox20 is empty, they are hidden and RadioButton2 is checked.
    ''' controlloradiobutton then applies the same rule to Label29.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox20.TextChanged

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
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Uses the same three-state rule as the TextBox20 handler, so editing either box re-evaluates
    ''' the visibility.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox19.TextChanged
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
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Uses the same rule as the two TextChanged handlers, but drives Label29 instead of Label28.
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

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Turns the amount in TextBox12 into a base amount by dividing by 1 plus the ComboBox3 rate.
    ''' With no error handler, non-numeric text in either control raises a conversion error.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Dim appoggio As Double
        Dim fatIVA As Integer
        Dim prezzirivabase As Double
        Dim valIVA As String
        appoggio = TextBox12.Text


        'assegnamento valore campo ComboIVA - se l'ientificativo FATTURA IVA ESENTE nO'
        valIVA = ComboBox3.Text
        ' fatIVA is an Integer, so a fractional rate text is rounded to a whole number before the
        ' division.
        fatIVA = ComboBox3.Text
        prezzirivabase = appoggio / (1 + (fatIVA / 100))
        Math.Round(prezzirivabase, 2, MidpointRounding.AwayFromZero)
        ' For example, 50 with rate 22 gives 50 / 1.22 = 40.98360..., which is shown as 40.984.
        TextBox12.Text = Math.Round(prezzirivabase, 3, MidpointRounding.AwayFromZero)

    End Sub


    ''' <summary>
    ''' Only digits and backspace (character code 8) pass; any other key is marked handled and
    ''' discarded.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        'immissione campo TXTBOXgenerico solo numerico'
        On Error Resume Next
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clamps the day typed in TextBox1 to the month in ComboBox9: 30 for 4, 6, 9 and 11, 29 for 2,
    ''' and 31 otherwise. For example, month 4 with 31 typed becomes 30. Setting the text fires this
    ''' handler again, and it then finds the value in range.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.TextChanged
        If (ComboBox9.Text = 11 Or ComboBox9.Text = 9 Or ComboBox9.Text = 4 Or ComboBox9.Text = 6) And TextBox1.Text <> "" Then
            If TextBox1.Text > 30 Then
                TextBox1.Text = 30
            Else

            End If
        Else
            If TextBox1.Text <> "" Then
                If ComboBox9.Text = 2 Then
                    ' Int truncates the text's number before the comparison with 29.
                    If Int(TextBox1.Text) > 29 Then
                        TextBox1.Text = 29
                    Else

                    End If
                Else
                    If TextBox1.Text > 31 Then
                        TextBox1.Text = 31
                    End If
                End If
            End If
        End If
        If TextBox1.Text <> "" And IsNumeric(TextBox1.Text) Then
        Else

        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        'FISSA VALORI RIGA PER POI CONFERMARE PER LA RIGA DELLA FATTURA
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The row is updated, then the totals, then the decimals, in this order, before Button2 is
        ' hidden.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button2.Visible = False
        ' From here, conversion errors on empty text are skipped and leave scorto or impSconto at
        ' 0, while the emptiness checks below still decide.
        On Error Resume Next
        Dim scorto As Double
        Dim impSconto As Double
        scorto = TextBox14.Text * 1
        impSconto = TextBox12.Text * 1 * TextBox10.Text
        ' Button5 is enabled only if all six fields are filled and TextBox14 does not exceed
        ' TextBox12 × TextBox10. For example, with 5 and 3 the limit is 15, so 10 enables it and
        ' 20 does not.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And scorto <= impSconto Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

End Class
