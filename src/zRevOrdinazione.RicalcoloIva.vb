' Loads an order's customer details from MySQL into the form, keeps some buttons and the heading
' radio buttons in step with the fields, and re-rates grid rows. riempicampicliente first finds
' the order's ID from its number and year, then reads that order's customer record. Typing a day
' into TextBox1 clamps it to the month in ComboBox9, then runs MODrighe and MODrighe2. MODrighe2
' moves each row whose rate exceeds 19 to FIVA3, recomputes its final amount, and shifts its
' figures between the per-rate rows of DataGridView2 and the totals in DataGridView3. Both error
' handlers append a line to Error.log in the application folder.
Imports MySql.Data.MySqlClient
Imports System.Data

Partial Public Class zRevOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the customer of the order chosen by ComboBox7 (number) and ComboBox1 (year) into the
    ''' customer text boxes. This takes two queries: the first gets the order's ID, the second reads
    ''' ClienteOrdinazione by that ID.
    ''' </summary>
    Private Sub riempicampicliente()
        ' The err_ label is also reached after a normal run, but Err.Number is then 0, so the
        ' handler body is skipped.
        On Error GoTo err_

        Dim objcmd, objcmd1 As MySqlCommand
        Dim rs, rs1 As MySqlDataReader
        Dim sql, sql1 As String
        Dim id As Integer

        Dim objcmd4 As New MySqlCommand

        ' The shared connection is opened only if it is closed, and it is closed again at the end.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objcmd4.Connection = objConnection

        sql1 = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        objcmd1 = New MySqlCommand(sql1, objConnection)
        objcmd1.Parameters.AddWithValue("@Numero", Me.ComboBox7.Text)
        objcmd1.Parameters.AddWithValue("@Anno", Me.ComboBox1.Text)
        rs1 = objcmd1.ExecuteReader()

        ' If no order has that number and year, Read returns False and rs1(0) raises an error.
        ' Control then jumps to err_ and the fields keep their old values.
        rs1.Read()
        id = rs1(0)
        ' The first reader must be closed before the next ExecuteReader on the same connection,
        ' because MySqlConnection allows only one open reader.
        rs1.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The ID is joined into the SQL text, not passed as a parameter. Only the first row
        ' returned is read.
        sql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=" & id & ""

        objcmd = New MySqlCommand(sql, objConnection)

        rs = objcmd.ExecuteReader()

        rs.Read()

        ' Reader indexes follow the SELECT list order. For example, rs(6) is Città and goes into
        ' TextBox3. If the column list changes, every index here must change with it.
        TextBox20.Text = rs(0).ToString
        TextBox19.Text = rs(1).ToString
        TextBox21.Text = rs(2).ToString
        TextBox3.Text = rs(6).ToString
        TextBox4.Text = rs(3).ToString
        TextBox5.Text = rs(4).ToString
        TextBox7.Text = rs(5).ToString
        TextBox18.Text = rs(9).ToString
        TextBox8.Text = rs(7).ToString
        TextBox9.Text = rs(8).ToString
        TextBox22.Text = rs(10).ToString

        ' This must come after the text boxes are filled. Setting TextBox20 and TextBox19 runs
        ' controlloradiobutton, which forces a Checked value, so setting it here lets the stored
        ' Intestazione win. "R" selects RadioButton1; any other value selects RadioButton2.
        If rs(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        rs.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
err_:

        ' Err.Number is compared with Nothing, which for an Integer means 0.
        If Err.Number <> Nothing Then
            ' Closes any reader that was still open when the error was raised, so the connection
            ' can be reused.
            If rs1 IsNot Nothing AndAlso Not rs1.IsClosed Then rs1.Close()
            If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrLogFile As String = Application.StartupPath & "\Error.log"

            ' The date and time parts are not zero-padded, so a minute value of 7 is logged as
            ' "7".
            Dim ErrString As String =
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" _
            & DateTime.Now.Hour & ":" & DateTime.Now.Minute _
            & " - Error Number: " & Err.Number & " Line:" & Err.Erl _
            & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine

            IO.File.AppendAllText(ErrLogFile, ErrString)

        Else

        End If
    End Sub

    ''' <summary>
    ''' After riempidaticlienti runs, Button6 is enabled only if the grid has rows and ComboBox4 has
    ''' text. And evaluates both sides.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        riempidaticlienti()
        If Me.DataGridView1.RowCount > 0 And Me.ComboBox4.Text <> "" Then
            Me.Button6.Enabled = True
        Else
            Me.Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Button3 is enabled whenever ComboBox8 has any text.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        If Me.ComboBox8.Text <> "" Then
            Me.Button3.Enabled = True
        Else
            Me.Button3.Enabled = False
        End If

    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' There are three cases. If TextBox20, TextBox19 and TextBox21 are all filled, the heading
    ''' choice is shown. If TextBox20 is filled but either of the others is empty, the choice is
    ''' hidden and RadioButton1 is selected. If TextBox20 is empty, the choice is hidden and
    ''' RadioButton2 is selected.
    ''' </summary>
    Private Sub controlloradiobutton()
        If Me.TextBox20.Text <> "" And Me.TextBox19.Text <> "" And Me.TextBox21.Text <> "" Then
            Me.PictureBox3.Visible = True
            Me.Label29.Visible = True
            Me.RadioButton1.Visible = True
            Me.RadioButton2.Visible = True
        ElseIf Me.TextBox20.Text <> "" And (Me.TextBox19.Text = "" Or Me.TextBox21.Text = "") Then
            Me.PictureBox3.Visible = False
            Me.Label29.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton1.Checked = True
        Else
            Me.PictureBox3.Visible = False
            Me.Label29.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton2.Checked = True
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Takes the percentage in ComboBox3 out of the amount in TextBox12 by dividing by (1 +
    ''' rate/100). For example, 122 with rate 22 gives 122 / 1,22 = 100, which is written back
    ''' rounded to three decimals.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' The text values are converted implicitly. Non-numeric or empty text raises an exception,
        ' and this method has no handler for it.
        Dim values As Double = TextBox12.Text

        Dim uno As String = ComboBox3.Text
        Dim due As Integer = ComboBox3.Text

        Dim daprovvigione As Double = values / (1 + due / 100)

        Dim risulto As Double = Math.Round(daprovvigione, 2, MidpointRounding.AwayFromZero)


        Me.TextBox12.Text = Math.Round(daprovvigione, 3, MidpointRounding.AwayFromZero)

    End Sub

    ''' <summary>
    ''' Rejects every key that is neither a digit nor backspace (character code 8), so only digits
    ''' can be typed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        On Error Resume Next

        If (Not (IsNumeric(e.KeyChar)) And (Asc(e.KeyChar) <> 8 _
                    )) Then

            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Treats TextBox1 as a day of the month and ComboBox9 as the month number, capping the day at
    ''' that month's length before the rows are recalculated.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' ComboBox9.Text is converted to a number for these comparisons. Months 4, 6, 9 and 11
        ' allow up to 30 days.
        If (Me.ComboBox9.Text = 11 Or Me.ComboBox9.Text = 9 Or Me.ComboBox9.Text = 4 Or Me.ComboBox9.Text = 6) And Me.TextBox1.Text <> "" Then

            If Me.TextBox1.Text > 30 Then
                ' Assigning Text raises TextChanged again. The nested call runs the capped value
                ' through this method, including MODrighe and MODrighe2, before this call
                ' continues.
                Me.TextBox1.Text = "30"
            End If

        ElseIf Me.TextBox1.Text <> "" Then
            If Me.ComboBox9.Text = 2 Then

                ' February is capped at 29 for every year. Every other month is capped at 31.
                If Int(Me.TextBox1.Text) > 29 Then
                    Me.TextBox1.Text = "29"

                End If

            Else
                If Me.TextBox1.Text > 31 Then
                    Me.TextBox1.Text = "31"
                End If
            End If

        End If
        ' Recalculation runs only for non-empty numeric text.
        If Me.TextBox1.Text <> "" And IsNumeric(Me.TextBox1.Text) = True Then

            MODrighe()
            MODrighe2()
        End If


    End Sub
    ''' <summary>
    ''' For each row of DataGridView1 whose rate (column 6) is above 19, this removes the row's
    ''' figures from its current rate row in DataGridView2 and from the totals in DataGridView3. It
    ''' then sets the rate to FIVA3, recomputes the final amount (column 8), adds the figures to
    ''' DataGridView2 row 2, and formats the amounts with two decimals.
    ''' </summary>
    Private Sub MODrighe2()

        On Error GoTo err_
        If Me.DataGridView1.RowCount > 0 Then


            For i As Integer = 0 To Me.DataGridView1.RowCount - 1 Step 1

                ' The cell text is compared with 19 as a number. An empty cell raises an error and
                ' jumps to err_, and rows already processed keep their changes.
                If Me.DataGridView1.Rows(i).Cells(6).Value.ToString > 19 Then
                    Dim virgola1, virgola2, virgola3 As String
                    Dim valore As String
                    Dim virgola As String
                    Dim d As Object
                    Dim valore4 As Integer

                    Dim idx1, idx2 As Integer

                    Dim prezzofinale1 As Object

                    Dim d1, d2 As Double

                    idx2 = 0

                    ' Row 2 of DataGridView2 is the row that the Select below assigns to FIVA3, so
                    ' the row's figures are added back under its new rate.
                    idx2 = 2
                    valore4 = FIVA3

                    Dim vCod As Integer = 0
                    ' Maps the current rate to its DataGridView2 row: FIVA2 to 1, FIVA3 to 2,
                    ' FIVA4 to 3. A rate matching none of these leaves vCod at 0.
                    Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                        Case FIVA2
                            vCod = 1
                        Case FIVA3
                            vCod = 2
                        Case FIVA4
                            vCod = 3
                    End Select

                    ' Removes this row's column 5, 7 and 8 values from its old rate row before the
                    ' rate changes. Without this step the totals would count the row twice.
                    Me.DataGridView2.Rows(vCod).Cells(0).Value = Math.Round(DataGridView2.Rows(vCod).Cells(0).Value - DataGridView1.Rows(i).Cells(5).Value, 2, MidpointRounding.AwayFromZero)
                    Me.DataGridView2.Rows(vCod).Cells(2).Value = Math.Round(DataGridView2.Rows(vCod).Cells(2).Value - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    Me.DataGridView2.Rows(vCod).Cells(3).Value = Math.Round(DataGridView2.Rows(vCod).Cells(3).Value - DataGridView1.Rows(i).Cells(8).Value, 2, MidpointRounding.AwayFromZero)
                    Me.DataGridView3.Rows(0).Cells(0).Value = Math.Round(DataGridView3.Rows(0).Cells(0).Value - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero)
                    Me.DataGridView3.Rows(0).Cells(1).Value = Math.Round(DataGridView3.Rows(0).Cells(1).Value - DataGridView1.Rows(i).Cells(8).Value, 2, MidpointRounding.AwayFromZero)


                    Dim max As Double
                    Dim col As Integer
                    Dim col2, col3 As Integer
                    Dim la, sp As Double

                    If UBound(Split(Me.TextBox12.Text, ",")) = 1 Then
                        d = ""
                    Else
                        d = ",00"
                    End If

                    ' The rate is set before the calculation below, because the else branch reads
                    ' column 6.
                    DataGridView1.Rows(i).Cells(6).Value = FIVA3

                    ' Column 4 is the unit price, column 1 the quantity, and column 7 an amount
                    ' subtracted from the line total.
                    If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                        la = DataGridView1.Rows(i).Cells(4).Value
                        sp = DataGridView1.Rows(i).Cells(7).Value
                        max = DataGridView1.Rows(i).Cells(1).Value
                        col = FIVA3
                        d1 = Math.Round((la * max) - sp, 2, MidpointRounding.AwayFromZero)
                        d2 = Math.Round((d1 * col) / 100, 2, MidpointRounding.AwayFromZero)
                        ' This equals (la*max − sp) × (1 + col/100), rounded once on the line
                        ' total. For example, la 10, max 3, sp 6, col 22 gives (30 − 6) × 1,22 =
                        ' 29,28.
                        prezzofinale1 = Math.Round(((la + ((la - (sp / max)) * col / 100)) * max) - sp, 2, MidpointRounding.AwayFromZero)
                        DataGridView1.Rows(i).Cells(8).Value = prezzofinale1

                    Else

                        ' With column 7 at zero, the unit price is raised by the rate and rounded
                        ' per unit, then multiplied by the quantity. For example, 10 at rate 22
                        ' with quantity 3 gives 12,2 × 3 = 36,6.
                        DataGridView1.Rows(i).Cells(8).Value = Math.Round(DataGridView1.Rows(i).Cells(4).Value + (DataGridView1.Rows(i).Cells(4).Value * (DataGridView1.Rows(i).Cells(6).Value / 100)) - DataGridView1.Rows(i).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value

                    End If


                    ' Cells may hold strings. The "* 1" makes the right side numeric so that +
                    ' adds the two values instead of joining them as text.
                    DataGridView2.Rows(idx2).Cells(0).Value = DataGridView2.Rows(idx2).Cells(0).Value + (DataGridView1.Rows(i).Cells(5).Value * 1)
                    DataGridView2.Rows(idx2).Cells(2).Value = DataGridView2.Rows(idx2).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView2.Rows(idx2).Cells(3).Value = (DataGridView2.Rows(idx2).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1
                    DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                    DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)

                    ' Pads the comma-decimal text to two decimals. "12,5" becomes "12,50", "12,"
                    ' becomes "12,00", and "12" becomes "12,00". Text with more than one comma
                    ' also gets ",00" appended.
                    d = ""
                    virgola = DataGridView1.Rows(i).Cells(4).Value
                    If UBound(Split(virgola, ",")) = 1 Then

                        If virgola.LastIndexOf(",") = virgola.Length - 2 Then
                            d = "0"
                        ElseIf virgola.LastIndexOf(",") = virgola.Length - 1 Then
                            d = "00"
                        Else
                            d = ""
                        End If
                    Else
                        d = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(4).Value = virgola & d

                    virgola1 = DataGridView1.Rows(i).Cells(5).Value
                    d = ""
                    If UBound(Split(virgola1, ",")) = 1 Then

                        If virgola1.LastIndexOf(",") = virgola1.Length - 2 Then
                            d = "0"
                        ElseIf virgola1.LastIndexOf(",") = virgola1.Length - 1 Then
                            d = "00"
                        Else
                            d = ""
                        End If
                    Else
                        d = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(5).Value = virgola1 & d

                    virgola2 = DataGridView1.Rows(i).Cells(7).Value
                    d = ""
                    If UBound(Split(virgola2, ",")) = 1 Then
                        If virgola2.LastIndexOf(",") = virgola2.Length - 2 Then
                            d = "0"
                        ElseIf virgola2.LastIndexOf(",") = virgola2.Length - 1 Then
                            d = "00"
                        Else
                            d = ""
                        End If
                    Else
                        d = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(7).Value = virgola2 & d

                    virgola3 = DataGridView1.Rows(i).Cells(8).Value
                    d = ""
                    If UBound(Split(virgola3, ",")) = 1 Then

                        If virgola3.LastIndexOf(",") = virgola3.Length - 2 Then
                            d = "0"
                        ElseIf virgola3.LastIndexOf(",") = virgola3.Length - 1 Then
                            d = "00"
                        Else
                            d = ""
                        End If
                    Else
                        d = ",00"
                    End If
                    DataGridView1.Rows(i).Cells(8).Value = virgola3 & d

                    valore = ""

                    ' Reformats columns 0, 2 and 3 of all four rate rows. Column 1 is skipped.
                    For idx1 = 0 To 3 Step 1
                        For col2 = 0 To 3 Step 1
                            If col2 <> 1 Then

                                valore = DataGridView2.Rows(idx1).Cells(col2).Value
                                d = ""
                                If UBound(Split(valore, ",")) = 1 Then

                                    If valore.LastIndexOf(",") = valore.Length - 2 Then
                                        d = "0"
                                    ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                                        d = "00"
                                    Else
                                        d = ""
                                    End If
                                Else
                                    d = ",00"
                                End If
                                DataGridView2.Rows(idx1).Cells(col2).Value = valore & d

                            End If
                        Next
                    Next

                    valore = ""
                    ' Reformats both total cells of DataGridView3 the same way.
                    For col3 = 0 To 1 Step 1

                        valore = DataGridView3.Rows(0).Cells(col3).Value
                        d = ""
                        If UBound(Split(valore, ",")) = 1 Then

                            If valore.LastIndexOf(",") = valore.Length - 2 Then
                                d = "0"
                            ElseIf valore.LastIndexOf(",") = valore.Length - 1 Then
                                d = "00"
                            Else
                                d = ""
                            End If
                        Else
                            d = ",00"
                        End If
                        DataGridView3.Rows(0).Cells(col3).Value = valore & d

                    Next
                End If

            Next



        End If
' Unlike riempicampicliente, this handler only reports and logs the error. It does not undo
' changes already made to the grids.
err_:


        If Err.Number <> Nothing Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim ErrLogFile As String = Application.StartupPath & "\Error.log"

            Dim ErrString As String =
            DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" _
            & DateTime.Now.Hour & ":" & DateTime.Now.Minute _
            & " - Error Number: " & Err.Number & " Line:" & Err.Erl _
            & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine

            IO.File.AppendAllText(ErrLogFile, ErrString)

        Else

        End If
    End Sub


End Class
