' Loads a saved invoice from MySQL into the form. Picking a month lists the invoice numbers for
' the chosen year, month and numbering. Picking a number reads that invoice's header, VAT rates,
' customer, line items and deposit text into the controls and grids. Control runs from ComboBox9
' to riempinumeri, then from ComboBox7 to caricadatifattura and riempifattura, which calls
' RiempicomboIVA and riempirighefattura. The database methods share the form-level objConnection
' and open it only when it is closed; riempinumeri, riempifattura and riempirighefattura close it
' when they finish, so whoever runs after them must reopen it.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class zVisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills ComboBox7 with the invoice numbers for the year, month and numbering chosen in
    ''' ComboBox1, ComboBox9 and ComboBox11. A count query runs first so the second query reads
    ''' exactly that many rows.
    ''' </summary>
    Private Sub riempinumeri()
        ' A runtime error jumps to error_. On success, execution also falls through into error_,
        ' where Err.Number is 0, so nothing further happens.
        On Error GoTo error_

        Dim sqlCmd1 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlCmd1.Connection = objConnection
        ' This filters on the month as well as year and numbering; riempifattura later finds the
        ' invoice by number, year and numbering only.
        Dim sSQL = "SELECT count(*) FROM Fatture WHERE Anno=@anno AND Mese=@mese AND Numerazione =@numerazione"
        Dim comando1 = New MySqlCommand(sSQL, objConnection)
        comando1.Parameters.AddWithValue("@anno", ComboBox1.Text)
        comando1.Parameters.AddWithValue("@mese", ComboBox9.Text)
        comando1.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
        Dim drd1 As MySqlDataReader
        drd1 = comando1.ExecuteReader
        drd1.Read()
        ' count(*) always returns one row, so a single Read is enough.
        Dim numfatture = CInt(drd1(0))
        drd1.Close()
        ' The list is cleared before either branch, so a month with no invoices shows no stale
        ' numbers.
        ComboBox7.Items.Clear()

        If numfatture <> 0 Then
            sSQL = "SELECT Numero FROM Fatture WHERE Anno=@anno AND Mese=@mese AND Numerazione =@numerazione"
            Dim comando2 = New MySqlCommand(sSQL, objConnection)
            comando2.Parameters.AddWithValue("@anno", ComboBox1.Text)
            comando2.Parameters.AddWithValue("@mese", ComboBox9.Text)
            comando2.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
            Dim drd2 As MySqlDataReader
            drd2 = comando2.ExecuteReader
            Dim conteggio As Integer
            ' Read is called once per expected number, relying on the count taken just before.
            For conteggio = 0 To numfatture - 1 Step 1
                drd2.Read()
                ComboBox7.Items.Add(drd2(0))
            Next
            drd2.Close()
            ComboBox7.Text = "Selezionare"
            ComboBox7.Enabled = True
        Else
            ' With no invoices the combo is disabled and shows a message instead of a number.
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False
        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
error_:
        ' This is reached with a nonzero Err.Number only after a failure. It closes the
        ' connection, alerts the user and appends day/month/year, hour:minute, error number, Erl
        ' and description to Error.log in the startup folder.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' The placeholder text "Selezionare" is ignored. The number list is rebuilt before
        ' cancellafattura runs.
        If ComboBox9.Text <> "Selezionare" Then
            ' riempinumeri disables the combo again when the month has no invoices.
            ComboBox7.Enabled = True
            riempinumeri()
            cancellafattura()
        End If
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' Loading is skipped while the combo text is empty.
        If ComboBox7.Text <> "" Then
            caricadatifattura()
        End If
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        ' These are read after riempifattura so they count the rows just loaded.
        NumeroRighe = DataGridView1.RowCount
        ' Rounds up to pages of 20 rows: 20 rows give Int(1.99) = 1, 21 rows give Int(2.04) = 2,
        ' and 0 rows give Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the invoice's four VAT rates in column 1 of DataGridView2's first four rows and passes
    ''' them to riempiiva, so DataGridView2 must already hold four rows. The connection is left open
    ''' for riempifattura.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim drd9 As MySqlDataReader = Nothing
        Try
            Dim conto = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            Dim sqlcmd9 = New MySqlCommand(conto, objConnection)
            drd9 = sqlcmd9.ExecuteReader
            ' If the invoice has no IvaFatture row, Read returns False and reading drd9(0) throws,
            ' which sends control to the catch and its FIVA1–FIVA4 defaults.
            drd9.Read()

            DataGridView2.Rows(0).Cells(1).Value = drd9(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = drd9(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = drd9(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = drd9(3) & "%"

            riempiiva(drd9(0), drd9(1), drd9(2), drd9(3))
            drd9.Close()
        Catch ex As Exception
            ' Only the reader is closed: riempifattura goes on using the connection.
            If drd9 IsNot Nothing AndAlso Not drd9.IsClosed Then drd9.Close()
            ' The fallback still gives the grid and riempiiva four rates, taken from FIVA1–FIVA4.
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the invoice chosen by number, year and numbering in this order: header fields, VAT
    ''' rates, optional ARTIVA data, day, customer, line items and deposit text. It calls
    ''' cancellafattura before any query.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo error_
        Dim IDFATTURA As Integer
        Dim SocietaN As Integer
        cancellafattura()
        Dim sqlCmd1 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlCmd1.Connection = objConnection
        ' The month is not part of this filter, so the first row matching number, year and
        ' numbering is used.
        Dim sSQL2 = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,IPC,MarchioCE FROM Fatture WHERE (Numero=@numero AND Anno=@anno AND Numerazione =@numerazione)"
        Dim comando3 = New MySqlCommand(sSQL2, objConnection)
        comando3.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando3.Parameters.AddWithValue("@anno", ComboBox1.Text)
        comando3.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
        Dim drd1 As MySqlDataReader

        drd1 = comando3.ExecuteReader
        drd1.Read()
        ComboBox4.Text = drd1(0)
        TextBox15.Text = drd1(1)
        TextBox16.Text = drd1(2)
        TextBox17.Text = drd1(3)
        Dim articolo = drd1(4).ToString
        ' An IPC value of 1 ticks CheckBox4; any other value clears it.
        If drd1(5) = 1 Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If
        ' Only the exact text "SI" in MarchioCE ticks CheckBox5.
        If drd1(6).ToString = "SI" Then
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If
        drd1.Close()

        sSQL2 = "SELECT ID FROM Fatture WHERE (Numero=@numero AND Anno=@anno AND Numerazione =@numerazione)"
        Dim comando4 = New MySqlCommand(sSQL2, objConnection)
        comando4.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando4.Parameters.AddWithValue("@anno", ComboBox1.Text)
        comando4.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
        Dim drd4 As MySqlDataReader
        drd4 = comando4.ExecuteReader
        drd4.Read()
        IDFATTURA = drd4(0)
        drd4.Close()
        ' RiempicomboIVA leaves the connection open, so the following queries reuse it.
        RiempicomboIVA(IDFATTURA)
        ' Table03 is read only for invoices with a non-empty ARTIVA. Its Codice is compared as
        ' text with the invoice ID, and ComboBox6 and TextBox13 are made visible only here.
        If articolo <> "" Then
            sSQL2 = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & IDFATTURA & "'"
            Dim comando5 = New MySqlCommand(sSQL2, objConnection)
            Dim drd5 As MySqlDataReader
            drd5 = comando5.ExecuteReader
            drd5.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = drd5(1).ToString
            ComboBox6.Text = drd5(0).ToString
            drd5.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sSQL2 = "SELECT Giorno FROM Fatture WHERE (Numero=@numero AND Anno=@anno AND Numerazione =@numerazione)"
        Dim comando7 = New MySqlCommand(sSQL2, objConnection)
        comando7.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando7.Parameters.AddWithValue("@anno", ComboBox1.Text)
        comando7.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
        Dim drd7 As MySqlDataReader
        drd7 = comando7.ExecuteReader
        drd7.Read()
        GIORNO = drd7(0)
        drd7.Close()


        SocietaN = 0
        Dim command1 As MySqlCommand
        Dim sSQL = "SELECT RagSociale,Cognome,Nome FROM ClienteFattura WHERE Fattura=" & IDFATTURA & ""
        command1 = New MySqlCommand(sSQL, objConnection)
        Dim dr1 = command1.ExecuteReader
        dr1.Read()

        ' Builds the text to select in ComboBox8. Company plus surname gives "R (C N)", a surname
        ' without company gives "C N", and anything else gives the company alone. SelectedItem
        ' only picks an entry already in the list with equal text.
        If (dr1(0).ToString <> "") And (dr1(1).ToString <> "") Then
            ComboBox8.SelectedItem = dr1(0).ToString & " (" & dr1(1).ToString & " " & dr1(2).ToString & ")"
        ElseIf (dr1(0).ToString = "") And (dr1(1).ToString <> "") Then
            ComboBox8.SelectedItem = dr1(1).ToString & " " & dr1(2).ToString
        Else
            ComboBox8.SelectedItem = dr1(0).ToString
        End If
        dr1.Close()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Rereads the same customer row to fill the name and address boxes; the column positions
        ' in this SELECT decide which box each value goes to.
        sSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & IDFATTURA & ""
        Dim command2 As MySqlCommand
        command2 = New MySqlCommand(sSQL, objConnection)
        Dim dr2 = command2.ExecuteReader
        dr2.Read()
        TextBox20.Text = dr2(0).ToString
        TextBox19.Text = dr2(1).ToString
        TextBox21.Text = dr2(2).ToString
        TextBox3.Text = dr2(5).ToString
        TextBox4.Text = dr2(4).ToString
        TextBox5.Text = dr2(3).ToString
        TextBox7.Text = dr2(6).ToString
        TextBox18.Text = dr2(7).ToString
        TextBox8.Text = dr2(8).ToString
        TextBox9.Text = dr2(9).ToString
        TextBox22.Text = dr2(10).ToString
        dr2.Close()
        SocietaN = 1

        If SocietaN = 1 Then
            riempicampicliente()
        End If
        riempirighefattura()
        ' riempirighefattura closes the connection when it ends, even after an error, so it is
        ' reopened here for the Table01 queries.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Counts the Table01 rows for this invoice first. Only when there is at least one is the
        ' first CampoA2 shown; otherwise TextBox23 is left as it was.
        sSQL = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & IDFATTURA & "'"
        Dim command3a As MySqlCommand
        command3a = New MySqlCommand(sSQL, objConnection)
        Dim dr3a = command3a.ExecuteReader
        dr3a.Read()
        Dim numdeposito As Integer
        numdeposito = dr3a(0)
        dr3a.Close()

        If numdeposito > 0 Then
            sSQL = "SELECT CampoA2 FROM Table01 WHERE CampoA1='" & IDFATTURA & "'"
            Dim command3 As MySqlCommand
            command3 = New MySqlCommand(sSQL, objConnection)
            Dim dr3 = command3.ExecuteReader
            dr3.Read()
            TextBox23.Text = dr3(0).ToString
            dr3.Close()
        End If

        ' The connection is closed on the normal path; the error path closes it in error_.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

error_:
        If Err.Number <> 0 Then
            ' Same error handling as riempinumeri.
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 from the invoice's ContenutoFattura rows, adds per-rate totals to
    ''' DataGridView2 and overall totals to DataGridView3. Columns from SELECT * are read by
    ''' position, so the table's column order matters.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim aliq As Integer
        Dim aliq2 As Double = 0
        Dim riga As Integer
        On Error GoTo error_
        Dim sqlCmd5 As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        sqlCmd5.Connection = objConnection

        Dim sSQL = "SELECT ID FROM Fatture WHERE (Numero=@numero AND Anno=@anno AND Numerazione=@numerazione)"
        Dim comando = New MySqlCommand(sSQL, objConnection)
        comando.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando.Parameters.AddWithValue("@anno", ComboBox1.Text)
        comando.Parameters.AddWithValue("@numerazione", ComboBox11.Text)
        Dim drd2 As MySqlDataReader
        drd2 = comando.ExecuteReader
        drd2.Read()
        ' Despite its name, numfatture holds the invoice ID, which is the ContenutoFattura key.
        Dim numfatture = CInt(drd2(0))
        drd2.Close()

        sSQL = "SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & numfatture & ""
        Dim comando1 = New MySqlCommand(sSQL, objConnection)
        Dim drd1 As MySqlDataReader
        drd1 = comando1.ExecuteReader
        drd1.Read()
        Dim Numero_Righe_Fatture = CInt(drd1(0))
        drd1.Close()

        If Numero_Righe_Fatture > 0 Then
            ' Adds one row per invoice line, four VAT rows and one totals row; values are then
            ' written from index 0 of each grid.
            DataGridView1.Rows.Add(Numero_Righe_Fatture)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)
            sSQL = "SELECT * FROM ContenutoFattura WHERE Fattura=" & numfatture & ""
            Dim comando2 = New MySqlCommand(sSQL, objConnection)
            Dim drd2A As MySqlDataReader
            drd2A = comando2.ExecuteReader
            Dim importo As Double

            ' Read is called once per line counted above.
            For riga = 0 To Numero_Righe_Fatture - 1 Step 1
                drd2A.Read()
                DataGridView1.Rows(riga).Cells(0).Value = drd2A(3).ToString
                DataGridView1.Rows(riga).Cells(1).Value = drd2A(4).ToString
                DataGridView1.Rows(riga).Cells(2).Value = drd2A(8).ToString
                DataGridView1.Rows(riga).Cells(3).Value = drd2A(2).ToString
                ' Column 9 is the unit price, shown rounded in cell 4. Multiplied by the quantity
                ' in column 4 it gives the net amount in cell 5; for example, quantity 2 at 10.50
                ' gives 21.00.
                importo = CDbl(drd2A(9).ToString)
                Dim prezzo_Unitario = CDbl(drd2A(9).ToString)
                DataGridView1.Rows(riga).Cells(4).Value = Math.Round(importo, 2, MidpointRounding.AwayFromZero)
                importo = drd2A(4) * drd2A(9)
                DataGridView1.Rows(riga).Cells(5).Value = Math.Round(importo, 2, MidpointRounding.AwayFromZero)
                ' Column 6 holds the rate as a fraction: 0.22 shows as 22 in cell 6, while aliq2
                ' keeps 0.22 for the VAT steps below.
                If drd2A(6) = 0 Then
                    DataGridView1.Rows(riga).Cells(6).Value = "0"
                    aliq2 = 0
                Else
                    DataGridView1.Rows(riga).Cells(6).Value = drd2A(6) * 100
                    aliq2 = CDbl(drd2A(6))
                End If
                DataGridView1.Rows(riga).Cells(7).Value = drd2A(7)

                importo = (drd2A(4) * drd2A(5) - drd2A(7)) + ((drd2A(4) * drd2A(5) - drd2A(7)) * drd2A(6))
                Dim scon As Double
                Dim valoreSCONTO As Double
                Dim valoreSCONTOIVA As Double
                Dim A As Double
                Dim B As Double
                Dim costoconsconto As Object
                ' With a discount in cell 7, the gross is (price × qty − discount) × (1 +
                ' rate/100), written in rearranged form. For price 10, qty 2, discount 4 and rate
                ' 22: (10 + (10 − 2) × 0.22) × 2 − 4 = 19.52.
                If DataGridView1.Rows(riga).Cells(7).Value <> 0 Then

                    scon = prezzo_Unitario
                    valoreSCONTO = DataGridView1.Rows(riga).Cells(7).Value
                    ' This takes the quantity from cell 1, which divides the discount per unit in
                    ' the formula below.
                    valoreSCONTOIVA = DataGridView1.Rows(riga).Cells(1).Value
                    ' aliq is the rate as a whole percent, e.g. 0.22 becomes 22.
                    aliq = aliq2 * 100
                    A = Math.Round((scon * valoreSCONTOIVA - valoreSCONTO), 2, MidpointRounding.AwayFromZero)
                    B = Math.Round((A * aliq / 100), 2, MidpointRounding.AwayFromZero)
                    costoconsconto = Math.Round(((scon + (scon - (valoreSCONTO / valoreSCONTOIVA)) * aliq / 100) * valoreSCONTOIVA - valoreSCONTO), 2, MidpointRounding.AwayFromZero)
                    DataGridView1.Rows(riga).Cells(8).Value = costoconsconto
                Else
                    Dim aliq1 As Integer
                    aliq1 = aliq2 * 100
                    ' Only a zero discount comes here. Rounding is
                    ' applied to the unit price with VAT before multiplying by quantity. Example:
                    ' price 10, rate 22, qty 2 gives 12.20 * 2 = 24.4.
                    DataGridView1.Rows(riga).Cells(8).Value = Math.Round(((prezzo_Unitario + prezzo_Unitario * (aliq1 / 100)) - DataGridView1.Rows(riga).Cells(7).Value), 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(riga).Cells(1).Value
                End If

                Dim i As Integer = 0
                Dim aliquota As Integer
                ' Finds which of the four VAT rows the line belongs to by comparing cell 6's text
                ' with FIVA1–FIVA4 as strings. A rate matching none leaves i at 0, so its amounts
                ' go to the first row.
                Select Case DataGridView1.Rows(riga).Cells(6).Value.ToString
                    Case CStr(FIVA1)
                        i = 0
                        aliquota = FIVA1
                    Case CStr(FIVA2)
                        i = 1
                        aliquota = FIVA2
                    Case CStr(FIVA3)
                        i = 2
                        aliquota = FIVA3
                    Case CStr(FIVA4)
                        i = 3
                        aliquota = FIVA4
                End Select

                ' Per-rate sums: column 0 is net, column 2 is discounts and column 3 is gross. Row
                ' 0 of DataGridView3 holds discounts and gross over all lines.
                DataGridView2.Rows(i).Cells(0).Value = (DataGridView2.Rows(i).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1
                DataGridView2.Rows(i).Cells(2).Value = DataGridView2.Rows(i).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
                DataGridView2.Rows(i).Cells(3).Value = (DataGridView2.Rows(i).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1

                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riga).Cells(8).Value * 1)

                ' sistemadecimaliLOAD runs for each row after that row's amounts have been added
                ' to the totals.
                sistemadecimaliLOAD(riga)
            Next
            drd2A.Close()
        End If

        ' The connection is closed even when the invoice has no lines.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


error_:
        ' Same error handling as riempinumeri.
        If Err.Number <> 0 Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filePath As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filePath, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        Else

        End If
    End Sub


End Class
