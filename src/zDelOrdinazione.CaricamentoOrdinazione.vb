' Loads a stored order from MySQL into this form, driven by the year, month and number combo
' boxes. Choosing a month fills ComboBox7 with that month's order numbers, and choosing a number
' runs caricadatifattura. That calls riempifattura, which reads the order header, VAT rates,
' customer data and validity. riempifattura then calls riempirighefattura, which fills the line
' grid and adds up the totals grids. All methods share the form-level objConnection, open it if
' closed, and close it when they finish, so nested calls may reopen it.
Imports MySql.Data.MySqlClient
Imports System.Math

Partial Public Class zDelOrdinazione
    Inherits System.Windows.Forms.Form

    Private Sub riempinumeri()
        ' Control always reaches the errore label, even on success; there Err.Number is zero, so
        ' the report block runs only after a real error.
        On Error GoTo errore
        Dim command As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command.Connection = objConnection
        Dim conta As Integer
        Dim query As String = "SELECT count(*) FROM Ordinazioni WHERE Anno=@Anno AND Mese=@Mese"
        Dim commandR As New MySqlCommand(query, objConnection)
        commandR.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        commandR.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        ' The count comes first so the loop below knows how many rows to read and so an empty
        ' month can be shown as disabled.
        Dim READER As MySqlDataReader = commandR.ExecuteReader
        READER.Read()
        conta = READER(0)
        READER.Close()
        ' Items are cleared before the branch, so a month with no orders leaves ComboBox7 empty
        ' rather than showing the previous month's numbers.
        ComboBox7.Items.Clear()
        If conta <> 0 Then
            query = "SELECT Numero FROM Ordinazioni WHERE Anno=@Anno AND Mese=@Mese"
            commandR = New MySqlCommand(query, objConnection)
            commandR.Parameters.AddWithValue("@Anno", ComboBox1.Text)
            commandR.Parameters.AddWithValue("@Mese", ComboBox9.Text)
            READER = commandR.ExecuteReader
            Dim i As Integer
            ' Exactly conta rows are read, matching the count taken just above for the same year
            ' and month.
            For i = 0 To conta - 1
                READER.Read()
                ComboBox7.Items.Add(READER(0))
            Next
            READER.Close()
            ' After Items.Clear the index is -1, so setting it to 0 raises
            ' ComboBox7_SelectedIndexChanged and loads the first order straight away; otherwise
            ' only a placeholder is shown and nothing loads.
            If ComboBox9.Enabled Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True
        Else
            ComboBox7.Text = "Nessuna ordinazione"
            ComboBox7.Enabled = False

        End If
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If (Err.Number) Then
            ' The message is shown, one line is appended to Error.log in the startup folder, and
            ' the method exits.
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim myPath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(myPath, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
            Exit Sub
        End If
    End Sub

    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' Swallowing every key makes the combo selectable from its list only, so its text always
        ' matches an item.
        e.Handled = True
    End Sub
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        ' cancellafattura runs when a number list is already active, and again below when a real
        ' month is picked, before riempinumeri rebuilds the list.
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
    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' The order is loaded first, then ComboBox8 is enabled and controlloradiobutton runs on
        ' the loaded data.
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        ' This sets the form-level NumeroRighe; riempirighefattura declares its own local variable
        ' with the same name and leaves this field unchanged.
        NumeroRighe = DataGridView1.RowCount
        ' Works out pages of 20 rows, rounding up: 20 rows gives Int(1.99) = 1, 21 rows gives
        ' Int(2.04) = 2, and 0 rows gives 0.
        NumPagine = Int(1 + DataGridView1.RowCount() / 20 - 0.01)
        Button6.Enabled = True
    End Sub
    ''' <summary>
    ''' Fills the rate column of DataGridView2's first four rows from the IvaOrdinazioni row for
    ''' this order ID, so it expects those rows to exist. The connection is left open for the
    ''' caller.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim command As MySqlCommand
        Dim READER As MySqlDataReader
        Dim QUERY = "SELECT iva1,iva2,iva3,iva4 FROM IvaOrdinazioni WHERE IDfattura=@IDfattura"
        Try
            command = New MySqlCommand(QUERY, objConnection)
            command.Parameters.AddWithValue("@IDfattura", IDF)
            READER = command.ExecuteReader
            ' If the order has no IVA row, Read returns False and READER(0) throws, so the Catch
            ' branch fills in the FIVA1–FIVA4 defaults instead.
            READER.Read()
            DataGridView2.Rows(0).Cells(1).Value = READER(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = READER(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = READER(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = READER(3) & "%"
            riempiiva(READER(0), READER(1), READER(2), READER(3))
            READER.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"
            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try
    End Sub


    Private Sub riempifattura()
        On Error GoTo errore
        ' Pulls every field of the order chosen in ComboBox7 into the form, matching on number and
        ' year only. The order ID is re-queried several times, and the connection is reopened
        ' between steps because called methods may close it.
        cancellafattura()
        Dim command As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command.Connection = objConnection
        ComboBox1.Enabled = True
        Dim QUERY As String = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"

        Dim command1 As MySqlCommand = New MySqlCommand(QUERY, objConnection)
        command1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        command1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim READER As MySqlDataReader
        READER = command1.ExecuteReader
        READER.Read()
        ComboBox4.Text = READER(0).ToString()
        TextBox15.Text = READER(1).ToString()
        TextBox16.Text = READER(2).ToString()
        TextBox17.Text = READER(3).ToString()
        TextBox23.Text = READER(5).ToString()
        ' Confermato is compared with the exact text "SI"; any other value leaves the box
        ' unchecked.
        If READER(6).ToString = "SI" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If
        ' ARTIVA is kept only to decide below whether the extra Table03 fields are shown; it is
        ' not displayed.
        Dim aiva = READER(4).ToString()
        READER.Close()

        Dim IDf As String = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        command1 = New MySqlCommand(IDf, objConnection)
        command1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        command1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim READERR As MySqlDataReader
        READERR = command1.ExecuteReader
        READERR.Read()
        Dim IDFA As Integer = READERR(0)
        READERR.Close()
        ' Runs before riempirighefattura, which also depends on the four DataGridView2 rows this
        ' fills.
        RiempicomboIVA(IDFA)
        If aiva <> "" Then
            Dim q3 As String = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice=@Codice"
            Dim command3 As MySqlCommand = New MySqlCommand(q3, objConnection)
            ' Table03 and Table01 use the order ID converted to a string as their key.
            command3.Parameters.AddWithValue("@Codice", CStr(IDFA))
            Dim READ3 As MySqlDataReader = command3.ExecuteReader
            READ3.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True
            TextBox13.Text = READ3(1).ToString()
            ComboBox6.Text = READ3(0).ToString()
            READ3.Close()
        End If


        ' RiempicomboIVA and earlier steps may leave the connection in either state, so it is
        ' checked again before the next query.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim goo As String = "SELECT Giorno FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim commandga As New MySqlCommand(goo, objConnection)
        commandga.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        commandga.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim READERg As MySqlDataReader = commandga.ExecuteReader
        READERg.Read()
        GIORNO = READERg(0)
        READERg.Close()

        Dim cont As Integer = 0
        Dim bb As String = "SELECT count(*) FROM ClienteOrdinazione WHERE Fattura = @Fattura"
        Dim c2 As MySqlCommand = New MySqlCommand(bb, objConnection)
        c2.Parameters.AddWithValue("@Fattura", IDFA)
        Dim rr As MySqlDataReader


        rr = c2.ExecuteReader
        rr.Read()
        Dim contcliente As Integer = rr(0)
        rr.Close()
        ' When no customer row exists, a placeholder row is inserted ('Nessun Dato', Intestazione
        ' 'R'), so the SELECT below always finds a row for this ID.
        If contcliente > 0 Then

            Dim b4 As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=@Fattura"
            Dim c4 As MySqlCommand = New MySqlCommand(b4, objConnection)
            c4.Parameters.AddWithValue("@Fattura", IDFA)
            Dim r4 As MySqlDataReader = c4.ExecuteReader

            r4.Read()
            ' The string is built in the same two formats used for ComboBox8 entries: "Cognome
            ' Nome" without a company name, or "RagSociale (Cognome Nome)" with one.
            If r4(0).ToString = "" Then
                ComboBox8.SelectedItem = r4(1).ToString() & " " & r4(2).ToString
            Else
                ComboBox8.SelectedItem = r4(0).ToString() & " (" & r4(1).ToString() & " " & r4(2).ToString() & ")"
            End If

            r4.Close()
        Else
            Dim b4 As String = "INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (@Fattura,'Nessun Dato','','','','','','','','','','','R')"
            Dim cmdda As New MySql.Data.MySqlClient.MySqlCommand(b4, objConnection)
            cmdda.Parameters.AddWithValue("@Fattura", IDFA)
            Dim da3 As MySqlDataAdapter = CType(cmdda.ExecuteScalar, MySql.Data.MySqlClient.MySqlDataAdapter)
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim q As String = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteOrdinazione WHERE Fattura=@Fattura"
        Dim cmd As New MySqlCommand(q, objConnection)
        cmd.Parameters.AddWithValue("@Fattura", IDFA)
        Dim dr As MySqlDataReader = cmd.ExecuteReader
        dr.Read()

        ' Column positions follow the SELECT list: 0 RagSociale, 1 Cognome, 2 Nome, 3 Via, 4 N, 5
        ' CAP, 6 Città, 7 Piva, 8 CF, 9 Stato, 10 Provincia; Intestazione (11) is not shown.
        TextBox20.Text = dr(0).ToString()
        TextBox19.Text = dr(1).ToString()
        TextBox21.Text = dr(2).ToString()
        TextBox3.Text = dr(6).ToString()
        TextBox4.Text = dr(3).ToString()
        TextBox5.Text = dr(4).ToString()
        TextBox7.Text = dr(5).ToString()
        TextBox18.Text = dr(9).ToString()
        TextBox8.Text = dr(7).ToString()
        TextBox9.Text = dr(8).ToString()
        TextBox22.Text = dr(10).ToString()
        dr.Close()

        ' cont is set to 1 just before the test, so riempicampicliente runs on every pass that
        ' gets this far.
        cont = 1

        If cont = 1 Then
            riempicampicliente()
        End If
        riempirighefattura()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        Dim qs As String = "SELECT count(CampoA4) FROM Table01 WHERE CampoA3=@CampoA3"
        Dim cms As MySqlCommand = New MySqlCommand(qs, objConnection)
        cms.Parameters.AddWithValue("@CampoA3", CStr(IDFA))
        Dim rs As MySqlDataReader = cms.ExecuteReader
        rs.Read()

        Dim cs As Integer = rs(0)
        rs.Close()
        ' When Table01 has a CampoA4 value for this order, it replaces the Validita text loaded
        ' earlier into TextBox23.
        If cs > 0 Then
            Dim qd As String = "SELECT CampoA4 FROM Table01 WHERE CampoA3=@CampoA3"
            Dim cmd2 As MySqlCommand = New MySqlCommand(qd, objConnection)
            cmd2.Parameters.AddWithValue("@CampoA3", CStr(IDFA))
            Dim read2 As MySqlDataReader = cmd2.ExecuteReader
            read2.Read()
            TextBox23.Text = read2(0).ToString()
            read2.Close()
        End If


        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
errore:
        If (Err.Number) Then
            ' Before reporting, the header reader and the connection are closed so the next load
            ' does not find them still open.
            If READER IsNot Nothing AndAlso Not READER.IsClosed Then READER.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim myPath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(myPath, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Builds one grid row per stored order line and adds up the per-rate totals (DataGridView2)
    ''' and grand totals (DataGridView3) as it goes.
    ''' </summary>
    Private Sub riempirighefattura()


        Dim sconto1 As Double = 0
        On Error GoTo Errore
        Dim command As New MySqlCommand
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        command.Connection = objConnection
        ' The order ID is looked up again from ComboBox7 and ComboBox1 rather than passed in by
        ' riempifattura.
        Dim IDf As String = "SELECT ID FROM Ordinazioni WHERE (Numero=@Numero AND Anno=@Anno)"
        Dim IDcommand1 As MySqlCommand = New MySqlCommand(IDf, objConnection)
        IDcommand1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        IDcommand1.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        Dim READERR As MySqlDataReader
        READERR = IDcommand1.ExecuteReader
        READERR.Read()
        Dim IDFA As Integer = READERR(0)
        READERR.Close()


        Dim q As String = "SELECT count(*) FROM ContenutoOrdinazione WHERE Fattura=@Fattura"
        Dim qry As New MySqlCommand(q, objConnection)
        qry.Parameters.AddWithValue("@Fattura", IDFA)
        Dim readerConta As MySqlDataReader

        Dim h As Integer
        Dim cambiotaglia As Integer
        ' This local hides the form-level NumeroRighe for the rest of the method.
        Dim NumeroRighe As Integer

        readerConta = qry.ExecuteReader
        readerConta.Read()

        NumeroRighe = readerConta(0)

        ' Rows are added up front from the count, and the loop below reads exactly that many
        ' records. DataGridView2 gets four rate rows and DataGridView3 one totals row.
        DataGridView1.Rows.Add(NumeroRighe)
        DataGridView2.Rows.Add(4)
        DataGridView3.Rows.Add(1)

        readerConta.Close()
        Dim dd As String = "SELECT * FROM ContenutoOrdinazione WHERE Fattura=@Fattura"
        Dim cmd As New MySqlCommand(dd, objConnection)
        cmd.Parameters.AddWithValue("@Fattura", IDFA)
        Dim da As MySqlDataReader = cmd.ExecuteReader
        For h = 0 To NumeroRighe - 1
            da.Read()
            ' SELECT * is read by position, so these indexes depend on ContenutoOrdinazione's
            ' column order: 2, 3, 4 quantity, 5, 6 discount fraction, 7 amount, 8, 10 unit price.
            DataGridView1.Rows(h).Cells(0).Value = da(3).ToString()
            DataGridView1.Rows(h).Cells(1).Value = da(4).ToString()
            DataGridView1.Rows(h).Cells(2).Value = da(8).ToString()
            DataGridView1.Rows(h).Cells(3).Value = da(2).ToString()
            Dim prezzoorig As Double = CDbl(da(10).ToString())
            Dim prezzosenzasconto As Double = CDbl(da(10).ToString())
            DataGridView1.Rows(h).Cells(4).Value = Math.Round(prezzoorig, 2, MidpointRounding.AwayFromZero)
            ' Cell 5 is quantity times unit price, for example 3 × 4.2 = 12.6.
            prezzoorig = da(4) * da(10)
            DataGridView1.Rows(h).Cells(5).Value = Math.Round(prezzoorig, 2, MidpointRounding.AwayFromZero)
            If da(6) = 0 Then
                DataGridView1.Rows(h).Cells(6).Value = "0"
                sconto1 = 0
            Else
                ' The stored fraction is shown as a percentage, so 0.1 is displayed as 10.
                DataGridView1.Rows(h).Cells(6).Value = da(6) * 100
                sconto1 = da(6)
            End If
            DataGridView1.Rows(h).Cells(7).Value = da(7)
            prezzoorig = da(4) * da(5) - da(7) + (da(4) * da(5) - da(7)) * da(6)


            ' With a nonzero amount in cell 7, that amount is spread across the units before the
            ' percentage is applied. Example: price 10, amount 5, quantity 2, 10%: (10 + (10 −
            ' 2.5) × 0.10) × 2 − 5 = 16.5.
            If DataGridView1.Rows(h).Cells(7).Value <> 0 Then
                Dim prezzounitario As Double = prezzosenzasconto
                Dim audio As Double = DataGridView1.Rows(h).Cells(7).Value
                Dim audio2 As Double = DataGridView1.Rows(h).Cells(1).Value
                ' The Integer conversion rounds to a whole percentage, so 0.22 becomes 22.
                Dim percentsconto1 As Integer = sconto1 * 100
                Dim porzione1 As Double = Math.Round(prezzounitario * audio2 - audio, 2, MidpointRounding.AwayFromZero)
                Dim porzionescontata As Double = Math.Round(porzione1 * percentsconto1 / 100, 2, MidpointRounding.AwayFromZero)
                Dim prezzofinale4 = Math.Round((prezzounitario + (prezzounitario - audio / audio2) * percentsconto1 / 100) * audio2 - audio, 2, MidpointRounding.AwayFromZero)

                DataGridView1.Rows(h).Cells(8).Value = prezzofinale4

            Else
                Dim percent As Integer = sconto1 * 100
                ' Without an amount, the percentage is applied to the unit price, rounded, then
                ' multiplied by quantity. Example: price 10, 20%, quantity 3: (10 + 2) × 3 = 36.
                DataGridView1.Rows(h).Cells(8).Value = (Math.Round(((prezzosenzasconto) + (prezzosenzasconto * (percent / 100))) - DataGridView1.Rows(h).Cells(7).Value, 2, MidpointRounding.AwayFromZero)) * DataGridView1.Rows(h).Cells(1).Value
            End If
            Dim select1 As Integer = 0
            ' The text in cell 6 picks which DataGridView2 row receives this line's totals; if it
            ' matches none of FIVA1–FIVA4, select1 stays 0 and the line adds to the first row.
            Select Case DataGridView1.Rows(h).Cells(6).Value.ToString
                Case FIVA1
                    select1 = 0
                    cambiotaglia = FIVA1
                Case FIVA2
                    select1 = 1
                    cambiotaglia = FIVA2
                Case FIVA3
                    select1 = 2
                    cambiotaglia = FIVA3
                Case FIVA4
                    select1 = 3
                    cambiotaglia = FIVA4
            End Select

            ' DataGridView2 columns 0, 2 and 3 collect cells 5, 7 and 8 for the chosen rate. An
            ' empty cell is Nothing, which VB treats as 0 in addition, so the first line starts
            ' each sum from zero.
            DataGridView2.Rows(select1).Cells(0).Value = (DataGridView2.Rows(select1).Cells(0).Value + DataGridView1.Rows(h).Cells(5).Value) * 1
            DataGridView2.Rows(select1).Cells(2).Value = DataGridView2.Rows(select1).Cells(2).Value + DataGridView1.Rows(h).Cells(7).Value * 1
            DataGridView2.Rows(select1).Cells(3).Value = (DataGridView2.Rows(select1).Cells(3).Value + DataGridView1.Rows(h).Cells(8).Value) * 1
            ' DataGridView3 keeps grand totals of cells 7 and 8 over all lines.
            DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + DataGridView1.Rows(h).Cells(7).Value * 1
            DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + DataGridView1.Rows(h).Cells(8).Value * 1
            ' sistemadecimaliLOAD runs once for each row, after that row's values have been added
            ' to the totals.
            sistemadecimaliLOAD(h)
        Next

        da.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
ERRORE:
        ' Only the ID reader is closed here; the connection is closed and the error reported and
        ' logged in the same format as the other methods.
        If (Err.Number) Then
            If READERR IsNot Nothing AndAlso Not READERR.IsClosed Then READERR.Close()
            If objConnection.State = ConnectionState.Open Then objConnection.Close()
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim myPath As String = Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(myPath, DateTime.Now.Day.ToString() & "/" & DateTime.Now.Month.ToString() & "/" & DateTime.Now.Year.ToString() & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
            Exit Sub
        End If
    End Sub

End Class
