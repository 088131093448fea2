' Edits an existing invoice in FattureR with an empty Numerazione, chosen on the form by number
' (ComboBox7) and year (ComboBox1). emettifattura writes the invoice row, the company header, the
' recipient block and the lines, then adds an entry to Operazioni. The class-level GIORNO, MESER
' and ANNOR supply the day, month and year it writes back. Picking a year runs riempimesi, which
' fills ComboBox9 with that year's months and resets the number selection. The KeyPress handlers
' limit the three total boxes to digits, backspace and comma, and emettifattura later turns each
' comma into a dot.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class zModFatturaR
    Inherits System.Windows.Forms.Form

    'Declare variables.
    Private GIORNO As Integer
    ''' <summary>
    ''' Month and year written to Mese and Anno; emettifattura reads them but does not set them, so
    ''' the invoice gets whatever these fields hold at save time.
    ''' </summary>
    Private MESER As Integer
    Private ANNOR As Integer

    ''' <summary>
    ''' TextBox24 feeds NumeroRBis, TextBox1 the day, CheckBox2 chooses between Fornitori and the
    ''' on-screen recipient fields, and ComboBox9 lists the months of the chosen year.
    ''' </summary>
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' This saves the edited invoice in a fixed order. It finds the invoice ID, updates the invoice
    ''' row, refreshes the company header, refreshes the supplier block, rewrites the lines and logs
    ''' the change. Each of these statements runs on its own, except the line rewrite, which runs in
    ''' one transaction.
    ''' </summary>
    Private Sub emettifattura()
        ' Any error jumps to scrivierrore, which rolls back an open transaction, closes the
        ' connection and logs the error; statements that already ran outside the transaction stay
        ' applied.
        On Error GoTo scrivierrore
        'Declare variables.
        Dim ANNO As Integer
        Dim GIORNOOGGI As Integer
        Dim MESEOGGI As Integer
        Dim ALIQVAL As Double
        Dim RAGSOCDIT As String
        Dim COGDIT As String
        Dim NOMEDIT As String
        Dim VIADIT As String
        Dim NUMERODIT As String
        Dim CAPDIT As String
        Dim CITTADI As String
        Dim STATODIT As String
        Dim PIVADIT As String
        Dim CFDIT As String
        Dim REGDIT As String
        Dim LOGODIT As String
        Dim PROVINCIA As String

        Dim comandocont As MySqlCommand
        Dim readercont As MySqlDataReader
        Dim readertipo As MySqlDataReader
        Dim numfatt As Integer
        Dim controllo As Object
        Dim comando1 As MySqlCommand
        Dim DescrizioneFattura As MySqlDataAdapter
        Dim sql As String
        Dim comando As MySqlCommand
        Dim reader As MySqlDataReader
        Dim readercliente As MySqlDataReader
        Dim CLIENTETROVATO As Integer
        Dim comamdoclientetrovato As MySqlCommand
        Dim DescrizioneMovi As MySqlDataAdapter
        Dim comandomovimenti As MySqlCommand
        Dim UNI As String
        Dim aliqiva As String
        Dim prezzouni As String
        Dim quant As String
        Dim DESCRIZIONE As String
        Dim SCONTO As String
        Dim CODICE As String
        Dim PRE3 As String
        Dim descalf As String
        Dim data As Date
        Dim cancfattura As MySqlDataAdapter
        Dim comandocanc As MySqlCommand
        Dim aliquota As String
        Dim transazione As MySqlTransaction = Nothing

        ' Starting every field as an empty string means any part not filled from DatiFatture or
        ' Fornitori is written as empty text, not as Nothing.
        RAGSOCDIT = ""
        NUMERODIT = ""
        NOMEDIT = ""
        VIADIT = ""
        COGDIT = ""
        CAPDIT = ""
        CITTADI = ""
        STATODIT = ""
        PIVADIT = ""
        CFDIT = ""
        REGDIT = ""
        LOGODIT = ""
        PROVINCIA = ""

        'Create the command object.
        Dim CancellaRighe As MySqlCommand
        CancellaRighe = New MySqlCommand()

        ' The connection is shared at class level; it is opened only if closed, and closed again
        ' both at the end and in the error path.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        'Assign the connection object.
        CancellaRighe.Connection = objConnection

        'Ricavo la data attuale.
        data = Date.Now.Date
        'Ricavo il giorno attuale.
        GIORNOOGGI = data.Day
        'Ricavo il mese attuale.
        MESEOGGI = data.Month
        'Ricavo l'anno attuale.
        ANNO = data.Year

        ' If no invoice matches, Read returns False and Item(0) raises, so the handler runs before
        ' anything is written; if several match, the first row returned is used.
        sql = "SELECT ID FROM FattureR WHERE Numero=@numero AND Anno=@anno AND Numerazione=''"
        comando1 = New MySqlCommand(sql, objConnection)
        comando1.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando1.Parameters.AddWithValue("@anno", ComboBox1.Text)
        readertipo = comando1.ExecuteReader
        readertipo.Read()
        numfatt = readertipo.Item(0)
        readertipo.Close()
        ' The text is converted to Integer on assignment, so non-numeric text raises here, still
        ' before any write.
        If TextBox1.Text <> "" Then
            GIORNO = TextBox1.Text
        End If
        ' numfatt is an Integer read from the database, so joining it into the WHERE clause adds
        ' no free text. Commas in the totals become dots, e.g. "1234,50" is sent as "1234.50".
        sql = "UPDATE FattureR SET Numero=@numero,NumeroRBis=@numerorbis,Giorno=@giorno,Mese=@mese,Anno=@anno,Pagamento=@pagamento,ST=@st,SIN=@sin,SIM=@sim WHERE ID=" & numfatt & ""
        comando = New MySqlCommand(sql, objConnection)
        comando.Parameters.AddWithValue("@numero", ComboBox7.Text)
        comando.Parameters.AddWithValue("@numerorbis", TextBox24.Text)
        comando.Parameters.AddWithValue("@giorno", GIORNO)
        comando.Parameters.AddWithValue("@mese", MESER)
        comando.Parameters.AddWithValue("@anno", ANNOR)
        comando.Parameters.AddWithValue("@pagamento", ComboBox4.Text)
        comando.Parameters.AddWithValue("@st", TextBox15.Text.Replace(",", "."))
        comando.Parameters.AddWithValue("@sin", TextBox16.Text.Replace(",", "."))
        comando.Parameters.AddWithValue("@sim", TextBox17.Text.Replace(",", "."))
        DescrizioneFattura = comando.ExecuteScalar()


        sql = "SELECT count(*) FROM DatiFatture"
        comandocont = New MySqlCommand(sql, objConnection)
        readercont = comandocont.ExecuteReader
        readercont.Read()
        controllo = readercont.Item(0)
        readercont.Close()
        ' The header is filled only when DatiFatture holds exactly one row; with zero or several
        ' rows IntestazioneFatturaR is overwritten with the empty strings set above.
        If controllo = 1 Then
            sql = "SELECT * FROM DatiFatture"
            comandocont = New MySqlCommand(sql, objConnection)
            readercont = comandocont.ExecuteReader
            readercont.Read()
            ' Columns are read by position: column 0 is skipped and columns 1 to 10 map in turn
            ' onto the header values, so a change in the DatiFatture column order shifts every
            ' field.
            NOMEDIT = readercont.Item(1).ToString()
            VIADIT = readercont.Item(2).ToString()
            COGDIT = readercont.Item(3).ToString()
            CAPDIT = readercont.Item(4).ToString()
            CITTADI = readercont.Item(5).ToString()
            STATODIT = readercont.Item(6).ToString()
            PIVADIT = readercont.Item(7).ToString()
            CFDIT = readercont.Item(8).ToString()
            REGDIT = readercont.Item(9).ToString()
            LOGODIT = readercont.Item(10).ToString()

            readercont.Close()

        End If

        'Aggiorna i Dati dell'Intestazione
        sql = "UPDATE IntestazioneFatturaR SET Nome=@nome,Via=@via,N=@n,CAP=@cap,Citta=@citta,Stato=@stato,Piva=@piva,CF=@cf,Reg=@reg,Logo=@logo WHERE Fattura=" & numfatt & ""
        ' Updates only the IntestazioneFatturaR rows whose Fattura equals numfatt; COGDIT, taken
        ' from DatiFatture column 3, goes into N.
        comando = New MySqlCommand(sql, objConnection)
        comando.Parameters.AddWithValue("@nome", NOMEDIT)
        comando.Parameters.AddWithValue("@via", VIADIT)
        comando.Parameters.AddWithValue("@n", COGDIT)
        comando.Parameters.AddWithValue("@cap", CAPDIT)
        comando.Parameters.AddWithValue("@citta", CITTADI)
        comando.Parameters.AddWithValue("@stato", STATODIT)
        comando.Parameters.AddWithValue("@piva", PIVADIT)
        comando.Parameters.AddWithValue("@cf", CFDIT)
        comando.Parameters.AddWithValue("@reg", REGDIT)
        comando.Parameters.AddWithValue("@logo", LOGODIT)
        DescrizioneFattura = comando.ExecuteScalar()

        ' The supplier ID comes from CLIENTE at the index selected in ComboBox8. With no selection
        ' no supplier is found.
        sql = "SELECT count(*) FROM Fornitori WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & ""
        comamdoclientetrovato = New MySqlCommand(sql, objConnection)
        readercliente = comamdoclientetrovato.ExecuteReader
        readercliente.Read()
        CLIENTETROVATO = readercliente.Item(0)
        readercliente.Close()

        ' Both conditions must hold for Fornitori data to be used: exactly one supplier with that
        ' ID, and CheckBox2 ticked. Any other case takes the recipient from the text boxes.
        If CLIENTETROVATO = 1 And CheckBox2.Checked = True Then
            ' Fornitori is also read by position: e.g. column 1 gives RagSociale, 3 Cognome, 2
            ' Nome, 17 Piva and 31 Provincia, so that table's column order must stay fixed.
            sql = "SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & ""
            comando = New MySqlCommand(sql, objConnection)
            reader = comando.ExecuteReader
            reader.Read()
            RAGSOCDIT = reader.Item(1).ToString()
            NUMERODIT = reader.Item(3).ToString()
            NOMEDIT = reader.Item(2).ToString()
            VIADIT = reader.Item(8).ToString()
            COGDIT = reader.Item(9).ToString()
            CAPDIT = reader.Item(10).ToString()
            CITTADI = reader.Item(7).ToString()
            PIVADIT = reader.Item(17).ToString()
            CFDIT = reader.Item(4).ToString()
            PROVINCIA = reader.Item(31).ToString()
            STATODIT = reader.Item(11).ToString()

            reader.Close()

            Dim Rintestazione As Object = ""

            ' The Intestazione code is "R" when RadioButton1 is checked and "CN" otherwise.
            If RadioButton1.Checked = True Then
                Rintestazione = "R"
            Else
                Rintestazione = "CN"
            End If

            ' Only the ClienteFatturaR rows tied to numfatt change; if none exist the update
            ' affects no rows and raises no error.
            sql = "UPDATE ClienteFatturaR SET RagSociale=@ragsociale,Cognome=@cognome,Nome=@nome,Via=@via,N=@n,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@provincia,Intestazione=@intestazione WHERE Fattura=" & numfatt
            comandomovimenti = New MySqlCommand(sql, objConnection)
            comandomovimenti.Parameters.AddWithValue("@ragsociale", RAGSOCDIT)
            comandomovimenti.Parameters.AddWithValue("@cognome", NUMERODIT)
            comandomovimenti.Parameters.AddWithValue("@nome", NOMEDIT)
            comandomovimenti.Parameters.AddWithValue("@via", VIADIT)
            comandomovimenti.Parameters.AddWithValue("@n", COGDIT)
            comandomovimenti.Parameters.AddWithValue("@cap", CAPDIT)
            comandomovimenti.Parameters.AddWithValue("@citta", CITTADI)
            comandomovimenti.Parameters.AddWithValue("@piva", PIVADIT)
            comandomovimenti.Parameters.AddWithValue("@cf", CFDIT)
            comandomovimenti.Parameters.AddWithValue("@stato", STATODIT)
            comandomovimenti.Parameters.AddWithValue("@provincia", PROVINCIA)
            comandomovimenti.Parameters.AddWithValue("@intestazione", Rintestazione)
            DescrizioneMovi = comandomovimenti.ExecuteScalar()

        Else

            ' This warning appears on every save that does not take the Fornitori path, including
            ' the case where CheckBox2 is simply unticked.
            MsgBox("La fattura sarà registrata con i dati visualizzati del destinatario.", MsgBoxStyle.Exclamation)

            ' The text boxes fill the same variables as the Fornitori columns, so both branches
            ' write the same ClienteFatturaR fields.
            RAGSOCDIT = TextBox20.Text
            NUMERODIT = TextBox19.Text
            NOMEDIT = TextBox21.Text
            VIADIT = TextBox4.Text
            COGDIT = TextBox5.Text
            CAPDIT = TextBox7.Text
            CITTADI = TextBox3.Text
            PIVADIT = TextBox8.Text
            CFDIT = TextBox9.Text
            PROVINCIA = TextBox22.Text
            STATODIT = TextBox18.Text


            Dim Rintestazione As Object = ""

            If RadioButton1.Checked = True Then
                Rintestazione = "R"
            Else
                Rintestazione = "CN"
            End If

            sql = "UPDATE ClienteFatturaR SET RagSociale=@ragsociale,Cognome=@cognome,Nome=@nome,Via=@via,N=@n,CAP=@cap,Città=@citta,Piva=@piva,CF=@cf,Stato=@stato,Provincia=@provincia,Intestazione=@intestazione WHERE Fattura=" & numfatt
            comandomovimenti = New MySqlCommand(sql, objConnection)
            comandomovimenti.Parameters.AddWithValue("@ragsociale", RAGSOCDIT)
            comandomovimenti.Parameters.AddWithValue("@cognome", NUMERODIT)
            comandomovimenti.Parameters.AddWithValue("@nome", NOMEDIT)
            comandomovimenti.Parameters.AddWithValue("@via", VIADIT)
            comandomovimenti.Parameters.AddWithValue("@n", COGDIT)
            comandomovimenti.Parameters.AddWithValue("@cap", CAPDIT)
            comandomovimenti.Parameters.AddWithValue("@citta", CITTADI)
            comandomovimenti.Parameters.AddWithValue("@piva", PIVADIT)
            comandomovimenti.Parameters.AddWithValue("@cf", CFDIT)
            comandomovimenti.Parameters.AddWithValue("@stato", STATODIT)
            comandomovimenti.Parameters.AddWithValue("@provincia", PROVINCIA)
            comandomovimenti.Parameters.AddWithValue("@intestazione", Rintestazione)
            DescrizioneMovi = comandomovimenti.ExecuteScalar()

        End If

        ' Lines are replaced, not matched. Every stored line of the invoice is deleted and the
        ' grid is inserted again, so the grid must hold the complete invoice when this runs. A
        ' failure partway rolls back and keeps the stored lines.
        sql = "DELETE FROM ContenutoFatturaR WHERE Fattura=" & numfatt & ""
        ' The transaction covers only the DELETE and the INSERTs; the invoice, header and
        ' recipient updates above have already run and a rollback does not undo them.
        transazione = objConnection.BeginTransaction()
        comandocanc = New MySqlCommand(sql, objConnection, transazione)
        cancfattura = comandocanc.ExecuteScalar()

        ' One INSERT per grid row, in grid order, all inside the same transaction.
        For i = 0 To DataGridView1.RowCount - 1
            descalf = DataGridView1.Rows.Item(i).Cells(3).Value

            UNI = DataGridView1.Rows.Item(i).Cells(0).Value

            ' Cells 1, 4, 9 and 7 are turned into text with each comma replaced by a dot; a cell
            ' holding Nothing raises on ToString and rolls back the whole line rewrite.
            quant = DataGridView1.Rows.Item(i).Cells(1).Value.ToString().Replace(",", ".")

            aliqiva = DataGridView1.Rows.Item(i).Cells(2).Value

            prezzouni = DataGridView1.Rows.Item(i).Cells(4).Value.ToString().Replace(",", ".")

            PRE3 = DataGridView1.Rows.Item(i).Cells(9).Value.ToString().Replace(",", ".")

            SCONTO = DataGridView1.Rows.Item(i).Cells(6).Value

            DESCRIZIONE = DataGridView1.Rows.Item(i).Cells(7).Value.ToString().Replace(",", ".")

            CODICE = DataGridView1.Rows.Item(i).Cells(2).Value

            ' The rate is cell 6 divided by 100, turned into text in the current culture and then
            ' given dots: a cell value of 22 gives 0.22, which may format as "0,22" and is stored
            ' as "0.22".
            ALIQVAL = DataGridView1.Rows.Item(i).Cells(6).Value / 100
            aliquota = ALIQVAL
            aliquota = aliquota.Replace(",", ".")

            ' Only numfatt is joined into the SQL; every grid value goes through a parameter.
            ' Descrizione gets cell 3 and Sconto gets DESCRIZIONE, the dotted text of cell 7.
            sql = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (" & numfatt & ",@descrizione,@un,@quantita,@prezzouni,@aliquotaiva,@sconto,@codice,@prez3)"
            comandomovimenti = New MySqlCommand(sql, objConnection, transazione)
            comandomovimenti.Parameters.AddWithValue("@descrizione", descalf)
            comandomovimenti.Parameters.AddWithValue("@un", UNI)
            comandomovimenti.Parameters.AddWithValue("@quantita", quant)
            comandomovimenti.Parameters.AddWithValue("@prezzouni", prezzouni)
            comandomovimenti.Parameters.AddWithValue("@aliquotaiva", aliquota)
            comandomovimenti.Parameters.AddWithValue("@sconto", DESCRIZIONE)
            comandomovimenti.Parameters.AddWithValue("@codice", CODICE)
            comandomovimenti.Parameters.AddWithValue("@prez3", PRE3)
            DescrizioneMovi = comandomovimenti.ExecuteScalar()
        Next
        ' Clearing transazione after Commit keeps the handler from calling Rollback on a committed
        ' transaction if the log insert fails.
        transazione.Commit()
        transazione = Nothing

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        'Registro nel LOG
        Dim utente As String
        utente = My.Forms.Principale.TextBox6.Text

        ' Data and Ora are built as text; the time parts are not zero-padded, so 09:05:03 is
        ' written as 9:5:3 after the date. The log text names the invoice by the number and year
        ' shown at save time.
        sql = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & My.Forms.Principale.DataMySql(Now.Date, "D") & "','" & My.Forms.Principale.DataMySql(Now.Date, "D") & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "',@testo,@utente);"
        comando1 = New MySqlCommand(sql, objConnection)
        comando1.Parameters.AddWithValue("@testo", "Modificata la Fattura (R) N°" & ComboBox7.Text & " del " & ComboBox1.Text)
        comando1.Parameters.AddWithValue("@utente", utente)
        DescrizioneFattura = comando1.ExecuteScalar()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        Exit Sub

scrivierrore:
        ' Rollback runs only while the line rewrite is open; once Commit has run, transazione is
        ' Nothing.
        If transazione IsNot Nothing Then transazione.Rollback()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        ' Err.Number is non-zero only after a real error, so the message box and the Error.log
        ' entry in the program folder are produced only then.
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filename As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filename, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        End If

    End Sub

    Private Sub TextBox15_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Lets through only digits, backspace (8) and comma (44), so totals are typed with a comma
        ' decimal that emettifattura converts. Text pasted into the box does not go through this
        ' KeyPress filter.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox15.MouseClick
        ' Clears the default "0,00" on click so that typing starts on an empty box; any other text
        ' is left as it is.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox16.MouseClick
        ' Same default clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15.
        If Not IsNumeric(e.KeyChar) And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox17.MouseClick
        ' Same default clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub ComboBox1_KeyPress1(sender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' Dropping every key blocks free text, so the year can change only by picking a list item.
        e.Handled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Any entry other than the "Selezionare" prompt reloads the months for that year, then
        ' empties and disables ComboBox7 before calling cancellafattura.
        If ComboBox1.Text <> "Selezionare" Then


            ' Enabled first, but riempimesi disables it again when the year has no invoices.
            ComboBox9.Enabled = True
            riempimesi()
            ComboBox7.Enabled = False
            ComboBox7.Text = ""
            cancellafattura()

        End If
    End Sub

    ''' <summary>
    ''' Fills ComboBox9 with the distinct months of the FattureR rows for the year in ComboBox1 with
    ''' an empty Numerazione. A count query runs first and the list query is then read exactly that
    ''' many times: invoices in months 3 and 7 give a count of 2 and two reads. With a count of 0
    ''' the combo shows "Nessuna fattura" and is disabled.
    ''' </summary>
    Private Sub riempimesi()
        'Ritorna un messaggio in caso di errore
        On Error GoTo Err_Sub
        'Create the object.
        Dim FatturaDIVERSA As MySqlCommand
        Dim numerotrovato As Integer
        Dim readfatt As MySqlDataReader


        'Create the command object.
        Dim CancellaRighe As MySqlCommand
        CancellaRighe = New MySqlCommand()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        'Assign the connection object.
        CancellaRighe.Connection = objConnection

        Dim sql1 As String = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=@anno AND Numerazione='') as T1"
        FatturaDIVERSA = New MySqlCommand(sql1, objConnection)
        FatturaDIVERSA.Parameters.AddWithValue("@anno", ComboBox1.Text)
        readfatt = FatturaDIVERSA.ExecuteReader
        readfatt.Read()
        numerotrovato = readfatt.Item(0)
        readfatt.Close()

        ' Cleared before the count is checked, so a year with no invoices keeps no months from the
        ' year chosen before.
        ComboBox9.Items.Clear()

        If numerotrovato <> 0 Then
            sql1 = "SELECT Mese FROM (SELECT DISTINCT Mese FROM FattureR WHERE Anno=@anno AND Numerazione='') as T1"
            FatturaDIVERSA = New MySqlCommand(sql1, objConnection)
            FatturaDIVERSA.Parameters.AddWithValue("@anno", ComboBox1.Text)
            readfatt = FatturaDIVERSA.ExecuteReader

            ' Months are added in the order MySQL returns them, since the query has no ORDER BY.
            For z As Integer = 0 To numerotrovato - 1
                readfatt.Read()
                ComboBox9.Items.Add(readfatt.Item(0))
            Next

            readfatt.Close()
            ComboBox9.Text = "Selezionare"
            ComboBox9.Enabled = True
        Else
            ComboBox9.Text = "Nessuna fattura"
            ComboBox9.Enabled = False
        End If


        ' After closing, control falls through to Err_Sub; with no error Err.Number is 0 and the
        ' Else branch exits.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        'Punto3 per errori
Err_Sub:
        If Err.Number Then
            MsgBox("Unexpected error" & Err.Number.ToString + " in Form " + Me.Name.ToString() + vbCrLf + "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim filename As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(filename, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " " & "Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Else
            Exit Sub
        End If
    End Sub

End Class
