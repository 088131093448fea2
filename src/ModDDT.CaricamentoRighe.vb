' Reloads a saved DDT into the form and keeps the form's buttons and fields consistent while it is
' edited. riempirighefattura and riempicampicliente both find the DDT ID from the number in
' ComboBox7 and the year in ComboBox1. The first fills the line grid and adds each line into
' per-rate totals (DataGridView2) and grand totals (DataGridView3). The second fills the customer
' fields. Both open the shared objConnection if it is closed, and close it on every exit through
' one error label that shows a message and appends to Error.log. The other handlers toggle buttons
' and radio buttons, clamp a day value and remove VAT from an amount.
Option Explicit On
Imports System.Data
Imports System.Data.OleDb


Partial Public Class ModDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one grid row per ContenutoDDT record of the DDT. It writes the unit value, line
    ''' amount, rate, discount and gross total, then adds each line into the bucket row for its rate
    ''' and into the single grand-total row.
    ''' </summary>
    Private Sub riempirighefattura()
        On Error GoTo Err_Form_Activate
        Dim m As Integer
        Dim objCmd As New OleDbCommand()
        Dim objDR As OleDbDataReader
        Dim strSQL As String
        Dim r As Integer
        Dim sm As Double
        Dim ss As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmd.Connection = objConnection
        ' OleDb binds "?" placeholders by position, so the two parameters must be added in this
        ' order; their names are ignored.
        strSQL = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        objCmd = New OleDbCommand(strSQL, objConnection)
        objCmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDR = objCmd.ExecuteReader
        ' If no DDT matches, Read returns False and the Item access below raises, which jumps to
        ' the error label.
        objDR.Read()
        Dim NumFattura As Integer
        NumFattura = objDR.Item(0)
        objDR.Close()
        
            ' The count is read first so grid rows can be created up front and the loop below
            ' knows how many records to read.
            strSQL = "SELECT count(*) FROM ContenutoDDT WHERE Fattura=" & NumFattura & ""
            objCmd = New OleDbCommand(strSQL, objConnection)
            objDR = objCmd.ExecuteReader
            objDR.Read()
        Dim RigheContenuto As Integer
        RigheContenuto = objDR.Item(0)
            objDR.Close()

        If RigheContenuto > 0 Then
            DataGridView1.Rows.Add(RigheContenuto)
            ' DataGridView2 gets one row per rate bucket (Esente, 4, 10, 20, as indexed further
            ' down) and DataGridView3 a single totals row.
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            strSQL = "SELECT * FROM ContenutoDDT WHERE Fattura=" & NumFattura & ""
            Dim objCmd2 As New OleDbCommand(strSQL, objConnection)
            Dim objDR2 As OleDbDataReader
            objDR2 = objCmd2.ExecuteReader
            For m = 0 To RigheContenuto - 1
                objDR2.Read()
                DataGridView1.Rows(m).Cells(0).Value = objDR2.Item(3).ToString
                DataGridView1.Rows(m).Cells(1).Value = objDR2.Item(4).ToString
                DataGridView1.Rows(m).Cells(2).Value = objDR2.Item(8).ToString
                DataGridView1.Rows(m).Cells(3).Value = objDR2.Item(2).ToString
                Dim importo, iva, sconto, imp1, imp2, imp3 As Double
                Dim iva_valore As Integer
                

                importo = CDbl(objDR2.Item(5).ToString)
                DataGridView1.Rows(m).Cells(4).Value = Math.Round(importo, 2, MidpointRounding.AwayFromZero)
                
                ' Line amount is column 4 times column 5; for example 3 × 1.25 gives 3.75.
                importo = CDbl(objDR2.Item(4) * objDR2.Item(5))
                DataGridView1.Rows(m).Cells(5).Value = Math.Round(importo, 2, MidpointRounding.AwayFromZero)

                ' The rate is stored as a fraction. Zero is shown as "Esente"; any other value is
                ' multiplied by 100 so the later Select Case blocks can match it against "4", "10"
                ' and "20".
                If objDR2.Item(6) = 0 Then
                    DataGridView1.Rows(m).Cells(6).Value = "Esente"
                Else
                    DataGridView1.Rows(m).Cells(6).Value = objDR2.Item(6) * 100

                End If
                DataGridView1.Rows(m).Cells(7).Value = objDR2.Item(7)

                importo = CDbl((objDR2.Item(4) * objDR2.Item(5) - objDR2.Item(7)) + ((objDR2.Item(4) * objDR2.Item(5) - objDR2.Item(7)) * objDR2.Item(6)))

                ' Any nonzero discount takes this branch.
                If CDbl(DataGridView1.Rows(m).Cells(7).Value) <> 0 Then
                    imp1 = CDbl(DataGridView1.Rows(m).Cells(4).Value)
                    sconto = CDbl(DataGridView1.Rows(m).Cells(7).Value)
                    sm = CDbl(DataGridView1.Rows(m).Cells(1).Value)
                    Dim u As Object = DataGridView1.Rows(m).Cells(6).Value
                    If u.ToString = "Esente" Then
                        iva_valore = 0
                    ElseIf u = 4 Then
                        iva_valore = 4
                    ElseIf u = 10 Then
                        iva_valore = 10
                    ElseIf u = 20 Then
                        iva_valore = 20
                    End If
                    imp2 = Math.Round(imp1 * sm - sconto, 2, MidpointRounding.AwayFromZero)
                    iva = Math.Round(imp2 * iva_valore / 100, 2, MidpointRounding.AwayFromZero)
                    ' Gross total with a discount: the discount is spread per unit before VAT and
                    ' then subtracted once. With unit 10, quantity 2, discount 4 and rate 10: (10
                    ' + (10 − 2) × 0.10) × 2 − 4 = 17.6, the same as net 16 plus 1.6 VAT.
                    imp3 = Math.Round((imp1 + ((imp1 - (sconto / sm)) * iva_valore / 100)) * sm - sconto, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(m).Cells(8).Value = imp3
                Else

                    Select Case DataGridView1.Rows(m).Cells(6).Value.ToString
                        Case "Esente"
                            ss = 0
                        Case "4"
                            ss = 4
                        Case "10"
                            ss = 10
                        Case "20"
                            ss = 20
                    End Select


                    ' Without a discount, VAT is added to the unit value, the result is rounded,
                    ' and only then is it multiplied by the quantity. With unit 10, rate 20 and
                    ' quantity 3: round(12) × 3 = 36.
                    DataGridView1.Rows(m).Cells(8).Value = Math.Round(((DataGridView1.Rows(m).Cells(4).Value + (DataGridView1.Rows(m).Cells(4).Value * (ss / 100))) - DataGridView1.Rows(m).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(m).Cells(1).Value
                End If
                Dim Colonna As Integer
                Colonna = 0
                ' Picks the DataGridView2 row for this line's rate. A rate outside the four cases
                ' leaves Colonna at 0, so the line is added to the Esente row.
                Select Case DataGridView1.Rows(m).Cells(6).Value.ToString
                    Case "Esente"
                        Colonna = 0
                        r = 0
                    Case "4"
                        Colonna = 1
                        r = 4
                    Case "10"
                        Colonna = 2
                        r = 10
                    Case "20"
                        Colonna = 3
                        r = 20
                End Select
                ' Grid cells start empty (Nothing), which late-bound addition treats as zero, so
                ' the first line added into a bucket simply sets it.
                DataGridView2.Rows(Colonna).Cells(0).Value = (DataGridView2.Rows(Colonna).Cells(0).Value + DataGridView1.Rows(m).Cells(5).Value) * 1
                DataGridView2.Rows(Colonna).Cells(2).Value = DataGridView2.Rows(Colonna).Cells(2).Value + (DataGridView1.Rows(m).Cells(7).Value * 1)
                DataGridView2.Rows(Colonna).Cells(3).Value = (DataGridView2.Rows(Colonna).Cells(3).Value + DataGridView1.Rows(m).Cells(8).Value) * 1
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(m).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(m).Cells(8).Value * 1)

            Next
            objDR2.Close()
        End If
        ' On success the code falls through to the label with Err.Number at 0, so the cleanup runs
        ' but no message is shown.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Form_Activate:
        If objDR IsNot Nothing AndAlso Not objDR.IsClosed Then objDR.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' The log line records the date, hour:minute, the error number and description, and the
        ' form name.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim File As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(File, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Looks up the same DDT ID, then copies one ClienteDDT record into the customer text boxes. It
    ''' reads columns by ordinal, so their order must match the SELECT list.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Err_Form_Activate
        Dim objCmd As New OleDbCommand()
        Dim objDR As OleDbDataReader
        Dim strSQL As String
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        objCmd.Connection = objConnection
        strSQL = "SELECT ID FROM DDT WHERE (Numero=? AND Anno=?)"
        objCmd = New OleDbCommand(strSQL, objConnection)
        objCmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        objCmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        objDR = objCmd.ExecuteReader
        objDR.Read()
        Dim NumFattura As Integer
        NumFattura = objDR.Item(0)
        objDR.Close()
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

            strSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteDDT WHERE Fattura=" & NumFattura & ""
            objCmd = New OleDbCommand(strSQL, objConnection)
            objDR = objCmd.ExecuteReader
            objDR.Read()
            TextBox20.Text = objDR.Item(0).ToString
            TextBox19.Text = objDR.Item(1).ToString
            TextBox21.Text = objDR.Item(2).ToString
            TextBox3.Text = objDR.Item(6).ToString
            TextBox4.Text = objDR.Item(3).ToString
            TextBox5.Text = objDR.Item(4).ToString
            TextBox7.Text = objDR.Item(5).ToString
            TextBox18.Text = objDR.Item(9).ToString
            TextBox8.Text = objDR.Item(7).ToString
            TextBox9.Text = objDR.Item(8).ToString
            TextBox22.Text = objDR.Item(10).ToString
            ' This is applied after the text boxes are set. Setting TextBox20 and TextBox19 fires
            ' controlloradiobutton, which also changes the radio checks, so this stored value is
            ' the one that stays.
            If objDR.Item(11).ToString = "R" Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If
            objDR.Close()
        
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
Err_Form_Activate:
        If objDR IsNot Nothing AndAlso Not objDR.IsClosed Then objDR.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim File As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(File, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub
    ''' <summary>
    ''' After riempidaticlienti runs, Button6 is enabled only if the grid has rows and ComboBox4 has
    ''' text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox8.SelectedIndexChanged
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else : Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Button3's enabled state also feeds the check in Button2_Click.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(sender As Object, e As EventArgs) Handles ComboBox8.TextChanged
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If
    End Sub

    Private Sub TextBox20_TextChanged(sender As Object, e As EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(sender As Object, e As EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Shows the choice between the two radio buttons only when TextBox20, TextBox19 and TextBox21
    ''' are all filled. If TextBox20 is filled but one of the others is empty, it hides them and
    ''' checks RadioButton1. In every remaining case (TextBox20 empty) it checks RadioButton2.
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
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub


    ''' <summary>
    ''' Removes VAT from the amount in TextBox12 by dividing by 1 + rate/100. For example, 122 at
    ''' rate 20 gives 122 / 1.2 = 101.67 after rounding. An unmatched rate leaves CalcIva at 0, so
    ''' the amount is unchanged.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Not IsNumeric(TextBox12.Text) Then Exit Sub
        Dim imponible As Double = TextBox12.Text
        Dim CalcIva As Integer
        Select Case ComboBox3.Text
            Case "Esente"
                CalcIva = 0
            Case "4"
                CalcIva = 4
            Case "10"
                CalcIva = 10
            Case "20"
                CalcIva = 20
        End Select
        Dim risultato As Double
        Dim imp As Double
        risultato = imponible / (CalcIva / 100 + 1)
        imp = Math.Round(risultato, 2, MidpointRounding.AwayFromZero)
        ' The result replaces the input, so each press divides the current text again.
        TextBox12.Text = Math.Round(risultato, 2, MidpointRounding.AwayFromZero)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ModFornitore.Show()
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        On Error Resume Next
        ' Only digits and backspace (character code 8) reach the box; every other key is
        ' swallowed.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Caps the day at the length of the month chosen in ComboBox9: 30 for months 4, 6, 9 and
        ' 11, 29 for month 2, otherwise 31. For example, typing 35 with month 4 gives 30. The
        ' strings are compared as numbers through late binding. Writing the capped value fires
        ' this handler again, but the value is then within range, so it stops.
        If (ComboBox9.Text = 11 Or ComboBox9.Text = 9 Or ComboBox9.Text = 4 Or ComboBox9.Text = 6) And TextBox1.Text <> "" Then
            If TextBox1.Text > 30 Then
                TextBox1.Text = 30
            End If
        ElseIf TextBox1.Text <> "" Then
            If ComboBox9.Text = 2 Then
                If Int(TextBox1.Text) > 29 Then
                    TextBox1.Text = 29
                End If

            ElseIf TextBox1.Text > 31 Then
                TextBox1.Text = 31
            End If
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' ComboBox4 must be filled, and then one of: Button3 enabled, TextBox20 filled, or
        ' (TextBox21 And TextBox19 filled).
        If ComboBox4.Text <> "" And (Button3.Enabled = True Or TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' Button6 is set before the row is changed. If modificariga sets rigaErrore, the totals
        ' are not updated and Button2 stays visible.
        modificariga()
        If rigaErrore Then Exit Sub
        aggiornatotali(DataGridView1.CurrentRow.Index)
        Button2.Visible = False
    End Sub
End Class
