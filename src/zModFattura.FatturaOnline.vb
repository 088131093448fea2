' Part of an invoice form that keeps its controls in step with the entered data and saves an
' invoice to a MySQL database whose connection settings and "Circuito" value are read from text
' boxes on Principale. UpFatturaOnLine writes, in order, a header row into Fatture, the customer
' into ClienteFattura, one ContenutoFattura row per grid row, a Table01 row and, when ComboBox6 is
' shown, a Table03 row whose ID is then written back into the header's ARTIVA. Every row written
' carries the same Circuito value, and the later rows point at the header through the ID of its
' insert. SbloccaFattureOnline clears the block flag for that circuit. Both routines report
' failures with a message box and a line appended to Error.log.
Imports System.Net.Dns
Imports System.Data
Imports System.Net.Mail
Imports System.IO
Imports System.IO.Ports
Imports System.ComponentModel
Imports MySql.Data.MySqlClient
Imports System.Exception
Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 0 only after an invoice has been saved and committed; a failed save leaves it
    ''' unchanged.
    ''' </summary>
    Dim Immediata As Integer

    ''' <summary>
    ''' Shown and hidden together with PictureBox3 and the two radio buttons, depending on which
    ''' name fields are filled in.
    ''' </summary>
    Friend WithEvents Label28 As System.Windows.Forms.Label

    Private Sub ComboBox10_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox10.KeyPress
        ' Discards every typed key, so a numbering can only be chosen from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox10.SelectedIndexChanged
        ' Any change of numbering refills the invoice list through riempicombofatture.
        riempicombofatture()
    End Sub
    ''' <summary>
    ''' Handles three cases. If company name, surname and first name are all filled, the heading
    ''' choice is shown. If only the company name is filled, the choice is hidden and forced to
    ''' RadioButton1, which UpFatturaOnLine stores as "R". If the company name is empty, it is
    ''' hidden and forced to RadioButton2, stored as "CN".
    ''' </summary>
    Private Sub TextBox21_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox21.TextChanged
        If TextBox20.Text <> "" And TextBox19.Text <> "" And TextBox21.Text <> "" Then
            PictureBox3.Visible = True
            Label28.Visible = True
            RadioButton1.Visible = True
            RadioButton2.Visible = True
        Else

            If TextBox20.Text <> "" And (TextBox19.Text = "" Or TextBox21.Text = "") Then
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

        End If
        ' Runs in every case, after the visibility and checked state above have been set.
        controlloradiobutton()
    End Sub
    Private Sub ComboBox2_KeyPress1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        ' Blocks typing, so ComboBox2 only changes through list selection.
        e.Handled = True
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' If either box holds non-numeric text, the failed conversion is skipped and that variable
        ' stays 0. The emptiness test below then decides the button state.
        On Error Resume Next

        Dim Totale As Double = TextBox14.Text
        Dim Sconto As Double = TextBox12.Text

        If TextBox10.Text <> "" And TextBox11.Text <> "" And TextBox12.Text <> "" And TextBox14.Text <> "" And ComboBox2.Text <> "" And ComboBox3.Text <> "" Then
            ' Example: total 100 with discount 20 enables Button5, and discount 150 disables it. A
            ' negative discount such as -5 enables it whatever the total.
            If Totale > Sconto Or Sconto < 0 Then
                Button5.Enabled = True
            Else
                Button5.Enabled = False
            End If
        Else
            Button5.Enabled = False
        End If
    End Sub


    Private Sub UpFatturaOnLine()
        Dim dbConnection As MySqlConnection

        ' Host, database, user and password are concatenated from Principale's settings boxes,
        ' with a 30-second connect timeout.
        dbConnection = New MySqlConnection("Data Source=" + Principale.TextBoxDominioFatture.Text + ";Database=" + Principale.TextBoxDataBaseFatture.Text + ";User=" + Principale.TextBoxUserFatture.Text + ";Password=" + Principale.TextBoxPassFatture.Text + ";Connect Timeout=30;")

        Dim UtenteValue As String = ""
        Dim ChiavePrimaria As String = ""
        Dim ChiavePrimariaCliente As String = ""
        Dim Query As String
        Dim QCliente As String = ""
        Dim Query1 As String = ""
        Dim Query3 As String = ""
        Dim Query4 As String = ""
        Dim ArtIvaLocale As String = ""
        Dim AImponibile As Double
        Dim Anno As Integer
        Dim Numero As Integer
        Dim Mese As Integer
        Dim ChiavePrimariaRecord As Integer
        '------------------------------------------------------------
        ' CONTROLLO CONNESSIONE E CONNESSIONE
        Dim tr As MySqlTransaction = Nothing
        On Error GoTo EventError
        If dbConnection.State = ConnectionState.Closed Then
            dbConnection.Open()
        End If
        If dbConnection.State = ConnectionState.Closed Then
            dbConnection.Open()
        End If
        ' All inserts and the final update below run between this call and tr.Commit. The error
        ' path closes the connection without committing.
        tr = dbConnection.BeginTransaction()

        '------------------------------------------------------------

        Numero = CInt(Me.TextBox1.Text)
        Mese = CInt(Me.ComboBox9.Text)
        Anno = CInt(Me.ComboBox1.Text)
        Dim ArrayDataRiga As String = ""
        Dim ArrayDataRiga1 As String = ""
        ' Builds one column per shop, Negozio1 to NegozioN, where N comes from TextBoxNMaxFatture.
        ' Only the current shop's column gets its own number; every other column gets '0'.
        ' Example: N = 3 and current shop 2 give ",Negozio1,Negozio2,Negozio3" and ",'0','2','0'".
        ' With N = 0 both strings stay empty.
        For I As Integer = 1 To Int(Principale.TextBoxNMaxFatture.Text)
            ArrayDataRiga = ArrayDataRiga & "," & "Negozio" & CStr(I)
            If I = Int(Principale.TextBoxNegozioFatture.Text) Then
                ArrayDataRiga1 = ArrayDataRiga1 & "," & "'" & CStr(I) & "'"
            Else
                ArrayDataRiga1 = ArrayDataRiga1 & "," & "'" & "0" & "'"
            End If
        Next

        ' Giorno, Mese and Anno are spliced in as numbers, and Operazione is fixed to 'MOD'. The
        ' rest goes in as parameters.
        Query = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" & ArrayDataRiga & ") VALUES (@Numero," & Numero & "," & Mese & "," & Anno & ",@Pagamento,@ST,@SIN,@SIM,@ARTIVA,@Numerazione,@Circuito" & ",'MOD'" & ArrayDataRiga1 & ")"


        Dim mySqlCmd As MySqlCommand = New MySqlCommand(Query, dbConnection)
        mySqlCmd.Parameters.AddWithValue("@Numero", Me.ComboBox7.Text)
        mySqlCmd.Parameters.AddWithValue("@Pagamento", Me.ComboBox4.Text)
        ' Amounts are sent as text, so decimal commas are turned into points before binding.
        mySqlCmd.Parameters.AddWithValue("@ST", Me.TextBox15.Text.Replace(",", "."))
        mySqlCmd.Parameters.AddWithValue("@SIN", Me.TextBox16.Text.Replace(",", "."))
        mySqlCmd.Parameters.AddWithValue("@SIM", Me.TextBox17.Text.Replace(",", "."))
        mySqlCmd.Parameters.AddWithValue("@ARTIVA", ComboBox6.Text)
        mySqlCmd.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        mySqlCmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim mDa As MySqlDataAdapter = mySqlCmd.ExecuteScalar()

        ' The new header is read back by Numero, Anno, Numerazione and Circuito; the ID used is
        ' the one generated by the insert above.
        Query = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=" & Anno & " AND Numerazione=@Numerazione AND Circuito=@Circuito"
        Dim simulationCMD As MySqlCommand = New MySqlCommand(Query, dbConnection)
        simulationCMD.Parameters.AddWithValue("@Numero", Me.ComboBox7.Text)
        simulationCMD.Parameters.AddWithValue("@Numerazione", Me.ComboBox10.Text)
        simulationCMD.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim SimulationDBR As MySqlDataReader = simulationCMD.ExecuteReader()
        SimulationDBR.Read()
        Dim simulationPK As Integer = mySqlCmd.LastInsertedId
        SimulationDBR.Close()

        'INSERISCO I DATI CLIENTE ALLA FATTURA
        ChiavePrimariaCliente = ""
        If ChiavePrimariaCliente = "0" Then

        End If

        ' Becomes the Intestazione value: "R" when RadioButton1 is checked, otherwise "CN".
        Dim CodFisc As Object = ""
        If RadioButton1.Checked = True Then
            CodFisc = "R"
        Else
            CodFisc = "CN"
        End If
        ' The Fattura column links the customer to the header through the ID taken from the header
        ' insert.
        Query = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione,Circuito) VALUES (" & simulationPK & ",@RagSociale,@Cognome,@Nome,@Via,@N,@CAP,@Citta,@Piva,@CF,@Stato,@Provincia,@Intestazione,@Circuito)"
        Dim mySqlCmd1 As MySqlCommand = New MySqlCommand(Query, dbConnection)
        mySqlCmd1.Parameters.AddWithValue("@RagSociale", TextBox20.Text)
        mySqlCmd1.Parameters.AddWithValue("@Cognome", TextBox19.Text)
        mySqlCmd1.Parameters.AddWithValue("@Nome", TextBox21.Text)
        mySqlCmd1.Parameters.AddWithValue("@Via", TextBox4.Text)
        mySqlCmd1.Parameters.AddWithValue("@N", TextBox5.Text)
        mySqlCmd1.Parameters.AddWithValue("@CAP", TextBox7.Text)
        mySqlCmd1.Parameters.AddWithValue("@Citta", TextBox3.Text)
        mySqlCmd1.Parameters.AddWithValue("@Piva", TextBox8.Text)
        mySqlCmd1.Parameters.AddWithValue("@CF", TextBox9.Text)
        mySqlCmd1.Parameters.AddWithValue("@Stato", TextBox18.Text)
        mySqlCmd1.Parameters.AddWithValue("@Provincia", TextBox22.Text)
        mySqlCmd1.Parameters.AddWithValue("@Intestazione", CodFisc)
        mySqlCmd1.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim mDa1 As MySqlDataAdapter = mySqlCmd1.ExecuteScalar()
        '------------------------------
        'INSERISCO IL CONTENUTO DELLA FATTURA
        '-------------------------------
        For Index As Integer = 0 To DataGridView1.RowCount - 1 Step 1
            ' Reads cells 0, 1, 2, 3, 4, 6, 7 and 9, so every row needs at least ten columns. An
            ' empty cell turns into "" through CStr and into 0 through CDbl.
            Dim ArtIva As String = CStr(DataGridView1.Rows(Index).Cells(3).Value)
            Dim Codice As String = CStr(DataGridView1.Rows(Index).Cells(0).Value)
            Dim Prezzo As String = CStr(DataGridView1.Rows(Index).Cells(1).Value)
            Dim Quantita As String = CStr(DataGridView1.Rows(Index).Cells(2).Value)
            Dim Sconto As String = CStr(DataGridView1.Rows(Index).Cells(4).Value)
            Dim AliquotaCorretta As String = CStr(DataGridView1.Rows(Index).Cells(6).Value)
            Dim CodiceCarico As String = CStr(DataGridView1.Rows(Index).Cells(7).Value)
            Dim PrezzoCorretto As String = CStr(DataGridView1.Rows(Index).Cells(9).Value)
            AImponibile = CDbl(DataGridView1.Rows(Index).Cells(6).Value)
            ' Each parameter takes the grid value bound to it below, not the variable whose name
            ' matches the column.
            Query = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Circuito,Prez3) VALUES (" & simulationPK & ",@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@Codice,@Circuito,@Prez3)"
            Dim mySqlCmd3 As MySqlCommand = New MySqlCommand(Query, dbConnection)
            mySqlCmd3.Parameters.AddWithValue("@Descrizione", ArtIva)
            mySqlCmd3.Parameters.AddWithValue("@Un", Codice)
            mySqlCmd3.Parameters.AddWithValue("@Quantita", Prezzo.Replace(",", "."))
            mySqlCmd3.Parameters.AddWithValue("@PrezzoUni", Sconto.Replace(",", "."))
            mySqlCmd3.Parameters.AddWithValue("@AliquotaIVA", AImponibile.ToString.Replace(",", "."))
            mySqlCmd3.Parameters.AddWithValue("@Sconto", CodiceCarico.Replace(",", "."))
            mySqlCmd3.Parameters.AddWithValue("@Codice", Quantita)
            mySqlCmd3.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            mySqlCmd3.Parameters.AddWithValue("@Prez3", PrezzoCorretto.Replace(",", "."))
            Dim mDa3 As MySqlDataAdapter = mySqlCmd3.ExecuteScalar()

        Next

        ' Table01 and Table03 are keyed by simulationPK, the header inserted above.
        Query = "SELECT max(ID) FROM Fatture WHERE Circuito=@Circuito"
        Dim mySqlCmd0 As MySqlCommand = New MySqlCommand(Query, dbConnection)
        mySqlCmd0.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim mDa0 As MySqlDataReader = mySqlCmd0.ExecuteReader()
        mDa0.Read()
        ChiavePrimariaRecord = simulationPK
        mDa0.Close()

        Dim TextDesc As String = TextBox23.Text

        ' The header ID is inserted as a quoted literal, with the text of TextBox23 as CampoA2.
        Query = "INSERT INTO Table01 (CampoA1,CampoA2,Circuito) VALUES ('" & ChiavePrimariaRecord & "',@CampoA2,@Circuito)"
        Dim mySqlCmd2 As MySqlCommand = New MySqlCommand(Query, dbConnection)
        mySqlCmd2.Parameters.AddWithValue("@CampoA2", TextDesc)
        mySqlCmd2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
        Dim mDa2 As MySqlDataAdapter = mySqlCmd2.ExecuteScalar()

        ' The Table03 row and the ARTIVA rewrite happen only while ComboBox6 is visible. Otherwise
        ' ARTIVA keeps the ComboBox6 text stored by the header insert.
        If Me.ComboBox6.Visible Then
            Dim TextIntestazione As String = ""
            Dim TextTrattati As String = ""
            TextIntestazione = Me.ComboBox6.Text
            ' Curly apostrophes are turned into straight ones, both in the box itself and in the
            ' text being stored.
            Me.TextBox13.Text = Me.TextBox13.Text.Replace("’", "'")
            TextTrattati = Me.TextBox13.Text
            Query = "INSERT INTO Table03 (Codice,CampoA1,Note1,Circuito) VALUES ('" & ChiavePrimariaRecord.ToString & "',@CampoA1,@Note1,@Circuito)"
            Dim MysqlCMD01 As MySqlCommand = New MySqlCommand(Query, dbConnection)
            MysqlCMD01.Parameters.AddWithValue("@CampoA1", TextIntestazione)
            MysqlCMD01.Parameters.AddWithValue("@Note1", TextTrattati)
            MysqlCMD01.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim Mda01 As MySqlDataAdapter = MysqlCMD01.ExecuteScalar()
            Dim Numerounivoco01 As Object

            ' Finds the Table03 row just inserted by its Codice, which is the header ID. If no row
            ' came back, reading column 0 would raise an error and send control to EventError.
            Query = "SELECT ID FROM Table03 WHERE Codice='" & ChiavePrimariaRecord & "' AND Circuito=@Circuito"
            Dim ContCMD As MySqlCommand = New MySqlCommand(Query, dbConnection)
            ContCMD.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim pDBR As MySqlDataReader = ContCMD.ExecuteReader()
            pDBR.Read()
            Numerounivoco01 = pDBR(0)
            pDBR.Close()
            ' Replaces the header's ARTIVA with the ID of the Table03 row, so the header points at
            ' that row.
            Query = "UPDATE Fatture SET ARTIVA=@ARTIVA WHERE ID=" & ChiavePrimariaRecord & " AND Circuito=@Circuito"
            Dim pCMD As MySqlCommand = New MySqlCommand(Query, dbConnection)
            pCMD.Parameters.AddWithValue("@ARTIVA", Numerounivoco01.ToString)
            pCMD.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim pDA As MySqlDataAdapter = pCMD.ExecuteScalar()

        End If
        ' Commits only after every step above has succeeded. Any earlier error jumps to EventError
        ' before this point.
        tr.Commit()
        If dbConnection.State = ConnectionState.Open Then
            dbConnection.Close()
        End If
        Immediata = 0
        ' Skips the error block on success.
        GoTo EndSub
EventError:
        ' Closing the connection also closes any open reader and discards the uncommitted
        ' transaction.
        If dbConnection.State = ConnectionState.Open Then
            dbConnection.Close()
        End If

        ' Shows the VB error number and the form name, then asks the user to contact the software
        ' supplier.
        MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

        ' Appends one line to Error.log in the application folder, creating the file if it does
        ' not exist. The date is written as day/month/year with hour:minute, followed by the error
        ' number, the line, the form name and the description.
        File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
EndSub:
    End Sub
    ''' <summary>
    ''' Opens its own connection with the same Principale settings. It uses no transaction, because
    ''' it performs one conditional update.
    ''' </summary>
    Private Sub SbloccaFattureOnline()
        Dim dbConnection As MySqlConnection

        dbConnection = New MySqlConnection("Data Source=" + Principale.TextBoxDominioFatture.Text + ";Database=" + Principale.TextBoxDataBaseFatture.Text + ";User=" + Principale.TextBoxUserFatture.Text + ";Password=" + Principale.TextBoxPassFatture.Text + ";Connect Timeout=30;")
        Dim Query As String
        Try
            '------------------------------------------------------------
            ' CONTROLLO CONNESSIONE E CONNESSIONE
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If
            Dim mDa As MySqlDataAdapter
            ' Counts the lock rows for this circuit first, so the update below runs only when at
            ' least one exists.
            Query = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            Dim simulationCMD As MySqlCommand = New MySqlCommand(Query, dbConnection)
            simulationCMD.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim SimulationDBR As MySqlDataReader = simulationCMD.ExecuteReader()
            SimulationDBR.Read()
            Dim NVal As Integer = SimulationDBR(0)
            SimulationDBR.Close()
            If NVal > 0 Then
                ' Sets Blocco to '0' on every lock row of the circuit.
                Query = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"
                Dim mySqlCmd As MySqlCommand = New MySqlCommand(Query, dbConnection)
                mySqlCmd.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                mDa = mySqlCmd.ExecuteScalar()
            End If
            If dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
            End If

            ' Leaves before the Catch block once the update and close have succeeded.
            Exit Sub
        Catch ex As Exception
            ' Closes the connection before reporting, so a failure does not leave it open.
            If dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
            End If
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")

            ' Writes the same Error.log line format as UpFatturaOnLine.
            File.AppendAllText(Application.StartupPath & "\Error.log", Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End Try
    End Sub
End Class
