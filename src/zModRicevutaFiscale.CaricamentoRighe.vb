' Loads a saved fiscal receipt back into the form and handles edits to its lines, customer and
' date fields. riempirighefattura finds the receipt ID from the number and year combos and copies
' each stored line into DataGridView1. It computes each line's VAT-inclusive total and adds
' per-rate sums into the four rows of DataGridView2 and overall sums into DataGridView3, with
' sistemadecimaliLOAD padding those cells to two comma decimals after every line.
' riempicampicliente repeats the same ID lookup to fill the customer boxes; both open
' objConnection when it is closed, close it at the end, and send any runtime error to a label that
' shows a message and appends to Error.log. The remaining handlers enable buttons, show or hide
' the heading choice, turn a gross amount into a net one, and clamp the day field to the chosen
' month.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zModRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the line grid from the stored lines of the receipt selected by ComboBox7 (number) and
    ''' ComboBox1 (year), and fills the per-rate and total grids as it goes.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim imponibiltotale As Double = 0
        ' Any runtime error jumps to Errore below, which reports it, logs it and closes the open
        ' readers and the connection.
        On Error GoTo Errore
        Dim objCmd As New MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        objCmd.Connection = objConnection
        Dim querystring As String

        querystring = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@numero AND Anno=@anno)"
        Dim commandoquery As New MySqlCommand(querystring, objConnection)
        commandoquery.Parameters.AddWithValue("@numero", ComboBox7.Text)
        commandoquery.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim reader As MySqlDataReader

        reader = commandoquery.ExecuteReader()
        ' Read's result is not checked, so if no receipt matches, reading reader(0) raises and
        ' control goes to Errore.
        reader.Read()
        Dim idricevuta As Integer = reader(0)
        reader.Close()


        ' The count sets how many grid rows are added and bounds the read loop below, so the loop
        ' never calls Read past the last stored line.
        querystring = "SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & idricevuta & ""
        Dim commando As New MySqlCommand(querystring, objConnection)
        Dim lettore As MySqlDataReader
        Dim totalerighe As Integer
        lettore = commando.ExecuteReader()
        lettore.Read()
        totalerighe = lettore(0)
        lettore.Close()

        If totalerighe > 0 Then
            ' DataGridView2 gets four rows, indexed 0 to 3 by the VAT rate chosen in the Select
            ' Case below; DataGridView3 gets a single row that holds the grand totals.
            DataGridView1.Rows.Add(totalerighe)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            querystring = "SELECT * FROM ContenutoRicevutaFiscale WHERE Fattura=" & idricevuta & ""
            Dim commandorighe As New MySqlCommand(querystring, objConnection)
            Dim lettorerighe As MySqlDataReader
            lettorerighe = commandorighe.ExecuteReader()
            Dim ok, aliquota As Integer
            Dim imponibile, impo As Double
            Dim indice2 As Integer
            Dim prezzounitario As Double
            Dim percsconto As Integer
            Dim imponibilelordo, scontoiva As Double
            Dim totaleriga As Object
            Dim imponibilescontato, scontotot As Double
            Dim percentuale As Integer

            For ok = 0 To totalerighe - 1
                lettorerighe.Read()
                ' Stored column 4 acts as the multiplier of the unit price in column 9 (see the
                ' products below), and column 9 is also copied into the hidden cell 9.
                DataGridView1.Rows(ok).Cells(0).Value = (lettorerighe(3)).ToString
                DataGridView1.Rows(ok).Cells(1).Value = (lettorerighe(4)).ToString
                DataGridView1.Rows(ok).Cells(2).Value = (lettorerighe(8)).ToString
                DataGridView1.Rows(ok).Cells(3).Value = (lettorerighe(2)).ToString
                DataGridView1.Rows(ok).Cells(9).Value = (lettorerighe(9)).ToString
                imponibile = CDbl((lettorerighe(9)).ToString)
                ' impo keeps the unit price because imponibile is overwritten twice in the next
                ' lines.
                impo = CDbl((lettorerighe(9)).ToString)
                DataGridView1.Rows(ok).Cells(4).Value = Math.Round(imponibile, 2, MidpointRounding.AwayFromZero)
                imponibile = lettorerighe(4) * lettorerighe(9)
                DataGridView1.Rows(ok).Cells(5).Value = Math.Round(imponibile, 2, MidpointRounding.AwayFromZero)
                ' Column 6 holds the rate as a fraction, shown as a percentage: 0.22 is displayed
                ' as 22, while imponibiltotale keeps 0.22 for the total calculations below.
                If lettorerighe(6) = 0 Then
                    DataGridView1.Rows(ok).Cells(6).Value = ("0")
                    imponibiltotale = 0
                Else
                    DataGridView1.Rows(ok).Cells(6).Value = lettorerighe(6) * 100
                    imponibiltotale = lettorerighe(6)
                End If


                DataGridView1.Rows(ok).Cells(7).Value = (lettorerighe(7))
                imponibile = lettorerighe(4) * lettorerighe(5) - lettorerighe(7) + ((lettorerighe(4) * lettorerighe(5)) - lettorerighe(7)) * lettorerighe(6)

                ' Any non-zero discount takes this branch and is taken off the line once. A zero
                ' discount goes to the Else branch.
                If DataGridView1.Rows(ok).Cells(7).Value <> 0 Then
                    ' Worked example: price 10, multiplier 2, discount 4, rate 22 gives (10 + (10
                    ' - 4/2) × 22/100) × 2 - 4 = (10 + 1.76) × 2 - 4 = 19.52, which equals the
                    ' discounted net 16 plus 22% VAT of 3.52.
                    prezzounitario = impo
                    scontotot = DataGridView1.Rows(ok).Cells(7).Value
                    imponibilescontato = DataGridView1.Rows(ok).Cells(1).Value
                    ' Assigning to an Integer rounds the product, so 0.22 × 100 stored in a Double
                    ' still becomes exactly 22.
                    percsconto = (imponibiltotale * 100)
                    imponibilelordo = Math.Round(((prezzounitario * imponibilescontato) - scontotot), 2, MidpointRounding.AwayFromZero)
                    scontoiva = Math.Round(((imponibilelordo * percsconto) / 100), 2, MidpointRounding.AwayFromZero)
                    totaleriga = Math.Round((((prezzounitario + (((prezzounitario - (scontotot / imponibilescontato)) * percsconto) / 100))) * imponibilescontato) - scontotot, 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(ok).Cells(8).Value = totaleriga
                Else
                    percentuale = (imponibiltotale * 100)
                    ' With no discount, the unit price plus VAT is rounded first and then
                    ' multiplied: price 10, rate 22, multiplier 3 gives round(12.2) × 3 = 36.6.
                    DataGridView1.Rows(ok).Cells(8).Value = Math.Round(Math.Round(impo + (impo * (percentuale / 100)) - DataGridView1.Rows(ok).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(ok).Cells(1).Value, 2, MidpointRounding.AwayFromZero)
                End If

                ' Reset for every line, so a rate that matches none of the four cases adds its
                ' sums to row 0.
                indice2 = 0
                ' The displayed percentage text from cell 6 is compared with FIVA1 to FIVA4 to
                ' pick the DataGridView2 row for this rate.
                Select Case DataGridView1.Rows(ok).Cells(6).Value.ToString
                    Case FIVA1
                        indice2 = 0
                        aliquota = FIVA1
                    Case FIVA2
                        indice2 = 1
                        aliquota = FIVA2
                    Case FIVA3
                        indice2 = 2
                        aliquota = FIVA3
                    Case FIVA4
                        indice2 = 3
                        aliquota = FIVA4
                End Select
                ' The sums live in the grid cells themselves, and sistemadecimaliLOAD has already
                ' turned earlier sums into padded text; late-bound + converts that text back to a
                ' number with the current culture before adding this line's value.
                DataGridView2.Rows(indice2).Cells(0).Value = (DataGridView2.Rows(indice2).Cells(0).Value + DataGridView1.Rows(ok).Cells(5).Value) * 1
                DataGridView2.Rows(indice2).Cells(2).Value = DataGridView2.Rows(indice2).Cells(2).Value + (DataGridView1.Rows(ok).Cells(7).Value * 1)
                DataGridView2.Rows(indice2).Cells(3).Value = (DataGridView2.Rows(indice2).Cells(3).Value + DataGridView1.Rows(ok).Cells(8).Value) * 1

                ' DataGridView3 keeps the overall discount in cell 0 and the overall VAT-inclusive
                ' total in cell 1, across every rate.
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(ok).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(ok).Cells(8).Value * 1)

                ' Padding runs after every line, so the line's own cells and all running sums are
                ' text again before the next line is added.
                sistemadecimaliLOAD(ok)

            Next
            lettorerighe.Close()
        End If

        ' Also reached when no lines exist; the normal path then falls through to Errore, where
        ' Err.Number is 0 and nothing is reported.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim messaggio As String = Application.StartupPath & "\Error.log"

            ' Each entry records day/month/year, hour:minute, the error number and description,
            ' and the form name, appended to Error.log in the application folder.
            File.AppendAllText(messaggio, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If lettore IsNot Nothing AndAlso Not lettore.IsClosed Then lettore.Close()
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Pads cells of the given DataGridView1 row, plus every DataGridView2 and DataGridView3 total,
    ''' to two decimals using a comma separator: "12,5" becomes "12,50", "12," becomes "12,00",
    ''' "12,34" stays, and text with no comma, including empty text, gets ",00".
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)

        Dim decimali As Object = ""

        Dim stringaprezzo As String = DataGridView1.Rows(riga).Cells(4).Value

        ' UBound of the split equals 1 only when the text has exactly one comma; text with no
        ' comma or with several commas takes the Else branch and gets ",00".
        If UBound(Split(stringaprezzo, ",")) = 1 Then
            If stringaprezzo.LastIndexOf(",") = (stringaprezzo.Length - 2) Then
                decimali = "0"
            Else
                If stringaprezzo.LastIndexOf(",") = (stringaprezzo.Length - 1) Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            End If
        Else
            decimali = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = stringaprezzo & decimali

        'sistema imponibile scontato


        Dim stringaimponibile As String = DataGridView1.Rows(riga).Cells(5).Value

        decimali = ""

        If UBound(Split(stringaimponibile, ",")) = 1 Then
            If stringaimponibile.LastIndexOf(",") = (stringaimponibile.Length - 2) Then
                decimali = "0"
            Else
                If stringaimponibile.LastIndexOf(",") = (stringaimponibile.Length - 1) Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            End If

        Else
            decimali = ",00"
        End If

        DataGridView1.Rows(riga).Cells(5).Value = stringaimponibile & decimali


        ' The discount cell is padded like the price cells, so a stored discount of 0 is shown as
        ' "0,00".
        Dim stringascontotot As String = DataGridView1.Rows(riga).Cells(7).Value

        decimali = ""

        If UBound(Split(stringascontotot, ",")) = 1 Then
            If stringascontotot.LastIndexOf(",") = (stringascontotot.Length - 2) Then
                decimali = "0"
            Else
                If stringascontotot.LastIndexOf(",") = (stringascontotot.Length - 1) Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            End If
        Else
            decimali = ",00"
        End If

        DataGridView1.Rows(riga).Cells(7).Value = stringascontotot & decimali

        Dim stringaimponibiletotale As String = DataGridView1.Rows(riga).Cells(8).Value

        decimali = ""
        If UBound(Split(stringaimponibiletotale, ",")) = 1 Then
            If stringaimponibiletotale.LastIndexOf(",") = (stringaimponibiletotale.Length - 2) Then
                decimali = "0"
            Else
                If stringaimponibiletotale.LastIndexOf(",") = (stringaimponibiletotale.Length - 1) Then
                    decimali = "00"
                Else
                    decimali = ""
                End If
            End If
        Else
            decimali = ",00"
        End If

        DataGridView1.Rows(riga).Cells(8).Value = stringaimponibiletotale & decimali

        Dim stringacambiato As String = ""
        Dim indice2, indice3 As Integer

        ' Column 1 of DataGridView2 is skipped; the loader never writes to it, while columns 0, 2
        ' and 3 hold the net, discount and total sums.
        For indice2 = 0 To 3
            For indice3 = 0 To 3
                If indice3 <> 1 Then
                    stringacambiato = DataGridView2.Rows(indice2).Cells(indice3).Value
                    decimali = ""
                    If UBound(Split(stringacambiato, ",")) = 1 Then
                        If stringacambiato.LastIndexOf(",") = (stringacambiato.Length - 2) Then
                            decimali = "0"
                        Else
                            If stringacambiato.LastIndexOf(",") = (stringacambiato.Length - 1) Then
                                decimali = "00"
                            Else
                                decimali = ""
                            End If
                        End If
                    Else
                        decimali = ",00"
                    End If
                    DataGridView2.Rows(indice2).Cells(indice3).Value = stringacambiato & decimali
                End If
            Next
        Next

        stringacambiato = ""
        ' Only cells 0 and 1 of the single DataGridView3 row, the grand discount and grand total,
        ' are padded.
        For indice2 = 0 To 1

            stringacambiato = DataGridView3.Rows(0).Cells(indice2).Value
            decimali = ""
            If UBound(Split(stringacambiato, ",")) = 1 Then
                If stringacambiato.LastIndexOf(",") = (stringacambiato.Length - 2) Then
                    decimali = "0"
                Else
                    If stringacambiato.LastIndexOf(",") = (stringacambiato.Length - 1) Then
                        decimali = "00"
                    Else
                        decimali = ""
                    End If
                End If
            Else
                decimali = ",00"
            End If
            DataGridView3.Rows(0).Cells(indice2).Value = stringacambiato & decimali
        Next

    End Sub

    ''' <summary>
    ''' Fills the customer fields of the receipt selected by ComboBox7 and ComboBox1, using the same
    ''' ID lookup and error handling as riempirighefattura.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo Errore
        Dim objCmd As New MySqlCommand


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection
        Dim querystring As String
        Dim commando As MySqlCommand
        Dim lettore As MySqlDataReader
        Dim fattura As Integer

        querystring = "SELECT ID FROM RicevuteFiscali WHERE (Numero=@numero AND Anno=@anno)"
        Dim commandoquery As New MySqlCommand(querystring, objConnection)
        commandoquery.Parameters.AddWithValue("@numero", ComboBox7.Text)
        commandoquery.Parameters.AddWithValue("@anno", ComboBox1.Text)
        Dim reader As MySqlDataReader

        reader = commandoquery.ExecuteReader()
        ' As in the line loader, a missing receipt or a missing customer row makes the following
        ' field read raise and go to Errore.
        reader.Read()
        fattura = reader(0)
        reader.Close()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The text boxes are filled in a different order from the selected columns; each index
        ' below refers to this SELECT list, for example index 6 is Città and index 11 is
        ' Intestazione.
        querystring = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & fattura & ""
        commando = New MySqlCommand(querystring, objConnection)
        lettore = commando.ExecuteReader()
        lettore.Read()

        TextBox20.Text = (lettore(0)).ToString
        TextBox19.Text = (lettore(1)).ToString
        TextBox21.Text = (lettore(2)).ToString
        TextBox3.Text = (lettore(6)).ToString
        TextBox4.Text = (lettore(3)).ToString
        TextBox5.Text = (lettore(4)).ToString
        TextBox7.Text = (lettore(5)).ToString
        TextBox18.Text = (lettore(9)).ToString
        TextBox8.Text = (lettore(7)).ToString
        TextBox9.Text = (lettore(8)).ToString
        TextBox22.Text = (lettore(10)).ToString
        ' An Intestazione of "R" selects RadioButton1; any other value, including empty text,
        ' selects RadioButton2.
        If (lettore(11)).ToString = "R" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        lettore.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

Errore:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim messaggio As String = Application.StartupPath & "\Error.log"

            File.AppendAllText(messaggio, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If lettore IsNot Nothing AndAlso Not lettore.IsClosed Then lettore.Close()
            If objConnection.State <> ConnectionState.Closed Then objConnection.Close()
        End If
    End Sub


    ''' <summary>
    ''' Reloads the customer data, then enables Button6 only when the line grid has rows and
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
    Private Sub ComboBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        ' Button3 is enabled only while ComboBox8 has text.
        If ComboBox8.Text <> "" Then
            Button3.Enabled = True
        Else
            Button3.Enabled = False
        End If
    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Three cases: TextBox20, TextBox19 and TextBox21 all filled shows the heading choice;
    ''' TextBox20 filled with either of the other two empty hides it and selects RadioButton1;
    ''' TextBox20 empty hides it and selects RadioButton2.
    ''' </summary>
    Private Sub controlloradiobutton()
        If Not TextBox20.Text = "" And (Not TextBox19.Text = "" And Not TextBox21.Text = "") Then
            PictureBox3.Visible = True
            Label29.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        ElseIf Not TextBox20.Text = "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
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
    ''' Turns the gross amount in TextBox12 into a net amount by removing the VAT rate in ComboBox3:
    ''' 122 at rate 22 becomes 122 / 1.22 = 100.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim imponibileriga As Double
        ' Text that Double.TryParse cannot read with the current culture leaves the box unchanged.
        If Not Double.TryParse(TextBox12.Text, imponibileriga) Then Exit Sub
        Dim fivariga As Integer
        Dim stringfivariga As String = ComboBox3.Text

        ' Late-bound conversion of the combo text; a rate that is not a number raises an exception
        ' here.
        fivariga = ComboBox3.Text
        Dim imponibilescontato As Double
        imponibilescontato = ((imponibileriga) / (1 + (fivariga / 100)))
        Math.Round(imponibilescontato, 2, MidpointRounding.AwayFromZero)
        ' The shown net value keeps three decimals.
        TextBox12.Text = Math.Round(imponibilescontato, 3, MidpointRounding.AwayFromZero)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'permette l'immissione di valori numerici


        On Error Resume Next

        ' Only digits and Backspace (character code 8) are let through; any other key is marked
        ' handled and never reaches the box.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Clamps the day in TextBox1 to the month in ComboBox9: months 4, 6, 9 and 11 allow 30, month
    ''' 2 allows 29 and all others 31, so typing 31 with month 4 turns it into 30.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If (ComboBox9.Text = 11 Or ComboBox9.Text = 9 Or ComboBox9.Text = 4 Or ComboBox9.Text = 6) And TextBox1.Text <> "" Then
            If TextBox1.Text > 30 Then
                ' Setting Text raises TextChanged again; the second pass finds the value in range
                ' and leaves it alone.
                TextBox1.Text = "30"
            End If
        Else
            If TextBox1.Text <> "" Then
                If ComboBox9.Text = 2 Then
                    If (Int(TextBox1.Text)) > 29 Then
                        TextBox1.Text = "29"
                    End If
                Else
                    If TextBox1.Text > 31 Then
                        TextBox1.Text = "31"
                    End If
                End If
            End If
        End If

        ' MODrighe and then MODrighe2 run only for a non-empty numeric day, after any clamping
        ' above.
        If TextBox1.Text <> "" And IsNumeric(TextBox1.Text) Then
            MODrighe()
            MODrighe2()

        End If
    End Sub
End Class
