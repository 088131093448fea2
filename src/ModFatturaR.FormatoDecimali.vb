Option Explicit On
Imports MySql.Data.MySqlClient
Partial Public Class ModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Made visible only when TextBox20, TextBox19 and TextBox21 all hold text, by the TextBox20
    ''' and TextBox19 change handlers; otherwise it is hidden along with PictureBox3 and both radio
    ''' buttons.
    ''' </summary>
    Friend WithEvents Label28 As System.Windows.Forms.Label

    ''' <summary>
    ''' Pads comma-decimal text to two decimals in three places: cells 4, 5, 7 and 8 of row riga,
    ''' the first four rows of DataGridView2 (columns 0, 2 and 3), and cells 0 and 1 of
    ''' DataGridView3's first row. Each cell is read as a String and written back as text, so
    ''' numeric values become text here. Row riga and those total rows must already exist.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim aggiuntodecimali As Object = ""
        Dim testo1 As String = Me.DataGridView1.Rows.Item(riga).Cells(4).Value
        ' UBound of 1 means exactly one comma, and its position decides the padding. "12,5" has
        ' its comma at index 2, which equals length 4 − 2, so it gets "0" and becomes "12,50".
        ' "12," gets "00", and "12,345" is left as it is.
        If UBound(Split(testo1, ",")) = 1 Then
            If testo1.LastIndexOf(",") = testo1.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo1.LastIndexOf(",") = testo1.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            ' Reached when the text has no comma or more than one; "12" becomes "12,00".
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(riga).Cells(4).Value = testo1 & aggiuntodecimali

        ' The same rule is repeated for cells 5, 7 and 8, and the suffix is reset first so no
        ' value carries over from the previous cell.
        Dim testo2 As String = Me.DataGridView1.Rows.Item(riga).Cells(5).Value
        aggiuntodecimali = ""
        If UBound(Split(testo2, ",")) = 1 Then
            If testo2.LastIndexOf(",") = testo2.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo2.LastIndexOf(",") = testo2.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(riga).Cells(5).Value = testo2 & aggiuntodecimali

        Dim testo4 As String = Me.DataGridView1.Rows.Item(riga).Cells(7).Value
        aggiuntodecimali = ""
        If UBound(Split(testo4, ",")) = 1 Then
            If testo4.LastIndexOf(",") = testo4.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo4.LastIndexOf(",") = testo4.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(riga).Cells(7).Value = testo4 & aggiuntodecimali

        Dim testo5 As String = Me.DataGridView1.Rows.Item(riga).Cells(8).Value
        aggiuntodecimali = ""
        If UBound(Split(testo5, ",")) = 1 Then
            If testo5.LastIndexOf(",") = testo5.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo5.LastIndexOf(",") = testo5.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(riga).Cells(8).Value = testo5 & aggiuntodecimali

        ' Column 1 of DataGridView2 is skipped in every row. Columns 0, 2 and 3 are padded, the
        ' same columns that aggiornatotaliMOD adds into.
        Dim testo3 As String = ""
        For x As Integer = 0 To 3
            For y As Integer = 0 To 3
                If y <> 1 Then
                    testo3 = Me.DataGridView2.Rows.Item(x).Cells(y).Value
                    aggiuntodecimali = ""
                    If UBound(Split(testo3, ",")) = 1 Then
                        If testo3.LastIndexOf(",") = testo3.Length - 2 Then
                            aggiuntodecimali = "0"
                        ElseIf testo3.LastIndexOf(",") = testo3.Length - 1 Then
                            aggiuntodecimali = "00"
                        Else
                            aggiuntodecimali = ""
                        End If
                    Else
                        aggiuntodecimali = ",00"
                    End If
                    Me.DataGridView2.Rows.Item(x).Cells(y).Value = testo3 & aggiuntodecimali
                End If
            Next y
        Next x

        testo3 = ""
        ' Only row 0 of DataGridView3 is touched, in its two cells, which match the two grand
        ' totals that aggiornatotaliMOD adds to.
        For x As Integer = 0 To 1
            testo3 = Me.DataGridView3.Rows.Item(0).Cells(x).Value
            aggiuntodecimali = ""
            If UBound(Split(testo3, ",")) = 1 Then
                If testo3.LastIndexOf(",") = testo3.Length - 2 Then
                    aggiuntodecimali = "0"
                ElseIf testo3.LastIndexOf(",") = testo3.Length - 1 Then
                    aggiuntodecimali = "00"
                Else
                    aggiuntodecimali = ""
                End If
            Else
                aggiuntodecimali = ",00"
            End If
            Me.DataGridView3.Rows.Item(0).Cells(x).Value = testo3 & aggiuntodecimali
        Next x
    End Sub


    ''' <summary>
    ''' Fills the form's customer fields from the customer record stored for the invoice picked by
    ''' number (ComboBox7) and year (ComboBox1). It takes two queries: the first finds the invoice
    ''' ID, the second reads the customer row by that ID. The shared objConnection is opened if
    ''' closed and closed again at the end.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Errore_Handler

        Dim objCommand As OleDb.OleDbCommand
        Dim objCommand1 As OleDb.OleDbCommand
        Dim objReader As OleDb.OleDbDataReader
        Dim objReader1 As OleDb.OleDbDataReader

        Dim objCommand2 As New OleDb.OleDbCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCommand2.Connection = objConnection
        Dim sSQL As String = ""
        Dim idfatt As Integer
        ' OleDb parameters are positional, so the two AddWithValue calls must stay in the order of
        ' the question marks: number first, year second. Only invoices whose Numerazione is an
        ' empty string match.
        sSQL = "SELECT ID FROM FattureR WHERE (Numero=? AND Anno=? AND Numerazione='')"
        objCommand1 = New OleDb.OleDbCommand(sSQL, objConnection)
        objCommand1.Parameters.AddWithValue("?", Me.ComboBox7.Text)
        objCommand1.Parameters.AddWithValue("?", Me.ComboBox1.Text)
        objReader1 = objCommand1.ExecuteReader
        ' Only the first matching row is read. If no row matches, Item(0) raises an error, which
        ' goes to the handler below.
        objReader1.Read()
        idfatt = objReader1.Item(0)
        objReader1.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' Columns are read back by position, so the SELECT order fixes the mapping. For example,
        ' index 6 (Città) goes to TextBox3, 3 (Via) to TextBox4, 9 (Stato) to TextBox18 and 10
        ' (Provincia) to TextBox22. Reordering the column list shifts every field.
        sSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & idfatt & ""
        objCommand = New OleDb.OleDbCommand(sSQL, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()

        Me.TextBox20.Text = objReader.Item(0).ToString
        Me.TextBox19.Text = objReader.Item(1).ToString
        Me.TextBox21.Text = objReader.Item(2).ToString
        Me.TextBox3.Text = objReader.Item(6).ToString
        Me.TextBox4.Text = objReader.Item(3).ToString
        Me.TextBox5.Text = objReader.Item(4).ToString
        Me.TextBox7.Text = objReader.Item(5).ToString
        Me.TextBox18.Text = objReader.Item(9).ToString
        Me.TextBox8.Text = objReader.Item(7).ToString
        Me.TextBox9.Text = objReader.Item(8).ToString
        Me.TextBox22.Text = objReader.Item(10).ToString
        ' An Intestazione of "R" checks RadioButton1. Any other value, including an empty or NULL
        ' one, checks RadioButton2.
        If objReader.Item(11).ToString = "R" Then
            Me.RadioButton1.Checked = True
        Else
            Me.RadioButton2.Checked = True
        End If
        objReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        Exit Sub

Errore_Handler:
        ' Every runtime error in this routine arrives here. The user gets a message box, and a
        ' line is appended to Error.log in the startup folder with day/month/year, hour:minute,
        ' error number and description.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim PathFileLog As String = Application.StartupPath & "\" & "Error.log"
        Dim st As String = Now.Day.ToString() + "/" + Now.Month.ToString() + "/" + Now.Year.ToString() + " Ora:" & Now.Hour() & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf

        System.IO.File.AppendAllText(PathFileLog, st)
        ' Resume Next goes back to the statement after the one that failed, so the remaining
        ' fields are still filled where possible.
        Resume Next
    End Sub


    ''' <summary>
    ''' riempidaticlienti runs first. Button6 is then enabled only when DataGridView1 has rows and
    ''' ComboBox4 is not empty; VB's And evaluates both sides.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        riempidaticlienti()
        If Me.DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Button3 follows ComboBox8 and is enabled exactly when its text is non-empty.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        If Me.ComboBox8.Text <> "" Then
            Me.Button3.Enabled = True
        Else
            Me.Button3.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The three name fields give three states. With TextBox20, TextBox19 and TextBox21 all filled,
    ''' the choice controls are shown. With TextBox20 filled but either of the others empty, they
    ''' are hidden and RadioButton1 is forced. With TextBox20 empty, they are hidden and
    ''' RadioButton2 is forced. controlloradiobutton then applies the same test to Label29.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged


        If Me.TextBox20.Text <> "" And Me.TextBox19.Text <> "" And Me.TextBox21.Text <> "" Then

            Me.PictureBox3.Visible = True
            Me.Label28.Visible = True
            Me.RadioButton1.Visible = True
            Me.RadioButton2.Visible = True

        ElseIf Me.TextBox20.Text <> "" And (Me.TextBox19.Text = "" Or Me.TextBox21.Text = "") Then

            Me.PictureBox3.Visible = False
            Me.Label28.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton1.Checked = True
        Else

            Me.PictureBox3.Visible = False
            Me.Label28.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton2.Checked = True

        End If
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Same logic as the TextBox20 handler, so editing either field re-evaluates visibility and the
    ''' default radio choice.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged


        If Me.TextBox20.Text <> "" And Me.TextBox19.Text <> "" And Me.TextBox21.Text <> "" Then

            Me.PictureBox3.Visible = True
            Me.Label28.Visible = True
            Me.RadioButton1.Visible = True
            Me.RadioButton2.Visible = True

        ElseIf Me.TextBox20.Text <> "" And (Me.TextBox19.Text = "" Or Me.TextBox21.Text = "") Then

            Me.PictureBox3.Visible = False
            Me.Label28.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton1.Checked = True
        Else

            Me.PictureBox3.Visible = False
            Me.Label28.Visible = False
            Me.RadioButton1.Visible = False
            Me.RadioButton2.Visible = False
            Me.RadioButton2.Checked = True

        End If
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Repeats the three-way test of the two change handlers but drives Label29 instead of Label28.
    ''' After each call, both labels end up in the same visible state.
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
    ''' Treats TextBox12 as a VAT-inclusive amount and ComboBox3 as a whole-number VAT rate, then
    ''' replaces the amount with its taxable base. For example, 122 at 22 gives 122 / 1.22 = 100,
    ''' and 100 at 22 gives 81.967213…, written back as 81.967.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim IMPORTO As Double
        Dim CODIVA As String
        Dim IVA As Integer
        Dim IMPONIBILE As Double
        IMPORTO = CDbl(Me.TextBox12.Text)

        CODIVA = Me.ComboBox3.Text
        IVA = CInt(Me.ComboBox3.Text)
        ' VB's / operator divides as floating point, so 22 / 100 is 0.22 rather than the 0 that
        ' integer division would give.
        IMPONIBILE = IMPORTO / (1 + IVA / 100)
        Dim valoreROUND As Double
        valoreROUND = Math.Round(IMPONIBILE, 2, MidpointRounding.AwayFromZero)
        ' The value shown is rounded to three decimals with halves away from zero, and the
        ' assignment converts it to text.
        Me.TextBox12.Text = Math.Round(IMPONIBILE, 3, MidpointRounding.AwayFromZero)

    End Sub
    ''' <summary>
    ''' Swallows every key for which IsNumeric is False, except backspace (character code 8). It
    ''' marks the event handled so the character never reaches the box, and errors from the check
    ''' are ignored.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        On Error Resume Next
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Caps the day typed in TextBox1 by the month in ComboBox9: 30 for months 4, 6, 9 and 11, 29
    ''' for month 2, and 31 otherwise. So 35 with month 4 becomes 30, and 31 with month 2 becomes
    ''' 29. The comparisons rely on implicit numeric conversion, so ComboBox9 must hold a month
    ''' number when this runs. Writing the capped value raises TextChanged again, but the new value
    ''' passes the test, so it stops there.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If (Me.ComboBox9.Text = 11 Or Me.ComboBox9.Text = 9 Or Me.ComboBox9.Text = 4 Or Me.ComboBox9.Text = 6) And (Me.TextBox1.Text <> "") Then
            If Me.TextBox1.Text > 30 Then
                Me.TextBox1.Text = 30
            End If
        ElseIf Me.TextBox1.Text <> "" Then
            If Me.ComboBox9.Text = 2 Then
                If (Int(Me.TextBox1.Text) > 29) Then
                    Me.TextBox1.Text = 29
                End If
            Else
                If Me.TextBox1.Text > 31 Then
                    Me.TextBox1.Text = 31
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Confirms an edit of the current row. The Button6 state is recomputed first, then the row is
    ''' updated, the totals are added and the decimals padded, in that order. The order matters
    ''' because aggiornatotaliMOD adds the row's values as numbers before sistemadecimaliMOD turns
    ''' them back into padded text.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Button6 is enabled in any of three cases: Button3 is enabled and ComboBox4 is filled,
        ' TextBox20 is filled, or both TextBox21 and TextBox19 are filled.
        If (Button3.Enabled = True And Me.ComboBox4.Text <> "") Or (Me.TextBox20.Text <> "" Or (Me.TextBox21.Text <> "" And Me.TextBox19.Text <> "")) Then
            Me.Button6.Enabled = True
        Else
            Me.Button6.Enabled = False
        End If
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Me.Button2.Visible = False
        ' From here on, runtime errors such as CDbl on an empty box are skipped instead of raised.
        On Error Resume Next
        Dim prezzounitarioImponibileMODIFICATO As Double = CDbl(Me.TextBox14.Text) * 1
        Dim prezzounitarioTotaleIvatoMODIFICATO As Double = CDbl(Me.TextBox12.Text) * 1 * CDbl(Me.TextBox10.Text)
        ' Button5 is enabled only when all six fields are filled and TextBox14 does not exceed
        ' TextBox12 × TextBox10. For example, 10 against 12.2 × 2 = 24.4 enables it.
        If Me.TextBox10.Text <> "" And Me.TextBox11.Text <> "" And Me.TextBox12.Text <> "" And Me.TextBox14.Text <> "" And Me.ComboBox2.Text <> "" And Me.ComboBox3.Text <> "" And prezzounitarioImponibileMODIFICATO <= prezzounitarioTotaleIvatoMODIFICATO Then
            Me.Button5.Enabled = True
        Else
            Me.Button5.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Adds the current DataGridView1 row to the running totals. The VAT rate in ComboBox3 is
    ''' compared as text with FIVA1 through FIVA4 to pick row 0–3 of DataGridView2, and row 0 is
    ''' used when none matches.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo Errore_Handler

        Dim iva As Integer
        Dim riga As Integer = 0
        Dim ivaSelezionata As String = Me.ComboBox3.Text
        If ivaSelezionata = CStr(FIVA1) Then
            riga = 0
            iva = FIVA1
        ElseIf ivaSelezionata = CStr(FIVA2) Then
            riga = 1
            iva = FIVA2
        ElseIf ivaSelezionata = CStr(FIVA3) Then
            riga = 2
            iva = FIVA3
        ElseIf ivaSelezionata = CStr(FIVA4) Then
            riga = 3
            iva = FIVA4
        End If
        ' Multiplying a cell by 1 forces it to a number, so + adds rather than joins the text
        ' values; parsing follows the current culture. Row cell 5 goes to column 0, cell 7 to
        ' column 2 and cell 8 to column 3 of the chosen row, and cells 7 and 8 also feed the two
        ' grand totals in DataGridView3. Under a comma-decimal culture, a total of 100,00 plus a
        ' row value of 22,00 becomes the number 122, which sistemadecimaliMOD later shows as
        ' 122,00.
        Me.DataGridView2.Rows.Item(riga).Cells(0).Value = Me.DataGridView2.Rows.Item(riga).Cells(0).Value + (Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(5).Value * 1)
        Me.DataGridView2.Rows.Item(riga).Cells(2).Value = Me.DataGridView2.Rows.Item(riga).Cells(2).Value + (Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        Me.DataGridView2.Rows.Item(riga).Cells(3).Value = Me.DataGridView2.Rows.Item(riga).Cells(3).Value + (Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(8).Value * 1)
        Me.DataGridView3.Rows.Item(0).Cells(0).Value = Me.DataGridView3.Rows.Item(0).Cells(0).Value + (Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        Me.DataGridView3.Rows.Item(0).Cells(1).Value = Me.DataGridView3.Rows.Item(0).Cells(1).Value + (Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

        Exit Sub

Errore_Handler:
        ' Same report-and-log handling as riempicampicliente. Resume Next means a failing addition
        ' leaves that total unchanged while the remaining additions still run.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
        Dim PathFileLog As String = Application.StartupPath & "\" & "Error.log"
        Dim st As String = Now.Day.ToString() + "/" + Now.Month.ToString() + "/" + Now.Year.ToString() + " Ora:" & Now.Hour() & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf

        System.IO.File.AppendAllText(PathFileLog, st)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same two-decimal padding as sistemadecimaliLOAD, but applied to the current row of
    ''' DataGridView1 instead of a given index, so a current row must exist. The DataGridView2 and
    ''' DataGridView3 totals are padded the same way.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim aggiuntodecimali As Object = ""
        Dim testo1 As String = Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(testo1, ",")) = 1 Then
            If testo1.LastIndexOf(",") = testo1.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo1.LastIndexOf(",") = testo1.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(4).Value = testo1 & aggiuntodecimali

        Dim testo2 As String = Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(5).Value
        aggiuntodecimali = ""
        If UBound(Split(testo2, ",")) = 1 Then
            If testo2.LastIndexOf(",") = testo2.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo2.LastIndexOf(",") = testo2.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(5).Value = testo2 & aggiuntodecimali

        Dim testo4 As String = Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(7).Value
        aggiuntodecimali = ""
        If UBound(Split(testo4, ",")) = 1 Then
            If testo4.LastIndexOf(",") = testo4.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo4.LastIndexOf(",") = testo4.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(7).Value = testo4 & aggiuntodecimali

        Dim testo5 As String = Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(8).Value
        aggiuntodecimali = ""
        If UBound(Split(testo5, ",")) = 1 Then
            If testo5.LastIndexOf(",") = testo5.Length - 2 Then
                aggiuntodecimali = "0"
            ElseIf testo5.LastIndexOf(",") = testo5.Length - 1 Then
                aggiuntodecimali = "00"
            Else
                aggiuntodecimali = ""
            End If
        Else
            aggiuntodecimali = ",00"
        End If
        Me.DataGridView1.Rows.Item(Me.DataGridView1.CurrentRow.Index).Cells(8).Value = testo5 & aggiuntodecimali

        Dim testo3 As String = ""
        For x As Integer = 0 To 3
            For y As Integer = 0 To 3
                If y <> 1 Then
                    testo3 = Me.DataGridView2.Rows.Item(x).Cells(y).Value
                    aggiuntodecimali = ""
                    If UBound(Split(testo3, ",")) = 1 Then
                        If testo3.LastIndexOf(",") = testo3.Length - 2 Then
                            aggiuntodecimali = "0"
                        ElseIf testo3.LastIndexOf(",") = testo3.Length - 1 Then
                            aggiuntodecimali = "00"
                        Else
                            aggiuntodecimali = ""
                        End If
                    Else
                        aggiuntodecimali = ",00"
                    End If
                    Me.DataGridView2.Rows.Item(x).Cells(y).Value = testo3 & aggiuntodecimali
                End If
            Next y
        Next x

        testo3 = ""
        For x As Integer = 0 To 1
            testo3 = Me.DataGridView3.Rows.Item(0).Cells(x).Value
            aggiuntodecimali = ""
            If UBound(Split(testo3, ",")) = 1 Then
                If testo3.LastIndexOf(",") = testo3.Length - 2 Then
                    aggiuntodecimali = "0"
                ElseIf testo3.LastIndexOf(",") = testo3.Length - 1 Then
                    aggiuntodecimali = "00"
                Else
                    aggiuntodecimali = ""
                End If
            Else
                aggiuntodecimali = ",00"
            End If
            Me.DataGridView3.Rows.Item(0).Cells(x).Value = testo3 & aggiuntodecimali
        Next x
    End Sub

End Class
