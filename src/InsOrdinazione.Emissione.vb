' Turns the form's current order into database rows. emettifattura inserts the Ordinazioni header
' and reads back its ID by number and year. It then writes IntestazioneOrdinazione,
' IvaOrdinazioni, ClienteOrdinazione, one ContenutoOrdinazione row per grid row, a Table01 row and
' an Operazioni entry. It finishes with controllaMerceOrdinata, which adds MerceOrdinata rows when
' CheckBox4 is ticked and deletes them otherwise. RicavaIDMerce maps a grid code to a Merce ID for
' both of them. All three methods share objConnection and open it when it is closed.
Imports MySql.Data.MySqlClient

Imports System.IO
Partial Public Class InsOrdinazione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses where the supplier comes from. With 0, the ID is taken from CLIENTE at ComboBox1's
    ''' selected index. Any other value queries ID 0, and with 1 a non-empty TextBox20 can force the
    ''' "R" heading. emettifattura sets it back to 0 only on its successful path.
    ''' </summary>
    Dim Immediata As Integer

    ''' <summary>
    ''' Its text is stored twice: as Validita in Ordinazioni and as CampoA4 in Table01.
    ''' </summary>
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The steps run one after another on objConnection. An error at any step jumps to err_, and
    ''' rows inserted by earlier steps are not removed by this method.
    ''' </summary>
    Private Sub emettifattura()

        On Error GoTo err_

        If objConnection.State = ConnectionState.Closed Then objConnection.Open()


        Dim NUMOR, X As Integer
        Dim VI1 As String
        Dim Prezzo4 As Double
        Dim SqlCommand3 As System.Data.OleDb.OleDbCommand
        Dim SqlCommand5 As System.Data.OleDb.OleDbCommand
        Dim SqlCommand10 As System.Data.OleDb.OleDbCommand
        Dim SqlCommand99 As System.Data.OleDb.OleDbCommand

        Dim DatiClienteDrFattureDr4 As System.Data.OleDb.OleDbDataReader
        Dim DatiClienteDr5, intestazioneFatturaDR As System.Data.OleDb.OleDbDataAdapter
        Dim DatiIntestazioneFattureDr As System.Data.OleDb.OleDbDataReader
        Dim IDFattura As Integer, mario2 As String
        Dim integer3 As Integer
        Dim pagato As String = ""
        Dim Ivaop As String
        Dim SqlCommand14 As System.Data.OleDb.OleDbCommand

        Dim numerointe1 As String = ""
        Ivaop = ""
        pagato = ""
        integer3 = 0

        Dim condizionerecupero As String
        Dim FORNITOREOBJ As String = ""
        Dim SqlCommand11 As System.Data.OleDb.OleDbCommand
        Dim Ragionesocialescritta1, cognomeS11, Nomes11, Civicos11, CAPs11, Cittas11, Stato11, Provincias11, datiitalfornitore As String
        Dim PivaCF9 As Object
        Dim SqlCommand98g As System.Data.OleDb.OleDbCommand
        Dim DatiClienteSelezionatoDr10 As System.Data.OleDb.OleDbDataAdapter

        Ragionesocialescritta1 = ""
        cognomeS11 = ""
        Nomes11 = ""
        Civicos11 = ""
        CAPs11 = ""
        Cittas11 = ""
        Stato11 = ""
        Provincias11 = ""
        datiitalfornitore = ""

        Dim DDatas As Date

        SqlCommand3 = New System.Data.OleDb.OleDbCommand()
        SqlCommand3.Connection = objConnection

        ' TextBox1 and TextBox2 are read only after this call, so whatever they hold once it
        ' returns is what gets stored.
        numerofattura()
        ' The connection is checked again after numerofattura in case that call left it closed.
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' The implicit conversion raises an error for non-numeric text, which goes to err_. This
        ' value is replaced by the database ID once the header row exists.
        IDFattura = TextBox1.Text
        ' The implicit Date conversion parses the text under the current culture. Day, month and
        ' year are then stored in separate columns.
        DDatas = TextBox2.Text

        Dim giorno As Integer = DDatas.Day
        Dim mese As Integer = DDatas.Month
        Dim anno As Integer = DDatas.Year
        ' The same CheckBox4 state also decides, at the end, whether MerceOrdinata rows are added
        ' or deleted.
        Dim DESTINAZ As String = "NO"
        If CheckBox4.Checked = True Then
            DESTINAZ = "SI"
        End If

        ' OLE DB fills the eleven "?" placeholders by position, so the AddWithValue calls below
        ' must stay in the column order. The names passed to them are ignored. Consegnata is
        ' always written as the literal 0.
        Dim MySQLIMSDatiINSERT1 As String = "INSERT INTO Ordinazioni (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Validita,Confermato,Consegnata) VALUES (?,?,?,?,?,?,?,?,?,?,?,0)"
        SqlCommand10 = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        SqlCommand10.Parameters.AddWithValue("Numero", TextBox1.Text)
        SqlCommand10.Parameters.AddWithValue("Giorno", giorno)
        SqlCommand10.Parameters.AddWithValue("Mese", mese)
        SqlCommand10.Parameters.AddWithValue("Anno", anno)
        SqlCommand10.Parameters.AddWithValue("Pagamento", ComboBox4.Text)
        SqlCommand10.Parameters.AddWithValue("ST", TextBox15.Text)
        SqlCommand10.Parameters.AddWithValue("SIN", TextBox16.Text)
        SqlCommand10.Parameters.AddWithValue("SIM", TextBox17.Text)
        SqlCommand10.Parameters.AddWithValue("ARTIVA", ComboBox6.Text)
        SqlCommand10.Parameters.AddWithValue("Validita", TextBox23.Text)
        SqlCommand10.Parameters.AddWithValue("Confermato", DESTINAZ)
        ' The INSERT is run through ExecuteScalar; only its side effect on the table is used.
        DatiClienteSelezionatoDr10 = SqlCommand10.ExecuteScalar


        ' The new row is found again by Numero and Anno, so that pair must identify it. If several
        ' rows match, Read takes the first one returned. If none match, Item(0) raises and control
        ' goes to err_.
        MySQLIMSDatiINSERT1 = "SELECT ID FROM Ordinazioni WHERE Numero=? AND Anno=?"
        SqlCommand5 = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        SqlCommand5.Parameters.AddWithValue("Numero", TextBox1.Text)
        SqlCommand5.Parameters.AddWithValue("Anno", anno)
        DatiIntestazioneFattureDr = SqlCommand5.ExecuteReader
        DatiIntestazioneFattureDr.Read()
        IDFattura = DatiIntestazioneFattureDr.Item(0)
        DatiIntestazioneFattureDr.Close()

        MySQLIMSDatiINSERT1 = "SELECT count(*) FROM DatiOrdinazione"
        SqlCommand3 = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        DatiClienteDrFattureDr4 = SqlCommand3.ExecuteReader
        DatiClienteDrFattureDr4.Read()
        integer3 = DatiClienteDrFattureDr4.Item(0)
        DatiClienteDrFattureDr4.Close()

        ' DatiOrdinazione is copied only when it holds exactly one row. With zero or several rows,
        ' every header string stays empty and the IntestazioneOrdinazione row is written with
        ' empty fields.
        If integer3 = 1 Then

            MySQLIMSDatiINSERT1 = "SELECT * FROM DatiOrdinazione"
            Dim SqlCommand7 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
            Dim DatiClienteDrFornitore2 As System.Data.OleDb.OleDbDataReader = SqlCommand7.ExecuteReader
            DatiClienteDrFornitore2.Read()
            ' The variable names do not match the data. Ordinals 1 to 10 land, by position in the
            ' INSERT below, in Nome, Via, N, CAP, Citta, Stato, Piva, CF, Reg and Logo. For
            ' example, ordinal 4 goes through mario2 into CAP.
            Ragionesocialescritta1 = DatiClienteDrFornitore2.Item(1).ToString()
            pagato = DatiClienteDrFornitore2.Item(2).ToString()
            Civicos11 = DatiClienteDrFornitore2.Item(3).ToString()
            mario2 = DatiClienteDrFornitore2.Item(4).ToString()
            CAPs11 = DatiClienteDrFornitore2.Item(5).ToString()
            Cittas11 = DatiClienteDrFornitore2.Item(6).ToString()
            Stato11 = DatiClienteDrFornitore2.Item(7).ToString()
            numerointe1 = DatiClienteDrFornitore2.Item(8).ToString()
            Ivaop = DatiClienteDrFornitore2.Item(9).ToString()
            FORNITOREOBJ = DatiClienteDrFornitore2.Item(10).ToString()

            ' These values are concatenated into the INSERT as quoted literals, so each single
            ' quote is doubled to stay inside its literal: a'b becomes a''b.
            Ragionesocialescritta1 = Ragionesocialescritta1.Replace("'", "''")
            pagato = pagato.Replace("'", "''")
            Civicos11 = Civicos11.Replace("'", "''")
            mario2 = mario2.Replace("'", "''")
            CAPs11 = CAPs11.Replace("'", "''")
            Cittas11 = Cittas11.Replace("'", "''")
            Stato11 = Stato11.Replace("'", "''")
            numerointe1 = numerointe1.Replace("'", "''")
            Ivaop = Ivaop.Replace("'", "''")
            FORNITOREOBJ = FORNITOREOBJ.Replace("'", "''")
            DatiClienteDrFornitore2.Close()
        End If


        'record intestazione dati committente

        MySQLIMSDatiINSERT1 = "INSERT INTO IntestazioneOrdinazione (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (" & IDFattura & ",'" & Ragionesocialescritta1 & "','" & pagato & "','" & Civicos11 & "','" & mario2 & "','" & CAPs11 & "','" & Cittas11 & "','" & Stato11 & "','" & numerointe1 & "','" & Ivaop & "','" & FORNITOREOBJ & "')"
        SqlCommand99 = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        intestazioneFatturaDR = SqlCommand99.ExecuteScalar

        'record aliquote iva
        MySQLIMSDatiINSERT1 = "INSERT INTO IvaOrdinazioni (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,?,?,?,?)"
        ' The four rates are copied as text from Principale's boxes and tied to the new order ID.
        SqlCommand11 = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        SqlCommand11.Parameters.AddWithValue("IDFattura", IDFattura)
        SqlCommand11.Parameters.AddWithValue("IVA1", Principale.IVA1.Text)
        SqlCommand11.Parameters.AddWithValue("IVA2", Principale.IVA2.Text)
        SqlCommand11.Parameters.AddWithValue("IVA3", Principale.IVA3.Text)
        SqlCommand11.Parameters.AddWithValue("IVA4", Principale.IVA4.Text)
        DatiClienteDr5 = SqlCommand11.ExecuteScalar

        'record cliente fattura

        Dim IDCliente As String = ""
        ' IDCliente is a String, so the Integer from CLIENTE or the 0 is turned into text and
        ' concatenated into the queries below.
        If Immediata = 0 Then
            IDCliente = CLIENTE(ComboBox1.SelectedIndex)
        Else
            IDCliente = 0
        End If


        ' Counting first decides between the stored supplier record and the values shown on the
        ' form. With Immediata not 0, ID 0 is counted.
        MySQLIMSDatiINSERT1 = "SELECT count(*) FROM Fornitori WHERE ID=" & IDCliente & ""
        SqlCommand98g = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        ' This reader is not closed in this branch. It stays open until the end of the successful
        ' path, after the Operazioni insert.
        Dim DatiClienteDrFornitore1 As System.Data.OleDb.OleDbDataReader = SqlCommand98g.ExecuteReader
        DatiClienteDrFornitore1.Read()

        ' Only a count of exactly 1 uses the Fornitori record. A count of 0, such as a deleted
        ' supplier or ID 0, falls to the form's text boxes.
        If DatiClienteDrFornitore1.Item(0) = 1 Then
            MySQLIMSDatiINSERT1 = "SELECT * FROM Fornitori WHERE ID=" & IDCliente & ""
            Dim SqlCommand8 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
            Dim DatiClienteDrFornitore As System.Data.OleDb.OleDbDataReader = SqlCommand8.ExecuteReader
            DatiClienteDrFornitore.Read()
            ' Both branches write the same Fornitori ordinals to the same ClienteOrdinazione
            ' columns. For example, ordinal 7 reaches Città here, and the same ordinal reaches it
            ' through TextBox3 when riempidaticlienti filled the boxes. So the fallback reproduces
            ' what the record held when it was displayed.
            cognomeS11 = DatiClienteDrFornitore.Item(1).ToString()
            Provincias11 = DatiClienteDrFornitore.Item(2).ToString()
            Ragionesocialescritta1 = DatiClienteDrFornitore.Item(3).ToString()
            Nomes11 = DatiClienteDrFornitore.Item(8).ToString()
            Civicos11 = DatiClienteDrFornitore.Item(9).ToString()
            CAPs11 = DatiClienteDrFornitore.Item(10).ToString()
            Cittas11 = DatiClienteDrFornitore.Item(7).ToString()
            datiitalfornitore = DatiClienteDrFornitore.Item(17).ToString()
            numerointe1 = DatiClienteDrFornitore.Item(4).ToString()
            PivaCF9 = DatiClienteDrFornitore.Item(31).ToString()
            Stato11 = DatiClienteDrFornitore.Item(11).ToString()
            Ragionesocialescritta1 = Ragionesocialescritta1.Replace("'", "''")
            cognomeS11 = cognomeS11.Replace("'", "''")
            Provincias11 = Provincias11.Replace("'", "''")
            Nomes11 = Nomes11.Replace("'", "''")
            Civicos11 = Civicos11.Replace("'", "''")
            CAPs11 = CAPs11.Replace("'", "''")
            Cittas11 = Cittas11.Replace("'", "''")
            datiitalfornitore = datiitalfornitore.Replace("'", "''")
            numerointe1 = numerointe1.Replace("'", "''")
            PivaCF9 = PivaCF9.Replace("'", "''")
            Stato11 = Stato11.Replace("'", "''")
            DatiClienteDrFornitore.Close()

            ' The "R" or "CN" heading follows the choice riempidaticlienti forces. A company name
            ' with a missing person name checks RadioButton1 and gives "R". No company name checks
            ' RadioButton2 and gives "CN", unless Immediata is 1 and TextBox20 has text.
            condizionerecupero = ""
            If RadioButton1.Checked = True Then
                condizionerecupero = "R"
            Else
                condizionerecupero = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then condizionerecupero = "R"
            End If

            MySQLIMSDatiINSERT1 = "INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IDFattura & ",'" & cognomeS11 & "','" & Provincias11 & "','" & Ragionesocialescritta1 & "','" & Nomes11 & "','" & Civicos11 & "','" & CAPs11 & "','" & Cittas11 & "','" & datiitalfornitore & "','" & numerointe1 & "','" & Stato11 & "','" & PivaCF9 & "','" & condizionerecupero & "')"
            Dim SqlCommand9 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
            Dim DatiClienteSelezionatoDr9 As System.Data.OleDb.OleDbDataAdapter = SqlCommand9.ExecuteScalar
        Else

            ' The warning appears only when a real supplier ID was selected. With Immediata not 0,
            ' IDCliente is "0", so the form data is used silently.
            If IDCliente <> 0 Then MsgBox("I Dati del Fornitore sono stati rimossi dal DataBase!" & vbCr & "L'Ordinazione sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)

            ' The quotes are doubled in the controls themselves so the concatenated INSERT below
            ' can read them directly. They are turned back into single quotes right after the
            ' INSERT, so the form shows the original text again.
            ComboBox1.Text = ComboBox1.Text.Replace("'", "''")
            TextBox8.Text = TextBox8.Text.Replace("'", "''")
            TextBox3.Text = TextBox3.Text.Replace("'", "''")
            TextBox4.Text = TextBox4.Text.Replace("'", "''")
            TextBox5.Text = TextBox5.Text.Replace("'", "''")
            TextBox6.Text = TextBox6.Text.Replace("'", "''")
            TextBox7.Text = TextBox7.Text.Replace("'", "''")
            TextBox9.Text = TextBox9.Text.Replace("'", "''")
            TextBox20.Text = TextBox20.Text.Replace("'", "''")
            TextBox19.Text = TextBox19.Text.Replace("'", "''")
            TextBox21.Text = TextBox21.Text.Replace("'", "''")
            TextBox22.Text = TextBox22.Text.Replace("'", "''")
            TextBox18.Text = TextBox18.Text.Replace("'", "''")

            condizionerecupero = ""
            If RadioButton1.Checked = True Then
                condizionerecupero = "R"
            Else
                condizionerecupero = "CN"
                ' Unlike the stored-record branch, "R" also needs RadioButton1 to be hidden.
                ' Hidden means riempidaticlienti found the three name fields incomplete.
                If Immediata = 1 And TextBox20.Text <> "" And Not RadioButton1.Visible Then condizionerecupero = "R"
            End If

            MySQLIMSDatiINSERT1 = "INSERT INTO ClienteOrdinazione (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & IDFattura & ",'" & TextBox20.Text & "','" & TextBox19.Text & "','" & TextBox21.Text & "','" & TextBox4.Text & "','" & TextBox5.Text & "','" & TextBox7.Text & "','" & TextBox3.Text & "','" & TextBox8.Text & "','" & TextBox9.Text & "','" & TextBox18.Text & "','" & TextBox22.Text & "','" & condizionerecupero & "')"
            Dim SqlCommand8 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
            Dim DatiClienteSelezionatoDr8 As System.Data.OleDb.OleDbDataAdapter = SqlCommand8.ExecuteScalar

            ComboBox1.Text = ComboBox1.Text.Replace("''", "'")
            TextBox8.Text = TextBox8.Text.Replace("''", "'")
            TextBox3.Text = TextBox3.Text.Replace("''", "'")
            TextBox4.Text = TextBox4.Text.Replace("''", "'")
            TextBox5.Text = TextBox5.Text.Replace("''", "'")
            TextBox6.Text = TextBox6.Text.Replace("''", "'")
            TextBox7.Text = TextBox7.Text.Replace("''", "'")
            TextBox9.Text = TextBox9.Text.Replace("''", "'")
            TextBox20.Text = TextBox20.Text.Replace("''", "'")
            TextBox19.Text = TextBox19.Text.Replace("''", "'")
            TextBox21.Text = TextBox21.Text.Replace("''", "'")
            TextBox22.Text = TextBox22.Text.Replace("''", "'")
            TextBox18.Text = TextBox18.Text.Replace("''", "'")
        End If

        'record contenuto fattura
        For X = 0 To DataGridView1.RowCount - 1
            ' Values go to columns by position, not by name. Cell 3 goes to Descrizione, 0 to Un,
            ' 1 to Quantità, 4 to PrezzoUni, 6 divided by 100 to AliquotaIVA, 7 to Sconto, 2 to
            ' CODICE and 9 to Prez3. Cell 2 is also looked up through RicavaIDMerce for IDM.
            Dim idaliq As String = DataGridView1.Rows(X).Cells(3).Value
            Dim QTA As String = DataGridView1.Rows(X).Cells(0).Value
            Dim UM As String = DataGridView1.Rows(X).Cells(1).Value
            Dim PREZZO As String = DataGridView1.Rows(X).Cells(2).Value
            Dim Sconto As String = DataGridView1.Rows(X).Cells(4).Value
            Dim CODICEART As String = DataGridView1.Rows(X).Cells(9).Value
            Dim DESCRIZ1 As String = DataGridView1.Rows(X).Cells(6).Value
            Dim IDMerce As String = DataGridView1.Rows(X).Cells(7).Value

            idaliq = idaliq.Replace("'", "''")
            ' A cell 6 value of 22 gives 0.22. The Double is turned into text under the current
            ' culture when concatenated, so a comma culture writes "0,22".
            Prezzo4 = DataGridView1.Rows(X).Cells(6).Value / 100
            QTA = QTA.Replace("'", "''")
            UM = Replace(UM, "'", "''")
            Sconto = Replace(Sconto, "'", "''")
            IDMerce = Replace(IDMerce, "'", "''")
            PREZZO = Replace(PREZZO, "'", "''")
            CODICEART = Replace(CODICEART, "'", "''")

            ' Caricata starts at 0 for every content row. IDM is 0 when the grid code has no match
            ' in Merce.
            MySQLIMSDatiINSERT1 = "INSERT INTO ContenutoOrdinazione (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3,IDM,Caricata) VALUES (" & IDFattura & ",'" & idaliq & "','" & QTA & "','" & UM & "','" & Sconto & "','" & Prezzo4 & "','" & IDMerce & "','" & PREZZO & "','" & CODICEART & "'," & RicavaIDMerce(DataGridView1.Item(2, X).Value) & ",0)"
            Dim SqlCommand4 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
            Dim DatiClienteDrFattureDr3 As System.Data.OleDb.OleDbDataAdapter = SqlCommand4.ExecuteScalar
        Next


        'ricavo id fattura
        NUMOR = IDFattura

        ' NUMOR holds the database ID read back after the header insert, not the number typed in
        ' TextBox1. That ID goes into CampoA3 together with TextBox23's text.
        VI1 = TextBox23.Text
        VI1 = VI1.ToString.Replace("'", "''")
        MySQLIMSDatiINSERT1 = "INSERT INTO Table01 (CampoA3,CampoA4) VALUES ('" & NUMOR & "','" & VI1 & "')"
        SqlCommand14 = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        intestazioneFatturaDR = SqlCommand14.ExecuteScalar

        If ComboBox6.Visible = True Then

            Dim pagore1 As String = ""
            Dim DDatas1 As String = ""

            pagore1 = ComboBox6.Text.Replace("'", "''")
            ' The three replacements turn a typographic apostrophe into a straight one. "l’acqua"
            ' becomes "l''acqua" and then "l'acqua", and the result stays in TextBox13.
            TextBox13.Text = TextBox13.Text.Replace("'", "''")
            TextBox13.Text = TextBox13.Text.Replace("’", "''")
            DDatas1 = TextBox13.Text
            TextBox13.Text = TextBox13.Text.Replace("''", "'")
        End If

        'AGGIORNO OPERAZIONI UTENTE
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        ' The Operazioni entry is attributed to the user text held in Principale's TextBox6.
        Dim textoperaz As String = Principale.TextBox6.Text
        ' Data and Ora are concatenated as text without padding, so 9:05 is written as "9:5". Only
        ' Testo and Utente are positional parameters.
        MySQLIMSDatiINSERT1 = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "',?,?);"
        Dim SqlCommand13 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT1, objConnection)
        SqlCommand13.Parameters.AddWithValue("Testo", "Emessa Ordinazione N°" & TextBox1.Text & " del " & TextBox2.Text)
        SqlCommand13.Parameters.AddWithValue("Utente", textoperaz)
        Dim DatiClienteDrFattureDr98 As System.Data.OleDb.OleDbDataAdapter = SqlCommand13.ExecuteScalar
        If objConnection.State = ConnectionState.Open Then objConnection.Close()


        DatiClienteDrFornitore1.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

        ' Resetting here means the next emission takes the supplier from the combo again. The
        ' error path leaves Immediata unchanged.
        Immediata = 0


        ' Passes the database ID, so MerceOrdinata rows link to the Ordinazioni row just created.
        If CheckBox4.Checked = True Then
            controllaMerceOrdinata(NUMOR, "SI")
        Else
            controllaMerceOrdinata(NUMOR, "NO")
        End If

        Exit Sub

err_:

        ' Shows the error, then appends it to Error.log beside the executable. Day, month, hour
        ' and minute are written without zero padding.
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString() & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim path As String = Application.StartupPath() & "\Error.log"
            File.AppendAllText(path, Date.Now.Day.ToString() & "/" & Date.Now.Month.ToString() & "/" & Date.Now.Year.ToString() & " Ora:" & Date.Now.Hour.ToString() & ":" & Date.Now.Minute.ToString() & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString() & " - Descrizione Tecnica: " & Err.Description + vbCrLf)
        End If

        ' The connection is closed even after an error, so the next call starts from a closed
        ' state and reopens it.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()

    End Sub

    ''' <summary>
    ''' This method has no error handler of its own. Any error raised here, or in RicavaIDMerce when
    ''' called from here, is caught by err_ in emettifattura after the order rows are already
    ''' written.
    ''' </summary>
    Private Sub controllaMerceOrdinata(ByVal IDOrd As Integer, ByVal Operazione As String)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim Date1, Date2 As Date
        Dim stringadata1, stringadata2, stringadata3 As String

        Dim giorno As Integer
        Dim mese As Integer
        Dim anno As Integer
        Dim giorno2 As Integer
        Dim mese2 As Integer
        Dim anno2 As Integer

        ' With "SI", the order date comes from TextBox2, and the delivery and expected dates are
        ' both 30 days later. The 15th of a 31-day month gives the 14th of the next month. All
        ' three dates are stored as day/month/year text without padding.
        If Operazione = "SI" Then

            Date1 = TextBox2.Text

            giorno = Date1.Day
            mese = Date1.Month
            anno = Date1.Year
            stringadata1 = giorno & "/" & mese & "/" & anno
            Date2 = Date1.AddDays(30)
            giorno2 = Date2.Day
            mese2 = Date2.Month
            anno2 = Date2.Year
            stringadata2 = giorno2 & "/" & mese2 & "/" & anno2
            stringadata3 = giorno2 & "/" & mese2 & "/" & anno2

            For n As Integer = 0 To DataGridView1.Rows.Count - 1
                ' Rows whose cell 2 is blank or only spaces are skipped. Those rows get no
                ' MerceOrdinata entry, though they still received a content row.
                If DataGridView1(2, n).Value.ToString.TrimEnd(" "c) <> "" Then
                    Dim MySQLIMSDatiINSERT As String = ("INSERT INTO MerceOrdinata (IDOrdinazione,DataOrdinazione,DataConsegna,DataPrevista,IDMerce,Qta,Consegnata) VALUES (" & IDOrd & ",'" & stringadata1 & "','" & stringadata2 & "','" & stringadata3 & "'," & RicavaIDMerce(DataGridView1.Item(2, n).Value) & ",?,'NO')")
                    Dim SqlCommand6 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(MySQLIMSDatiINSERT, objConnection)
                    ' Qta is the only placeholder, so this one positional parameter fills it. The
                    ' quantity is taken from cell 1.
                    SqlCommand6.Parameters.AddWithValue("Qta", DataGridView1.Item(1, n).Value)
                    Dim DatiClienteDrArticolo2 As System.Data.OleDb.OleDbDataAdapter = SqlCommand6.ExecuteScalar
                End If
            Next
        Else
            ' With any value other than "SI", every MerceOrdinata row of this order is deleted.
            Dim mySqlImsDati2 As String = "DELETE FROM MerceOrdinata WHERE IDOrdinazione=" & IDOrd
            Dim SqlCommand7 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(mySqlImsDati2, objConnection)
            Dim DatiClienteDrArticolo2 As System.Data.OleDb.OleDbDataAdapter = SqlCommand7.ExecuteScalar
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
    End Sub

    ''' <summary>
    ''' Returns the Merce ID for an internal code, or 0 when the code is not found. A Nothing code
    ''' is searched as an empty string. If several rows share the code, the first ID returned is
    ''' used. The connection is opened if needed but left open for the caller to close.
    ''' </summary>
    Public Function RicavaIDMerce(ByVal CodInt As String) As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        Dim mySqlImsDati2 As String = "SELECT count(*) FROM Merce Where CODINT=?"
        Dim SqlCommand9 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(mySqlImsDati2, objConnection)
        SqlCommand9.Parameters.AddWithValue("CODINT", If(CodInt, ""))
        Dim DatiClienteDrFornitore As System.Data.OleDb.OleDbDataReader = SqlCommand9.ExecuteReader
        DatiClienteDrFornitore.Read()
        Dim Conteggio As Integer = DatiClienteDrFornitore.Item(0)
        DatiClienteDrFornitore.Close()

        If Conteggio > 0 Then

            mySqlImsDati2 = "SELECT ID FROM Merce Where CODINT=?"
            Dim SqlCommand0 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(mySqlImsDati2, objConnection)
            SqlCommand0.Parameters.AddWithValue("CODINT", If(CodInt, ""))
            Dim DatiClienteDrFornitore2 As System.Data.OleDb.OleDbDataReader = SqlCommand0.ExecuteReader
            DatiClienteDrFornitore2.Read()
            Dim Ritorno As Integer = DatiClienteDrFornitore2.Item(0)
            DatiClienteDrFornitore2.Close()
            Return Ritorno
        End If

        Return 0

    End Function


    ''' <summary>
    ''' Lets through digits, backspace (8) and comma (44); every other key is swallowed. IsNumeric
    ''' on a single character accepts only a digit.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The "0,00" placeholder is cleared on click so typing starts from an empty box.
    ''' </summary>
    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        If TextBox15.Text = "0,00" Then TextBox15.Text = ""
    End Sub

    ''' <summary>
    ''' Applies the same digit, backspace and comma filter as TextBox15.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        If TextBox16.Text = "0,00" Then TextBox16.Text = ""
    End Sub

    ''' <summary>
    ''' Applies the same digit, backspace and comma filter as TextBox15.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        If TextBox17.Text = "0,00" Then TextBox17.Text = ""
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Shown fires only on the form's first display, so controlloDS runs once per form instance.
    ''' </summary>
    Private Sub InsOrdinazione_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        controlloDS()
    End Sub
End Class
