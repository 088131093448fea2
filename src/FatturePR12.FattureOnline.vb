' Sends the invoices listed in DataGridView1 to a remote MySQL database, clears a per-circuit
' invoice lock there, and handles this form's customer lookups, document deletion and loading, and
' help messages. Each remote method builds a new MySqlConnection from the settings boxes on
' Principale. Local lookups reuse the shared OleDb connections objConnection and
' objConnectionFTPA, opening them only when closed and closing them before returning.
' RichiamaDaAnagraficaCC fills the same customer boxes that UpFatturaOnLine later sends as the
' ClienteFattura row. Documents picked in DataGridView20 feed both the delete button and the load
' path.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextBox72 holds the year and TextBox208 the number of the document last clicked in
    ''' DataGridView20. Button30 shows both in its prompts and passes them to DeleteALL.
    ''' </summary>
    Friend WithEvents TextBox72 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox208 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Lists stored documents. Column 0 is copied to TextBox9, column 1 is the document number and
    ''' column 2 is the year.
    ''' </summary>
    Friend WithEvents DataGridView20 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Opens the connection before the Try. A failed Open therefore throws to the caller before any
    ''' row is read.
    ''' </summary>
    Private Sub UpFatturaOnLine()
        '***********connetto a mysql
        Dim c As New MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        If c.State = ConnectionState.Closed Then c.Open()
        Dim Serie As Object
        Dim UltimoId As Integer
        Dim condizione As Object
        Dim Giorno As Integer
        Dim Mese As Integer
        Dim Anno As Integer
        Dim NumeroDocumento As Integer
        ' Each grid row produces four inserts: the header, the customer, a placeholder line and
        ' the Table01 text. All of them share the connection opened above, which is closed after
        ' the last row or when a statement throws.
        Try
        For i = 0 To DataGridView1.RowCount - 1
            NumeroDocumento = DataGridView1.Item(4, i).Value
            ' Reads the date in column 3 as text by fixed positions: characters 0–3 are the year,
            ' 5–6 the month and 8–9 the day, so the text must begin in yyyy-MM-dd order. Shorter
            ' text throws, the loop ends, and later rows are not sent.
            Giorno = DataGridView1.Item(3, i).Value.ToString.Substring(8, 2)
            Mese = DataGridView1.Item(3, i).Value.ToString.Substring(5, 2)
            Anno = DataGridView1.Item(3, i).Value.ToString.Substring(0, 4)
            Serie = ""
            condizione = ""
            ' Builds one Negozio column per shop up to TextBoxNMaxFatture. Only the shop numbered
            ' in TextBoxNegozioFatture gets its own number, and every other shop gets '0'.
            ' Example: a maximum of 3 and shop 2 give ",Negozio1,Negozio2,Negozio3" and
            ' ",'0','2','0'". A maximum of 0 adds no Negozio columns.
            For o As Integer = 1 To Int(Principale.TextBoxNMaxFatture.Text)
                Serie &= ",Negozio" & o
                If o = Int(Principale.TextBoxNegozioFatture.Text) Then
                    condizione &= ",'" & o & "'"
                Else
                    condizione &= ",'0'"
                End If
            Next

            ' Number, day, month and year are inlined as integers. Five text fields are left
            ' empty, and Operazione is fixed to 'INS'. The IVA rates come from Principale.
            Dim SQL As String = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" & Serie & ",iva1,iva2,iva3,iva4) VALUES (" & NumeroDocumento & "," & Giorno & "," & Mese & "," & Anno & ",'','','','','',@Numerazione,@Circuito,'INS'" & condizione & ",@iva1,@iva2,@iva3,@iva4)"

            Dim comando As New MySqlCommand(SQL, c)
            ' Appending "" turns an empty cell (Nothing) into an empty string, so the parameter is
            ' never Nothing.
            comando.Parameters.AddWithValue("@Numerazione", DataGridView1.Item(5, i).Value & "")
            comando.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            comando.Parameters.AddWithValue("@iva1", Principale.IVA1.Text)
            comando.Parameters.AddWithValue("@iva2", Principale.IVA2.Text)
            comando.Parameters.AddWithValue("@iva3", Principale.IVA3.Text)
            comando.Parameters.AddWithValue("@iva4", Principale.IVA4.Text)
            ' Only the side effect of the INSERT is needed. The value returned by ExecuteScalar is
            ' assigned but never read.
            Dim miRs As MySqlDataAdapter = comando.ExecuteScalar

            Dim Sesso As Object = ""
            ' Sets the Intestazione value: "R" when RadioButton1 is checked, otherwise "CN".
            If RadioButton1.Checked Then
                Sesso = "R"
            Else
                Sesso = "CN"
            End If

            ' Links the customer row to the invoice through NumeroDocumento, not through the
            ' generated ID. Its values are taken from the form's customer boxes as they are when
            ' the upload runs.
            SQL = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,"
            SQL += "Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione,"
            SQL += "Circuito) VALUES (" & NumeroDocumento & ",@RagSociale,@Cognome,@Nome,"
            SQL += "@Via,@N,@CAP,@Citta"
            SQL += ",@Piva,@CF,@Stato,"
            SQL += "@Provincia,@Intestazione,@Circuito)"
            comando = New MySqlCommand(SQL, c)
            comando.Parameters.AddWithValue("@RagSociale", TextBox54.Text)
            comando.Parameters.AddWithValue("@Cognome", TextBox52.Text)
            comando.Parameters.AddWithValue("@Nome", TextBox53.Text)
            comando.Parameters.AddWithValue("@Via", TextBox63.Text)
            comando.Parameters.AddWithValue("@N", TextBox62.Text)
            comando.Parameters.AddWithValue("@CAP", TextBox61.Text)
            comando.Parameters.AddWithValue("@Citta", TextBox60.Text)
            comando.Parameters.AddWithValue("@Piva", TextBox56.Text)
            comando.Parameters.AddWithValue("@CF", TextBox55.Text)
            comando.Parameters.AddWithValue("@Stato", ComboBox8.Text)
            comando.Parameters.AddWithValue("@Provincia", TextBox59.Text)
            comando.Parameters.AddWithValue("@Intestazione", Sesso)
            comando.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim miRs1 As MySqlDataAdapter = comando.ExecuteScalar

            ' Adds one line titled 'Fattura Elettronica' with zero quantity, price, VAT rate,
            ' discount and Prez3 to each uploaded invoice.
            SQL = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Circuito,Prez3) VALUES (" & NumeroDocumento & ",'Fattura Elettronica','','0','0','0','0','',"
            SQL += "@Circuito,'0')"
            comando = New MySqlCommand(SQL, c)
            comando.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim miRs2 As MySqlDataAdapter = comando.ExecuteScalar

            ' Takes the highest ID for this circuit as the ID of the header just inserted. The
            ' header inserted above uses the same Circuito, so at least one row matches and the
            ' result is never null. The value is correct only while no other Fatture row for the
            ' circuit is inserted between these two statements.
            SQL = "SELECT max(ID) FROM Fatture WHERE Circuito=@Circuito"

            Dim comando4 As New MySqlCommand(SQL, c)
            comando4.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim reader4 As MySqlDataReader = comando4.ExecuteReader()
            reader4.Read()
            UltimoId = reader4.Item(0)
            reader4.Close()

            ' TextBox339 is kept equal to ComboBox66 by that combo's handler. The combo text is
            ' therefore appended to TextBox75 for every row.
            Dim testo As String = TextBox75.Text + TextBox339.Text

            ' Stores the invoice ID in CampoA1 as a quoted string, which links the Table01 text to
            ' the header row.
            SQL = "INSERT INTO Table01 (CampoA1,CampoA2,Circuito) VALUES ('" & UltimoId & "',@testo,@Circuito)"

            Dim comando2 = New MySqlCommand(SQL, c)
            comando2.Parameters.AddWithValue("@testo", testo)
            comando2.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim miRs3 As MySqlDataAdapter = comando2.ExecuteScalar
        Next
        Finally
        ' There is no Catch, so an exception still reaches the caller, but only after the shared
        ' connection has been closed.
        If c.State = ConnectionState.Open Then c.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Counts the lock rows for the current circuit and sets Blocco to '0' only if at least one
    ''' exists. No lock row is created when none is found.
    ''' </summary>
    Private Sub SbloccaFattureOnline()
        '***********connetto a mysql
        Dim connessione As New MySqlConnection("Data Source=" & Principale.TextBoxDominioFatture.Text & ";Database=" & Principale.TextBoxDataBaseFatture.Text & ";User=" & Principale.TextBoxUserFatture.Text & ";Password=" & Principale.TextBoxPassFatture.Text & ";Connect Timeout=30;")
        Try
            If connessione.State = ConnectionState.Closed Then connessione.Open()
            Dim conta As Integer
            Dim SQL = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            Dim comando3 As New MySqlCommand(SQL, connessione)
            comando3.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
            Dim r3 As MySqlDataReader = comando3.ExecuteReader()
            r3.Read()
            conta = r3.Item(0)
            r3.Close()
            If conta > 0 Then
                ' Concatenating 0 yields the literal '0' inside the statement.
                Dim miSQL As String = "UPDATE TABBloccoFatture SET Blocco='" & 0 & "' WHERE Circuito=@Circuito"
                Dim mioComando1 As New MySqlCommand(miSQL, connessione)
                mioComando1.Parameters.AddWithValue("@Circuito", Principale.TextBoxCircuitoFatture.Text)
                Dim reader1 As MySqlDataAdapter = mioComando1.ExecuteScalar
            End If
            ' Closing here and again in Finally is harmless, because both checks look at State
            ' first.
            If connessione.State = ConnectionState.Open Then connessione.Close()
        Catch ex As Exception
            ' Reports any failure to the user, then appends a line to Error.log in the startup
            ' folder. The line holds day/month/year, hour:minute without zero padding, Err.Number,
            ' Err.Erl and Err.Description.
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim fs As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(fs, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Finally
            If connessione.State = ConnectionState.Open Then connessione.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Copies the combo text into both boxes, including TextBox339, which UpFatturaOnLine appends
    ''' to the Table01 text. It then calls NumeroFattura.
    ''' </summary>
    Private Sub ComboBox66_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox66.SelectedIndexChanged
        TextBox340.Text = ComboBox66.Text
        TextBox339.Text = ComboBox66.Text

        NumeroFattura()
    End Sub
    Private Sub Button30_Click(sender As System.Object, e As System.EventArgs) Handles Button30.Click
        ' Needs two separate Yes answers before DeleteALL runs with the number and year from the
        ' boxes filled by DataGridView20_CellClick. The grid is refilled afterwards.
        If MsgBox("Eliminare il Documento N°" & TextBox208.Text & " dell'anno: " & TextBox72.Text & "?", vbYesNo) = vbYes Then
            If MsgBox("2° conferma di eliminazione." & vbCrLf & "Eliminare definitivamente il Documento N°" & TextBox208.Text & " dell'anno: " & TextBox72.Text & vbCrLf & "e tutte le fatture al suo interno?", vbYesNo) = vbYes Then
                DeleteALL(TextBox208.Text, TextBox72.Text)
                RiempiGrigliaDocumenti()
            End If
        End If
    End Sub
    Private Sub ComboBox67_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox67.SelectedIndexChanged
        ' Loads the transmitter data from Anagrafica only while CheckBox50 is checked.
        If CheckBox50.Checked Then RichiamaDaAnagraficaT()
    End Sub
    ''' <summary>
    ''' Maps the combo's SelectedIndex through CLIENTE to an Anagrafica ID and reads the first
    ''' matching row. Its Read result is not checked, so the ID must exist. The reader stays open
    ''' while the separate FTPA connection resolves the country.
    ''' </summary>
    Private Sub RichiamaDaAnagraficaT()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As New OleDbCommand("SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox67.SelectedIndex) & "", objConnection)
        Dim reader As OleDbDataReader = comando.ExecuteReader()
        reader.Read()
        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()
        Try
            ' Looks up the country code by the name in column 11, with quotes doubled for the
            ' literal. Any failure, including no matching country, is swallowed and leaves
            ' ComboBox1 as it was.
            Dim comandoFTPA As New OleDbCommand("SELECT codice FROM ISO31661ALPHA2 WHERE stato='" & reader.Item(11).ToString.Replace("'", "''") & "'", objConnectionFTPA)
            Dim readerFTPA As OleDbDataReader = comandoFTPA.ExecuteReader()
            readerFTPA.Read()
            ComboBox1.SelectedItem = readerFTPA.Item(0).ToString
            readerFTPA.Close()
        Catch ex As Exception
        End Try
        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()


        ' Fills three boxes from columns 4, 20 and 18, then closes the reader before
        ' objConnection.
        TextBox3.Text = reader.Item(4).ToString
        TextBox7.Text = reader.Item(20).ToString
        TextBox8.Text = reader.Item(18).ToString
        reader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    ''' <summary>
    ''' Loads the customer fields that UpFatturaOnLine sends to ClienteFattura. It reads from the
    ''' Anagrafica row selected through CLIENTE and ComboBox68.
    ''' </summary>
    Private Sub RichiamaDaAnagraficaCC()

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim comando As New OleDbCommand("SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox68.SelectedIndex) & "", objConnection)
        Dim reader As OleDbDataReader = comando.ExecuteReader()
        reader.Read()
        TextBox54.Text = reader.Item(1).ToString
        ' Column 2 is Cognome (TextBox52), column 3 Nome (TextBox53).
        TextBox53.Text = reader.Item(3).ToString
        TextBox52.Text = reader.Item(2).ToString
        TextBox55.Text = reader.Item(4).ToString

        ' When column 17 is not empty it becomes the VAT box value and RadioButton5 is checked.
        ' Otherwise the VAT box repeats column 4, the same value as the CF box, and RadioButton6
        ' is checked.
        If reader.Item(17).ToString <> "" Then
            TextBox56.Text = reader.Item(17).ToString
            RadioButton5.Checked = True
        Else
            TextBox56.Text = reader.Item(4).ToString
            RadioButton6.Checked = True
        End If

        If objConnectionFTPA.State = ConnectionState.Closed Then objConnectionFTPA.Open()
        Try
            Dim comandoFTPA As New OleDbCommand("SELECT codice FROM ISO31661ALPHA2 WHERE stato='" & reader.Item(11).ToString.Replace("'", "''") & "'", objConnectionFTPA)
            Dim readerFTPA As OleDbDataReader = comandoFTPA.ExecuteReader()
            readerFTPA.Read()
            ' Set after the CF and VAT boxes, as writing the CF (TextBox55_TextChanged) clears ComboBox7.
            ' ComboBox7 last: its handler (RicavaPaese) closes objConnectionFTPA and this reader.
            ComboBox8.SelectedItem = readerFTPA.Item(0).ToString
            ComboBox7.SelectedItem = readerFTPA.Item(0).ToString
            readerFTPA.Close()
        Catch ex As Exception
        End Try
        ' Closed even when the lookup failed. The outer reader on objConnection is unaffected,
        ' because it uses the other connection.
        If objConnectionFTPA.State = ConnectionState.Open Then objConnectionFTPA.Close()

        ' The address comes from columns 8, 9 and 10 and the city from column 7. The province
        ' comes from column 31.
        TextBox63.Text = reader.Item(8).ToString
        TextBox62.Text = reader.Item(9).ToString
        TextBox61.Text = reader.Item(10).ToString
        TextBox60.Text = reader.Item(7).ToString
        TextBox59.Text = reader.Item(31).ToString

        reader.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub
    Private Sub Button29_Click(sender As System.Object, e As System.EventArgs) Handles Button29.Click
        ' Each help button shows its text only when Principale.TextBox7 is exactly "SI". Any other
        ' value shows the module notice instead.
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
        Else
            Dim testoMostra As String = "Per 'soggetto trasmittente' è da intendere il soggetto che sta trasmettendo materialmente il" & vbCrLf
            testoMostra += "file FatturaElettronica al Sistema di Interscambio." & vbCrLf
            testoMostra += "(può coincidere con il Cedente/Prestatore oppure con altro soggetto da questi incaricato alla trasmissione)" & vbCrLf & vbCrLf
            testoMostra += "A tale riguardo si evidenzia che il campo ProgressivoInvio corrisponde al progressivo univoco che detto soggetto" & vbCrLf
            testoMostra += "trasmittente attribuisce ad ogni file che inoltra al Sistema di Interscambio."
            ' vbMsgBoxHelp adds a Help button to the dialog.
            MsgBox(testoMostra, vbMsgBoxHelp)
        End If
    End Sub
    Private Sub Button55_Click(sender As System.Object, e As System.EventArgs) Handles Button55.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
        Else
            Dim testoMostra As String = "Questo blocco contiene i dati relativi al Cedente\Prestatore del bene\servizio oggetto di fatturazione."
            MsgBox(testoMostra, vbMsgBoxHelp)
        End If
    End Sub
    Private Sub Button56_Click(sender As System.Object, e As System.EventArgs) Handles Button56.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
        Else
            Dim testoMostra As String = "il cedente/prestatore si configura come soggetto non residente che effettua nel territorio" & vbCrLf
            testoMostra += "dello stato italiano operazioni rilevanti ai fini IVA e" & vbCrLf
            testoMostra += "che si avvale, in Italia, di un rappresentante fiscale"
            MsgBox(testoMostra, vbMsgBoxHelp)
        End If
    End Sub
    Private Sub Button57_Click(sender As System.Object, e As System.EventArgs) Handles Button57.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
        Else
            Dim testoMostra As String = "Questo blocco contiene i dati relativi al cessionario o committente del bene/servizio oggetto di fatturazione."
            MsgBox(testoMostra, vbMsgBoxHelp)
        End If
    End Sub
    Private Sub Button58_Click(sender As System.Object, e As System.EventArgs) Handles Button58.Click
        If Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
        Else
            Dim testoMostra As String = "l’impegno di emettere fattura elettronica per conto del cedente/prestatore è assunto da un terzo" & vbCrLf
            testoMostra += "sulla base di un accordo preventivo; il cedente/prestatore rimane responsabile dell’adempimento fiscale"
            MsgBox(testoMostra, vbMsgBoxHelp)
        End If
    End Sub

    ''' <summary>
    ''' Empty handler; changes to TextBox3 trigger nothing.
    ''' </summary>
    Private Sub TextBox3_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub

    Private Sub ComboBox68_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox68.SelectedIndexChanged
        ' Loads the customer only while CheckBox51 is checked, so with it cleared the customer
        ' boxes keep whatever was typed.
        If CheckBox51.Checked Then RichiamaDaAnagraficaCC()
    End Sub

    Private Sub DataGridView3_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub

    Private Sub DataGridView20_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView20.CellClick
        ' Reads from CurrentRow rather than e.RowIndex. A cell click also sets CurrentRow, so both
        ' identify the same row.
        TextBox208.Text = DataGridView20.Item(1, DataGridView20.CurrentRow.Index).Value
        TextBox72.Text = DataGridView20.Item(2, DataGridView20.CurrentRow.Index).Value
    End Sub

    Private Sub DataGridView20_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView20.CellContentClick

    End Sub

    Private Sub DataGridView20_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView20.CellDoubleClick
        If MsgBox("Caricare i dati del Documento: " & DataGridView20.Item(1, DataGridView20.CurrentRow.Index).Value & " Anno: " & DataGridView20.Item(2, DataGridView20.CurrentRow.Index).Value & "?", vbYesNo) = vbYes Then
            ' A TextBox9 value of "0" is taken to mean no document is loaded, so loading proceeds
            ' without the warning. Any other value requires a second Yes.
            If TextBox9.Text <> "0" Then
                If MsgBox("I dati attualemnte visualizzati e non salvati andranno persi." & vbCrLf & "Procedere?", vbYesNo) = vbYes Then
                    LOADDOCUMENTO()
                End If
            Else
                LOADDOCUMENTO()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the form with PreparaNuovo, then copies number, year and column 0 of the selected row
    ''' into TextBox57, TextBox147 and TextBox9. It then calls CaricaDatiDocumento and the
    ''' renumbering and display updates, in that order. When column 0 is not "0", later
    ''' double-clicks show the unsaved-data warning.
    ''' </summary>
    Private Sub LOADDOCUMENTO()
        PreparaNuovo()
        TextBox57.Text = DataGridView20.Item(1, DataGridView20.CurrentRow.Index).Value
        TextBox147.Text = DataGridView20.Item(2, DataGridView20.CurrentRow.Index).Value
        TextBox9.Text = DataGridView20.Item(0, DataGridView20.CurrentRow.Index).Value
        CaricaDatiDocumento()
        AssegnaNumeroDettaglioLinea()
        AssegnaNumeroDDT()
        AggiornaVisulizzazioni()
    End Sub
End Class
