' Part of the FatturePA12 form: it writes the invoices listed in DataGridView1 to a remote MySQL
' invoice database, clears the remote invoice lock for the current circuit, fills the transmitter
' and customer sections from a local Anagrafica table, and drives the document list in
' DataGridView20. The MySQL routines build their connection string and read the circuit, shop and
' VAT values from text boxes on the Principale form, so that form must be loaded with those fields
' filled. The Anagrafica routines reuse the form-level OLE DB connections objConnection and
' objConnectionFTPA. They open those connections on entry and close them before returning. The
' customer boxes that RichiamaDaAnagraficaCC fills are the same ones UpFatturaOnLine sends as
' ClienteFattura parameters.
Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web
Imports System.Xml.XPath
Imports System.Math
Imports CDBurnerXP
Imports System.Drawing.Printing
Imports System.Threading
Imports Microsoft.Office.Interop

Partial Public Class FatturePA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the year of the document chosen in DataGridView20 (column 2). Button30_Click reads it
    ''' to pick the document to delete.
    ''' </summary>
    Friend WithEvents TextBox72 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds the number of the document chosen in DataGridView20 (column 1). It is paired with
    ''' TextBox72 when deleting.
    ''' </summary>
    Friend WithEvents TextBox208 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Document list: column 0 goes to TextBox9, column 1 is the document number and column 2 the
    ''' year, as read by the click handlers and LOADDOCUMENTO.
    ''' </summary>
    Friend WithEvents DataGridView20 As System.Windows.Forms.DataGridView

#Region ""
    ''' <summary>
    ''' For each row of DataGridView1 it runs five statements in order on one connection: the
    ''' Fatture header, the ClienteFattura customer, a placeholder ContenutoFattura line, a
    ''' read-back of the new Fatture ID, and the Table01 note keyed by that ID. There is no
    ''' transaction and no Catch. If a statement throws, rows already written stay written, the
    ''' exception reaches the caller, and the Finally block still closes the reader and the
    ''' connection.
    ''' </summary>
    Private Sub UpFatturaOnLine()
        Dim objCommand As MySqlCommand
        Dim objCommand7 As MySqlCommand
        Dim objCommand77 As MySqlCommand
        Dim objAdapter7 As MySqlDataAdapter
        Dim objAdapter77 As MySqlDataAdapter
        Dim objAdapter8 As MySqlDataAdapter
        Dim num As Integer
        Dim dataReader As MySqlDataReader = Nothing
        Dim chiaveprimaria As Integer
        Dim riga As Integer
        Dim ID_Temporaneo As Integer
        Dim numerofattura As Integer
        Dim DataFatturaF As Integer

        Dim objCommand3 As MySqlCommand
        Dim objAdapter3 As MySqlDataAdapter

        Dim objConnection As MySqlConnection
        Dim mySQLCommand As String
        ' The connection string is rebuilt on every call from the Principale settings, with a
        ' 30-second connect timeout.
        objConnection = New MySqlConnection("Data Source=" + My.Forms.Principale.TextBoxDominioFatture.Text + ";Database=" + My.Forms.Principale.TextBoxDataBaseFatture.Text + ";User=" + My.Forms.Principale.TextBoxUserFatture.Text + ";Password=" + My.Forms.Principale.TextBoxPassFatture.Text + ";Connect Timeout=30;")
        Try
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        For riga = 0 To DataGridView1.RowCount - 1
            ' Column 4 is written as Fatture.Numero and as the Fattura key of the customer and
            ' line rows, which ties the three inserts together.
            ID_Temporaneo = DataGridView1.Item(4, riga).Value
            ' Column 3 text is cut at fixed positions, as in the pattern yyyy-MM-dd: chars 8-9 go
            ' to Giorno, chars 5-6 to Mese and chars 0-3 to Anno. The variable names do not match
            ' these roles. Text shorter than 10 characters throws, and non-digit characters fail
            ' the implicit Integer conversion.
            numerofattura = DataGridView1.Item(3, riga).Value.ToString.Substring(8, 2)
            DataFatturaF = DataGridView1.Item(3, riga).Value.ToString.Substring(5, 2)
            num = DataGridView1.Item(3, riga).Value.ToString.Substring(0, 4)

            ' Inserimento builds the extra shop column list and Inserimento3 builds the matching
            ' values, so both must grow in step.
            Dim Inserimento As String = ""
            Dim Inserimento3 As String = ""
            '----------------- INSERIMENTO ANCHE FATTURE MULTINEGOZIO

            'leggi numero max di negozi


            For cont As Integer = 1 To Int(My.Forms.Principale.TextBoxNMaxFatture.Text)
                ' One NegozioN column is added per shop up to TextBoxNMaxFatture. Only the current
                ' shop's column gets its own number; the others get '0'. With max 3 and shop 2
                ' this gives ",Negozio1,Negozio2,Negozio3" and ",'0','2','0'". A max of 0 or less
                ' adds no shop columns.
                Inserimento = Inserimento & ",Negozio" & cont
                If cont = Int(My.Forms.Principale.TextBoxNegozioFatture.Text) Then
                    Inserimento3 = Inserimento3 & ",'" & cont & "'"
                Else
                    Inserimento3 = Inserimento3 & ",'0'"
                End If
            Next


            ' The numeric values are concatenated straight into the SQL. Pagamento through ARTIVA
            ' are stored empty, and Operazione is fixed to 'INS'.
            mySQLCommand = "INSERT INTO Fatture (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,Circuito,Operazione" & Inserimento & ",iva1,iva2,iva3,iva4) VALUES (" & ID_Temporaneo & "," & numerofattura & "," & DataFatturaF & "," & num & ",'','','','','',@Numerazione,@Circuito,'INS'" & Inserimento3 & ",@iva1,@iva2,@iva3,@iva4)"
            objCommand = New MySqlCommand(mySQLCommand, objConnection)
            ' Convert.ToString turns an empty cell (Nothing or DBNull) into an empty string, so
            ' Numerazione is never NULL.
            objCommand.Parameters.AddWithValue("@Numerazione", Convert.ToString(DataGridView1.Item(5, riga).Value))
            objCommand.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
            objCommand.Parameters.AddWithValue("@iva1", My.Forms.Principale.IVA1.Text)
            objCommand.Parameters.AddWithValue("@iva2", My.Forms.Principale.IVA2.Text)
            objCommand.Parameters.AddWithValue("@iva3", My.Forms.Principale.IVA3.Text)
            objCommand.Parameters.AddWithValue("@iva4", My.Forms.Principale.IVA4.Text)
            objAdapter8 = objCommand.ExecuteScalar()

            Dim Stato As String = ""
            ' The literal 'R' or 'CN' goes into the Intestazione column by position. The Stato
            ' column instead gets ComboBox8's text through @Stato.
            If RadioButton1.Checked = True Then
                Stato = "R"
            Else
                Stato = "CN"
            End If


            ' The customer values come from the form's customer section, not from the grid row, so
            ' every invoice in the loop gets the same customer.
            mySQLCommand = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome," &
            "Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione," &
            "Circuito) VALUES (" & ID_Temporaneo & ",@RagSociale,@Cognome," &
            "@Nome," &
            "@Via,@N,@CAP,@Citta" &
            ",@Piva,@CF,@Stato," & "@Provincia,'" & Stato & "',@Circuito)"
            objCommand7 = New MySqlCommand(mySQLCommand, objConnection)
            objCommand7.Parameters.AddWithValue("@RagSociale", TextBox54.Text)
            objCommand7.Parameters.AddWithValue("@Cognome", TextBox52.Text)
            objCommand7.Parameters.AddWithValue("@Nome", TextBox53.Text)
            objCommand7.Parameters.AddWithValue("@Via", TextBox63.Text)
            objCommand7.Parameters.AddWithValue("@N", TextBox62.Text)
            objCommand7.Parameters.AddWithValue("@CAP", TextBox61.Text)
            objCommand7.Parameters.AddWithValue("@Citta", TextBox60.Text)
            objCommand7.Parameters.AddWithValue("@Piva", TextBox56.Text)
            objCommand7.Parameters.AddWithValue("@CF", TextBox55.Text)
            objCommand7.Parameters.AddWithValue("@Stato", ComboBox8.Text)
            objCommand7.Parameters.AddWithValue("@Provincia", TextBox59.Text)
            objCommand7.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
            objAdapter7 = objCommand7.ExecuteScalar()

            '*****test inserimento singolo dettaglio linea
            mySQLCommand = "INSERT INTO ContenutoFattura (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Circuito,Prez3) VALUES (" & ID_Temporaneo & ",'Fattura Elettronica','','0','0','0','0','',@Circuito,'0')"
            objCommand77 = New MySqlCommand(mySQLCommand, objConnection)
            objCommand77.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
            objAdapter77 = objCommand77.ExecuteScalar()


            ' The highest Fatture ID for the circuit is taken as the row just inserted. This holds
            ' only while no other insert for the same circuit lands between the header insert and
            ' this query.
            mySQLCommand = "SELECT max(ID) FROM Fatture WHERE Circuito=@Circuito"
            Dim dataReaderCMD As New MySqlCommand(mySQLCommand, objConnection)
            dataReaderCMD.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
            dataReader = dataReaderCMD.ExecuteReader
            dataReader.Read()
            chiaveprimaria = dataReader.Item(0)
            dataReader.Close()

            'inserisci tutte le note
            Dim ValoreNota As String = TextBox75.Text & TextBox339.Text
            ' The ID is stored in CampoA1 as a quoted string.
            mySQLCommand = "INSERT INTO Table01 (CampoA1,CampoA2,Circuito) VALUES ('" & chiaveprimaria & "',@CampoA2,@Circuito)"
            objCommand3 = New MySqlCommand(mySQLCommand, objConnection)
            objCommand3.Parameters.AddWithValue("@CampoA2", ValoreNota.ToString)
            objCommand3.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
            objAdapter3 = objCommand3.ExecuteScalar()



        Next
        Finally
        If dataReader IsNot Nothing AndAlso Not dataReader.IsClosed Then dataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try
    End Sub
#End Region
    '-----------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------

    Private Sub SbloccaFattureOnline()
        ' Counts the TABBloccoFatture rows for the circuit and, only if there is at least one,
        ' sets Blocco to '0' on all of them. A circuit with no row is left as is; no row is
        ' created.
        Dim objConnection As MySqlConnection
        objConnection = New MySqlConnection("Data Source=" + My.Forms.Principale.TextBoxDominioFatture.Text + ";Database=" + My.Forms.Principale.TextBoxDataBaseFatture.Text + ";User=" + My.Forms.Principale.TextBoxUserFatture.Text + ";Password=" + My.Forms.Principale.TextBoxPassFatture.Text + ";Connect Timeout=30;")
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            Dim mySQLCommand As String = ""
            mySQLCommand = "SELECT count(*) FROM `TABBloccoFatture` WHERE `Circuito`=@Circuito "
            Dim objCommand As New MySqlCommand(mySQLCommand, objConnection)
            objCommand.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
            Dim dataReader As MySqlDataReader = objCommand.ExecuteReader
            dataReader.Read()
            Dim chiaveprimaria As Integer = dataReader.Item(0)
            dataReader.Close()

            If chiaveprimaria > 0 Then
                'SBLOCCO LA FATTURA
                mySQLCommand = "UPDATE TABBloccoFatture SET Blocco='0' WHERE Circuito=@Circuito"
                Dim objCommand8 As MySqlCommand = New MySqlCommand(mySQLCommand, objConnection)
                objCommand8.Parameters.AddWithValue("@Circuito", My.Forms.Principale.TextBoxCircuitoFatture.Text)
                Dim objAdapter8 As MySqlDataAdapter = objCommand8.ExecuteScalar()

            End If

            ' The connection is also closed here. The Finally check on State avoids a second Close
            ' after success.
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If

        Catch ex As Exception
            ' Any failure is reported to the user, then one line is appended to Error.log in the
            ' startup folder. Hour and minute are written without zero padding, so hour 9 minute 5
            ' appears as "Ora:9:5".
            MsgBox("Unexpected error" + Str(Err.Number) + " in Form " + Me.Name.ToString + vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim PercorsoLog As String = Application.StartupPath + "\Error.log"
            IO.File.AppendAllText(PercorsoLog, (DateTime.Now.Day.ToString) & "/" & (DateTime.Now.Month.ToString) & "/" & (DateTime.Now.Year.ToString) & " Ora:" & Date.Now.Hour & ":" & Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbCrLf)
        Finally
            If objConnection.State = ConnectionState.Open Then
                objConnection.Close()
            End If
        End Try
    End Sub

    'NEGOZIO==ANNO   TIPO DOCUMENTO TIPO CLIENTE
    Private Sub ComboBox66_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox66.SelectedIndexChanged
        ' Both boxes are set before numerofattura runs, so anything it reads from them sees the
        ' new selection. TextBox339 also ends up in the note that UpFatturaOnLine writes.
        TextBox340.Text = ComboBox66.Text
        TextBox339.Text = ComboBox66.Text

        numerofattura()
    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        ' Two separate Yes answers are needed before DeleteALL runs. It receives the number and
        ' year text last copied from DataGridView20.
        If MsgBox("Eliminare il Documento N°" & TextBox208.Text & " dell'anno: " & TextBox72.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If MsgBox("2° conferma di eliminazione." & vbCrLf & "Eliminare definitivamente il Documento N°" & TextBox208.Text & " dell'anno: " & TextBox72.Text & vbCrLf & "e tutte le fatture al suo interno?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteALL(TextBox208.Text, TextBox72.Text)
                ' The grid is reloaded so the deleted document no longer appears.
                RiempiGrigliaDocumenti()
            End If
        End If
    End Sub

    Private Sub ComboBox67_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox67.SelectedIndexChanged
        ' The transmitter data is pulled from Anagrafica only when CheckBox50 is ticked.
        If CheckBox50.Checked Then
            RichiamaDaAnagraficaT()
        End If
    End Sub

    ''' <summary>
    ''' Reads the Anagrafica row whose ID is CLIENTE at ComboBox67's index, then fills the
    ''' transmitter boxes from fixed field positions. A SelectedIndex of -1 indexes outside CLIENTE.
    ''' </summary>
    Private Sub RichiamaDaAnagraficaT()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim mySQLCommand As String
        mySQLCommand = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox67.SelectedIndex) & ""
        Dim objCommand As New OleDbCommand(mySQLCommand, objConnection)
        Dim dataReader As OleDbDataReader
        dataReader = objCommand.ExecuteReader()
        dataReader.Read()
        If objConnectionFTPA.State = ConnectionState.Closed Then
            objConnectionFTPA.Open()
        End If
        Try

            ' Field 11 is the country name. Single quotes are doubled so the name stays inside the
            ' SQL string literal while it is looked up for its code.
            mySQLCommand = "SELECT codice FROM ISO31661ALPHA2 WHERE stato='" & dataReader.Item(11).ToString.Replace("'", "''") & "'"
            Dim objCommandCMD As New OleDbCommand(mySQLCommand, objConnectionFTPA)
            Dim dataReaderCMD As OleDbDataReader
            dataReaderCMD = objCommandCMD.ExecuteReader()
            dataReaderCMD.Read()

            ' If no code is found, Read returns False and this access throws. The empty Catch then
            ' leaves ComboBox1 on its previous item.
            ComboBox1.SelectedItem = dataReaderCMD(0).ToString

            dataReaderCMD.Close()

        Catch ex As Exception

        End Try

        If objConnectionFTPA.State = ConnectionState.Open Then
            objConnectionFTPA.Close()
        End If
        ' Fields 4, 20 and 18 are copied after the lookup because the Anagrafica reader stays open
        ' across it.
        TextBox3.Text = dataReader.Item(4).ToString
        TextBox7.Text = dataReader.Item(20).ToString
        TextBox8.Text = dataReader.Item(18).ToString

        dataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the customer section from the Anagrafica row selected in ComboBox68. These boxes feed
    ''' the ClienteFattura insert in UpFatturaOnLine.
    ''' </summary>
    Private Sub RichiamaDaAnagraficaCC()
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        Dim mySQLCommand As String
        mySQLCommand = "SELECT * FROM Anagrafica WHERE ID=" & CLIENTE(ComboBox68.SelectedIndex) & ""
        Dim objCommand As New OleDbCommand(mySQLCommand, objConnection)
        Dim dataReader As OleDbDataReader
        dataReader = objCommand.ExecuteReader()
        dataReader.Read()
        ' Field 1 goes to RagSociale, field 2 (Cognome) to TextBox52 and field 3 (Nome) to TextBox53.
        TextBox54.Text = dataReader.Item(1).ToString
        TextBox53.Text = dataReader.Item(3).ToString
        TextBox52.Text = dataReader.Item(2).ToString

        TextBox55.Text = dataReader.Item(4).ToString

        ' A non-empty field 17 is used as the VAT number and selects RadioButton5. Otherwise field
        ' 4, which also goes to TextBox55, is copied into the VAT box and RadioButton6 is
        ' selected.
        If dataReader.Item(17).ToString <> "" Then
            TextBox56.Text = dataReader.Item(17).ToString
            RadioButton5.Checked = True
        Else
            TextBox56.Text = dataReader.Item(4).ToString
            RadioButton6.Checked = True
        End If

        If objConnectionFTPA.State = ConnectionState.Closed Then
            objConnectionFTPA.Open()
        End If
        Try

            ' Same country-name-to-code lookup as RichiamaDaAnagraficaT. A missing code is
            ' swallowed, leaving ComboBox8 and ComboBox7 unchanged.
            mySQLCommand = "SELECT codice FROM ISO31661ALPHA2 WHERE stato='" & dataReader.Item(11).ToString.Replace("'", "''") & "'"
            Dim objCommandCMD As New OleDbCommand(mySQLCommand, objConnectionFTPA)
            Dim dataReaderCMD As OleDbDataReader
            dataReaderCMD = objCommandCMD.ExecuteReader()
            dataReaderCMD.Read()

            ' Set after the CF and VAT boxes, as writing the CF (TextBox55_TextChanged) clears ComboBox7.
            ' ComboBox7 last: its handler (RicavaPaese) closes objConnectionFTPA and this reader.
            ComboBox8.SelectedItem = dataReaderCMD(0).ToString
            ComboBox7.SelectedItem = dataReaderCMD(0).ToString
            dataReaderCMD.Close()

        Catch ex As Exception

        End Try

        If objConnectionFTPA.State = ConnectionState.Open Then
            objConnectionFTPA.Close()
        End If

        ' Fields 8, 9, 10, 7 and 31 fill the boxes later sent as @Via, @N, @CAP, @Citta and
        ' @Provincia.
        TextBox63.Text = dataReader.Item(8).ToString
        TextBox62.Text = dataReader.Item(9).ToString
        TextBox61.Text = dataReader.Item(10).ToString
        TextBox60.Text = dataReader.Item(7).ToString
        TextBox59.Text = dataReader.Item(31).ToString
        dataReader.Close()
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        ' The help text is shown only when Principale.TextBox7 is exactly "SI" (case-sensitive).
        ' Buttons 55 to 58 apply the same check.
        If My.Forms.Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mess As String = "Per 'soggetto trasmittente' è da intendere il soggetto che sta trasmettendo materialmente il" & vbCrLf & "file FatturaElettronica al Sistema di Interscambio." & vbCrLf & "(può coincidere con il Cedente/Prestatore oppure con altro soggetto da questi incaricato alla trasmissione)" & vbCrLf & vbCrLf &
            "A tale riguardo si evidenzia che il campo ProgressivoInvio corrisponde al progressivo univoco che detto soggetto" & vbCrLf & "trasmittente attribuisce ad ogni file che inoltra al Sistema di Interscambio."
        MsgBox(mess, MsgBoxStyle.MsgBoxHelp)

    End Sub

    Private Sub Button55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button55.Click
        If My.Forms.Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mess As String = "Questo blocco contiene i dati relativi al Cedente\Prestatore del bene\servizio oggetto di fatturazione."

        MsgBox(mess, MsgBoxStyle.MsgBoxHelp)

    End Sub

    Private Sub Button56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button56.Click
        If My.Forms.Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mess As String = "il cedente/prestatore si configura come soggetto non residente che effettua nel territorio" & vbCrLf & "dello stato italiano operazioni rilevanti ai fini IVA e" & vbCrLf & "che si avvale, in Italia, di un rappresentante fiscale"
        MsgBox(mess, MsgBoxStyle.MsgBoxHelp)
    End Sub

    Private Sub Button57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button57.Click
        If My.Forms.Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mess As String = "Questo blocco contiene i dati relativi al cessionario o committente del bene/servizio oggetto di fatturazione."

        MsgBox(mess, MsgBoxStyle.MsgBoxHelp)

    End Sub

    Private Sub Button58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button58.Click
        If My.Forms.Principale.TextBox7.Text <> "SI" Then
            MsgBox("Funzione disponibile solo con l'acquisto del modulo ""Fatturazione Plus"".", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mess As String = "l’impegno di emettere fattura elettronica per conto del cedente/prestatore è assunto da un terzo" & vbCrLf & "sulla base di un accordo preventivo; il cedente/prestatore rimane responsabile dell’adempimento fiscale"
        MsgBox(mess, MsgBoxStyle.MsgBoxHelp)

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub ComboBox68_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox68.SelectedIndexChanged
        ' The customer data is pulled from Anagrafica only when CheckBox51 is ticked.
        If CheckBox51.Checked Then
            RichiamaDaAnagraficaCC()
        End If
    End Sub

    Private Sub DataGridView3_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellContentClick

    End Sub

    Private Sub DataGridView20_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView20.CellClick
        ' The values are taken from the current row rather than from e.RowIndex, so a click on a
        ' header cell copies the row already current.
        TextBox208.Text = DataGridView20.Item(1, DataGridView20.CurrentRow.Index).Value
        TextBox72.Text = DataGridView20.Item(2, DataGridView20.CurrentRow.Index).Value

    End Sub

    Private Sub DataGridView20_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView20.CellContentClick

    End Sub


    Private Sub DataGridView20_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView20.CellDoubleClick
        If MsgBox("Caricare i dati del Documento: " & DataGridView20.Item(1, DataGridView20.CurrentRow.Index).Value & " Anno: " & DataGridView20.Item(2, DataGridView20.CurrentRow.Index).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' TextBox9 is "0" when no loaded document is being edited. Any other value means
            ' LOADDOCUMENTO set it from column 0, so unsaved edits would be lost and a second
            ' confirmation is asked.
            If TextBox9.Text <> "0" Then 'SE sto modificando
                If MsgBox("I dati attualemnte visualizzati e non salvati andranno persi." & vbCrLf & "Procedere?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    LOADDOCUMENTO()
                End If

            Else
                LOADDOCUMENTO()
            End If

        End If


    End Sub

    ''' <summary>
    ''' PreparaNuovo runs first so the form is reset before the selected document's number, year and
    ''' column 0 value are written. The loaders then run in a fixed order, with line and DDT
    ''' numbering done after CaricaDatiDocumento and the display refresh last.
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
