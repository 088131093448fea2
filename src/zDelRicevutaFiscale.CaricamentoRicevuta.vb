' Loads a saved fiscal receipt into the form from MySQL. Choosing a month lists that period's
' receipt numbers, and choosing a number fills the header, VAT rates, customer, lines and notes
' into the controls and grids. ComboBox9 calls riempinumeri, whose selection of the first number
' fires ComboBox7's handler, which runs caricadatifattura, then riempifattura, which calls
' RiempicomboIVA and riempirighefattura. Every query uses the shared objConnection, which each
' method opens when it is closed; riempinumeri, riempifattura and riempirighefattura close it at
' their normal end, so later steps reopen it. A single receipt is looked up by the number in
' ComboBox7 and the year in ComboBox1 only, not the month.
Imports MySql.Data.MySqlClient
Imports System.Math

Partial Public Class zDelRicevutaFiscale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day of the loaded receipt, read from its Giorno column by riempifattura.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' Fallback VAT percentages: RiempicomboIVA shows them when the stored rates cannot be read,
    ''' and riempirighefattura matches each line's percentage against them to choose a summary row.
    ''' </summary>
    Dim FIVA1, FIVA2, FIVA3, FIVA4 As Integer

    ''' <summary>
    ''' Lists the receipt numbers for the year in ComboBox1 and month in ComboBox9 into ComboBox7;
    ''' the count query sizes the read loop, and with zero receipts the list is disabled and shows a
    ''' message instead.
    ''' </summary>
    Private Sub riempinumeri()
        ' Any runtime error jumps to the handler at the end, which reports and logs it; reaching
        ' the label normally, Err.Number is 0 and the method just exits.
        On Error GoTo Err_Handler
        Dim Quantifatture As Integer
        Dim Comandosql As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Comandosql.Connection = objConnection
        Dim dbc As MySqlCommand = New MySqlCommand("SELECT count(*) FROM RicevuteFiscali WHERE Anno=@Anno AND Mese=@Mese", objConnection)
        dbc.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        dbc.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        Dim dbr As MySqlDataReader = dbc.ExecuteReader()
        dbr.Read()
        Quantifatture = dbr.Item(0)
        dbr.Close()
        ComboBox7.Items.Clear()
        If Quantifatture <> 0 Then
            Dim con3 As MySqlCommand = New MySqlCommand("SELECT Numero FROM RicevuteFiscali WHERE Anno=@Anno AND Mese=@Mese", objConnection)
            con3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            con3.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            Dim row1 As MySqlDataReader = con3.ExecuteReader()
            Dim i As Integer
            ' Reads exactly the counted number of rows, so 3 receipts in the month give three Read
            ' calls and three items.
            For i = 0 To Quantifatture - 1
                row1.Read()
                ComboBox7.Items.Add(row1.Item(0))
            Next
            row1.Close()
            ' Setting SelectedIndex to 0 raises ComboBox7's SelectedIndexChanged, so the first
            ' receipt loads at once; with ComboBox9 disabled the user must pick one.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If
            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna Ricevuta Fiscale"
            ComboBox7.Enabled = False
        End If
        ' The selection above has already run the loaders, which may have closed the connection,
        ' so the state is checked before closing.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Handler:
        If Err.Number <> 0 Then
            ' Shows the error number, then appends one line with date, time, number, Err.Erl and
            ' description to Error.log in the application folder; AppendAllText creates the file
            ' on first use.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path1 As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path1, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Discarding every key press keeps the month list selection-only, so its text is always one of
    ''' its items.
    ''' </summary>
    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' A month change clears the loaded receipt and, unless the placeholder "Selezionare" is shown,
    ''' relists the numbers; cancellafattura runs twice when ComboBox7 was already enabled.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        If ComboBox7.Enabled = True Then
            cancellafattura()
        End If

        If ComboBox9.Text <> "Selezionare" Then
            ComboBox7.Enabled = True
            cancellafattura()
            riempinumeri()
        End If
    End Sub
    Private Sub ComboBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox7.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Picking a receipt number loads it fully, then enables ComboBox8 and calls
    ''' controlloradiobutton.
    ''' </summary>
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
        Me.ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Loads the receipt, then stores its row count and its page count at 20 rows per page in the
    ''' form's NumeroRighe and NumPagine.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Subtracting 0.01 before truncating makes Int act as a ceiling: 20 rows give Int(1.99) =
        ' 1, 21 rows give Int(2.04) = 2, and 0 rows give Int(0.99) = 0 pages.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Me.Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the rate column of the four VAT rows in DataGridView2 from IvaRicFisc for receipt IDF
    ''' and passes the same four values to riempiiva; DataGridView2 must already have four rows, or
    ''' the fallback branch fails too.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Try
            Dim SSqlStr5 As Object

            SSqlStr5 = "SELECT iva1,iva2,iva3,iva4 FROM IvaRicFisc WHERE IDfattura=" & IDF & ""
            Dim dbcom5 As MySqlCommand = New MySqlCommand(SSqlStr5, objConnection)
            Dim files5 As MySqlDataReader = dbcom5.ExecuteReader()
            ' With no matching row, Read returns False and Item throws, which sends control to the
            ' catch and its fallback rates.
            files5.Read()
            DataGridView2.Rows(0).Cells(1).Value = files5.Item(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = files5.Item(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = files5.Item(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = files5.Item(3) & "%"

            riempiiva(files5.Item(0), files5.Item(1), files5.Item(2), files5.Item(3))

            files5.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the receipt chosen in ComboBox7 for the year in ComboBox1: payment and the ST, SIN and
    ''' SIM values, then VAT rates, the optional note, day, customer, lines and the Table01 text, in
    ''' that order.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo Err_Handler
        cancellafattura()
        Dim Comandosql As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Comandosql.Connection = objConnection
        ComboBox1.Enabled = True
        Dim dbs1 As MySqlCommand = New MySqlCommand("SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)", objConnection)
        dbs1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbs1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim files1 As MySqlDataReader = dbs1.ExecuteReader()
        files1.Read()
        ComboBox4.Text = files1.Item(0)
        TextBox15.Text = files1.Item(1)
        TextBox16.Text = files1.Item(2)
        TextBox17.Text = files1.Item(3)
        ' ARTIVA is kept as text; a non-empty value later decides whether the Table03RF note
        ' fields are shown.
        Dim arv As Object = (files1.Item(4)).ToString

        files1.Close()
        ' The receipt ID is the key for every following table, which is why it is read before the
        ' VAT, customer and line lookups.
        Dim dbs01 As MySqlCommand = New MySqlCommand("SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)", objConnection)
        dbs01.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbs01.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim filk1 As MySqlDataReader = dbs01.ExecuteReader()
        filk1.Read()
        Dim IDricevuta As Integer = filk1.Item(0)
        filk1.Close()

        RiempicomboIVA(IDricevuta)

        ' A NULL ARTIVA becomes an empty string through ToString, so the note controls are left
        ' unchanged.
        If arv <> "" Then
            Dim dbs5 As MySqlCommand = New MySqlCommand("SELECT CampoA1,Note1 FROM Table03RF WHERE Codice='" & IDricevuta & "'", objConnection)
            Dim files5 As MySqlDataReader = dbs5.ExecuteReader()
            files5.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True

            TextBox13.Text = (files5.Item(1)).ToString
            ComboBox6.Text = (files5.Item(0)).ToString
            files5.Close()
        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim dbs03 As MySqlCommand = New MySqlCommand("SELECT Giorno FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)", objConnection)
        dbs03.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbs03.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim filg As MySqlDataReader = dbs03.ExecuteReader()
        filg.Read()
        GIORNO = filg.Item(0)
        filg.Close()

        Dim C2 As Integer = 0
        Dim dbc11 As MySqlCommand = New MySqlCommand("SELECT count(*) FROM ClienteRicevutaFiscale WHERE Fattura = " & IDricevuta & "", objConnection)
        Dim dbr11 As MySqlDataReader = dbc11.ExecuteReader()
        dbr11.Read()
        Dim Quanticlientifattura As Integer = dbr11.Item(0)
        dbr11.Close()
        ' When a customer row exists, ComboBox8 gets its display text: with an empty RagSociale it
        ' is "Cognome Nome", otherwise "RagSociale (Cognome Nome)", for example "Ditta (Cognome
        ' Nome)".
        If Quanticlientifattura > 0 Then
            Dim dbs11 As MySqlCommand = New MySqlCommand("SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IDricevuta & "", objConnection)
            Dim filk11 As MySqlDataReader = dbs11.ExecuteReader()
            filk11.Read()
            If (filk11.Item(0)).ToString = "" Then
                ComboBox8.SelectedItem = (filk11.Item(1)).ToString & " " & (filk11.Item(2)).ToString
            Else
                ComboBox8.SelectedItem = (filk11.Item(0)).ToString & " (" & (filk11.Item(1)).ToString & " " & (filk11.Item(2)).ToString & ")"
            End If

            filk11.Close()
        Else
            ' With no customer row, a placeholder row with RagSociale 'Nessun Dato' and
            ' Intestazione 'R' is inserted, so the read below finds a row for this receipt.
            Dim StrSql As Object
            StrSql = "INSERT INTO ClienteRicevutaFiscale (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IDricevuta & ",'Nessun Dato','','','','','','','','','','','R')"
            Dim scrissql As MySqlCommand = New MySqlCommand(StrSql, objConnection)
            Dim lettorescrissql As MySqlDataAdapter = scrissql.ExecuteScalar()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' The text boxes are filled by column position, so the SELECT order matters; Intestazione
        ' at index 11 is selected but not copied.
        Dim dbs11x As MySqlCommand = New MySqlCommand("SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteRicevutaFiscale WHERE Fattura=" & IDricevuta & "", objConnection)
        Dim filk11x As MySqlDataReader = dbs11x.ExecuteReader()
        filk11x.Read()
        TextBox20.Text = (filk11x.Item(0)).ToString
        TextBox19.Text = (filk11x.Item(1)).ToString
        TextBox21.Text = (filk11x.Item(2)).ToString
        TextBox3.Text = (filk11x.Item(6)).ToString
        TextBox4.Text = (filk11x.Item(3)).ToString
        TextBox5.Text = (filk11x.Item(4)).ToString
        TextBox7.Text = (filk11x.Item(5)).ToString
        TextBox18.Text = (filk11x.Item(9)).ToString
        TextBox8.Text = (filk11x.Item(7)).ToString
        TextBox9.Text = (filk11x.Item(8)).ToString
        TextBox22.Text = (filk11x.Item(10)).ToString
        filk11x.Close()

        ' C2 is set just before the test, so riempicampicliente always runs.
        C2 = 1
        If C2 = 1 Then
            riempicampicliente()
        End If
        ' riempirighefattura handles its own errors and closes the connection when it succeeds,
        ' hence the reopen that follows.
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Only the first CampoA8 found for this receipt is shown in TextBox23.
        Dim dbc01 As MySqlCommand = New MySqlCommand("SELECT count(CampoA8) FROM Table01 WHERE CampoA7='" & IDricevuta & "'", objConnection)
        Dim dbr01 As MySqlDataReader = dbc01.ExecuteReader()
        dbr01.Read()
        Dim Datinonamm As Integer = dbr01.Item(0)
        dbr01.Close()
        If Datinonamm > 0 Then
            Dim con311 As MySqlCommand = New MySqlCommand("SELECT CampoA8 FROM Table01 WHERE CampoA7='" & IDricevuta & "'", objConnection)
            Dim row11 As MySqlDataReader = con311.ExecuteReader()
            row11.Read()
            TextBox23.Text = (row11.Item(0)).ToString
            row11.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path1 As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path1, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds DataGridView1 from the receipt's ContenutoRicevutaFiscale rows and sums them into
    ''' DataGridView2 per VAT row and DataGridView3 as totals; columns come by position from SELECT
    ''' *, so the table's column order matters.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim dbs02 As MySqlCommand
        Dim dbc02 As MySqlDataReader
        Dim quantirighefattura As Integer
        Dim sconto1 As Double = 0
        On Error GoTo Err_Handler
        Dim Sconto As Integer
        Dim Comandosql As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Comandosql.Connection = objConnection
        'ID CHE IDENTIFICA LA RICEVUTA FISCALE ====================================================================
        Dim dbs201 As MySqlCommand = New MySqlCommand("SELECT ID FROM RicevuteFiscali WHERE (Numero=@Numero AND Anno=@Anno)", objConnection)
        dbs201.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        dbs201.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim files201 As MySqlDataReader = dbs201.ExecuteReader()
        files201.Read()
        Dim IDricevuta As Integer = files201.Item(0)
        files201.Close()
        dbs02 = New MySqlCommand("SELECT count(*) FROM ContenutoRicevutaFiscale WHERE Fattura=" & IDricevuta & "", objConnection)
        dbc02 = dbs02.ExecuteReader()
        dbc02.Read()
        quantirighefattura = dbc02.Item(0)
        ' Rows are appended, not replaced; DataGridView2 gains four rows and DataGridView3 one on
        ' every call.
        If quantirighefattura > 0 Then DataGridView1.Rows.Add(quantirighefattura)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        dbc02.Close()
        dbs02 = New MySqlCommand("SELECT * FROM ContenutoRicevutaFiscale WHERE Fattura=" & IDricevuta & "", objConnection)
        dbc02 = dbs02.ExecuteReader()
        Dim J As Integer
        For J = 0 To quantirighefattura - 1
            dbc02.Read()
            '#### caricamento nel datagridview1
            DataGridView1.Rows(J).Cells(0).Value = (dbc02.Item(3)).ToString
            DataGridView1.Rows(J).Cells(1).Value = (dbc02.Item(4)).ToString
            DataGridView1.Rows(J).Cells(2).Value = (dbc02.Item(8)).ToString
            DataGridView1.Rows(J).Cells(3).Value = (dbc02.Item(2)).ToString
            Dim arrotondamento As Double
            arrotondamento = ((dbc02.Item(9)).ToString)
            Dim arrotondamento2 As Double
            Dim prezzonetto As Double
            arrotondamento2 = ((dbc02.Item(9)).ToString)
            DataGridView1.Rows(J).Cells(4).Value = Math.Round(arrotondamento, 2, MidpointRounding.AwayFromZero)
            ' Cell 5 is quantity times unit price, rounded half away from zero: 3 × 2.125 = 6.375
            ' becomes 6.38.
            arrotondamento = (dbc02.Item(4)) * (dbc02.Item(9))
            DataGridView1.Rows(J).Cells(5).Value = Math.Round(arrotondamento, 2, MidpointRounding.AwayFromZero)
            ' Column 6 holds a fraction; cell 6 shows it as a percentage (0.1 becomes 10) while
            ' sconto1 keeps the fraction for the net calculation.
            If dbc02.Item(6) = 0 Then
                DataGridView1.Rows(J).Cells(6).Value = "0"
                sconto1 = 0
            Else
                DataGridView1.Rows(J).Cells(6).Value = (dbc02.Item(6)) * 100

                sconto1 = dbc02.Item(6)
            End If
            DataGridView1.Rows(J).Cells(7).Value = dbc02.Item(7)

            arrotondamento = ((dbc02.Item(4) * dbc02.Item(5)) - dbc02.Item(7) + ((dbc02.Item(4) * dbc02.Item(5)) - dbc02.Item(7)) * dbc02.Item(6))
            ' A discount amount is applied once to the line total.
            ' Example: price 10, qty 3, amount 2, discount 10 gives (10 + (10 - 2/3) * 10/100) * 3
            ' - 2 = 30.8.
            If DataGridView1.Rows(J).Cells(7).Value <> 0 Then
                prezzonetto = arrotondamento2
                Dim RETP As Double = DataGridView1.Rows(J).Cells(7).Value
                Dim REQTY As Double = DataGridView1.Rows(J).Cells(1).Value
                ' Converting to Integer makes the percentage a whole number before it is applied.
                Dim SAP As Integer = sconto1 * 100
                Dim imponibilesenzasconto As Double
                Dim provvigioni As Double
                imponibilesenzasconto = Math.Round(prezzonetto * REQTY - RETP, 2, MidpointRounding.AwayFromZero)
                provvigioni = Math.Round((imponibilesenzasconto) * SAP / 100, 2, MidpointRounding.AwayFromZero)
                Dim imponibilesenzaextr As Object
                imponibilesenzaextr = Math.Round(((prezzonetto + (prezzonetto - RETP / REQTY) * SAP / 100) * REQTY - RETP), 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows(J).Cells(8).Value = imponibilesenzaextr
            Else
                ' Example: price 10, discount 10, qty 3 gives Round(10 + 1) * 3 = 33.
                Sconto = sconto1 * 100
                With DataGridView1.Rows(J).Cells(8)
                    .Value = Math.Round(arrotondamento2 + (arrotondamento2 * (Sconto / 100)) - DataGridView1.Rows(J).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(J).Cells(1).Value
                End With
            End If
            Dim posizone As Integer = 0
            Dim viva As Integer
            ' The shown percentage is matched against FIVA1–FIVA4 as numbers; with no match
            ' posizone stays 0 and the line goes to the first row, and if two FIVA values are
            ' equal the first case wins.
            Select Case DataGridView1.Rows(J).Cells(6).Value.ToString
                Case FIVA1
                    posizone = 0
                    viva = FIVA1
                Case FIVA2
                    posizone = 1
                    viva = FIVA2
                Case FIVA3
                    posizone = 2
                    viva = FIVA3
                Case FIVA4
                    posizone = 3
                    viva = FIVA4
            End Select
            ' Each DataGridView2 row collects gross (cell 5), amount (cell 7) and net (cell 8);
            ' empty cells start as Nothing and count as zero in the late-bound addition.
            DataGridView2.Rows(posizone).Cells(0).Value = (DataGridView2.Rows(posizone).Cells(0).Value + DataGridView1.Rows(J).Cells(5).Value) * 1
            ' Multiplying by 1 turns the cell value into a number, so + adds instead of joining
            ' strings.
            DataGridView2.Rows(posizone).Cells(2).Value = DataGridView2.Rows(posizone).Cells(2).Value + DataGridView1.Rows(J).Cells(7).Value * 1
            DataGridView2.Rows(posizone).Cells(3).Value = (DataGridView2.Rows(posizone).Cells(3).Value + DataGridView1.Rows(J).Cells(8).Value) * 1
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(J).Cells(7).Value * 1
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(J).Cells(8).Value * 1

            ' sistemadecimaliLOAD runs after the totals, so they are summed from row J's values
            ' before that call.
            sistemadecimaliLOAD(J)
        Next
        dbc02.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
' Errors here are reported and logged inside this method, so riempifattura continues with its
' remaining steps after a failure in the lines.
Err_Handler:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path1 As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(path1, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
End Class
