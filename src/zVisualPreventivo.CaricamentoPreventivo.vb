' Loads a saved quote, chosen by number in ComboBox7 and year in ComboBox1, into the form. It
' fills the header fields, the customer, the line grid DataGridView1, the per-rate VAT summary
' DataGridView2 and the totals row DataGridView3. riempifattura drives the load: it looks up the
' quote ID, calls RiempicomboIVA for the four rates and riempirighefattura for the lines, and
' riempirighefattura calls sistemadecimaliLOAD after each line. All queries share objConnection,
' so each reader is closed before the next query runs, and closed connections are reopened first.
' riempifattura and riempirighefattura report and log their own errors, and RiempicomboIVA falls
' back to default rates.
Imports System.IO

Partial Public Class zVisualPreventivo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by riempifattura from the quote's Giorno column.
    ''' </summary>
    Dim GIORNO As Integer


    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        caricadatifattura()
    End Sub
    ''' <summary>
    ''' Runs the whole load and then sizes the paging from the rows it produced. NumeroRighe is read
    ''' only after riempifattura, so it counts the loaded rows.
    ''' </summary>
    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount
        ' Counts pages of 20 rows, rounded up. 20 rows give Int(1 + 0.99) = 1 and 21 give Int(1 +
        ' 1.04) = 2. The 0.01 stops an exact multiple of 20 from adding a page, and 0 rows give 0.
        NumPagine = Int(1 + ((DataGridView1.RowCount / 20) - 0.01))
        Button6.Enabled = True

    End Sub
    ''' <summary>
    ''' Shows the quote's four VAT rates in column 1 of DataGridView2 rows 0 to 3 and passes the
    ''' same four values to riempiiva. Any exception, including a quote with no IvaPreventivi row,
    ''' switches to the FIVA1 to FIVA4 defaults instead.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim reader As MySql.Data.MySqlClient.MySqlDataReader = Nothing
        Try
            Dim query As String = "SELECT iva1,iva2,iva3,iva4 FROM IvaPreventivi WHERE IDfattura=" & IDF & ""
            Dim cmd = New MySql.Data.MySqlClient.MySqlCommand(query, objConnection)
            reader = cmd.ExecuteReader

            ' If no row matches, Read returns False and the reader(0) below throws, which sends
            ' control to the defaults in the Catch.
            reader.Read()

            DataGridView2.Rows(0).Cells(1).Value = reader(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = reader(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = reader(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = reader(3) & "%"
            riempiiva(reader(0), reader(1), reader(2), reader(3))
            reader.Close()
        Catch ex As Exception
            ' The reader must be closed here too, because riempifattura runs more queries on the
            ' same connection and it can carry only one open reader.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the header, the customer and the lines of the quote whose Numero and Anno are shown in
    ''' ComboBox7 and ComboBox1. The quote ID is read here, and riempirighefattura reads it again by
    ''' the same key. Steps run in a fixed order: header, VAT rates, Giorno, customer, lines, then
    ''' the Table01 value. Each query's reader is closed before the next query starts.
    ''' </summary>
    Private Sub riempifattura()
        ' Any error jumps to manage, which closes the connection (and the reader open on it),
        ' reports the error and leaves. Later steps are skipped.
        On Error GoTo manage

        cancellafattura()

        Dim commandselect As New MySql.Data.MySqlClient.MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        commandselect.Connection = objConnection
        Dim selectSQL As String
        Dim MySqlCmdSelect As MySql.Data.MySqlClient.MySqlCommand
        Dim MySqlReaderSelezione As MySql.Data.MySqlClient.MySqlDataReader
        Dim MySqlReaderSelectDati2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim ARTIVA As Object

        ' ComboBox4 and TextBox15 to TextBox17 take the raw values with no ToString. A NULL in
        ' Pagamento, ST, SIN or SIM therefore raises an error and jumps to manage, unlike the
        ' ToString fields read later.
        selectSQL = "SELECT Pagamento,ST,SIN,SIM,ARTIVA FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim MySqlCmdSelectDati2 As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        MySqlCmdSelectDati2.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        MySqlCmdSelectDati2.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        MySqlReaderSelectDati2 = MySqlCmdSelectDati2.ExecuteReader
        ' When no quote has this number and year, Read returns False and the indexing below raises
        ' the error that ends the load.
        MySqlReaderSelectDati2.Read()
        ComboBox4.Text = MySqlReaderSelectDati2(0)
        TextBox15.Text = MySqlReaderSelectDati2(1)
        TextBox16.Text = MySqlReaderSelectDati2(2)
        TextBox17.Text = MySqlReaderSelectDati2(3)
        ARTIVA = MySqlReaderSelectDati2(4).ToString

        MySqlReaderSelectDati2.Close()


        Dim IDfattura As Integer

        selectSQL = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim MySqlCmdSelectDatif As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        MySqlCmdSelectDatif.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        MySqlCmdSelectDatif.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim MySqlReaderSelectDatif As MySql.Data.MySqlClient.MySqlDataReader
        MySqlReaderSelectDatif = MySqlCmdSelectDatif.ExecuteReader
        MySqlReaderSelectDatif.Read()
        IDfattura = MySqlReaderSelectDatif(0)
        MySqlReaderSelectDatif.Close()

        ' RiempicomboIVA catches its own exceptions, so missing rates fall back to defaults and
        ' the load carries on.
        RiempicomboIVA(IDfattura)

        If ARTIVA <> "" Then

        End If

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        selectSQL = "SELECT Giorno FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim MySqlCmdSelectDati3 As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        MySqlCmdSelectDati3.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        MySqlCmdSelectDati3.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim MySqlReaderSelectDati3 As MySql.Data.MySqlClient.MySqlDataReader
        MySqlReaderSelectDati3 = MySqlCmdSelectDati3.ExecuteReader
        MySqlReaderSelectDati3.Read()

        ' CInt raises an error on a NULL Giorno, which sends control to manage and skips the
        ' customer and the lines.
        GIORNO = CInt(MySqlReaderSelectDati3(0))

        MySqlReaderSelectDati3.Close()

        Dim ok As Integer = 0
        ' The numeric ID is placed straight into the SQL text. Only the first ClientePreventivo
        ' row for the quote is read.
        selectSQL = "SELECT RagSociale,Cognome,Nome FROM ClientePreventivo WHERE Fattura=" & IDfattura & ""
        Dim MySqlCmdSelect2 As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        Dim MySqlReaderSelect2 As MySql.Data.MySqlClient.MySqlDataReader
        MySqlReaderSelect2 = MySqlCmdSelect2.ExecuteReader

        MySqlReaderSelect2.Read()
        ' The built label must match an item of ComboBox8 exactly. It is "RagSociale (Cognome
        ' Nome)" when both are set, "Cognome Nome" when RagSociale is empty, and RagSociale alone
        ' otherwise. It is selected once the reader is closed, because the selection runs
        ' riempidaticlienti, which reads on the same connection.
        Dim voce As String
        If MySqlReaderSelect2(0).ToString <> "" And MySqlReaderSelect2(1).ToString <> "" Then 'se c'è ragsociale
            voce = (MySqlReaderSelect2(0).ToString & " (" & MySqlReaderSelect2(1).ToString & " " & MySqlReaderSelect2(2).ToString & ")")
        ElseIf MySqlReaderSelect2(0).ToString = "" And MySqlReaderSelect2(1).ToString <> "" Then 'Se non c'è ragsociale ,carica in combo cognome e nome
            voce = (MySqlReaderSelect2(1).ToString & " " & MySqlReaderSelect2(2).ToString)
        Else
            voce = (MySqlReaderSelect2(0).ToString)
        End If

        MySqlReaderSelect2.Close()
        ComboBox8.SelectedItem = voce


        ' Reopened if it is closed, since code run by the ComboBox8 selection shares this
        ' connection.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' Columns are read by position, and their order differs from the order of the text boxes.
        ' Column 3 (Via) goes to TextBox5, column 4 (N) to TextBox4 and column 5 (CAP) to
        ' TextBox3.
        selectSQL = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClientePreventivo WHERE Fattura=" & IDfattura & ""
        Dim MySqlCmdSelect3 As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        Dim MySqlReaderSelect3 As MySql.Data.MySqlClient.MySqlDataReader
        MySqlReaderSelect3 = MySqlCmdSelect3.ExecuteReader
        MySqlReaderSelect3.Read()
        TextBox20.Text = MySqlReaderSelect3(0).ToString
        TextBox19.Text = MySqlReaderSelect3(1).ToString
        TextBox21.Text = MySqlReaderSelect3(2).ToString
        TextBox3.Text = MySqlReaderSelect3(5).ToString
        TextBox4.Text = MySqlReaderSelect3(4).ToString
        TextBox5.Text = MySqlReaderSelect3(3).ToString
        TextBox7.Text = MySqlReaderSelect3(6).ToString
        TextBox18.Text = MySqlReaderSelect3(7).ToString
        TextBox8.Text = MySqlReaderSelect3(8).ToString
        TextBox9.Text = MySqlReaderSelect3(9).ToString
        TextBox22.Text = MySqlReaderSelect3(10).ToString
        MySqlReaderSelect3.Close()
        ok = 1
        ' riempicampicliente runs once the customer text boxes hold the loaded values.
        If ok = 1 Then
            riempicampicliente()
        End If

        ' riempirighefattura handles its own errors and returns, so a failure there is reported by
        ' it and this method continues. It closes the connection when it finishes, so the check
        ' below reopens it.
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        Dim Rnumdati As Integer
        ' count(CampoA6) counts only non-NULL values. The ID is compared as quoted text against
        ' CampoA5.
        selectSQL = "SELECT count(CampoA6) FROM Table01 WHERE CampoA5='" & IDfattura & "'"
        Dim MySqlCmdSelectDati As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        Dim MySqlReaderSelectDati As MySql.Data.MySqlClient.MySqlDataReader
        MySqlReaderSelectDati = MySqlCmdSelectDati.ExecuteReader
        MySqlReaderSelectDati.Read()
        Rnumdati = CInt(MySqlReaderSelectDati(0))
        MySqlReaderSelectDati.Close()

        ' TextBox23 is set only when such a value exists, and only the first matching row is used.
        ' Otherwise the box keeps whatever it held before.
        If Rnumdati > 0 Then

            selectSQL = "SELECT CampoA6 FROM Table01 WHERE CampoA5='" & IDfattura & "'"
            MySqlCmdSelect = New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
            MySqlReaderSelezione = MySqlCmdSelect.ExecuteReader
            MySqlReaderSelezione.Read()
            TextBox23.Text = MySqlReaderSelezione(0).ToString
            MySqlReaderSelezione.Close()
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


' Keeps the normal path out of the handler below.
Exit Sub
manage:
        ' Closing the connection also ends any reader left open by the step that failed. The
        ' handler shows a message and then appends one line to Error.log in the application
        ' folder. That line holds day/month/year, hour:minute, the error number, Err.Erl, the form
        ' name and the description.
        If Err.Number Then
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Let's log the error
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If


    End Sub
    ''' <summary>
    ''' Builds the line rows of DataGridView1 for the selected quote. For each line it adds the net
    ''' amount, the discount and the VAT-inclusive amount to the matching VAT-rate row of
    ''' DataGridView2 and to the single totals row of DataGridView3. The rows are counted first and
    ''' added in one call, then filled by index while the lines are read one per pass.
    ''' </summary>
    Private Sub riempirighefattura()
        On Error GoTo manage
        Dim commandselect As New MySql.Data.MySqlClient.MySqlCommand

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        commandselect.Connection = objConnection
        Dim selectSQL As String
        Dim MySqlCmdSelect As MySql.Data.MySqlClient.MySqlCommand
        Dim MySqlReaderSelect As MySql.Data.MySqlClient.MySqlDataReader
        Dim MySqlReaderSelect2 As MySql.Data.MySqlClient.MySqlDataReader
        Dim MySqlCmdSelect2 As MySql.Data.MySqlClient.MySqlCommand
        Dim NumerodeldaRegistrare As Integer
        Dim IDfattura As Integer

        selectSQL = "SELECT ID FROM Preventivi WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim MySqlCmdSelectID As New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        MySqlCmdSelectID.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        MySqlCmdSelectID.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim MySqlReaderSelectID As MySql.Data.MySqlClient.MySqlDataReader
        MySqlReaderSelectID = MySqlCmdSelectID.ExecuteReader
        MySqlReaderSelectID.Read()
        IDfattura = MySqlReaderSelectID(0)
        MySqlReaderSelectID.Close()

        ' The count fixes both how many rows are added and how many times the loop below reads.
        selectSQL = "SELECT count(*) FROM ContenutoPreventivo WHERE Fattura=" & IDfattura & ""
        MySqlCmdSelect = New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        MySqlReaderSelect = MySqlCmdSelect.ExecuteReader()
        MySqlReaderSelect.Read()

        NumerodeldaRegistrare = CInt(MySqlReaderSelect(0))
        ' Rows.Add(count) throws when count is below 1, so a quote with no lines adds none. Rows
        ' are filled from index 0, so DataGridView1 must be empty on entry.
        If NumerodeldaRegistrare > 0 Then DataGridView1.Rows.Add(NumerodeldaRegistrare)
        ' Adds four VAT-rate rows and one totals row on every call. Rate rows are later picked by
        ' index 0 to 3.
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)
        MySqlReaderSelect.Close()

        Dim perciva As Double

        ' SELECT * is read by column position. Column 3 goes to cell 0, 4 (quantity) to cell 1, 8
        ' to cell 2 and 2 to cell 3. Column 10 is the unit price, 6 the VAT rate as a fraction and
        ' 7 the discount.
        selectSQL = "SELECT * FROM ContenutoPreventivo WHERE Fattura=" & IDfattura & ""
        MySqlCmdSelect2 = New MySql.Data.MySqlClient.MySqlCommand(selectSQL, objConnection)
        MySqlReaderSelect2 = MySqlCmdSelect2.ExecuteReader


        For c As Integer = 0 To NumerodeldaRegistrare - 1
            Dim sconnorm0 As Double
            Dim totrigheivato As Integer
            Dim sconnorm As Double
            Dim sconreale As Double
            Dim totriga As Double
            Dim imporeale As Double
            Dim imponibile As Double
            Dim ImpestoReale As Object
            Dim totcosto As Double
            Dim totivanosconto As Double

            MySqlReaderSelect2.Read()
            DataGridView1.Rows(c).Cells(0).Value = (MySqlReaderSelect2(3)).ToString
            DataGridView1.Rows(c).Cells(1).Value = (MySqlReaderSelect2(4)).ToString
            DataGridView1.Rows(c).Cells(2).Value = (MySqlReaderSelect2(8)).ToString
            DataGridView1.Rows(c).Cells(3).Value = (MySqlReaderSelect2(2)).ToString

            sconnorm0 = (MySqlReaderSelect2(10)).ToString
            imporeale = (MySqlReaderSelect2(10)).ToString

            ' Cell 4 is the unit price rounded to 2 places, with midpoints going away from zero,
            ' so 0.125 becomes 0.13.
            DataGridView1.Rows(c).Cells(4).Value = Math.Round(sconnorm0, 2, MidpointRounding.AwayFromZero)
            ' Net line total before discount and VAT. For example, quantity 3 at price 10 gives
            ' 30.
            totriga = (MySqlReaderSelect2(4) * MySqlReaderSelect2(10))
            DataGridView1.Rows(c).Cells(5).Value = Math.Round(totriga, 2, MidpointRounding.AwayFromZero)
            ' A rate stored as 0.22 is shown as 22 in cell 6 and kept as 0.22 in perciva.
            If MySqlReaderSelect2(6) = 0 Then
                DataGridView1.Rows(c).Cells(6).Value = "0"
                perciva = 0
            Else
                DataGridView1.Rows(c).Cells(6).Value = (MySqlReaderSelect2(6) * 100)
                perciva = CDbl(MySqlReaderSelect2(6))
            End If

            DataGridView1.Rows(c).Cells(7).Value = (MySqlReaderSelect2(7))
            ImpestoReale = ((MySqlReaderSelect2(4) * MySqlReaderSelect2(5)) - MySqlReaderSelect2(7)) + ((((MySqlReaderSelect2(4) * MySqlReaderSelect2(5)) - MySqlReaderSelect2(7)) * MySqlReaderSelect2(6)))

            ' Any nonzero discount, including one below 1 such as 0.50, takes this branch.
            If DataGridView1.Rows(c).Cells(7).Value <> 0 Then


                imponibile = sconnorm0
                sconnorm = (DataGridView1.Rows(c).Cells(7).Value)

                sconreale = (DataGridView1.Rows(c).Cells(1).Value)
                ' Stored as Integer, so the rate becomes a whole percentage: 0.22 gives 22.
                totrigheivato = (perciva * 100)
                totcosto = Math.Round(imponibile * sconreale - sconnorm, 2, MidpointRounding.AwayFromZero)
                totivanosconto = Math.Round(totcosto * totrigheivato / 100, 2, MidpointRounding.AwayFromZero)
                ' This equals (price × quantity − discount) × (1 + rate/100), so the discount
                ' comes off before VAT. Price 10, quantity 3, discount 6 and rate 22 give (10 +
                ' (10 − 2) × 0.22) × 3 − 6 = 29.28, which matches 24 + 22% = 29.28. A zero
                ' quantity makes discount/quantity infinite, so the result is NaN and no error is
                ' raised.
                ImpestoReale = Math.Round(((imponibile + ((imponibile - sconnorm / sconreale) * totrigheivato / 100)) * sconreale - sconnorm), 2, MidpointRounding.AwayFromZero)


                DataGridView1.Rows(c).Cells(8).Value = ImpestoReale

            Else


                Dim totrigheivato0 As Integer = (perciva * 100)
                ' Reached with no discount: the unit price with VAT times the quantity. For
                ' example, price 10, VAT 22 and quantity 3 give 12.20 × 3 = 36.60.
                DataGridView1.Rows(c).Cells(8).Value = Math.Round((imporeale + imporeale * (totrigheivato0 / 100)) - DataGridView1.Rows(c).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(c).Cells(1).Value


            End If


            Dim riga As Integer = 0
            Dim impostareale As Integer
            ' Matches the displayed rate against the four default rates to choose the summary row.
            ' A rate equal to none of them keeps riga at 0, so that line is added to the first
            ' row.
            Select Case DataGridView1.Rows(c).Cells(6).Value.ToString

                Case FIVA1
                    riga = 0
                    impostareale = FIVA1
                Case FIVA2
                    riga = 1
                    impostareale = FIVA2
                Case FIVA3
                    riga = 2
                    impostareale = FIVA3
                Case FIVA4
                    riga = 3
                    impostareale = FIVA4

            End Select


            ' Running sums per rate: column 0 holds net totals, column 2 discounts and column 3
            ' VAT-inclusive amounts. These cells hold the comma strings written by the previous
            ' pass, and adding a number converts them back using the current culture.
            DataGridView2.Rows(riga).Cells(0).Value = (DataGridView2.Rows(riga).Cells(0).Value + DataGridView1.Rows(c).Cells(5).Value) * 1
            DataGridView2.Rows(riga).Cells(2).Value = (DataGridView2.Rows(riga).Cells(2).Value + DataGridView1.Rows(c).Cells(7).Value) * 1
            DataGridView2.Rows(riga).Cells(3).Value = (DataGridView2.Rows(riga).Cells(3).Value + DataGridView1.Rows(c).Cells(8).Value) * 1
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(c).Cells(7).Value * 1)
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(c).Cells(8).Value * 1)
            ' Pads this row and every summary cell after each line. All of them are therefore
            ' comma strings again when the next line adds to them.
            sistemadecimaliLOAD(c)
        Next

        MySqlReaderSelect2.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If


Exit Sub
manage:
        ' Reports and logs the same way as riempifattura, then returns to the caller, which
        ' continues its own load.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Let's log the error
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
        End If

    End Sub
    ''' <summary>
    ''' Pads amounts to two decimals using a comma separator. It works on cells 4, 5, 7 and 8 of the
    ''' given DataGridView1 row, columns 0, 2 and 3 of the four DataGridView2 rows, and both
    ''' DataGridView3 cells. For example, "12,5" becomes "12,50", "12," becomes "12,00", "12"
    ''' becomes "12,00" and "12,50" stays as it is.
    ''' </summary>
    Private Sub sistemadecimaliLOAD(ByVal riga As Integer)

        Dim stringa As String
        Dim aggiunta As Object = ""
        Dim NumeroConvertito() As String
        ' A numeric cell becomes text through the current culture. The padding expects that text
        ' to use a comma for decimals, so with a point "12.5" would become "12.5,00".
        stringa = DataGridView1.Rows(riga).Cells(4).Value
        NumeroConvertito = Split(stringa, ",")

        ' Exactly one comma: one digit after it adds "0", none adds "00", and two or more are left
        ' as they are.
        If UBound(NumeroConvertito) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                aggiunta = "0"
            ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            ' No comma, or more than one, means the text is treated as a whole number and ",00" is
            ' appended.
            aggiunta = ",00"
        End If


        DataGridView1.Rows(riga).Cells(4).Value = stringa & aggiunta

        stringa = DataGridView1.Rows(riga).Cells(5).Value
        aggiunta = ""
        NumeroConvertito = Split(stringa, ",")


        If UBound(NumeroConvertito) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                aggiunta = "0"
            ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If


        DataGridView1.Rows(riga).Cells(5).Value = stringa & aggiunta

        stringa = DataGridView1.Rows(riga).Cells(7).Value
        aggiunta = ""
        NumeroConvertito = Split(stringa, ",")

        If UBound(NumeroConvertito) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                aggiunta = "0"
            ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If

        DataGridView1.Rows(riga).Cells(7).Value = stringa & aggiunta

        stringa = DataGridView1.Rows(riga).Cells(8).Value
        aggiunta = ""
        NumeroConvertito = Split(stringa, ",")


        If UBound(NumeroConvertito) = 1 Then
            If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                aggiunta = "0"
            ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                aggiunta = "00"
            Else
                aggiunta = ""
            End If
        Else
            aggiunta = ",00"
        End If

        DataGridView1.Rows(riga).Cells(8).Value = stringa & aggiunta

        stringa = ""
        ' Column 1 is skipped because it holds the rate text with "%" written by RiempicomboIVA.
        For c = 0 To 3
            For x = 0 To 3
                If x <> 1 Then

                    stringa = DataGridView2.Rows(c).Cells(x).Value
                    aggiunta = ""
                    NumeroConvertito = Split(stringa, ",")

                    If UBound(NumeroConvertito) = 1 Then
                        If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                            aggiunta = "0"
                        ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                            aggiunta = "00"
                        Else
                            aggiunta = ""
                        End If
                    Else
                        aggiunta = ",00"
                    End If

                    DataGridView2.Rows(c).Cells(x).Value = stringa & aggiunta
                End If

            Next

        Next
        stringa = ""
        ' Pads the two running totals in the single DataGridView3 row, the discounts and the
        ' VAT-inclusive amounts.
        For c = 0 To 1
            stringa = DataGridView3.Rows(0).Cells(c).Value
            aggiunta = ""
            NumeroConvertito = Split(stringa, ",")

            If UBound(NumeroConvertito) = 1 Then
                If stringa.LastIndexOf(",") = stringa.Length - 2 Then
                    aggiunta = "0"
                ElseIf stringa.LastIndexOf(",") = stringa.Length - 1 Then
                    aggiunta = "00"
                Else
                    aggiunta = ""
                End If
            Else
                aggiunta = ",00"
            End If
            DataGridView3.Rows(0).Cells(c).Value = stringa & aggiunta
        Next

    End Sub
End Class
