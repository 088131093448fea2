' Pads money cells to two decimals with a comma, reloads customer data from a MySQL database,
' keeps running totals per rate, and switches buttons and radio buttons on or off as fields are
' filled. After a row edit, Button2_Click calls modificariga, then aggiornatotaliMOD, which adds
' the current DataGridView1 row into the rate row of DataGridView2 and the single row of
' DataGridView3, then sistemadecimaliMOD, which re-pads the row and every total.
' sistemadecimaliLOAD does the same padding for a row given by index. riempicampicliente first
' reads a FattureR ID and uses it to fetch the ClienteFatturaR record, over the form-level
' objConnection. The TextBox20 and TextBox19 handlers and controlloradiobutton decide whether the
' radio buttons are visible and which one is checked.
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown together with PictureBox3 and both radio buttons only when TextBox20, TextBox19 and
    ''' TextBox21 all hold text; the text-changed handlers below hide it otherwise.
    ''' </summary>
    Friend WithEvents Label28 As System.Windows.Forms.Label

    ''' <summary>
    ''' Pads DataGridView1 row riga (columns 4, 5, 7, 8) and then every total cell to two decimals
    ''' after a comma. With exactly one comma, a single trailing digit gets "0" ("12,5" becomes
    ''' "12,50") and a bare comma gets "00" ("12," becomes "12,00"). With no comma ",00" is appended
    ''' ("12" becomes "12,00"). Values with two or more decimals stay unchanged, and a value holding
    ''' two commas also gets ",00". A riga out of range raises an exception.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim punti As Object = ""
        Dim dec1 As String = DataGridView1.Rows(riga).Cells(4).Value
        ' UBound of the split equals the number of commas; an empty or unset cell splits into one
        ' empty element, so it becomes ",00".
        If UBound(Split(dec1, ",")) = 1 Then
            ' The comma sits one place before the end only when exactly one decimal digit follows
            ' it.
            If dec1.LastIndexOf(",") = dec1.Length - 2 Then
                punti = "0"
            ElseIf dec1.LastIndexOf(",") = dec1.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = dec1 & punti


        Dim dec2 As String = DataGridView1.Rows(riga).Cells(5).Value
        punti = ""
        If UBound(Split(dec2, ",")) = 1 Then
            If dec2.LastIndexOf(",") = dec2.Length - 2 Then
                punti = "0"
            ElseIf dec2.LastIndexOf(",") = dec2.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = dec2 & punti

        Dim dec3 As String = DataGridView1.Rows(riga).Cells(7).Value
        punti = ""
        If UBound(Split(dec3, ",")) = 1 Then
            If dec3.LastIndexOf(",") = dec3.Length - 2 Then
                punti = "0"
            ElseIf dec3.LastIndexOf(",") = dec3.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = dec3 & punti

        Dim dec4 As String = DataGridView1.Rows(riga).Cells(8).Value
        punti = ""
        If UBound(Split(dec4, ",")) = 1 Then
            If dec4.LastIndexOf(",") = dec4.Length - 2 Then
                punti = "0"
            ElseIf dec4.LastIndexOf(",") = dec4.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = dec4 & punti

        'AGGIUNTA CORREZZIONE DECIMALI TOTALI
        Dim decimale As String = ""
        ' The four rate rows are padded in columns 0, 2 and 3 only; column 1 is skipped, matching
        ' the columns aggiornatotaliMOD adds into.
        For i As Integer = 0 To 3
            For h As Integer = 0 To 3
                If h <> 1 Then
                    decimale = DataGridView2.Rows(i).Cells(h).Value
                    punti = ""
                    If UBound(Split(decimale, ",")) = 1 Then
                        If decimale.LastIndexOf(",") = decimale.Length - 2 Then
                            punti = "0"
                        ElseIf decimale.LastIndexOf(",") = decimale.Length - 1 Then
                            punti = "00"
                        Else
                            punti = ""
                        End If
                    Else
                        punti = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(h).Value = decimale & punti
                End If
            Next
        Next

        decimale = ""
        ' Only the two cells of the single grand-total row are padded.
        For h As Integer = 0 To 1
            decimale = DataGridView3.Rows(0).Cells(h).Value
            punti = ""
            If UBound(Split(decimale, ",")) = 1 Then
                If decimale.LastIndexOf(",") = decimale.Length - 2 Then
                    punti = "0"
                ElseIf decimale.LastIndexOf(",") = decimale.Length - 1 Then
                    punti = "00"
                Else
                    punti = ""
                End If
            Else
                punti = ",00"
            End If
            DataGridView3.Rows(0).Cells(h).Value = decimale & punti

        Next
        'FINE
    End Sub

    ''' <summary>
    ''' Fills the customer fields in two queries: first the ID of the FattureR row matching the
    ''' number in ComboBox7, the year in ComboBox1 and an empty Numerazione, then the
    ''' ClienteFatturaR row whose Fattura equals that ID. If no row matches, reading ReaderDd(0)
    ''' raises an error that jumps to Handle.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Handle:

        Dim comanded As New MySqlCommand
        Dim readerC As MySqlDataReader
        ' The shared connection is opened only when closed, so one already open is reused.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        comanded.Connection = objConnection
        Dim strsqld As String = "SELECT ID FROM FattureR WHERE (Numero=@Numero AND Anno=@Anno AND Numerazione='')"
        Dim commandoDd As New MySqlCommand(strsqld, objConnection)
        commandoDd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        commandoDd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim ReaderDd As MySqlDataReader
        ReaderDd = commandoDd.ExecuteReader
        ' Only the first matching row is read; further rows with the same number and year are
        ' ignored.
        ReaderDd.Read()
        Dim fatturaIDd As Integer
        fatturaIDd = ReaderDd(0)
        ReaderDd.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The ReaderD indexes below follow the order of this column list, so adding or reordering
        ' columns means changing every index.
        Dim strsql As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFatturaR WHERE Fattura=" & fatturaIDd & ""
        Dim commandoD As New MySqlCommand(strsql, objConnection)
        Dim ReaderD As MySqlDataReader

        ReaderD = commandoD.ExecuteReader
        ReaderD.Read()
        ' Setting TextBox20 and TextBox19 fires their TextChanged handlers, which show, hide and
        ' check the radio buttons; TextBox21 is set after TextBox19, so those handlers still see
        ' its previous value.
        TextBox20.Text = ReaderD(0).ToString
        TextBox19.Text = ReaderD(1).ToString
        TextBox21.Text = ReaderD(2).ToString
        TextBox3.Text = ReaderD(6).ToString
        TextBox4.Text = ReaderD(3).ToString
        TextBox5.Text = ReaderD(4).ToString
        TextBox7.Text = ReaderD(5).ToString
        TextBox18.Text = ReaderD(9).ToString
        TextBox8.Text = ReaderD(7).ToString
        TextBox9.Text = ReaderD(8).ToString
        TextBox22.Text = ReaderD(10).ToString
        ' Placed after the text boxes are filled so the stored Intestazione overrides whatever
        ' radio button the handlers checked; any value other than "R", empty included, selects
        ' RadioButton2.
        If ReaderD(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        ReaderD.Close()
        ' On success the connection is closed and the flow falls through into Handle, where
        ' Err.Number is 0 and nothing more happens.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

' Reached both on error and at the normal end; only a non-zero Err.Number closes the connection,
' shows the message and logs.
Handle:
        If (Err.Number <> 0) Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & (Me.Name.ToString) & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim path As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            ' Each error appends one line to Error.log in the startup folder, with day/month/year,
            ' hour:minute, error number, description and form name; the file is created if
            ' missing.
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & (Me.Name.ToString) & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else

        End If
    End Sub

    ''' <summary>
    ''' After riempidaticlienti, Button6 is enabled only when DataGridView1 has at least one row and
    ''' ComboBox4 has text.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        riempidaticlienti()
        If DataGridView1.RowCount > 0 And ComboBox4.Text <> "" Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Button2_Click reads Button3.Enabled when deciding Button6, so this state feeds that check.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Three cases. With TextBox20, TextBox19 and TextBox21 all filled, the radio buttons are shown
    ''' and keep their checked state. With TextBox20 filled but TextBox19 or TextBox21 empty, they
    ''' are hidden and RadioButton1 is checked. With TextBox20 empty, they are hidden and
    ''' RadioButton2 is checked. For example, text in TextBox20 alone leaves RadioButton1 checked
    ''' and hidden.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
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
        ' Repeats the same test so Label29 takes the same visibility as Label28.
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Same three-way rule as TextBox20_TextChanged, run when TextBox19 changes.
    ''' </summary>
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
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Applies the three-way rule of the two name handlers to Label29, PictureBox3 and both radio
    ''' buttons; each handler calls it after its own block.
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

    ''' <summary>
    ''' Replaces the amount in TextBox12 with the amount before the rate in ComboBox3 is applied: it
    ''' divides by 1 + rate/100 and rounds to three decimals, halves away from zero. For example,
    ''' 122 at rate 22 gives 122 / 1,22 = 100. Non-numeric text in either control raises an
    ''' exception, as this handler has no error handling.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim impostin As Double = TextBox12.Text
        Dim imposta As String = ComboBox3.Text
        Dim valimposta As Integer = ComboBox3.Text
        Dim conta As Double = 1 + (valimposta / 100)
        Dim imponibile1 As Double = impostin / conta
        Dim impRound1 = Math.Round(imponibile1, 2, MidpointRounding.AwayFromZero)
        TextBox12.Text = Math.Round(imponibile1, 3, MidpointRounding.AwayFromZero)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        On Error Resume Next    ' se il codice immesso non è numerico
        ' Cancels every key that is not a digit, except Backspace (code 8).
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Caps the day in TextBox1 at the length of the month in ComboBox9: 30 for months 4, 6, 9 and
    ''' 11, 29 for month 2 whatever the year, and 31 otherwise. For example, month 4 with "31" typed
    ''' becomes "30". Setting TextBox1.Text here raises TextChanged again, which then finds the
    ''' value within the cap and stops.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If (ComboBox9.Text = 11 Or ComboBox9.Text = 9 Or ComboBox9.Text = 4 Or ComboBox9.Text = 6) And TextBox1.Text <> "" Then
            If TextBox1.Text > 30 Then
                TextBox1.Text = 30
            End If
        ElseIf TextBox1.Text <> "" Then
            If ComboBox9.Text = 2 Then
                If Int(TextBox1.Text) > 29 Then
                    TextBox1.Text = 29
                End If
            Else
                If TextBox1.Text > 31 Then
                    TextBox1.Text = 31
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Button6 is enabled when Button3 is enabled and ComboBox4 has text, or when TextBox19 has
    ''' text together with TextBox20 or TextBox21.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If (Button3.Enabled = True And ComboBox4.Text <> "") Or ((TextBox20.Text <> "" Or TextBox21.Text <> "") And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If


        ' The order matters. The totals are added from the current DataGridView1 row after
        ' modificariga, and sistemadecimaliMOD then turns both the row and the numeric sums back
        ' into two-decimal text.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button2.Visible = False
        ' Placed after the three calls, so it silences conversion errors only in the lines below;
        ' a variable whose conversion fails keeps 0.
        On Error Resume Next
        Dim imponibile As Double = (TextBox14.Text * 1)
        Dim lordoc As Double = TextBox12.Text * 1 * TextBox10.Text
        ' Button5 is enabled only when all six fields are filled and TextBox14 does not exceed
        ' TextBox12 times TextBox10; for example, 50 against 10 × 6 = 60 enables it.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" And imponibile <= lordoc Then
            Button5.Enabled = True
        Else
            Button5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the current DataGridView1 row into the running totals. The DataGridView2 row is picked
    ''' by matching ComboBox3 against FIVA1 to FIVA4 in turn (rows 0 to 3); with no match it stays
    ''' 0. Columns 5, 7 and 8 of the row go into columns 0, 2 and 3, and columns 7 and 8 also go
    ''' into DataGridView3. If an error occurs part way, sums already made stay in place and the
    ''' error is shown and logged.
    ''' </summary>
    Private Sub aggiornatotaliMOD()
        On Error GoTo Handle:
        Dim valimposta As Integer
        Dim rigaRif As Integer = 0
        Dim imposta As String = ComboBox3.Text
        If imposta = FIVA1 Then
            rigaRif = 0
            valimposta = FIVA1
        ElseIf imposta = FIVA2 Then
            rigaRif = 1
            valimposta = FIVA2
        ElseIf imposta = FIVA3 Then
            rigaRif = 2
            valimposta = FIVA3
        ElseIf imposta = FIVA4 Then
            rigaRif = 3
            valimposta = FIVA4
        End If

        ' Multiplying by 1 turns cell text such as "12,50" into a number read with the current
        ' culture, so + adds rather than joining two strings; the sum is stored back as a number.
        DataGridView2.Rows(rigaRif).Cells(0).Value = DataGridView2.Rows(rigaRif).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value * 1)

        DataGridView2.Rows(rigaRif).Cells(2).Value = DataGridView2.Rows(rigaRif).Cells(2).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView2.Rows(rigaRif).Cells(3).Value = DataGridView2.Rows(rigaRif).Cells(3).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)

        DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value * 1)
        DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value * 1)
Handle:
        If (Err.Number <> 0) Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & (Me.Name.ToString) & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.", MsgBoxStyle.OkOnly)
            Dim path As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & (Me.Name.ToString) & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same padding as sistemadecimaliLOAD, but for DataGridView1's current row; without a current
    ''' row an exception is raised.
    ''' </summary>
    Private Sub sistemadecimaliMOD()
        Dim punti As Object = ""
        ' Reading into a String formats a numeric cell with the current culture, so 12.5 becomes
        ' "12,5" where the decimal separator is a comma, then is padded to "12,50".
        Dim dec1 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value
        If UBound(Split(dec1, ",")) = 1 Then
            If dec1.LastIndexOf(",") = dec1.Length - 2 Then
                punti = "0"
            ElseIf dec1.LastIndexOf(",") = dec1.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(4).Value = dec1 & punti


        Dim dec2 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value
        punti = ""
        If UBound(Split(dec2, ",")) = 1 Then
            If dec2.LastIndexOf(",") = dec2.Length - 2 Then
                punti = "0"
            ElseIf dec2.LastIndexOf(",") = dec2.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(5).Value = dec2 & punti

        Dim dec3 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value
        punti = ""
        If UBound(Split(dec3, ",")) = 1 Then
            If dec3.LastIndexOf(",") = dec3.Length - 2 Then
                punti = "0"
            ElseIf dec3.LastIndexOf(",") = dec3.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(7).Value = dec3 & punti

        Dim dec4 As String = DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value
        punti = ""
        If UBound(Split(dec4, ",")) = 1 Then
            If dec4.LastIndexOf(",") = dec4.Length - 2 Then
                punti = "0"
            ElseIf dec4.LastIndexOf(",") = dec4.Length - 1 Then
                punti = "00"
            Else
                punti = ""
            End If
        Else
            punti = ",00"
        End If
        DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(8).Value = dec4 & punti

        'AGGIUNTA CORREZZIONE DECIMALI TOTALI
        Dim decimale As String = ""
        ' Column 1 of DataGridView2 is left alone, since aggiornatotaliMOD never adds into it.
        For i As Integer = 0 To 3
            For h As Integer = 0 To 3
                If h <> 1 Then
                    decimale = DataGridView2.Rows(i).Cells(h).Value
                    punti = ""
                    If UBound(Split(decimale, ",")) = 1 Then
                        If decimale.LastIndexOf(",") = decimale.Length - 2 Then
                            punti = "0"
                        ElseIf decimale.LastIndexOf(",") = decimale.Length - 1 Then
                            punti = "00"
                        Else
                            punti = ""
                        End If
                    Else
                        punti = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(h).Value = decimale & punti
                End If
            Next
        Next

        decimale = ""
        ' The grand-total sums written by aggiornatotaliMOD come back here as numbers and are
        ' padded like the rest.
        For h As Integer = 0 To 1
            decimale = DataGridView3.Rows(0).Cells(h).Value
            punti = ""
            If UBound(Split(decimale, ",")) = 1 Then
                If decimale.LastIndexOf(",") = decimale.Length - 2 Then
                    punti = "0"
                ElseIf decimale.LastIndexOf(",") = decimale.Length - 1 Then
                    punti = "00"
                Else
                    punti = ""
                End If
            Else
                punti = ",00"
            End If
            DataGridView3.Rows(0).Cells(h).Value = decimale & punti

        Next
        'FINE
    End Sub
End Class
