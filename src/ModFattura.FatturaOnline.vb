' Reads and writes invoices in a MySQL database whose host, database, user, password, store count,
' store number and Circuito value all come from text boxes on the Principale form. The combo and
' text-box handlers keep the form's buttons and radio buttons in step with what has been entered,
' and UpFatturaOnLine then reads that state. The radio button left checked by
' TextBox21_TextChanged becomes the customer's Intestazione code, and the grid rows become invoice
' lines. UpFatturaOnLine writes the invoice, its customer, its lines and its Table01 and Table03
' rows inside one transaction, while SbloccaFattureOnline separately resets the Blocco value for
' the same Circuito.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Partial Public Class ModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set back to 0 only after UpFatturaOnLine commits; a failed save leaves it unchanged.
    ''' </summary>
    Dim Immediata As Integer

    ''' <summary>
    ''' Swallowing every key press means the user can only pick a ComboBox10 item, never type one;
    ''' its text goes to the Numerazione column of new invoices.
    ''' </summary>
    Private Sub ComboBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        e.Handled = True
    End Sub
    Private Sub ComboBox10_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        riempicombofatture()
    End Sub
    ''' <summary>
    ''' Decides the heading from which of the RagSociale, Cognome and Nome boxes (TextBox20,
    ''' TextBox19, TextBox21) are filled; UpFatturaOnLine writes 'R' to Intestazione when
    ''' RadioButton1 is checked and 'CN' otherwise. It runs only when TextBox21 changes, so edits to
    ''' the other two boxes take effect at the next change to TextBox21.
    ''' </summary>
    Private Sub TextBox21_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        ' All three filled: both radio buttons are shown, the user picks, and the previous choice
        ' stays checked.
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
        ' Called after every branch, so it sees the radio buttons in their final state.
        controlloradiobutton()
    End Sub
    ''' <summary>
    ''' Swallowing keys means ComboBox2 can only change by picking from its list.
    ''' </summary>
    Private Sub ComboBox2_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Button5 is enabled only when all six fields are non-empty, TextBox14 (read into totfatt)
    ''' does not exceed TextBox12 (manca), and manca is not negative. Example: TextBox14 120 and
    ''' TextBox12 150 enable it; 160 and 150 disable it.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Because errors are resumed, a box that cannot be read as a number leaves its variable at
        ' 0 instead of raising. For example, a non-numeric TextBox14 makes totfatt 0, so the
        ' result then depends only on manca being at least 0.
        On Error Resume Next
        Dim totfatt As Double
        Dim manca As Double
        totfatt = TextBox14.Text
        manca = TextBox12.Text
        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" Then
            If totfatt <= manca And manca >= 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Writes one invoice and everything linked to it inside a single transaction: the Fatture row,
    ''' its ClienteFattura row, one ContenutoFattura row per grid row, a Table01 row and, when
    ''' ComboBox6 is shown, a Table03 row whose ID is then written back into the invoice's ARTIVA.
    ''' Any error jumps to ErrorHandler, which closes the connection, shows a message and appends to
    ''' Error.log. The method returns normally in both cases, so the caller gets no result to check.
    ''' </summary>
    Private Sub UpFatturaOnLine()
        Dim oldnumerazione As String
        Dim sconto As Double
        Dim quantità1 As String
        Dim aliquotacontenuto As Integer
        Dim prezzo As Double
        Dim CreaCampi As String
        Dim CreaCampiValori As String
        Dim CsVuoto As String
        Dim varr1 As String
        Dim varr2 As String
        Dim varr5 As String
        Dim varr6 As String
        Dim varr7 As String
        Dim varr11 As String
        Dim varr12 As String
        Dim varr13 As String
        Dim varr16 As String
        Dim Query As String
        Dim varr31 As String
        Dim varr32 As String
        Dim varr33 As String
        Dim varr34 As String
        Dim varr80 As String
        Dim varr85 As Integer
        Dim varr86 As String
        Dim varr87 As String
        Dim varr88 As String
        Dim varr90 As String
        Dim vario As String
        Dim ProgressivoId As Integer
        Dim ProgressivoCampoA1 As String
        ' Connection settings are read from the Principale form on every call, so changes made
        ' there apply to the next save.
        Dim southwindSconnectionString As String = "Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;"
        Dim Conn As New MySqlConnection(southwindSconnectionString)
        Dim tr As MySqlTransaction = Nothing
        ' Everything after this point fails into ErrorHandler, including opening the connection
        ' and the numeric conversions.
        On Error GoTo ErrorHandler

        CsVuoto = ""
        varr32 = CsVuoto
        vario = CsVuoto
        varr1 = CsVuoto
        varr2 = CsVuoto
        varr5 = CsVuoto
        varr6 = CsVuoto
        varr7 = CsVuoto
        varr11 = CsVuoto
        varr12 = CsVuoto
        varr13 = CsVuoto
        ProgressivoCampoA1 = CsVuoto
        oldnumerazione = CsVuoto

        If Conn.State = ConnectionState.Closed Then
            Conn.Open()
        End If
        If Conn.State = ConnectionState.Closed Then
            Conn.Open()
        End If
        tr = Conn.BeginTransaction()

        ' CInt turns the TextBox1, ComboBox9 and ComboBox1 values into whole numbers before they
        ' are concatenated into the INSERT as Giorno, Mese and Anno; non-numeric text raises and
        ' goes to ErrorHandler. sconto carries the ComboBox1 value that is written to Anno.
        varr16 = CInt(TextBox1.Text)
        varr85 = CInt(ComboBox9.Text)
        sconto = CInt(ComboBox1.Text)
        CreaCampi = String.Empty
        CreaCampiValori = String.Empty

        Dim ContaNegozio As Integer

        ' Builds one NegozioN column per store, up to TextBoxNMaxFatture. The store whose number
        ' is in TextBoxNegozioFatture gets that number as its value and every other store gets
        ' '0'. Example: max 3 and store 2 give columns ,Negozio1,Negozio2,Negozio3 and values
        ' ,'0','2','0'. A max below 1 adds no store columns.
        For ContaNegozio = 1 To Int(Principale.TextBoxNMaxFatture.Text)
            CreaCampi = CreaCampi & ",Negozio" & ContaNegozio

            If ContaNegozio = Int(Principale.TextBoxNegozioFatture.Text) Then
                CreaCampiValori = CreaCampiValori & ",'" & ContaNegozio & "'"
            Else
                CreaCampiValori = CreaCampiValori & ",'0'"
            End If
        Next


        'Nuova Numerazione Fatture 2014
        Query = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" & CreaCampi & ") VALUES (@Numero," & varr16 & "," & varr85 & "," & sconto & ",@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@Circuito,'MOD'" & CreaCampiValori & ")"
        ' Operazione is fixed to 'MOD' for invoices written here, and the store columns and values
        ' built above are appended to both lists in the same order.
        Dim cmd_databaseT As New MySqlCommand(Query, Conn)
        cmd_databaseT.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd_databaseT.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        cmd_databaseT.Parameters.AddWithValue("@ST", TextBox15.Text.Replace(",", "."))
        cmd_databaseT.Parameters.AddWithValue("@SIN", TextBox16.Text.Replace(",", "."))
        cmd_databaseT.Parameters.AddWithValue("@SIM", TextBox17.Text.Replace(",", "."))
        cmd_databaseT.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        cmd_databaseT.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        cmd_databaseT.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        ' ExecuteScalar only runs the INSERT; the new ID is taken afterwards from the command's
        ' LastInsertedId.
        Dim da As MySqlDataAdapter = cmd_databaseT.ExecuteScalar
        ' The new row is read back by Numero, Anno, Numerazione and Circuito; the ID used is the
        ' one generated by the insert above.
        Query = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=" & sconto & " AND Numerazione=@Numerazione AND Circuito=@Circuito"
        Dim cmd_databaseT1 As New MySqlCommand(Query, Conn)
        cmd_databaseT1.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd_databaseT1.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        cmd_databaseT1.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim myReaderT1 As MySqlDataReader
        myReaderT1 = cmd_databaseT1.ExecuteReader
        myReaderT1.Read()
        ' varr88 holds the ID as text and is concatenated directly into the Fattura value of the
        ' customer and line inserts.
        varr88 = cmd_databaseT.LastInsertedId
        myReaderT1.Close()

        varr34 = CsVuoto

        If varr34 = "0" Then
        End If

        vario = CsVuoto
        ' Any state other than RadioButton1 checked produces 'CN'.
        If RadioButton1.Checked = True Then
            vario = "R"
        Else
            vario = "CN"
        End If

        Query = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione,Circuito) VALUES (" & varr88 & ",@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,'" & vario & "',@Circuito)"

        Dim cmd_databaseT2 As New MySqlCommand(Query, Conn)
        cmd_databaseT2.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Cognome", TextBox19.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Nome", TextBox21.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Via", TextBox4.Text)
        cmd_databaseT2.Parameters.AddWithValue("@N", TextBox5.Text)
        cmd_databaseT2.Parameters.AddWithValue("@CAP", TextBox7.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Citta", TextBox3.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Piva", TextBox8.Text)
        cmd_databaseT2.Parameters.AddWithValue("@CF", TextBox9.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Stato", TextBox18.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Provincia", TextBox22.Text)
        cmd_databaseT2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim da2 As MySqlDataAdapter = cmd_databaseT2.ExecuteScalar

        Dim ContaRighe As Integer
        ' With zero grid rows, the invoice and its customer are still saved with no lines. Cells
        ' are read by position, so reordering the grid columns changes what lands in each field.
        For ContaRighe = 0 To DataGridView1.RowCount - 1
            ' Mapping: cell 3 to Descrizione, 0 to Un, 1 to Quantità, 2 to CODICE, 4 to PrezzoUni,
            ' 6 to AliquotaIVA, 7 to Sconto and 9 to Prez3. Variable names do not follow the
            ' columns: quantità1 carries PrezzoUni and prezzo carries AliquotaIVA.
            varr80 = DataGridView1.Rows(ContaRighe).Cells(3).Value
            varr90 = DataGridView1.Rows(ContaRighe).Cells(0).Value
            varr86 = DataGridView1.Rows(ContaRighe).Cells(1).Value
            varr87 = DataGridView1.Rows(ContaRighe).Cells(2).Value
            quantità1 = DataGridView1.Rows(ContaRighe).Cells(4).Value

            aliquotacontenuto = DataGridView1.Rows(ContaRighe).Cells(6).Value
            varr31 = DataGridView1.Rows(ContaRighe).Cells(7).Value
            varr33 = DataGridView1.Rows(ContaRighe).Cells(9).Value
            ' Shows the index of the row currently being written.
            Label12.Text = ContaRighe
            prezzo = DataGridView1.Rows(ContaRighe).Cells(6).Value
            Query = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Circuito,Prez3) VALUES (" & varr88 & ",@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice,@Circuito,@Prez3)"

            Dim cmd_databaseT9 As New MySqlCommand(Query, Conn)
            cmd_databaseT9.Parameters.AddWithValue("@Descrizione", varr80)
            cmd_databaseT9.Parameters.AddWithValue("@Un", varr90)
            ' Commas become dots so decimals reach MySQL with a dot separator; for example, 12,50
            ' is sent as 12.50. A cell that yields Nothing makes Replace raise, which sends
            ' control to ErrorHandler.
            cmd_databaseT9.Parameters.AddWithValue("@Quantita", varr86.Replace(",", "."))
            cmd_databaseT9.Parameters.AddWithValue("@PrezzoUni", quantità1.Replace(",", "."))
            cmd_databaseT9.Parameters.AddWithValue("@AliquotaIVA", prezzo.ToString.Replace(",", "."))
            cmd_databaseT9.Parameters.AddWithValue("@Sconto", varr31.Replace(",", "."))
            cmd_databaseT9.Parameters.AddWithValue("@Codice", varr87)
            cmd_databaseT9.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            cmd_databaseT9.Parameters.AddWithValue("@Prez3", varr33.Replace(",", "."))
            Dim da12 As MySqlDataAdapter = cmd_databaseT9.ExecuteScalar
        Next

        ' Table01 and Table03 are keyed on varr88, the invoice inserted above.
        Query = "SELECT max(ID) FROM Fatture WHERE Circuito=@Circuito"
        Dim cmd_databaseT3 As New MySqlCommand(Query, Conn)
        cmd_databaseT3.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim myReaderT2 As MySqlDataReader
        myReaderT2 = cmd_databaseT3.ExecuteReader
        myReaderT2.Read()
        ProgressivoId = varr88
        myReaderT2.Close()

        Dim user271 As String


        user271 = TextBox23.Text


        ' Table01 receives the invoice ID in CampoA1 and the TextBox23 text in CampoA2.
        Query = "INSERT INTO Table01 (CampoA1,CampoA2,Circuito) VALUES ('" & ProgressivoId & "',@CampoA2,@Circuito)"

        Dim cmd_databaseT4 As New MySqlCommand(Query, Conn)
        cmd_databaseT4.Parameters.AddWithValue("@CampoA2", user271)
        cmd_databaseT4.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim da3 As MySqlDataAdapter = cmd_databaseT4.ExecuteScalar

        ' The Table03 row and the ARTIVA rewrite happen only while ComboBox6 is visible; otherwise
        ' ARTIVA keeps the ComboBox6 text written by the first INSERT.
        If ComboBox6.Visible = True Then
            Dim note111 As String = CsVuoto
            Dim des As String = CsVuoto

            note111 = ComboBox6.Text

            ' The apostrophe is replaced in the text box itself, so the user sees the change even
            ' if the save later fails.
            TextBox13.Text = TextBox13.Text.Replace("’", "'")
            des = TextBox13.Text

            Query = "INSERT INTO Table03 (Codice,CampoA1,Note1,Circuito) VALUES ('" & ProgressivoId.ToString & "',@CampoA1,@Note1,@Circuito)"

            Dim cmd_databaseT10 As New MySqlCommand(Query, Conn)
            cmd_databaseT10.Parameters.AddWithValue("@CampoA1", note111)
            cmd_databaseT10.Parameters.AddWithValue("@Note1", des)
            cmd_databaseT10.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim da16 As MySqlDataAdapter = cmd_databaseT10.ExecuteScalar

            ' The new Table03 row is located again by Codice and Circuito; if several rows share
            ' that Codice, whichever row the server returns first is used.
            Query = "SELECT ID FROM Table03 WHERE Codice='" & ProgressivoId & "' AND Circuito=@Circuito"
            Dim cmd_databaseT5 As New MySqlCommand(Query, Conn)
            cmd_databaseT5.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim myReaderT3 As MySqlDataReader
            myReaderT3 = cmd_databaseT5.ExecuteReader
            myReaderT3.Read()
            ProgressivoCampoA1 = myReaderT3(0)
            myReaderT3.Close()

            ' ARTIVA, first filled with the ComboBox6 text, is replaced by the Table03 row's ID,
            ' so the invoice refers to that row through it.
            Query = "UPDATE Fatture SET ARTIVA=@ARTIVA WHERE ID=" & ProgressivoId & " AND Circuito=@Circuito"

            Dim cmd_databaseT11 As New MySqlCommand(Query, Conn)
            cmd_databaseT11.Parameters.AddWithValue("@ARTIVA", ProgressivoCampoA1.ToString)
            cmd_databaseT11.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim da17 As MySqlDataAdapter = cmd_databaseT11.ExecuteScalar
        End If

        ' Reached only when every statement above has succeeded; nothing in the transaction is
        ' kept before this point.
        tr.Commit()
        If Conn.State = ConnectionState.Open Then
            Conn.Close()
        End If
        Immediata = 0

        'CODICE ERRORE
ErrorHandler:
        ' Reached both by falling through after a successful save, where Err.Number is 0 and
        ' nothing happens, and by a jump from any failure.
        If Err.Number = 0 Then

        Else
            ' Closing the connection also closes any open reader and discards the uncommitted
            ' transaction.
            If Conn.State = ConnectionState.Open Then
                Conn.Close()
            End If

            ' The user sees only the error number; the description goes to Error.log in the
            ' application's startup folder, as one appended line per error.
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim s As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(s, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Counts the TABBloccoFatture rows for this Circuito and, if there is at least one, sets
    ''' Blocco to '0' on all of them. With no rows, nothing is written or created. Any exception
    ''' closes the connection and produces the same message and Error.log line as UpFatturaOnLine.
    ''' </summary>
    Private Sub SbloccaFattureOnline()
        Dim southwindSconnectionString As String = "Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;"
        Dim Conn As New MySqlConnection(southwindSconnectionString)

        Dim Query As String
        Dim cmd_databased12 As MySqlCommand
        Dim cmd_databased11 As MySqlCommand
        Dim myReaderFatture12 As MySqlDataReader
        Dim CountFatture As Integer
        Dim da11 As MySqlDataAdapter
        Try
            If Conn.State = ConnectionState.Closed Then
                Conn.Open()
            End If

            Query = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "

            cmd_databased12 = New MySqlCommand(Query, Conn)
            cmd_databased12.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            myReaderFatture12 = cmd_databased12.ExecuteReader
            myReaderFatture12.Read()
            CountFatture = myReaderFatture12(0)
            myReaderFatture12.Close()

            If CountFatture > 0 Then

                Query = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"

                cmd_databased11 = New MySqlCommand(Query, Conn)
                cmd_databased11.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                da11 = cmd_databased11.ExecuteScalar
            End If


            '------------------------------------------------
            If Conn.State = ConnectionState.Open Then
                Conn.Close()
            End If

        Catch myerror As Exception
            If Conn.State = ConnectionState.Open Then
                Conn.Close()
            End If

            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim s As String = System.Windows.Forms.Application.StartupPath & "\Error.log"
            System.IO.File.AppendAllText(s, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Erl() & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)

        End Try

    End Sub
    ''' <summary>
    ''' Rewrites TextBox14 as TextBox12 × TextBox10 ÷ 100 × TextBox14, rounded to 2 decimals with
    ''' halves away from zero. It then adds the ComboBox3 percentage and compares the result with
    ''' TextBox12 × TextBox10 to enable or disable Button5 and Button2. The boxes are converted
    ''' implicitly and there is no error handler, so non-numeric text raises an exception here.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim manca As Double
        Dim totfatt As Double
        Dim tot As Double
        Dim sc As Integer
        Dim iva As Double
        Dim ivatot As Double
        Dim pr As Double

        manca = TextBox14.Text
        tot = TextBox10.Text
        totfatt = TextBox12.Text
        ' Example: TextBox12 3, TextBox10 12.5 and TextBox14 20 give 3 × 12.5 / 100 × 20 = 7.5,
        ' which replaces TextBox14.
        ivatot = Math.Round(totfatt * tot / 100 * manca, 2, MidpointRounding.AwayFromZero)
        TextBox14.Text = ivatot
        ' sc takes the ComboBox3 value only when it equals one of Principale.IVA1 to IVA4; any
        ' other text leaves sc at 0, so no percentage is added.
        Select Case ComboBox3.Text

            Case Is = Principale.IVA1.Text
                sc = Principale.IVA1.Text
            Case Is = Principale.IVA2.Text
                sc = Principale.IVA2.Text
            Case Is = Principale.IVA3.Text
                sc = Principale.IVA3.Text
            Case Is = Principale.IVA4.Text
                sc = Principale.IVA4.Text
        End Select

        ' Continuing the example with sc 22: pr = 7.5 + 7.5 / 100 × 22 = 9.15, and iva = 3 × 12.5
        ' = 37.5. Since pr ≤ iva, both buttons are enabled.
        pr = TextBox14.Text * 1 + TextBox14.Text * 1 / 100 * sc
        iva = TextBox12.Text * 1 * TextBox10.Text


        If pr <= iva Or pr = iva Then
            Button5.Enabled = True
            Button2.Enabled = True
        Else
            Button5.Enabled = False
            Button2.Enabled = False
        End If


        ' A second run would start from the already rewritten TextBox14; disabling Button9 here
        ' blocks that.
        Button9.Enabled = False
    End Sub


    ''' <summary>
    ''' DateTimePicker1 can be used only while CheckBox4 is ticked.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            DateTimePicker1.Enabled = True
        Else
            DateTimePicker1.Enabled = False
        End If
    End Sub


End Class
