' Loads a saved invoice into the form from an OleDb database. The month list (ComboBox9) narrows
' the invoice numbers in ComboBox7. Picking a number runs caricadatifattura, then riempifattura,
' which fills the header, payment state, customer, VAT rates (RiempicomboIVA) and line grids
' (riempirighefattura). Year (ComboBox1), month, numbering series (ComboBox10) and number together
' identify one Fatture row, whose ID keys every later lookup. All steps share objConnection and
' open it only when it is closed. riempinumeri, riempifattura and riempirighefattura close it when
' they finish normally, so later steps reopen it. Errors in the On Error routines are shown in a
' message box and appended to Error.log in the application folder.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class DelFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by riempifattura from the Giorno column through an implicit conversion; a non-numeric
    ''' value there raises an error that riempifattura's handler reports.
    ''' </summary>
    Dim GIORNO As Integer
    ''' <summary>
    ''' Integer VAT rates, 0 until assigned, used in two places: as RiempicomboIVA's fallback rates,
    ''' and as the values riempirighefattura compares each line's rate text against to choose
    ''' summary row 0 to 3.
    ''' </summary>
    Dim FIVA1 As Integer
    Dim FIVA2 As Integer
    Dim FIVA3 As Integer
    Dim FIVA4 As Integer

    ''' <summary>
    ''' ComboBox9 is the month picker and ComboBox8 shows the invoice's customer; WithEvents lets
    ''' the Handles clauses below attach to ComboBox9.
    ''' </summary>
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Rebuilds ComboBox7 from the invoices of the chosen year, month and series. It counts
    ''' matching rows first, then reads exactly that many Numero values, so the count also decides
    ''' whether the list is enabled. CInt on a non-numeric year or month text, such as the
    ''' "Selezionare" prompt, raises an error that goes to the handler at the end.
    ''' </summary>
    Private Sub riempinumeri()
        On Error GoTo err_Renamed

        'Nella combobox ComboBox1============================================ 
        '          se il Numero di fatture presenti nell'Anno è 0 disabilita la ComboBox 
        Dim comscansiona As New OleDbCommand    'Commando che permette di scansionare il database
        Dim objCommand6 As OleDbCommand         'Comando che permette di contare il numero di righe del database
        Dim objReader6 As OleDbDataReader
        Dim N As Integer '             N = Numero di Fatture
        Dim N1 As Integer '            Numero tabella da Leggere
        Dim mySQLQuery6 As String '    Comando SQL che deve essere eseguito al Database
        ' Contare il numero di righe nel db che combaciano col riferimento specificato
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        comscansiona.Connection = objConnection
        mySQLQuery6 = "SELECT count(*) FROM Fatture WHERE Anno=? AND Mese=? AND Numerazione=?"
        objCommand6 = New OleDbCommand(mySQLQuery6, objConnection)
        ' OleDb parameters are positional: the ? marks are filled in the order the parameters are
        ' added, so this order must follow Anno, Mese, Numerazione in the SQL; the @ names play no
        ' part in matching.
        objCommand6.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        objCommand6.Parameters.AddWithValue("@Mese", CInt(ComboBox9.Text))
        objCommand6.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        objReader6 = objCommand6.ExecuteReader
        objReader6.Read()
        N = objReader6(0)
        objReader6.Close()
        '###############################################
        ComboBox7.Items.Clear()

        If N <> 0 Then
            '        carica la combobox delle fatture
            mySQLQuery6 = "SELECT Numero FROM Fatture WHERE Anno=? AND Mese=? AND Numerazione=?"
            objCommand6 = New OleDbCommand(mySQLQuery6, objConnection)
            objCommand6.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
            objCommand6.Parameters.AddWithValue("@Mese", CInt(ComboBox9.Text))
            objCommand6.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
            objReader6 = objCommand6.ExecuteReader

            ' Reads N rows, the number just counted, assuming the second query returns the same
            ' rows as the count.
            For N1 = 0 To (N - 1)
                objReader6.Read()
                ComboBox7.Items.Add(objReader6(0))

            Next

            objReader6.Close()
            ' The list was just cleared, so selecting index 0 raises ComboBox7's
            ' SelectedIndexChanged and loads the first invoice at once; otherwise only the prompt
            ' text is shown and nothing loads until the user picks.
            If ComboBox9.Enabled = True Then
                ComboBox7.SelectedIndex = 0
            Else
                ComboBox7.Text = "Selezionare"
            End If

            ComboBox7.Enabled = True

        Else
            ' No invoices in this period: the list is disabled and shows a message instead of
            ' numbers.
            ComboBox7.Text = "Nessuna fattura"
            ComboBox7.Enabled = False

        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' The code also falls through to this label on success; Err.Number is then 0 and nothing happens.
' On error, the message shows the number, and Error.log gets a day/month/year hour:minute line
' with Err.Erl and the description.
err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorsofile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsofile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Exit Sub
        End If
        '################################BLOCCO ERROR
    End Sub

    Private Sub ComboBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox9.KeyPress
        ' Discarding every key press keeps the month list pick-only, so its text always comes from
        ' one of its items.
        e.Handled = True
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged

        ' The loaded invoice is cleared before the number list is rebuilt for the new month;
        ' choosing the "Selezionare" prompt skips the rebuild.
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

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        ' Loads the whole invoice before ComboBox8 is enabled and controlloradiobutton runs, so
        ' both see the freshly loaded data.
        caricadatifattura()
        ComboBox8.Enabled = True
        controlloradiobutton()
    End Sub

    Private Sub caricadatifattura()
        riempifattura()
        NumeroRighe = DataGridView1.RowCount 'NumeroRighe = Numero di Righe Presenti nel DataGrid
        ' Pages of 20 rows, rounded up by subtracting 0.01 before truncating: 20 rows gives
        ' Int(1.99) = 1, 21 rows gives Int(2.04) = 2, 40 rows gives 2, and an empty grid gives
        ' Int(0.99) = 0.
        NumPagine = Int(1 + (DataGridView1.RowCount / 20 - 0.01))
        Button6.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes four VAT rates with "%" into column 1 of DataGridView2 rows 0 to 3 and passes the
    ''' same four values to riempiiva, so rows 0 to 3 must already exist. It opens the connection if
    ''' needed and leaves it open for the caller.
    ''' </summary>
    Private Sub RiempicomboIVA(ByVal IDF As Integer)
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Try
            'carica IVA
            Dim objCommand9 As OleDbCommand 'Comando che permette di contare il numero di righe del database
            Dim objReader9 As OleDbDataReader

            ' When no IvaFatture row exists, Read returns False and reading a field raises an
            ' error. The Catch then falls back to the form's FIVA1..FIVA4 rates.
            Dim IVA As Object = "SELECT iva1,iva2,iva3,iva4 FROM IvaFatture WHERE IDfattura=" & IDF & ""
            'se la fattura ha la sua iva, cerca l'iva corrispondente e la carica, se no carica quella del database
            objCommand9 = New OleDbCommand(IVA, objConnection)
            objReader9 = objCommand9.ExecuteReader
            objReader9.Read()

            DataGridView2.Rows(0).Cells(1).Value = objReader9(0) & "%"
            DataGridView2.Rows(1).Cells(1).Value = objReader9(1) & "%"
            DataGridView2.Rows(2).Cells(1).Value = objReader9(2) & "%"
            DataGridView2.Rows(3).Cells(1).Value = objReader9(3) & "%"
            ' riempiiva gets the raw column values here (no "%"), and the integer FIVA values on
            ' the fallback path.
            riempiiva(objReader9(0), objReader9(1), objReader9(2), objReader9(3))
            objReader9.Close()
        Catch ex As Exception
            DataGridView2.Rows(0).Cells(1).Value = FIVA1 & "%"
            DataGridView2.Rows(1).Cells(1).Value = FIVA2 & "%"
            DataGridView2.Rows(2).Cells(1).Value = FIVA3 & "%"
            DataGridView2.Rows(3).Cells(1).Value = FIVA4 & "%"

            riempiiva(FIVA1, FIVA2, FIVA3, FIVA4)
        End Try

    End Sub

    ''' <summary>
    ''' Loads one invoice chosen by number, year and series. It fills header fields, payment state,
    ''' the invoice's VAT rates, optional ARTIVA details, the customer record, the line grids and
    ''' the telematic reference. The Fatture ID read here keys IvaFatture.IDfattura,
    ''' ClienteFattura.Fattura, and Table03.Codice and Table01.CampoA1, the last two compared as
    ''' quoted text.
    ''' </summary>
    Private Sub riempifattura()
        On Error GoTo err_Renamed

        cancellafattura()
        Dim objCommand As OleDbCommand 'Comando che permette di contare il numero di righe del database
        Dim objReader As OleDbDataReader
        Dim mySQLQuery As String '    Comando SQL che deve essere eseguito al Database
        Dim N As Integer '             N = Numero di Fatture
        Dim ArtIvaFattura
        Dim objCommand2 As OleDbCommand
        Dim objReader2 As OleDbDataReader
        Dim ID As Integer
        Dim objCommand3 As OleDbCommand
        Dim objReader3 As OleDbDataReader
        Dim objCommand4 As OleDbCommand
        Dim objReader4 As OleDbDataReader
        Dim objCommand5 As OleDbCommand
        Dim objReader5 As OleDbDataReader
        Dim objCommand7 As OleDbCommand
        Dim objAdapter7 As OleDbDataAdapter
        Dim objCommand8 As OleDbCommand
        Dim objReader8 As OleDbDataReader
        Dim CMD1 As New OleDbCommand
        ' Contare il numero di righe nel db che combaciano col eriferimento specificato
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CMD1.Connection = objConnection 'imposta il comando con il parametro di connessione

        ComboBox1.Enabled = True

        mySQLQuery = "SELECT Pagamento,ST,SIN,SIM,ARTIVA,ID,Giorno,Pagata,DataPag FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"

        objCommand8 = New OleDbCommand(mySQLQuery, objConnection)
        objCommand8.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        objCommand8.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        objCommand8.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        objReader8 = objCommand8.ExecuteReader
        ' If no invoice matches, reading the first field raises an error, which goes to the
        ' handler at the end.
        objReader8.Read()

        ComboBox4.Text = objReader8(0)
        TextBox15.Text = objReader8(1)
        TextBox16.Text = objReader8(2)
        TextBox17.Text = objReader8(3)
        ArtIvaFattura = objReader8(4).ToString
        ID = objReader8(5)
        GIORNO = objReader8(6).ToString
        Dim pagata As String = objReader8(7).ToString
        Dim datapag As String = objReader8(8).ToString
        ' An unpaid invoice may have no DataPag (FatturePR12's save leaves it empty): the picker
        ' then keeps its date.
        If pagata = "SI" Then
            CheckBox4.Checked = True
            ' DataPag text is converted to a Date implicitly; for a paid invoice an empty or
            ' non-date DataPag raises an error.
            DateTimePicker1.Value = datapag
        Else
            CheckBox4.Checked = False
            If datapag <> "" Then DateTimePicker1.Value = datapag
        End If
        ' Closed before RiempicomboIVA runs its own reader on the same connection.
        objReader8.Close()
        RiempicomboIVA(ID)
        ' Only invoices with a non-empty ARTIVA show ComboBox6 and TextBox13, filled from
        ' Table03's CampoA1 and Note1 for this ID.
        If ArtIvaFattura <> "" Then
            mySQLQuery = "SELECT CampoA1,Note1 FROM Table03 WHERE Codice='" & ID & "'"
            objCommand3 = New OleDbCommand(mySQLQuery, objConnection)
            objReader3 = objCommand3.ExecuteReader
            objReader3.Read()
            ComboBox6.Visible = True
            TextBox13.Visible = True

            TextBox13.Text = objReader3(1).ToString
            ComboBox6.Text = objReader3(0).ToString
            objReader3.Close()
        End If
        'riempie il combo_nome.vb

        'cerca se il cliente esiste e ha il compilato dei dati
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        Dim NomeA As Integer = 0
        mySQLQuery = "SELECT count(*) FROM ClienteFattura WHERE Fattura = " & ID & ""
        objCommand = New OleDbCommand(mySQLQuery, objConnection)
        objReader = objCommand.ExecuteReader
        objReader.Read()
        N = objReader(0)
        objReader.Close()
        If N > 0 Then 'se trova un cliente con quel nome fissa il numero nel combobox
            mySQLQuery = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & ID & ""
            objCommand5 = New OleDbCommand(mySQLQuery, objConnection)
            objReader5 = objCommand5.ExecuteReader
            objReader5.Read()
            ' The customer text takes two forms: with RagSociale R, Cognome C and Nome N it is "R
            ' (C N)"; with an empty RagSociale it is "C N".
            If objReader5(0).ToString = "" Then
                ComboBox8.SelectedItem = objReader5(1).ToString & " " & objReader5(2).ToString
            Else
                ComboBox8.SelectedItem = objReader5(0).ToString & " (" & objReader5(1).ToString & " " & objReader5(2).ToString & ")"
            End If
            If objConnection.State = ConnectionState.Closed Then objConnection.Open()
            objReader5.Close()
        Else
            'aggiunge e assegna cliente spontaneamente ad anagrafiche in caso il cliente non sia mai stato scelto da anagrafiche
            ' non ce nessun cliente con questo codice
            mySQLQuery = "INSERT INTO ClienteFattura (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (" & ID & ",'Nessun Dato','','','','','','','','','','','R')"
            ' With no customer record for this invoice, a placeholder row ('Nessun Dato',
            ' Intestazione 'R', other fields empty) is inserted so that the read below finds a
            ' row.
            objCommand7 = New OleDbCommand(mySQLQuery, objConnection)
            ' Runs the INSERT; the scalar result is not used.
            objAdapter7 = objCommand7.ExecuteScalar()
        End If
        'cerca i dati cliente e li carica nel database
        mySQLQuery = "SELECT RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione FROM ClienteFattura WHERE Fattura=" & ID & ""
        objCommand = New OleDbCommand(mySQLQuery, objConnection)
        objReader = objCommand.ExecuteReader
        'carica dal database il cliente spontaneamente senza passare dalle anagrafiche
        objReader.Read()
        ' Fields are read by position in the SELECT list: RagSociale, Cognome and Nome, then Città
        ' (6), Via (3), N (4), CAP (5), Stato (9), Piva (7), CF (8) and Provincia (10);
        ' Intestazione (11) is not shown.
        TextBox20.Text = objReader(0).ToString
        TextBox19.Text = objReader(1).ToString
        TextBox21.Text = objReader(2).ToString

        TextBox3.Text = objReader(6).ToString
        TextBox4.Text = objReader(3).ToString
        TextBox5.Text = objReader(4).ToString
        TextBox7.Text = objReader(5).ToString
        TextBox18.Text = objReader(9).ToString
        TextBox8.Text = objReader(7).ToString
        TextBox9.Text = objReader(8).ToString
        TextBox22.Text = objReader(10).ToString

        objReader.Close()
        ' Every path that gets here sets NomeA to 1, so riempicampicliente always runs after the
        ' customer text boxes are filled.
        NomeA = 1

        'fine ricerca nomi
        'fine=========================================================
        'effettuare caricamento dati righe di fattura
        If NomeA = 1 Then
            riempicampicliente()
        End If

        ' riempirighefattura closes the connection when it finishes, which is why the next step
        ' reopens it.
        riempirighefattura()


        'carica riferimento telematico
        Dim NumeroR4 As Integer
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()

        ' count(CampoA2) counts only non-null CampoA2 values for this invoice; with none,
        ' TextBox23 is left as it is, and with several only the first one read is shown.
        mySQLQuery = "SELECT count(CampoA2) FROM Table01 WHERE CampoA1='" & ID & "'"
        objCommand4 = New OleDbCommand(mySQLQuery, objConnection)
        objReader4 = objCommand4.ExecuteReader
        objReader4.Read()
        NumeroR4 = objReader4(0)
        objReader4.Close()

        If NumeroR4 > 0 Then
            mySQLQuery = "SELECT CampoA2 FROM Table01 WHERE CampoA1='" & ID & "'"
            objCommand2 = New OleDbCommand(mySQLQuery, objConnection)
            objReader2 = objCommand2.ExecuteReader
            objReader2.Read()
            TextBox23.Text = objReader2(0).ToString
            objReader2.Close()
        End If

        If objConnection.State = ConnectionState.Open Then objConnection.Close()
err_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Str(Err.Number) & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorsofile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsofile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Exit Sub
        End If
        '################################BLOCCO ERROR
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with one row per ContenutoFattura line. It adds each line's amounts into
    ''' DataGridView2 (four rows, one per VAT rate) and DataGridView3 (one row of invoice totals).
    ''' The invoice ID is looked up again from the same three combo boxes as riempifattura. Rows are
    ''' written by index from 0, which lines up with the rows just added only when the grids start
    ''' empty.
    ''' </summary>
    Private Sub riempirighefattura()
        Dim COMM As OleDbCommand
        Dim COMM2 As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader4 As OleDbDataReader
        Dim IDF As Integer
        Dim riga As Integer
        Dim sconto As Double = 0
        On Error GoTo err4_Renamed

        Dim NumRig As Integer
        Dim CMD1 As New OleDbCommand
        ' Contare il numero di righe nel db che combaciano col eriferimento specificato
        If objConnection.State = ConnectionState.Closed Then objConnection.Open()
        CMD1.Connection = objConnection

        'legge ID della fattura 
        Dim mycomandosql As String
        Dim readersql2 As OleDbDataReader
        Dim scansiona As OleDbCommand
        mycomandosql = "SELECT ID FROM Fatture WHERE (Numero=? AND Anno=? AND Numerazione=?)"
        scansiona = New OleDbCommand(mycomandosql, objConnection)
        scansiona.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        scansiona.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        scansiona.Parameters.AddWithValue("@Numerazione", ComboBox10.Text)
        readersql2 = scansiona.ExecuteReader
        readersql2.Read()
        IDF = readersql2(0)
        readersql2.Close()
        ' parte seconda
        mycomandosql = "SELECT count(*) FROM ContenutoFattura WHERE Fattura=" & IDF & ""
        COMM = New OleDbCommand(mycomandosql, objConnection)
        reader = COMM.ExecuteReader
        reader.Read()
        NumRig = reader(0)
        reader.Close()

        If NumRig > 0 Then

            ' Summary rows are created only when the invoice has lines; with no lines
            ' DataGridView2 and DataGridView3 get no rows here.
            DataGridView1.Rows.Add(NumRig)
            DataGridView2.Rows.Add(4)
            DataGridView3.Rows.Add(1)

            mycomandosql = "SELECT * FROM ContenutoFattura WHERE Fattura=" & IDF & ""
            COMM2 = New OleDbCommand(mycomandosql, objConnection)
            reader4 = COMM2.ExecuteReader

            Dim NOMEV As Double
            Dim IMPORTONETTO, RIGASCONTO, PREZZO As Double
            For riga = 0 To NumRig - 1
                reader4.Read()
                ' Cells come from SELECT * by column position, so a change in ContenutoFattura's
                ' column order shifts every cell. Column 4 is the multiplier shown in cell 1, and
                ' column 9 the unit price shown rounded in cell 4.
                DataGridView1.Rows(riga).Cells(0).Value = reader4(3).ToString
                DataGridView1.Rows(riga).Cells(1).Value = reader4(4).ToString
                DataGridView1.Rows(riga).Cells(2).Value = reader4(8).ToString
                DataGridView1.Rows(riga).Cells(3).Value = reader4(2).ToString

                NOMEV = reader4(9).ToString
                PREZZO = reader4(9).ToString
                DataGridView1.Rows(riga).Cells(4).Value = Math.Round(NOMEV, 2, MidpointRounding.AwayFromZero)
                '--------------------importo netto
                NOMEV = reader4(4) * reader4(9)
                DataGridView1.Rows(riga).Cells(5).Value = Math.Round(NOMEV, 2, MidpointRounding.AwayFromZero)
                'sconto
                If reader4(6) = 0 Then
                    DataGridView1.Rows(riga).Cells(6).Value = "0"
                    sconto = 0
                Else
                    DataGridView1.Rows(riga).Cells(6).Value = reader4(6) * 100
                    sconto = reader4(6)
                End If

                ' Cell 7 is a fixed amount subtracted from the line (RIGASCONTO below).
                DataGridView1.Rows(riga).Cells(7).Value = reader4(7)
                '---------------imponibile
                NOMEV = (((reader4(4) * reader4(5)) - reader4(7)) + ((((reader4(4) * reader4(5)) - reader4(7)) * reader4(6))))
                'iva
                '-----------------------------------------------------------------iva
                Dim detrazione As Double
                Dim detr As Double
                Dim SCO, IMP, IMPIVA As Double
                Dim IVA As Object
                Dim aliquota As Integer
                Dim RIGA2 As Integer


                'controlla se la ultima colonna ha dei numeri con la virgola e cerca di eliminarla.
                'controlla se ha una cifra successiva alla virgola e se non la trova moltiplica x 10 per eliminarla.

                'carica prezzo munito di decimali.
                If DataGridView1.Rows(riga).Cells(7).Value <> 0 Then
                    IMPORTONETTO = PREZZO
                    RIGASCONTO = DataGridView1.Rows(riga).Cells(7).Value
                    detrazione = DataGridView1.Rows(riga).Cells(1).Value
                    ' The implicit Double-to-Integer conversion rounds, so a product like 0.22 ×
                    ' 100 lands on 22 even when it is not exact.
                    aliquota = (sconto * 100)
                    SCO = Math.Round((((IMPORTONETTO * detrazione) - RIGASCONTO)), 2, MidpointRounding.AwayFromZero)
                    detr = Math.Round((((SCO * aliquota) / 100)), 2, MidpointRounding.AwayFromZero)

                    IVA = Math.Round((((IMPORTONETTO + (((IMPORTONETTO - (RIGASCONTO / detrazione)) * aliquota) / 100)) * detrazione) - RIGASCONTO), 2, MidpointRounding.AwayFromZero)
                    'carica imponibile
                    DataGridView1.Rows(riga).Cells(8).Value = IVA
                Else

                    ' Without a deduction, the unit price with VAT is rounded before multiplying:
                    ' price 10, rate 22 and multiplier 2 give round(12.2, 2) × 2 = 24.4.
                    Dim ALIQUOTA1 As Integer = sconto * 100
                    DataGridView1.Rows(riga).Cells(8).Value = Math.Round(PREZZO + (PREZZO * (ALIQUOTA1 / 100)) - DataGridView1.Rows(riga).Cells(7).Value, 2, MidpointRounding.AwayFromZero) * DataGridView1.Rows(riga).Cells(1).Value
                End If
                'fine imponibile
                'carica iva
                Dim iva_num As Integer
                ' RIGA2 stays 0 when cell 6's text matches none of FIVA1..FIVA4, so such lines add
                ' into the first summary row. The match is on text, e.g. "22" matches a FIVA of 22
                ' through CStr, and the first equal FIVA wins.
                RIGA2 = 0
                Dim str As String = DataGridView1.Rows(riga).Cells(6).Value.ToString
                If str = CStr(FIVA1) Then
                    RIGA2 = 0
                    iva_num = FIVA1
                ElseIf str = CStr(FIVA2) Then
                    RIGA2 = 1
                    iva_num = FIVA2
                ElseIf str = CStr(FIVA3) Then
                    RIGA2 = 2
                    iva_num = FIVA3
                ElseIf str = CStr(FIVA4) Then
                    RIGA2 = 3
                    iva_num = FIVA4
                End If
                'carica imponibile
                'AGGIUNGE INFO PER UIVA() -------------------------
                DataGridView2.Rows(RIGA2).Cells(0).Value = (DataGridView2.Rows(RIGA2).Cells(0).Value + DataGridView1.Rows(riga).Cells(5).Value) * 1 'AGGIUNGE IMPONIBILE SENZA IVA
                DataGridView2.Rows(RIGA2).Cells(2).Value = DataGridView2.Rows(RIGA2).Cells(2).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1)
                DataGridView2.Rows(RIGA2).Cells(3).Value = (DataGridView2.Rows(RIGA2).Cells(3).Value + DataGridView1.Rows(riga).Cells(8).Value) * 1
                'RIGA UIVA()
                DataGridView3.Rows(0).Cells(0).Value = DataGridView3.Rows(0).Cells(0).Value + (DataGridView1.Rows(riga).Cells(7).Value * 1) 'importo originale
                DataGridView3.Rows(0).Cells(1).Value = DataGridView3.Rows(0).Cells(1).Value + (DataGridView1.Rows(riga).Cells(8).Value * 1) 'importo originale
                'FINE fine iva una riga-------------------------------------
                'FINE CODICE IVA
                'aggiunto per levare i decimali -----------------------------------
                sistemadecimaliLOAD(riga)
            Next
            reader4.Close()
        End If
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
' Same reporting as the other handlers; an error ends the line loop midway, and the rows already
' filled stay in the grids.
err4_Renamed:
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            Dim percorsofile As String = Application.StartupPath & "\Error.log"
            File.AppendAllText(percorsofile, Date.Now.Day.ToString & "/" & Date.Now.Month.ToString & "/" & Date.Now.Year.ToString & " Ora:" & Date.Now.Hour & ":" & Date.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbCrLf)
        Exit Sub
        End If
        '################################BLOCCO ERROR
    End Sub


End Class
