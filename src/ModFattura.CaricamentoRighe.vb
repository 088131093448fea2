' Reloads a saved invoice into the form and keeps several buttons and fields in step with what the
' user types. riempirighefattura and riempicampicliente both find the invoice ID from the number
' in ComboBox7, the year in ComboBox1 and the series in ComboBox10, then read its lines or its
' customer record through the shared objConnection. Each opens that connection if it is closed and
' closes it at the end. Line values go into DataGridView1 and are summed per rate into the four
' rows of DataGridView2 and into the single row of DataGridView3. sistemadecimaliLOAD runs after
' every row to pad the amounts to two decimals.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Math
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the three grids from ContenutoFattura for the invoice chosen in the combo boxes. The
    ''' grids are expected to be empty on entry, because rows are added here and then written from
    ''' index 0.
    ''' </summary>
    Private Sub riempirighefattura()
        ' Any failure jumps to Err_. On success the code also falls through to Err_, where
        ' Err.Number is 0, so nothing is reported.
        On Error GoTo Err_
        'gestione bottone riempi rep
        Dim cmdplus As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdplus.Connection = objConnection
        Dim selectstring As String
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        ' If no invoice matches, Read returns False and reading dtr2(0) raises an error, so
        ' control goes straight to the handler and no row is loaded.
        selectstring = "SELECT ID FROM Fatture WHERE (Numero=?" + _
                " AND Anno=?" + _
                " AND Numerazione=?)"
        Dim cmd2 As OleDbCommand
        cmd2 = New OleDbCommand(selectstring, objConnection)
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd2.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        cmd2.Parameters.AddWithValue("?", ComboBox10.Text)
        Dim dtr2 As OleDbDataReader
        dtr2 = cmd2.ExecuteReader
        Dim numerofattura As Integer
        dtr2.Read()
        numerofattura = dtr2(0)
        dtr2.Close()

        'gestione intero DatagridView1 - parte dal contenuto fattura
        selectstring = "SELECT count(*) FROM ContenutoFattura WHERE Fattura=" + numerofattura.ToString + ""
        cmd = New OleDbCommand(selectstring, objConnection)
        dtr = cmd.ExecuteReader
        dtr.Read()
        Dim numerorighe As Integer
        numerorighe = dtr(0)
        dtr.Close()

        If numerorighe > 0 Then
            ' DataGridView2 gets one row for each of the four rates matched below, and
            ' DataGridView3 gets one row for the overall totals.
            DataGridView1.Rows.Add(numerorighe)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            Dim aliquotapercent As Integer
            Dim aliquotapercent2 As Double
            Dim scontoriga As Double
            Dim c As Double = 0
            selectstring = "SELECT * FROM ContenutoFattura WHERE Fattura=" + numerofattura.ToString + ""
            Dim cmd1 As OleDbCommand
            cmd1 = New OleDbCommand(selectstring, objConnection)
            Dim dtr1 As OleDbDataReader
            dtr1 = cmd1.ExecuteReader

            For i As Integer = 0 To numerorighe - 1
                dtr1.Read()
                ' Column map from the table to the grid: field 3 to column 0, field 4 (quantity)
                ' to column 1, field 8 to column 2, field 2 to column 3. The raw field 9 price is
                ' kept in column 9.
                DataGridView1.Rows(i).Cells(0).Value = dtr1(3).ToString
                DataGridView1.Rows(i).Cells(1).Value = dtr1(4).ToString
                DataGridView1.Rows(i).Cells(2).Value = dtr1(8).ToString
                DataGridView1.Rows(i).Cells(3).Value = dtr1(2).ToString
                DataGridView1.Rows(i).Cells(9).Value = dtr1(9).ToString 'valoreprezzoivato
                Dim d As Double = 0
                d = dtr1(9).ToString
                Dim e As Double
                e = dtr1(9).ToString
                ' Column 4 is the unit price rounded to cents. Column 5 is quantity times price
                ' rounded, for example 3 × 10.255 = 30.765, which becomes 30.77.
                DataGridView1.Rows(i).Cells(4).Value = Math.Round(d, 2, MidpointRounding.AwayFromZero)
                d = dtr1(4) * dtr1(9)
                DataGridView1.Rows(i).Cells(5).Value = Math.Round(d, 2, MidpointRounding.AwayFromZero)
                ' Field 6 is stored as a fraction, so 0.22 shows as 22. The same fraction, times
                ' 100, becomes the rate used in both branches below.
                DataGridView1.Rows(i).Cells(6).Value = dtr1(6) * 100 'sconto %
                c = dtr1(6) ' sconto%
                DataGridView1.Rows(i).Cells(7).Value = dtr1(7)
                d = (dtr1(4) * dtr1(5) - dtr1(7)) + (dtr1(4) * dtr1(5) - dtr1(7)) * dtr1(6)

                ' Any non-zero fixed discount, including one below 1 such as 0.50, takes this branch.
                If DataGridView1.Rows(i).Cells(7).Value <> 0 Then
                    Dim prezzo As Double
                    prezzo = e
                    Dim impsconto As Double 'fissodasconto
                    Dim qta As Double
                    impsconto = DataGridView1.Rows(i).Cells(7).Value
                    qta = DataGridView1.Rows(i).Cells(1).Value
                    ' Tax is taken on the unit price after sharing the fixed discount over the
                    ' quantity, and the discount is then subtracted once. With price 10, quantity
                    ' 2, discount 1 and rate 22: (10 + 9.5 × 0.22) × 2 − 1 = 23.18.
                    aliquotapercent = (c * 100)
                    Dim prezzoconsconto As Double
                    Dim ivadasconto As Double
                    prezzoconsconto = Math.Round((prezzo * qta - impsconto), 2, MidpointRounding.AwayFromZero)
                    ivadasconto = Math.Round((prezzoconsconto * aliquotapercent / 100), 2, MidpointRounding.AwayFromZero)
                    Dim valoreconiva As Double
                    valoreconiva = Math.Round((prezzo + (prezzo - (impsconto / qta)) * aliquotapercent / 100) * qta - impsconto, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(i).Cells(8).Value = valoreconiva
                Else
                    ' Without a fixed discount, the gross unit price is rounded and then
                    ' multiplied by the quantity. With price 10, rate 22 and quantity 3: round(10
                    ' + 2.2) = 12.2, and 12.2 × 3 = 36.6.
                    aliquotapercent = c * 100
                    DataGridView1.Rows(i).Cells(8).Value = Math.Round(((e + e * (aliquotapercent / 100)) - DataGridView1.Rows(i).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(i).Cells(1).Value
                End If
                ' The text of column 6 picks which totals row gets this line. A rate that matches
                ' none of FIVA1 to FIVA4 leaves riga at 0, so its amounts go to the first row.
                Dim riga As Integer = 0
                Select Case DataGridView1.Rows(i).Cells(6).Value.ToString
                    Case FIVA1
                        riga = 0
                        aliquotapercent = FIVA1
                    Case FIVA2
                        riga = 1
                        aliquotapercent = FIVA2
                    Case FIVA3
                        riga = 2
                        aliquotapercent = FIVA3
                    Case FIVA4
                        riga = 3
                        aliquotapercent = FIVA4
                End Select
                ' The sum cells start as Nothing, which the late-bound addition treats as zero.
                ' Later values may already be padded text from sistemadecimaliLOAD, and the
                ' addition turns that text back into a number.
                DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(i).Cells(5).Value) * 1
                DataGridView2.Rows(riga).Cells(2).Value = (DataGridView2.Rows(riga).Cells(2).Value + (DataGridView1.Rows(i).Cells(7).Value) * 1)
                DataGridView2.Rows(riga).Cells(3).Value = (DataGridView2.Rows(riga).Cells(3).Value + DataGridView1.Rows(i).Cells(8).Value) * 1

                ' DataGridView3 keeps the running totals of fixed discounts and of gross values
                ' across all lines.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(i).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(i).Cells(8).Value * 1)
sistemi1:
                ' Runs after every row, so the totals grids are reformatted again each time a line
                ' is added.
                sistemadecimaliLOAD(i)
            Next
            dtr1.Close()
        End If
        ' The connection is closed on the normal path. The handler below closes it on the error
        ' path.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_:
        ' Shows a message and appends one line to Error.log in the application folder. The time is
        ' built by hand, so a minute below ten is written with a single digit.
        If Err.Number <> 0 Then
            If Not dtr2 Is Nothing AndAlso Not dtr2.IsClosed Then dtr2.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & _
                    vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Log As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(Log, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Pads the price, total, fixed discount and gross value of one row, then every amount cell of
    ''' DataGridView2 and DataGridView3, to two decimals with a comma. It relies on the numbers
    ''' being turned into text with a comma as the decimal separator.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim separa = ""
        Dim prezzo As String = DataGridView1.Rows(riga).Cells(4).Value
        ' With one comma, a single decimal gets "0" ("12,5" becomes "12,50"), a trailing comma
        ' gets "00" ("12," becomes "12,00"), and two or more decimals stay as they are. No comma,
        ' or more than one, appends ",00".
        If UBound(Strings.Split(prezzo, ",")) = 1 Then 'devi sostituirlo e aggiungerese manca
            If prezzo.LastIndexOf(",") = prezzo.Length - 2 Then 'cinque è più uno 0-1-2-3-4-5 in caso di più decimali si ferma
                separa = "0"
            ElseIf prezzo.LastIndexOf(",") = prezzo.Length - 1 Then
                separa = "00"
            Else
                separa = ""
            End If
        Else
            separa = ",00"
        End If
        'gestione e verifica prezzo
        DataGridView1.Rows(riga).Cells(4).Value = prezzo + separa
        'gestione e verifica totale
        Dim totale As String = DataGridView1.Rows(riga).Cells(5).Value
        separa = ""
        If UBound(Strings.Split(totale, ",")) = 1 Then 'devi sostituirlo e aggiungerese manca
            If totale.LastIndexOf(",") = totale.Length - 2 Then 'cinque è più uno 0-1-2-3-4-5 in caso di più decimali si ferma
                separa = "0"
            ElseIf totale.LastIndexOf(",") = totale.Length - 1 Then
                separa = "00"
            Else
                separa = ""
            End If
        Else
            separa = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = totale + separa
        'gestione e verifica sconto imp
        Dim sconto As String = DataGridView1.Rows(riga).Cells(7).Value
        separa = ""
        If UBound(Strings.Split(sconto, ",")) = 1 Then 'devi sostituirlo e aggiungerese manca
            If sconto.LastIndexOf(",") = sconto.Length - 2 Then 'cinque è più uno 0-1-2-3-4-5 in caso di più decimali si ferma
                separa = "0"
            ElseIf sconto.LastIndexOf(",") = sconto.Length - 1 Then
                separa = "00"
            Else
                separa = ""
            End If
        Else
            separa = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = sconto + separa

        Dim scontoivato As String = DataGridView1.Rows(riga).Cells(8).Value
        separa = ""
        If UBound(Strings.Split(scontoivato, ",")) = 1 Then 'devi sostituirlo e aggiungerese manca
            If scontoivato.LastIndexOf(",") = scontoivato.Length - 2 Then 'cinque è più uno 0-1-2-3-4-5 in caso di più decimali si ferma
                separa = "0"
            ElseIf scontoivato.LastIndexOf(",") = scontoivato.Length - 1 Then
                separa = "00"
            Else
                separa = ""
            End If
        Else
            separa = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = scontoivato + separa
        Dim stringa As String = ""
        '2ddatagridtotali
        For i As Integer = 0 To 3
            For y As Integer = 0 To 3
                If y <> 1 Then
                    stringa = DataGridView2.Rows(i).Cells(y).Value
                    separa = ""
                    If UBound(Strings.Split(stringa, ",")) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            separa = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            separa = "00"
                        Else
                            separa = ""
                        End If
                    Else
                        separa = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(y).Value = stringa + separa
                End If
            Next y
        Next i
        '3ddatagridTOT
        stringa = ""
        ' Only the two total cells of the single row are padded.
        For x As Integer = 0 To 1
            stringa = DataGridView3.Rows(0).Cells(x).Value
            separa = ""
            If UBound(Strings.Split(stringa, ",")) = 1 Then
                If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                    separa = "0"
                ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    separa = "00"
                Else
                    separa = ""
                End If
            Else
                separa = ",00"
            End If
            DataGridView3.Rows(0).Cells(x).Value = stringa + separa
        Next x
    End Sub

    ''' <summary>
    ''' Loads the customer record saved with the invoice into the text boxes and the R/other radio
    ''' buttons. It uses the same invoice lookup and error handling as riempirighefattura.
    ''' </summary>
    Private Sub riempicampicliente()
        'gestione bottone riempi rep
        On Error GoTo Err_
        Dim cmdplus As New OleDb.OleDbCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmdplus.Connection = objConnection
        Dim selectstring As String
        selectstring = "SELECT ID FROM Fatture WHERE (Numero=?" + _
                " AND Anno=?" + _
                " AND Numerazione=?)"
        Dim cmd1 As OleDbCommand
        cmd1 = New OleDbCommand(selectstring, objConnection)
        cmd1.Parameters.AddWithValue("?", CInt(ComboBox7.Text))
        cmd1.Parameters.AddWithValue("?", CInt(ComboBox1.Text))
        cmd1.Parameters.AddWithValue("?", ComboBox10.Text)
        Dim dtr1 As OleDbDataReader
        dtr1 = cmd1.ExecuteReader
        Dim numerofattura As Integer
        dtr1.Read()
        numerofattura = dtr1(0)
        dtr1.Close()
        ' The connection is still open after the lookup, so this check only matters if it was
        ' closed in between.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        selectstring = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" + numerofattura.ToString + ""
        cmd = New OleDbCommand(selectstring, objConnection)
        dtr = cmd.ExecuteReader
        dtr.Read()
        ' Field order differs from the boxes: RagSociale goes to TextBox20, Cognome to TextBox19,
        ' Nome to TextBox21, Città to TextBox3, Stato to TextBox18 and Provincia to TextBox22.
        TextBox20.Text = dtr(0).ToString
        TextBox19.Text = dtr(1).ToString
        TextBox21.Text = dtr(2).ToString
        TextBox3.Text = dtr(6).ToString
        TextBox4.Text = dtr(3).ToString
        TextBox5.Text = dtr(4).ToString
        TextBox7.Text = dtr(5).ToString
        TextBox18.Text = dtr(9).ToString
        TextBox8.Text = dtr(7).ToString
        TextBox9.Text = dtr(8).ToString
        TextBox22.Text = dtr(10).ToString
        ' This comes after the text boxes are filled. Their TextChanged handlers also set the
        ' radio buttons, so the stored Intestazione value is the one that is finally kept.
        If dtr(11).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        dtr.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_:
        If Err.Number <> 0 Then
            If Not dtr1 Is Nothing AndAlso Not dtr1.IsClosed Then dtr1.Close()
            If Not dtr Is Nothing AndAlso Not dtr.IsClosed Then dtr.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString() & " in Form " & Me.Name.ToString & _
                    vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim Log As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(Log, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & CStr(Err.Erl) & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Button3 stays enabled only while ComboBox8 holds text.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If
    End Sub



    ''' <summary>
    ''' After loading the customer data, Button6 needs both at least one grid row and a value in
    ''' ComboBox4. Both conditions are always evaluated, because And does not short-circuit.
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
    ''' The three cases are: all of TextBox20, TextBox19 and TextBox21 filled shows the choice;
    ''' TextBox20 filled but a name missing hides it and checks RadioButton1; TextBox20 empty hides
    ''' it and checks RadioButton2.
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
        ' Repeats the same test so that Label29 follows the same visibility as Label28.
        controlloradiobutton()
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
        controlloradiobutton()
    End Sub

    ''' <summary>
    ''' Same three-way rule as the two TextChanged handlers, applied to Label29.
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
    ''' Turns the tax-inclusive price in TextBox12 into a net price, using the rate in ComboBox3.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim imponibile As Double
        imponibile = CDbl(TextBox12.Text) 'prezzoivato
        Dim percentuale As String
        Dim numpercentuale As Integer
        percentuale = ComboBox3.Text
        ' The rate is stored in an Integer, so a rate with decimals is rounded before use.
        numpercentuale = ComboBox3.Text
        Dim calcolodaprezzoivato As Double
        ' Divides by one plus the rate, for example 122 / (1 + 22/100) = 100.
        calcolodaprezzoivato = imponibile / (1 + numpercentuale / 100)
        Dim g As Double
        g = Math.Round(calcolodaprezzoivato, 2, MidpointRounding.AwayFromZero)
        ' The price written back is rounded to three decimals, not two.
        TextBox12.Text = Math.Round(calcolodaprezzoivato, 3, MidpointRounding.AwayFromZero)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        On Error Resume Next
        ' Lets through only digit keys and backspace (character code 8). Every other key is
        ' swallowed.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Caps the day typed in TextBox1 by the month number in ComboBox9. Writing the capped value
    ''' raises this event again, but the new value is within the limit, so it stops there.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' April, June, September and November allow 30 days. For example, typing 31 with month 4
        ' becomes 30.
        If (ComboBox9.Text = 11 Or ComboBox9.Text = 9 Or ComboBox9.Text = 4 Or ComboBox9.Text = 6) And TextBox1.Text <> "" Then
            If TextBox1.Text > 30 Then
                TextBox1.Text = "30"
            End If

        ElseIf TextBox1.Text <> "" Then
            ' February is capped at 29 whatever the year. Every other month is capped at 31.
            If ComboBox9.Text = 2 Then
                If Int(TextBox1.Text) > 29 Then
                    TextBox1.Text = "29"
                End If
            ElseIf TextBox1.Text > 31 Then
                TextBox1.Text = "31"
            End If

        End If

        If TextBox1.Text <> "" And IsNumeric(TextBox1.Text) Then
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' And binds tighter than Or here. Button6 is enabled if Button3 is enabled and ComboBox4
        ' has text, or if TextBox20 has text, or if both TextBox21 and TextBox19 have text.
        If Button3.Enabled = True And ComboBox4.Text <> "" Or (TextBox20.Text <> "" Or TextBox21.Text <> "" And TextBox19.Text <> "") Then
            Button6.Enabled = True
        Else
            Button6.Enabled = False
        End If
        ' The row update, the totals and the decimal formatting run in this order.
        modificariga()
        aggiornatotaliMOD()
        sistemadecimaliMOD()
        Button2.Visible = False
        ' From here on, a failed conversion leaves its variable at 0 and execution continues.
        On Error Resume Next
        Dim prezzo, impsonto, importo As Double
        importo = CDbl(TextBox14.Text) * 1
        impsonto = CDbl(TextBox12.Text) * 1 * CDbl(TextBox10.Text) 'prezzo con iva * qta

        ' Button5 is enabled only when all six fields are filled and the amount in TextBox14 does
        ' not exceed price times quantity. For example, price 10 and quantity 3 give 30, so 25
        ' enables it and 35 does not.
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" Then
            If Not importo > impsonto Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If

    End Sub

End Class
