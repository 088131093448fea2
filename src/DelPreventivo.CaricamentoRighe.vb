' Loads a stored record from the Preventivi table, chosen by the number in ComboBox7 and the year
' in ComboBox1, into the form. riempirighefattura fills DataGridView1 from ContenutoPreventivo and
' keeps running totals per rate in DataGridView2 and overall in DataGridView3, calling
' sistemadecimaliLOAD after each row to pad amounts to two comma decimals. riempicampicliente
' fills the customer boxes from ClientePreventivo. Both loaders open the shared objConnection if
' it is closed, find the record ID with the same parameterized query, and close the connection
' when done or on error, logging failures to Error.log. The remaining handlers keep controls
' consistent: a new year clears the number selection, and the customer name boxes decide the
' RadioButton pair's visibility and default.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RadioButton1, RadioButton2, Label29 and PictureBox3 are shown and hidden together by
    ''' controlloradiobutton, and RadioButton1 stands for a stored Intestazione of "R".
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' If no Preventivi row matches ComboBox7 and ComboBox1, reading objReader2(0) raises an error
    ''' and control jumps to MyErrorHandler before any grid row is added. Rows are written by index
    ''' from 0 and totals are added onto existing cell values, so the three grids must be empty
    ''' beforehand for the figures to start from zero.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim percentuale_sconto As Double = 0
        On Error GoTo MyErrorHandler
        Dim objCmd As New OleDb.OleDbCommand
        'set condition
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection
        Dim sql = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Dim objCmd2 As New OleDbCommand(sql, objConnection)
        objCmd2.Parameters.AddWithValue("?", ComboBox7.Text)
        objCmd2.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim objReader2 As OleDbDataReader = objCmd2.ExecuteReader()
        objReader2.Read()
        Dim idfatt As Integer = objReader2(0)
        objReader2.Close()
        sql = "SELECT count(*) FROM ContenutoPreventivo WHERE Fattura=" & idfatt & ""
        Dim objCmd1 As New OleDbCommand(sql, objConnection)
        Dim objReader1 As OleDbDataReader = objCmd1.ExecuteReader()
        objReader1.Read()
        Dim countrighe As Integer = CInt(objReader1(0))
        ' Rows are created up front from count(*) so the loop can address them by index;
        ' Rows.Add(0) would throw, hence the guard. DataGridView2 gets one row per rate bucket,
        ' matching FIVA1 to FIVA4, and DataGridView3 a single totals row.
        If countrighe > 0 Then DataGridView1.Rows.Add(countrighe)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        objReader1.Close()
        sql = "SELECT * FROM ContenutoPreventivo WHERE Fattura=" & idfatt & ""
        Dim objCmd3 As New OleDbCommand(sql, objConnection)
        Dim objReader3 As OleDbDataReader = objCmd3.ExecuteReader
        Dim riga As Integer
        Dim aliquot As Integer
        Dim quanti As Double
        Dim prezzo As Double
        Dim indice As Integer
        ' The loop relies on the earlier count. Each Read advances one ContenutoPreventivo row,
        ' read by column position, so the column order behind SELECT * decides which value lands
        ' in which cell.
        For riga = 0 To countrighe - 1
            objReader3.Read()
            Me.DataGridView1.Rows(riga).Cells(0).Value = objReader3(3).ToString
            Me.DataGridView1.Rows(riga).Cells(1).Value = objReader3(4).ToString
            Me.DataGridView1.Rows(riga).Cells(2).Value = objReader3(8).ToString
            Me.DataGridView1.Rows(riga).Cells(3).Value = objReader3(2).ToString

            Me.DataGridView1.Rows(riga).Cells(9).Value = objReader3(10).ToString
            ' Column 10 feeds both the unit price shown in cell 4 and quanti, which the total
            ' formulas below use as the unit price; cell 5 is column 4 times column 10, e.g. 3 ×
            ' 12.5 = 37.5.
            prezzo = CDbl(objReader3(10).ToString)
            quanti = CDbl(objReader3(10).ToString)
            Me.DataGridView1.Rows(riga).Cells(4).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero)
            prezzo = CDbl(objReader3(4) * objReader3(10))
            DataGridView1.Rows(riga).Cells(5).Value = Math.Round(prezzo, 2, MidpointRounding.AwayFromZero)

            ' Column 6 holds the rate as a fraction; cell 6 shows it as a percentage (0.22 becomes
            ' 22), and that text is later matched against FIVA1 to FIVA4, while percentuale_sconto
            ' keeps the fraction for the totals.
            If objReader3(6) = 0 Then
                DataGridView1.Rows(riga).Cells(6).Value = "0"
                percentuale_sconto = 0
            Else
                Me.DataGridView1.Rows(riga).Cells(6).Value = objReader3(6) * 100
                percentuale_sconto = CDbl(objReader3(6))
            End If


            Me.DataGridView1.Rows(riga).Cells(7).Value = objReader3(7)
            prezzo = CDbl(objReader3(4) * objReader3(5) - objReader3(7) + (objReader3(4) * objReader3(5) - objReader3(7)) * objReader3(6))
            ' Any nonzero column 7 value, including a fraction such as 0.5, takes this branch.
            If CDbl(DataGridView1.Rows(riga).Cells(7).Value) <> 0 Then
                ' The total is unit × quantity minus column 7, plus the rate applied to that same
                ' net; e.g. unit 10, quantity 4, column 7 = 2, rate 22: (10 + (10 − 2/4) × 0.22) ×
                ' 4 − 2 = 46.36, which equals 38 + 8.36.
                Dim prezzounitario As Double = quanti
                Dim totgriglia As Double = CDbl(DataGridView1.Rows(riga).Cells(7).Value)
                Dim quantita As Double = CDbl(DataGridView1.Rows(riga).Cells(1).Value)
                ' Assigning the Double to an Integer rounds to the nearest whole number, so the
                ' formulas work with a whole percentage.
                Dim aliquotariga As Integer = percentuale_sconto * 100
                Dim imponibile As Double = Math.Round(prezzounitario * quantita - totgriglia, 2, MidpointRounding.AwayFromZero)
                Dim importoscontato As Double = Math.Round(imponibile * (aliquotariga) / 100, 2, MidpointRounding.AwayFromZero)
                Dim totale As Object
                totale = Math.Round(((prezzounitario + (prezzounitario - totgriglia / quantita) * aliquotariga / 100) * quantita) - totgriglia, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(riga).Cells(8).Value = totale
            Else
                ' With column 7 at zero, the per-unit gross price is rounded to two decimals first
                ' and then multiplied by the quantity in cell 1, e.g. unit 10, rate 22, quantity 3
                ' gives 12.2 × 3 = 36.6; the product is not rounded again.
                Dim aliquotariga As Integer = percentuale_sconto * 100
                Me.DataGridView1.Rows(riga).Cells(8).Value = Math.Round((quanti + quanti * (aliquotariga / 100)) - DataGridView1.Rows(riga).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(riga).Cells(1).Value
            End If

            'riempi griglia imponibili
            indice = 0
            ' The text in cell 6 chooses the DataGridView2 row and must equal CStr of FIVA1,
            ' FIVA2, FIVA3 or FIVA4 exactly; a rate that matches none of them is summed into row
            ' 0.
            Dim valorecella As String = Me.DataGridView1.Rows(riga).Cells(6).Value.ToString
            If valorecella = CStr(FIVA1) Then
                indice = 0
                aliquot = FIVA1
            Else
                If valorecella = CStr(FIVA2) Then
                    indice = 1
                    aliquot = FIVA2
                Else
                    If valorecella = CStr(FIVA3) Then
                        indice = 2
                        aliquot = FIVA3
                    Else
                        If valorecella = CStr(FIVA4) Then
                            indice = 3
                            aliquot = FIVA4
                        End If
                    End If
                End If
            End If
            ' Running sums per bucket: cell 0 collects cell 5, cell 2 collects column 7 and cell 3
            ' collects the row total, while DataGridView3 sums column 7 and the row totals over
            ' all rows. sistemadecimaliLOAD turns these cells into comma strings after each row,
            ' so every addition converts that text back to a number, and the multiplication by 1
            ' gives a numeric result.
            Me.DataGridView2.Rows(indice).Cells(0).Value = (DataGridView2.Rows(indice).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1
            Me.DataGridView2.Rows(indice).Cells(2).Value = Me.DataGridView2.Rows(indice).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
            Me.DataGridView2.Rows(indice).Cells(3).Value = (Me.DataGridView2.Rows(indice).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1
            Me.DataGridView3.Rows(0).Cells(0).Value = Me.DataGridView3.Rows(0).Cells(0).Value + (Me.DataGridView1.Rows(riga).Cells(7).Value * 1)
            Me.DataGridView3.Rows(0).Cells(1).Value = Me.DataGridView3.Rows(0).Cells(1).Value + (Me.DataGridView1.Rows(riga).Cells(8).Value * 1)

            ' Padding runs after the sums so the next row's additions read the padded text; it
            ' also reformats every total cell of DataGridView2 and DataGridView3 each time.
            Call sistemadecimaliLOAD(riga)
        Next
        ' On success, execution falls through into MyErrorHandler with Err.Number at 0, which does
        ' nothing.
        objReader3.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Only errors reach the Else branch. It closes any open reader and the connection, shows the error
' number, and appends day/month/year, hour:minute, the error number and its description to
' Error.log in the application folder.
MyErrorHandler:
        If Err.Number = 0 Then
        Else
            If objReader2 IsNot Nothing AndAlso Not objReader2.IsClosed Then objReader2.Close()
            If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
            If objReader3 IsNot Nothing AndAlso Not objReader3.IsClosed Then objReader3.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Pads an amount string to two decimals after a comma. One comma with one digit after it gets
    ''' "0" ("12,5" becomes "12,50"), a trailing comma gets "00", and two digits are kept. Text with
    ''' no comma or with more than one gets ",00" ("12" becomes "12,00"). Numeric cell values become
    ''' strings in the current culture, so this relies on a comma decimal separator.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)
        Dim stringa2 As Object = ""
        Dim digit As String
        Dim stringa As String = DataGridView1.Rows(riga).Cells(4).Value
        Dim allarry() As String

        allarry = Split(stringa, ",")
        If UBound(allarry) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                stringa2 = "0"
            Else
                If stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    stringa2 = "00"
                Else
                    stringa2 = ""
                End If
            End If
        Else
            stringa2 = ",00"
        End If
        DataGridView1.Rows(riga).Cells(4).Value = stringa & stringa2

        stringa = DataGridView1.Rows(riga).Cells(5).Value
        stringa2 = ""
        allarry = Split(stringa, ",")
        If UBound(allarry) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                stringa2 = "0"
            Else
                If stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    stringa2 = "00"
                Else
                    stringa2 = ""
                End If
            End If
        Else
            stringa2 = ",00"
        End If
        DataGridView1.Rows(riga).Cells(5).Value = stringa & stringa2

        stringa = DataGridView1.Rows(riga).Cells(7).Value
        stringa2 = ""
        allarry = Split(stringa, ",")
        If UBound(allarry) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                stringa2 = "0"
            Else
                If stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    stringa2 = "00"
                Else
                    stringa2 = ""
                End If
            End If
        Else
            stringa2 = ",00"
        End If
        DataGridView1.Rows(riga).Cells(7).Value = stringa & stringa2

        stringa = DataGridView1.Rows(riga).Cells(8).Value
        stringa2 = ""
        allarry = Split(stringa, ",")
        If UBound(allarry) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                stringa2 = "0"
            Else
                If stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    stringa2 = "00"
                Else
                    stringa2 = ""
                End If
            End If
        Else
            stringa2 = ",00"
        End If
        DataGridView1.Rows(riga).Cells(8).Value = stringa & stringa2

        ' Column 1 of DataGridView2 is skipped. The other columns of all four rows are padded
        ' every call: an empty cell splits into one empty element and becomes ",00", and values
        ' already padded pass through unchanged.
        digit = ""
        For i = 0 To 3
            For j = 0 To 3
                If (j = 1) Then
                Else
                    digit = DataGridView2.Rows(i).Cells(j).Value
                    stringa2 = ""
                    allarry = Split(digit, ",")
                    If UBound(allarry) = 1 Then
                        If digit.LastIndexOf(",") = digit.Length - 2 Then
                            stringa2 = "0"
                        Else
                            If digit.LastIndexOf(",") = digit.Length - 1 Then
                                stringa2 = "00"
                            Else
                                stringa2 = ""
                            End If
                        End If
                    Else
                        stringa2 = ",00"
                    End If
                    DataGridView2.Rows(i).Cells(j).Value = digit & stringa2
                End If
            Next
        Next
        'sistemo grid 
        digit = ""
        ' Same padding for the two totals in the single row of DataGridView3.
        For i = 0 To 1
            digit = DataGridView3.Rows(0).Cells(i).Value
            stringa2 = ""
            allarry = Split(digit, ",")
            If UBound(allarry) = 1 Then
                If digit.LastIndexOf(",") = digit.Length - 2 Then
                    stringa2 = "0"
                Else
                    If digit.LastIndexOf(",") = digit.Length - 1 Then
                        stringa2 = "00"
                    Else
                        stringa2 = ""
                    End If
                End If
            Else
                stringa2 = ",00"
            End If
            DataGridView3.Rows(0).Cells(i).Value = digit & stringa2
        Next
    End Sub

    ''' <summary>
    ''' Uses the same ID lookup as riempirighefattura. If ClientePreventivo has no row for that ID,
    ''' Read returns False, and reading objReader1(0) raises an error handled at MyErrorHandler.
    ''' </summary>
    Private Sub riempicampicliente()
        On Error GoTo MyErrorHandler
        Dim objCmd As New OleDb.OleDbCommand
        'set condition
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        objCmd.Connection = objConnection
        Dim sql = "SELECT ID FROM Preventivi WHERE (Numero=? AND Anno=?)"
        Dim objCmd2 As New OleDbCommand(sql, objConnection)
        objCmd2.Parameters.AddWithValue("?", ComboBox7.Text)
        objCmd2.Parameters.AddWithValue("?", ComboBox1.Text)
        Dim objReader2 As OleDbDataReader = objCmd2.ExecuteReader()
        objReader2.Read()
        Dim idfatt As Integer = objReader2(0)
        objReader2.Close()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sql = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=" & idfatt & ""
        Dim objCmd1 As New OleDbCommand(sql, objConnection)
        Dim objReader1 As OleDbDataReader = objCmd1.ExecuteReader()
        objReader1.Read()
        ' Setting TextBox20 and TextBox19 fires controlloradiobutton, which can change the radio
        ' selection. The Intestazione check runs after these fills, so the stored value wins: "R"
        ' selects RadioButton1, anything else RadioButton2.
        Me.TextBox20.Text = objReader1(0).ToString
        Me.TextBox19.Text = objReader1(1).ToString
        Me.TextBox21.Text = objReader1(2).ToString
        Me.TextBox3.Text = objReader1(6).ToString
        Me.TextBox4.Text = objReader1(3).ToString
        Me.TextBox5.Text = objReader1(4).ToString
        Me.TextBox7.Text = objReader1(5).ToString
        Me.TextBox18.Text = objReader1(9).ToString
        Me.TextBox8.Text = objReader1(7).ToString
        Me.TextBox9.Text = objReader1(8).ToString
        Me.TextBox22.Text = objReader1(10).ToString
        If objReader1(11).ToString = "R" Then
            Me.RadioButton1.Checked = True
        Else
            Me.RadioButton2.Checked = True
        End If
        objReader1.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
MyErrorHandler:
        If Err.Number = 0 Then
        Else
            If objReader2 IsNot Nothing AndAlso Not objReader2.IsClosed Then objReader2.Close()
            If objReader1 IsNot Nothing AndAlso Not objReader1.IsClosed Then objReader1.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + _
            "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Button6 is enabled only when DataGridView1 has rows and ComboBox4 has text; And evaluates
    ''' both conditions.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        Me.Button3.Enabled = True
        Call riempidaticlienti()
        If Me.DataGridView1.RowCount > 0 And Me.ComboBox4.Text <> "" Then
            Me.Button6.Enabled = True
        Else
            Me.Button6.Enabled = False
        End If
    End Sub

    Private Sub ComboBox8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
    End Sub

    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        Call controlloradiobutton()
    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        Call controlloradiobutton()
    End Sub

    ''' <summary>
    ''' The radio group is shown only when TextBox20, TextBox19 and TextBox21 all have text.
    ''' Otherwise it is hidden and a default is checked: RadioButton1 when TextBox20 has text but
    ''' TextBox19 or TextBox21 is empty, RadioButton2 when TextBox20 is empty. This check runs on
    ''' changes to TextBox20 and TextBox19.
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
    ''' Both placeholder texts are excluded. A real year enables ComboBox9, calls riempimesi and
    ''' cancellafattura, and disables and clears ComboBox7, so the number chosen under an earlier
    ''' year is dropped. "Nessun preventivo emesso" disables ComboBox9, ComboBox7 and ComboBox8,
    ''' while "Selezionare un Anno." changes nothing.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        If Me.ComboBox1.Text <> "Selezionare un Anno." And Me.ComboBox1.Text <> "Nessun preventivo emesso" Then
            Me.ComboBox9.Enabled = True
            Call riempimesi()
            Me.ComboBox7.Enabled = False
            Me.ComboBox7.Text = ""
            cancellafattura()
        Else
            If Me.ComboBox1.Text = "Nessun preventivo emesso" Then
                Me.ComboBox9.Enabled = False
                Me.ComboBox7.Enabled = False
                Me.ComboBox8.Enabled = False
            End If
        End If
    End Sub
End Class
