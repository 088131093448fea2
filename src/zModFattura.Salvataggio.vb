' Saves the edits made on the invoice form back to the MySQL database and filters what can be
' typed into its amount and year fields. Button6_Click drives the save. emettifattura finds the
' invoice ID from number, year and numbering. It then rewrites the invoice row, the issuer header,
' the customer snapshot, the line items, the note and the Table03 record, and logs the operation.
' The click handler then runs the online upload, refreshes zNumerazioniDateContabilità and may
' close the form. All queries share objConnection, which emettifattura opens if it is closed and
' closes in its Finally block.
Imports MySql.Data.MySqlClient

Partial Public Class zModFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day of month written to Fatture.Giorno. Being a form-level field, it keeps its last assigned
    ''' value when TextBox1 is empty, so the saved day is not reset to zero in that case.
    ''' </summary>
    Dim GIORNO As Integer

    ''' <summary>
    ''' How emettifattura uses these controls: CheckBox5 sets MarchioCE, CheckBox4 sets IPC,
    ''' TextBox1 gives the day and CheckBox2 chooses registry or on-screen customer data. TextBox23
    ''' holds the note, ComboBox9 the month, and TextBox15 to TextBox17 the ST, SIN and SIM amounts.
    ''' </summary>
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        ' emettifattura catches its own errors, so control returns here whether or not every write
        ' succeeded.
        emettifattura()

        ' The text is converted to a number for the comparison, so any nonzero value turns on the
        ' online upload and the unlock-and-close steps below.
        If Principale.TextBoxFOL.Text <> 0 Then
            UpFatturaOnLine()
        End If

        MsgBox("Fattura modificata")
        ' Refreshes the numbering and dates view so it reflects the values just saved.
        zNumerazioniDateContabilità.ricerca()

        If Principale.TextBoxFOL.Text <> 0 Then
            ' Online invoices are unlocked only when neither zInsFattura nor zDelFattura is visible.
            If zInsFattura.Visible = False And zDelFattura.Visible = False Then
                SbloccaFattureOnline()
            End If

            ' With online invoicing the form closes after saving; otherwise it stays open for
            ' further edits.
            Me.Close()
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Rewrites every stored part of the invoice identified by ComboBox7, ComboBox1 and ComboBox10.
    ''' All writes go through objConnection with no transaction, so a failure partway leaves the
    ''' earlier writes in place. Errors are shown to the user, appended to Error.log, and not
    ''' rethrown.
    ''' </summary>
    Private Sub emettifattura()

        Dim ds As DataSet
        Dim da, da1, da2, da3, da4, da5, da6, da7, da8, da9, da10 As MySqlDataAdapter
        Dim cmd, cmd1, cmd2, cmd3, cmd4, cmd5, cmd6, cmd7, cmd8, cmd9, cmd10 As MySqlCommand

        Dim sql As String
        Dim Z As Object
        Dim key, idcli, idcatind, i1, ini As Integer

        Dim annoCorrente, MeseCorrente, giornoCorrente, immediato, giaMail As Integer
        Dim proprietario, marchioce As String
        Dim data1 As Date

        Dim dr0, dr1, dr5, dr6, dr7, dr8 As MySqlDataReader
        Dim dr3 As MySqlDataReader

        Dim nparti As String = ""
        Dim npartiN As String = ""

        Dim npart As String = ""
        Dim prov As String = ""
        Dim ncivico As String = ""
        Dim cap As String = ""
        Dim citta As String = ""
        Dim stato As String = ""
        Dim piva As String = ""
        Dim cf As String = ""
        Dim reg As String = ""
        Dim logo As String = ""
        Dim pag As String = ""
        Dim idfat As Integer

        Dim pagamento, banca, cin, ab, cc, iban As String
        Dim ST, SIN, SIM As Double


        Dim AG As String = ""


        Dim CCLIENTE, provcli, DEL As String

        cmd = New MySqlCommand
        ' The connection is shared with other code, so it is opened only when closed rather than
        ' unconditionally.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        cmd.Connection = objConnection
        Try

        'AZIENDA
        data1 = Date.Now.Date
        giornoCorrente = data1.Day
        MeseCorrente = data1.Month
        annoCorrente = data1.Year

        immediato = 0
        ' IPC is stored as 1 when CheckBox4 is ticked and 0 otherwise; MarchioCE below is stored
        ' as the text SI or NO the same way.
        If CheckBox4.Checked = True Then
            immediato = 1
        End If

        marchioce = "NO"
        If CheckBox5.Checked = True Then
            marchioce = "SI"
        End If

        ' Number, year and numbering together identify the invoice. If no row matches, Read
        ' returns False and reading dr8(0) raises an exception, so the Catch block runs before any
        ' table is changed.
        sql = "SELECT ID FROM Fatture WHERE Numero=@Numero AND Anno=@Anno AND Numerazione=@Numerazione"
        cmd8 = New MySqlCommand(sql, objConnection)
        cmd8.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd8.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmd8.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        dr8 = cmd8.ExecuteReader()
        dr8.Read()
        Dim idfatt As Integer = dr8(0)
        dr8.Close()

        If TextBox1.Text <> "" Then
            ' Implicit conversion from text: "15" gives 15, while a non-numeric entry raises an
            ' exception into the Catch block.
            GIORNO = TextBox1.Text
        End If

        ' GIORNO, immediato and marchioce are already numbers or fixed SI/NO strings and are
        ' concatenated into the SQL. The user-entered month, payment and amount texts go in as
        ' parameters.
        sql = "UPDATE Fatture SET Numero=@Numero,Giorno=" & GIORNO & ",Mese=@Mese,Anno=@Anno,Pagamento=@Pagamento,ST=@ST,SIN=@SIN,SIM=@SIM,IPC=" & immediato & ",MarchioCE='" & marchioce & "' WHERE ID=" & idfatt & ""
        cmd = New MySqlCommand(sql, objConnection)
        cmd.Parameters.AddWithValue("@Numero", ComboBox7.Text)
        cmd.Parameters.AddWithValue("@Mese", ComboBox9.Text)
        cmd.Parameters.AddWithValue("@Anno", ComboBox1.Text)
        cmd.Parameters.AddWithValue("@Pagamento", ComboBox4.Text)
        cmd.Parameters.AddWithValue("@ST", TextBox15.Text)
        cmd.Parameters.AddWithValue("@SIN", TextBox16.Text)
        cmd.Parameters.AddWithValue("@SIM", TextBox17.Text)
        da = cmd.ExecuteScalar()

        sql = "SELECT count(*) FROM DatiFatture"
        cmd1 = New MySqlCommand(sql, objConnection)
        dr0 = cmd1.ExecuteReader()
        dr0.Read()
        Dim Num As Object = dr0(0)
        dr0.Close()
        ' Issuer data is copied only when DatiFatture has exactly one row. With zero or several
        ' rows the strings stay empty, and the header update below writes empty values.
        If Num = 1 Then
            sql = "SELECT * FROM DatiFatture"
            Dim cmd11 As MySqlCommand
            cmd11 = New MySqlCommand(sql, objConnection)
            Dim dr11 As MySqlDataReader
            dr11 = cmd11.ExecuteReader()
            dr11.Read()
            ' Fields are read by column position starting at 1, so a change in DatiFatture's
            ' column order changes what lands in each header field.
            nparti = dr11(1).ToString()
            npartiN = dr11(2).ToString()
            prov = dr11(3).ToString()
            ncivico = dr11(4).ToString()
            cap = dr11(5).ToString()
            citta = dr11(6).ToString()
            stato = dr11(7).ToString()
            piva = dr11(8).ToString()
            cf = dr11(9).ToString()
            reg = dr11(10).ToString()
            dr11.Close()
        End If
        ' Overwrites the issuer header stored with this invoice, matched by the invoice ID found
        ' above.
        sql = "UPDATE IntestazioneFattura SET Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Citta=@Citta,Stato=@Stato,Piva=@Piva,CF=@CF,Reg=@Reg,Logo=@Logo WHERE Fattura=" & idfatt & ""
        cmd9 = New MySqlCommand(sql, objConnection)
        cmd9.Parameters.AddWithValue("@Nome", nparti)
        cmd9.Parameters.AddWithValue("@Via", npartiN)
        cmd9.Parameters.AddWithValue("@N", prov)
        cmd9.Parameters.AddWithValue("@CAP", ncivico)
        cmd9.Parameters.AddWithValue("@Citta", cap)
        cmd9.Parameters.AddWithValue("@Stato", citta)
        cmd9.Parameters.AddWithValue("@Piva", stato)
        cmd9.Parameters.AddWithValue("@CF", piva)
        cmd9.Parameters.AddWithValue("@Reg", cf)
        cmd9.Parameters.AddWithValue("@Logo", reg)
        da9 = cmd9.ExecuteScalar()

        'CLIENTE
        CCLIENTE = If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex))
        ' CLIENTE maps the combo's selected index to an Anagrafica ID. With no selection the ID is
        ' 0, and the count query decides whether a registry record exists.
        sql = "SELECT count(*) FROM Anagrafica WHERE ID=" & CCLIENTE & ""
        cmd7 = New MySqlCommand(sql, objConnection)
        dr7 = cmd7.ExecuteReader()
        dr7.Read()
        key = dr7(0)
        dr7.Close()
        ' The registry is used only when exactly one record matches and CheckBox2 is ticked;
        ' otherwise the on-screen fields are saved.
        If key = 1 And CheckBox2.Checked = True Then
            sql = "SELECT * FROM Anagrafica WHERE ID=" & CCLIENTE & ""
            Dim cmd15 As MySqlCommand
            cmd15 = New MySqlCommand(sql, objConnection)
            Dim dr15 As MySqlDataReader
            dr15 = cmd15.ExecuteReader()
            dr15.Read()
            nparti = dr15(1).ToString()
            npartiN = dr15(2).ToString()
            npart = dr15(3).ToString()
            ' Anagrafica columns are read by position and out of order, so the schema's column
            ' order must stay as it is for these fields to keep their meaning.
            prov = dr15(8).ToString()
            ncivico = dr15(9).ToString()
            cap = dr15(10).ToString()
            citta = dr15(7).ToString()
            stato = dr15(17).ToString()
            piva = dr15(4).ToString()
            provcli = dr15(31).ToString()
            pag = dr15(11).ToString()
            dr15.Close()
            Dim proprietario1 As Object = ""
            ' Intestazione is stored as R when RadioButton1 is selected, otherwise CN; the else
            ' branch applies the same rule.
            If RadioButton1.Checked = True Then
                proprietario1 = "R"
            Else
                proprietario1 = "CN"
            End If
            sql = "UPDATE ClienteFattura SET RagSociale=@RagSociale,Cognome=@Cognome,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Provincia=@Provincia,Intestazione=@Intestazione WHERE Fattura=" & idfatt & ""
            cmd10 = New MySqlCommand(sql, objConnection)
            cmd10.Parameters.AddWithValue("@RagSociale", nparti)
            cmd10.Parameters.AddWithValue("@Cognome", npartiN)
            cmd10.Parameters.AddWithValue("@Nome", npart)
            cmd10.Parameters.AddWithValue("@Via", prov)
            cmd10.Parameters.AddWithValue("@N", ncivico)
            cmd10.Parameters.AddWithValue("@CAP", cap)
            cmd10.Parameters.AddWithValue("@Citta", citta)
            cmd10.Parameters.AddWithValue("@Piva", stato)
            cmd10.Parameters.AddWithValue("@CF", piva)
            cmd10.Parameters.AddWithValue("@Stato", pag)
            cmd10.Parameters.AddWithValue("@Provincia", provcli)
            cmd10.Parameters.AddWithValue("@Intestazione", proprietario1)
            da10 = cmd10.ExecuteScalar()
        Else
            ' Warns that the recipient data typed on the form, not the registry record, will be
            ' saved.
            MsgBox("La fattura sarà emessa con i dati visualizzati del destinatario.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)

            nparti = TextBox20.Text
            npartiN = TextBox19.Text
            npart = TextBox21.Text
            prov = TextBox4.Text
            ncivico = TextBox5.Text
            cap = TextBox7.Text
            citta = TextBox3.Text
            stato = TextBox8.Text
            piva = TextBox9.Text
            provcli = TextBox22.Text
            pag = TextBox18.Text
            Dim proprietario1 As Object = ""
            If RadioButton1.Checked = True Then
                proprietario1 = "R"
            Else
                proprietario1 = "CN"
            End If
            sql = "UPDATE ClienteFattura SET RagSociale=@RagSociale,Cognome=@Cognome,Nome=@Nome,Via=@Via,N=@N,CAP=@CAP,Città=@Citta,Piva=@Piva,CF=@CF,Stato=@Stato,Provincia=@Provincia,Intestazione=@Intestazione WHERE Fattura=" & idfatt & ""
            cmd10 = New MySqlCommand(sql, objConnection)
            cmd10.Parameters.AddWithValue("@RagSociale", nparti)
            cmd10.Parameters.AddWithValue("@Cognome", npartiN)
            cmd10.Parameters.AddWithValue("@Nome", npart)
            cmd10.Parameters.AddWithValue("@Via", prov)
            cmd10.Parameters.AddWithValue("@N", ncivico)
            cmd10.Parameters.AddWithValue("@CAP", cap)
            cmd10.Parameters.AddWithValue("@Citta", citta)
            cmd10.Parameters.AddWithValue("@Piva", stato)
            cmd10.Parameters.AddWithValue("@CF", piva)
            cmd10.Parameters.AddWithValue("@Stato", pag)
            cmd10.Parameters.AddWithValue("@Provincia", provcli)
            cmd10.Parameters.AddWithValue("@Intestazione", proprietario1)
            da10 = cmd10.ExecuteScalar()
        End If

        'CANCELLA
        sql = "DELETE FROM ContenutoFattura WHERE Fattura=" & idfatt & ""
        ' All stored lines are removed and the whole grid is inserted again, so rows removed from
        ' the grid disappear from the invoice. An error inside the loop leaves only the rows
        ' inserted before it.
        cmd5 = New MySqlCommand(sql, objConnection)
        da5 = cmd5.ExecuteScalar()

        ' Riempi le righe del prospetto
        For i As Integer = 0 To DataGridView1.RowCount - 1

            Dim p5 As String
            Dim p4 As String
            Dim p3 As String
            Dim p6 As String
            Dim p As String
            Dim p2 As String
            Dim p8 As String
            Dim p9 As String
            Dim p7 As String
            Dim p1 As String

            p7 = DataGridView1.Rows(i).Cells(3).Value
            p9 = DataGridView1.Rows(i).Cells(0).Value
            ' Decimal commas become dots for the database: a quantity shown as 12,50 is sent as
            ' 12.50.
            p2 = DataGridView1.Rows(i).Cells(1).Value.ToString().Replace(",", ".")
            p6 = DataGridView1.Rows(i).Cells(2).Value
            ' Cells 1, 4, 7 and 9 are turned into strings with ToString, so each must hold a
            ' value; an empty cell raises an exception into the Catch block.
            p1 = DataGridView1.Rows(i).Cells(4).Value.ToString().Replace(",", ".")
            p = DataGridView1.Rows(i).Cells(9).Value.ToString().Replace(",", ".")
            p8 = DataGridView1.Rows(i).Cells(6).Value
            p3 = DataGridView1.Rows(i).Cells(7).Value.ToString().Replace(",", ".")
            p4 = DataGridView1.Rows(i).Cells(2).Value

            ' The VAT rate in cell 6 is stored as a fraction: 22 becomes 0.22. Converting to a
            ' string under a comma-decimal culture gives 0,22, and the Replace turns it into 0.22.
            Dim p10 As Double = DataGridView1.Rows(i).Cells(6).Value / 100
            Dim p13 As String = p10
            p13 = p13.Replace(",", ".")

            ' Only the invoice ID is concatenated; every value taken from the grid is passed as a
            ' parameter.
            sql = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & idfatt & ",@Descrizione,@Un,@Quantita,@PrezzoUni,@AliquotaIVA,@Sconto,@CODICE,@Prez3)"
            cmd6 = New MySqlCommand(sql, objConnection)
            cmd6.Parameters.AddWithValue("@Descrizione", p7)
            cmd6.Parameters.AddWithValue("@Un", p9)
            cmd6.Parameters.AddWithValue("@Quantita", p2)
            cmd6.Parameters.AddWithValue("@PrezzoUni", p1)
            cmd6.Parameters.AddWithValue("@AliquotaIVA", p13)
            cmd6.Parameters.AddWithValue("@Sconto", p3)
            cmd6.Parameters.AddWithValue("@CODICE", p4)
            cmd6.Parameters.AddWithValue("@Prez3", p)
            da6 = cmd6.ExecuteScalar()
        Next

        sql = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & idfatt & "'"
        cmd2 = New MySqlCommand(sql, objConnection)
        dr1 = cmd2.ExecuteReader()
        dr1.Read()
        Dim N As Integer = dr1(0)
        dr1.Close()
        ' The note row is keyed by the invoice ID as text: an existing row is updated, otherwise
        ' one is inserted, so each invoice ends up with one note row.
        If N > 0 Then
            Dim nota1 As String = TextBox23.Text
            sql = "UPDATE Table01 SET CampoA2=@CampoA2 WHERE CampoA1='" & idfatt & "'"
            Dim cmd16 As MySqlCommand = New MySqlCommand(sql, objConnection)
            cmd16.Parameters.AddWithValue("@CampoA2", nota1)
            Dim da16 As MySqlDataAdapter = cmd16.ExecuteScalar()
        Else
            Dim nota1 As String = TextBox23.Text
            sql = "INSERT INTO Table01 (CampoA1,CampoA2) VALUES ('" & idfatt & "',@CampoA2)"
            Dim cmd22 As MySqlCommand = New MySqlCommand(sql, objConnection)
            cmd22.Parameters.AddWithValue("@CampoA2", nota1)
            Dim da23 As MySqlDataAdapter = cmd22.ExecuteScalar()

        End If

        ' When ComboBox6 is shown, its code and the TextBox13 note are saved to Table03. When it
        ' is hidden, both fields are blanked.
        If ComboBox6.Visible = True Then
            Dim codice12 As String = ""
            Dim note12 As String = ""

            codice12 = ComboBox6.Text
            note12 = TextBox13.Text
            sql = "UPDATE Table03 SET CampoA1=@CampoA1, Note1=@Note1 WHERE CODICE='" & idfatt & "'"
            Dim cmd21 As MySqlCommand = New MySqlCommand(sql, objConnection)
            cmd21.Parameters.AddWithValue("@CampoA1", codice12)
            cmd21.Parameters.AddWithValue("@Note1", note12)
            Dim da22 As MySqlDataAdapter = cmd21.ExecuteScalar()
        Else
            Dim codice12 As String = ""
            Dim note12 As String = ""

            sql = "UPDATE Table03 SET CampoA1='" & codice12 & "', Note1='" & note12 & "' WHERE CODICE='" & idfatt & "'"
            Dim cmd21 As MySqlCommand = New MySqlCommand(sql, objConnection)
            Dim da22 As MySqlDataAdapter = cmd21.ExecuteScalar()
        End If

        ' Reopens the connection in case a previous step closed it, so the log insert can run.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim AGG25 As String = Principale.TextBox6.Text


        ' Ora joins the date with unpadded time parts, so 9:05:03 is written as 9:5:3.
        ' Principale.TextBox6 supplies the user name.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & (Principale.DataMySql(Now.Date, "D")) & "','" & (Principale.DataMySql(Now.Date, "D")) & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@Testo,@Utente);"
        Dim cmd13 As MySqlCommand = New MySqlCommand(sql, objConnection)
        cmd13.Parameters.AddWithValue("@Testo", "Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        cmd13.Parameters.AddWithValue("@Utente", AGG25)
        Dim da13 As MySqlDataAdapter = cmd13.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        Catch

        ' A caught exception sets Err.Number, so this branch shows the error number to the user
        ' and records it.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & (Err.Number).ToString() & " in Form " & Me.Name.ToString() & vbNewLine & "Contattare il Fornitore del Software per segnalare l'errore.")
            ' Write text to the file.
            Dim filepath As String = CStr(Application.StartupPath & "\Error.log")
            ' Appends one line per error to Error.log in the application folder. The line holds
            ' the day/month/year, the hour and minute, the error number, Erl, the form name and
            ' the description.
            System.IO.File.AppendAllText(filepath, ((Date.Now.Day.ToString() & "/") + (Date.Now.Month.ToString() & "/") + (Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description)) & vbNewLine)
            Exit Sub
        End If
        Finally
            ' Finally runs after the Exit Sub in the Catch block as well, so the connection is
            ' closed on every path out of the Try.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try


    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Accepts digits, Backspace (code 8) and the comma (code 44) and discards every other key.
        ' A dot is refused, so amounts are typed with a decimal comma, as the save step expects.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the 0,00 placeholder on click so the user types a fresh amount instead of
        ' appending to it.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same filter as TextBox15: digits, Backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same filter as TextBox15: digits, Backspace and comma only.
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Discards all typed keys, so the year can only be chosen from the list.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Selezionare is the placeholder entry and triggers nothing.
        If ComboBox1.Text = "Selezionare" Then
        Else
            ' Picking a year enables and refills the month list, then clears and disables the
            ' invoice-number combo before calling cancellafattura.
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()

        End If

    End Sub
End Class
