' Records a received invoice entered on this form into the database and supports its input
' controls. Button2_Click checks the required fields, sets the shared Immediata flag and calls
' emettifattura. emettifattura inserts the FattureR header, reads back its ID and uses that ID as
' the key for the company, VAT rate, supplier and line-item rows. It then adds a Protocollo entry
' and an Operazioni log line, all on the shared objConnection. The remaining handlers keep the
' three amount boxes to digits and commas, and Button4 removes VAT from the amount in TextBox12.
Imports System.IO
Imports System.Data.OleDb
Imports System.Globalization
Partial Public Class InsFatturaR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can attach KeyPress and MouseClick
    ''' handlers to these controls.
    ''' </summary>
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The header row must be written first because its ID (num) is the foreign key in every later
    ''' insert. The ID is found by reading the header back, since the insert returns nothing usable.
    ''' </summary>
    Private Sub emettifattura()
        ' Any runtime error jumps to Eout. No transaction is opened, so rows inserted before the
        ' failure stay in the database, and the Immediata = 0 at the end is skipped.
        On Error GoTo Eout
        Dim IVA As String
        'per la query count
        Dim PIVA, Sottoconto, nome As String
        Dim CAP As String
        Dim PREZZOUNI As Double
        'per la query
        Dim num As Integer
        Dim descrizione, um, IVASI, c, S1 As String
        Dim q As Double
        'per la fattura
        Dim anno As Integer
        'formatta data
        Dim GG, MM, AA As Integer
        Dim cmInsertDdT As OleDbCommand
        Dim CMPROG As OleDbCommand
        Dim DdT As Integer
        Dim sq As String
        Dim dataCasuale As DateTime
        'per la protocollazione
        Dim cmINSERProt As OleDbCommand
        Dim cmUPDTFatt As OleDbCommand
        Dim Numprotocollo As Integer
        Dim ADAPT As OleDbDataAdapter
        Dim dtrProt As OleDbDataReader
        Dim rs As OleDbDataReader
        Dim cmconta As OleDbCommand
        Dim cmd As OleDbCommand
        Dim dtrDaper As OleDbDataReader
        Dim ultimaclic As OleDbDataReader
        Dim dataconsegna As String
        Dim dtrInv As OleDbDataReader
        Dim ultimaricl As String
        Dim consegna As String = "NO"
        Dim dataoggi As DateTime

        ' Today's date is the default delivery date when the delivered-goods box is unchecked.
        dataoggi = DateTime.Today.Date 'Carica la data di registrazione bolla

        ' The first ten characters of the culture-formatted date are kept. Under a dd/MM/yyyy
        ' culture that is the date part, without the time.
        dataconsegna = dataoggi.ToString.Substring(0, 10)

        If CheckBox3.Checked = True Then 'abilita la merce consegnata
            consegna = "SI"

            ' The picker date is built without zero padding, so day 5 of month 3 gives a string
            ' starting "5/3/". Both delivery date forms end up in the same DataPag column.
            dataconsegna = DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Year

        End If
        Dim NomeAzienda As String = ""
        Dim ViaAzienda As String = ""
        Dim NumeroAzienda As String = ""
        Dim CittaAzienda As String = ""
        Dim StatoAzienda As String = ""
        Dim PivaAzienda As String = ""
        Dim CodFiscaleAzienda As String = ""
        Dim RegimeAzienda As String = ""
        Dim AbilitaLogoStamp As String = ""
        nome = ""

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        numerofattura()
        ' The state is checked again after numerofattura, so the inserts below always start on an
        ' open connection, whatever state that call leaves it in.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' TextBox1's number is bound to the Numero column and used in the ID lookup. The year
        ' written to Anno comes from the TextBox2 date instead, and non-numeric text in either box
        ' raises an error that goes to Eout.
        anno = CInt(TextBox1.Text)
        dataCasuale = CDate(TextBox2.Text)
        GG = dataCasuale.Day
        MM = dataCasuale.Month
        AA = dataCasuale.Year

        'I valori vengono passati come parametri
        sq = "INSERT INTO FattureR (Numero,Giorno,Mese,Anno,Pagamento,ST,SIN,SIM,ARTIVA,Numerazione,NumeroRBis,Pagata,DataPag) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)"
        ' OleDb parameters bind by position, not by name, so the AddWithValue calls must follow
        ' the order of the ? markers in the column list.
        cmINSERProt = New OleDbCommand(sq, objConnection)
        cmINSERProt.Parameters.AddWithValue("?", anno)
        cmINSERProt.Parameters.AddWithValue("?", GG)
        cmINSERProt.Parameters.AddWithValue("?", MM)
        cmINSERProt.Parameters.AddWithValue("?", AA)
        cmINSERProt.Parameters.AddWithValue("?", ComboBox4.Text)
        cmINSERProt.Parameters.AddWithValue("?", TextBox15.Text)
        cmINSERProt.Parameters.AddWithValue("?", TextBox16.Text)
        cmINSERProt.Parameters.AddWithValue("?", TextBox17.Text)
        cmINSERProt.Parameters.AddWithValue("?", ComboBox6.Text)
        cmINSERProt.Parameters.AddWithValue("?", ComboBox7.Text)
        cmINSERProt.Parameters.AddWithValue("?", TextBox24.Text)
        cmINSERProt.Parameters.AddWithValue("?", consegna)
        cmINSERProt.Parameters.AddWithValue("?", dataconsegna)
        ADAPT = cmINSERProt.ExecuteScalar

        'Recupera l'ID della fattura

        sq = "SELECT max(ID) FROM FattureR WHERE Numero=? AND Anno=" & AA & " AND Numerazione=?"
        ' The highest ID among rows with this number, year and numbering series is taken as the
        ' invoice just inserted. If the same number was registered before, the newest row wins. If
        ' no row matches, the value is DBNull and the conversion to num fails into Eout.
        cmconta = New OleDbCommand(sq, objConnection)
        cmconta.Parameters.AddWithValue("?", anno)
        cmconta.Parameters.AddWithValue("?", ComboBox7.Text)
        rs = cmconta.ExecuteReader()
        rs.Read()
        num = rs.Item(0)
        rs.Close()


        'Controlla quanti intestararie ha la mia azienda, se solo1 allora inserisci il record
        sq = "SELECT count(*) FROM DatiFatture"
        ' c holds the count as a string and is reused later as a grid cell value.
        cmconta = New OleDbCommand(sq, objConnection)
        rs = cmconta.ExecuteReader()
        rs.Read()
        c = rs.Item(0)
        rs.Close()

        ' Company data is copied only when exactly one DatiFatture row exists, reading it by
        ' column position 1 to 10. With zero or several rows, the empty strings set above are
        ' inserted instead.
        If c = 1 Then
            sq = "SELECT * FROM DatiFatture"
            cmInsertDdT = New OleDbCommand(sq, objConnection)
            rs = cmInsertDdT.ExecuteReader()
            rs.Read()
            NomeAzienda = rs.Item(1).ToString
            ViaAzienda = rs.Item(2).ToString
            NumeroAzienda = rs.Item(3).ToString
            CittaAzienda = rs.Item(4).ToString
            StatoAzienda = rs.Item(5).ToString
            PivaAzienda = rs.Item(6).ToString
            CodFiscaleAzienda = rs.Item(7).ToString
            RegimeAzienda = rs.Item(8).ToString
            AbilitaLogoStamp = rs.Item(9).ToString
            nome = rs.Item(10).ToString

            rs.Close()
        End If

        sq = "INSERT INTO IntestazioneFatturaR (Fattura,Nome,Via,N,CAP,Citta,Stato,Piva,CF,Reg,Logo) VALUES (?,?,?,?,?,?,?,?,?,?,?)"

        ' The company header is stored per invoice, so later changes to DatiFatture do not alter
        ' invoices already registered.
        cmINSERProt = New OleDbCommand(sq, objConnection)
        cmINSERProt.Parameters.AddWithValue("?", num)
        cmINSERProt.Parameters.AddWithValue("?", NomeAzienda)
        cmINSERProt.Parameters.AddWithValue("?", ViaAzienda)
        cmINSERProt.Parameters.AddWithValue("?", NumeroAzienda)
        cmINSERProt.Parameters.AddWithValue("?", CittaAzienda)
        cmINSERProt.Parameters.AddWithValue("?", StatoAzienda)
        cmINSERProt.Parameters.AddWithValue("?", PivaAzienda)
        cmINSERProt.Parameters.AddWithValue("?", CodFiscaleAzienda)
        cmINSERProt.Parameters.AddWithValue("?", RegimeAzienda)
        cmINSERProt.Parameters.AddWithValue("?", AbilitaLogoStamp)
        cmINSERProt.Parameters.AddWithValue("?", nome)
        ADAPT = cmINSERProt.ExecuteScalar

        'ora registro le aliquote iva
        sq = "INSERT INTO IvaFattureR (IDFattura,IVA1,IVA2,IVA3,IVA4) VALUES (?,?,?,?,?)"
        ' VAT rates are parsed with the invariant culture, so a dot is the decimal separator
        ' ("22.5" gives 22.5). Text that does not parse raises an error that goes to Eout.
        Dim cmInsertIVA As OleDbCommand = New OleDbCommand(sq, objConnection)
        cmInsertIVA.Parameters.AddWithValue("?", num)
        cmInsertIVA.Parameters.AddWithValue("?", Double.Parse(Principale.IVA1.Text, CultureInfo.InvariantCulture))
        cmInsertIVA.Parameters.AddWithValue("?", Double.Parse(Principale.IVA2.Text, CultureInfo.InvariantCulture))
        cmInsertIVA.Parameters.AddWithValue("?", Double.Parse(Principale.IVA3.Text, CultureInfo.InvariantCulture))
        cmInsertIVA.Parameters.AddWithValue("?", Double.Parse(Principale.IVA4.Text, CultureInfo.InvariantCulture))
        Dim adapterIVA As OleDbDataAdapter = cmInsertIVA.ExecuteScalar

        'Inserisci destinatario fattura
        Dim numeroCliente As String = ""
        ' Immediata = 0 means the supplier was chosen in ComboBox1, and CLIENTE maps its selected
        ' index to a Fornitori ID. Otherwise "0" is used, so the manual-entry branch runs unless a
        ' Fornitori row has ID 0.
        If Immediata = 0 Then
            numeroCliente = CLIENTE(ComboBox1.SelectedIndex)
        Else
            numeroCliente = 0
        End If


        sq = "SELECT count(*) FROM Fornitori WHERE ID=" & numeroCliente & ""
        Dim cmContaDest As OleDbCommand = New OleDbCommand(sq, objConnection)
        ' rsD stays open until near the end of the method, and Eout closes it too if an error
        ' occurs first.
        Dim rsD As OleDbDataReader = cmContaDest.ExecuteReader()
        rsD.Read()
        Dim consultaCliente As String = ""
        Dim consultaFornitore As String = ""


        ' An exact match on the ID copies the supplier's record by column position. Any other
        ' count falls back to the manual TextBox fields.
        If rsD.Item(0) = 1 Then 'Cliente da database

            consultaCliente = "SELECT * FROM Fornitori WHERE ID=" & numeroCliente & ""
            Dim cmSelectDest As OleDbCommand = New OleDbCommand(consultaCliente, objConnection)
            Dim dtrCliente As OleDbDataReader
            dtrCliente = cmSelectDest.ExecuteReader
            dtrCliente.Read()
            Dim RAgSociale As String = dtrCliente.Item(1).ToString
            Dim Cognome As String = dtrCliente.Item(2).ToString
            Dim NomeCliente As String = dtrCliente.Item(3).ToString
            Dim Stato As String = dtrCliente.Item(8).ToString
            Dim Provincia As String = dtrCliente.Item(9).ToString
            Dim CAPS As String = dtrCliente.Item(10).ToString
            Dim Via As String = dtrCliente.Item(7).ToString
            Dim Citta As String = dtrCliente.Item(17).ToString
            Dim PivaCliente As String = dtrCliente.Item(4).ToString
            Dim CF As Object = dtrCliente.Item(31).ToString

            Dim Altro As String = dtrCliente.Item(11).ToString


            dtrCliente.Close()

            Dim IntestazioneCliente As Object = ""
            ' "R" is stored when RadioButton1 is checked. Otherwise "CN" is stored, except on the
            ' Button2 path (Immediata = 1) when TextBox20 has text, which switches back to "R".
            If RadioButton1.Checked Then
                IntestazioneCliente = "R"
            Else
                IntestazioneCliente = "CN"
                If Immediata = 1 And TextBox20.Text <> "" Then
                    IntestazioneCliente = "R"
                End If

            End If

            sq = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)"

            Dim cmInsertIntestazioneCliente As OleDbCommand = New OleDbCommand(sq, objConnection)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", num)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", RAgSociale)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", Cognome)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", NomeCliente)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", Stato)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", Provincia)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", CAPS)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", Via)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", Citta)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", PivaCliente)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", Altro)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", CF)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", IntestazioneCliente)
            Dim AdapterIntestazioneCliente As OleDbDataAdapter = cmInsertIntestazioneCliente.ExecuteScalar
        Else

            ' In the manual branch only RadioButton1 decides the value; there is no TextBox20
            ' override here.
            Dim IntestazioneCliente As Object = ""
            If RadioButton1.Checked Then
                IntestazioneCliente = "R"
            Else
                IntestazioneCliente = "CN"
            End If

            sq = "INSERT INTO ClienteFatturaR (Fattura,RagSociale,Cognome,Nome,Via,N,CAP,Città,Piva,CF,Stato,Provincia,Intestazione) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)"

            Dim cmInsertIntestazioneCliente As OleDbCommand = New OleDbCommand(sq, objConnection)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", num)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox20.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox19.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox21.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox4.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox5.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox7.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox3.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox8.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox9.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox18.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", TextBox22.Text)
            cmInsertIntestazioneCliente.Parameters.AddWithValue("?", IntestazioneCliente)
            Dim AdapterIntestazioneCliente As OleDbDataAdapter = cmInsertIntestazioneCliente.ExecuteScalar
        End If


        'Inserisci il contenuto
        Dim i As Integer
        Dim PESO As Double
        Dim DescX As String

        ' Each grid row becomes one ContenutoFatturaR row, matched by parameter position: cell 3
        ' to Descrizione, cell 0 to Un, cell 1 to Quantità, cell 4 to PrezzoUni, cell 6 divided by
        ' 100 to AliquotaIVA, cell 7 to Sconto, cell 2 to CODICE and cell 9 to Prez3.
        For i = 0 To DataGridView1.RowCount - 1
            S1 = DataGridView1.Rows(i).Cells(3).Value
            c = DataGridView1.Rows(i).Cells(0).Value
            um = DataGridView1.Rows(i).Cells(1).Value
            IVASI = DataGridView1.Rows(i).Cells(2).Value
            IVA = DataGridView1.Rows(i).Cells(4).Value
            Sottoconto = DataGridView1.Rows(i).Cells(9).Value
            PIVA = DataGridView1.Rows(i).Cells(6).Value
            DescX = DataGridView1.Rows(i).Cells(7).Value
            ' A cell value of 22 becomes 0.22. CStr below formats it in the current culture, so
            ' Italian settings store "0,22".
            PESO = DataGridView1.Rows(i).Cells(6).Value / 100

            sq = "INSERT INTO ContenutoFatturaR (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE,Prez3) VALUES (?,?,?,?,?,?,?,?,?)"

            Dim cmInsertCont As OleDbCommand = New OleDbCommand(sq, objConnection)
            cmInsertCont.Parameters.AddWithValue("?", num)
            cmInsertCont.Parameters.AddWithValue("?", If(S1, ""))
            cmInsertCont.Parameters.AddWithValue("?", If(c, ""))
            ' If() turns empty (Nothing) cells into "".
            cmInsertCont.Parameters.AddWithValue("?", If(um, ""))
            cmInsertCont.Parameters.AddWithValue("?", If(IVA, ""))
            cmInsertCont.Parameters.AddWithValue("?", CStr(PESO))
            cmInsertCont.Parameters.AddWithValue("?", If(DescX, ""))
            cmInsertCont.Parameters.AddWithValue("?", If(IVASI, ""))
            cmInsertCont.Parameters.AddWithValue("?", If(Sottoconto, ""))
            Dim Adaptercont As OleDbDataAdapter = cmInsertCont.ExecuteScalar

        Next

        'Parte protocollazione

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' The protocol number is one billion plus the current row count plus one. With 41 existing
        ' rows, the new entry gets 1000000042.
        Numprotocollo = 1000000000
        sq = "SELECT Count(*) FROM Protocollo"
        cmconta = New OleDbCommand(sq, objConnection)

        dtrProt = cmconta.ExecuteReader()
        dtrProt.Read()
        Numprotocollo = Numprotocollo + (dtrProt.Item(0) + 1)
        dtrProt.Close()

        ' The saved header is read back so that the protocol description shows the stored values.
        ' For example, number 7 dated 3/4 of a year produces "Fattura Ricevuta N7 3/4/" followed
        ' by the year.
        sq = "SELECT ID,Giorno,Mese,Anno,Numero FROM FattureR WHERE ID=" & num
        cmd = New OleDbCommand(sq, objConnection)

        dtrDaper = cmd.ExecuteReader()
        dtrDaper.Read()
        ' num and Numprotocollo are joined into the SQL text as numbers, and only the description
        ' is passed as a parameter.
        sq = "INSERT INTO Protocollo (NumProtocollo,Descrizione,Provenienza,IDProvenienza,Nota) VALUES (" & Numprotocollo & ",?,'FattureRicevute'," & num & ",'')"

        cmINSERProt = New OleDbCommand(sq, objConnection)
        cmINSERProt.Parameters.AddWithValue("?", "Fattura Ricevuta N" & dtrDaper.Item(4).ToString & " " & dtrDaper.Item(1) & "/" & dtrDaper.Item(2) & "/" & dtrDaper.Item(3))
        ADAPT = cmINSERProt.ExecuteScalar
        ' dtrDaper is closed only after the insert has executed, because the description was built
        ' from its fields.
        dtrDaper.Close()

        ' The connection is closed and reopened before the operation log is written.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        'Parte operazione
        Dim utente As String = Principale.TextBox6.Text
        Dim comOPERAZIONE As OleDbCommand
        Dim RSop As OleDbDataAdapter
        sq = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES (?,?,?,?);"
        comOPERAZIONE = New OleDbCommand(sq, objConnection)
        ' Date and time are stored as text. The time has no zero padding, so 9:05 is written as
        ' "9:5".
        comOPERAZIONE.Parameters.AddWithValue("?", CStr(Now.Date))
        comOPERAZIONE.Parameters.AddWithValue("?", Now.Hour & ":" & Now.Minute)
        comOPERAZIONE.Parameters.AddWithValue("?", "Registrata la Fattura N°" & TextBox1.Text & " del " & TextBox2.Text)
        comOPERAZIONE.Parameters.AddWithValue("?", utente)
        RSop = comOPERAZIONE.ExecuteScalar

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        rsD.Close()

        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

        ' Reached only when every step has succeeded, this also puts the method back in combo-box
        ' supplier mode for the next save.
        Immediata = 0
        Exit Sub
' Readers are closed before the connection so that none stays open after a failure. Then the error
' is shown to the user and appended with a timestamp to Error.log in the startup folder.
Eout:
        If rsD IsNot Nothing AndAlso Not rsD.IsClosed Then rsD.Close()
        If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
        If dtrProt IsNot Nothing AndAlso Not dtrProt.IsClosed Then dtrProt.Close()
        If dtrDaper IsNot Nothing AndAlso Not dtrDaper.IsClosed Then dtrDaper.Close()
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        If Err.Number <> 0 Then
            MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
            File.AppendAllText(Application.StartupPath + "\Error.log", DateTime.Now.Day.ToString + "/" + DateTime.Now.Month.ToString + "/" + DateTime.Now.Year.ToString + " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " + Me.Name.ToString + " - Descrizione Tecnica: " + Err.Description + vbNewLine)
        Else
            Exit Sub
        End If

    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' Only digits, backspace (8) and comma (44) get through, which matches the Italian decimal
        ' comma. Any other key is discarded by setting Handled.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
        ' Clicking clears the "0,00" placeholder so that typing starts in an empty box. Any other
        ' content is left untouched.
        If TextBox15.Text = "0,00" Then
            TextBox15.Text = ""
        End If
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' Same key filter as TextBox15.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox16.Text = "0,00" Then
            TextBox16.Text = ""
        End If
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' Same key filter as TextBox15.
        If IsNumeric(e.KeyChar) = False And Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 44 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
        ' Same placeholder clearing as TextBox15.
        If TextBox17.Text = "0,00" Then
            TextBox17.Text = ""
        End If
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Shown fires once, when the form is first displayed after Load, and runs controlloDS at that
    ''' point.
    ''' </summary>
    Private Sub InsFatturaR_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        controlloDS()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The flag is set before validation, so the save uses the manual supplier fields. It also
        ' stays at 1 when validation fails.
        Immediata = 1

        ' And binds tighter than Or, so a supplier counts as given when TextBox20 has text, or
        ' when both TextBox19 and TextBox21 do. A non-empty grid and payment text in ComboBox4 are
        ' also required.
        If DataGridView1.RowCount > 0 And (TextBox20.Text <> "" Or TextBox19.Text <> "" And TextBox21.Text <> "") And ComboBox4.Text <> "" Then

            ' emettifattura handles its own errors and leaves Immediata at 1 when saving stopped
            ' partway, so the confirmation and the reset steps below run only after a full save.
            emettifattura()
            If Immediata = 1 Then Exit Sub

            MsgBox("Fattura registrata")
            ' Printing is offered before cancellatutto clears the form, so it can still use the
            ' saved invoice's values.
            richiedistampa()

            cancellatutto()
            riempicomboclienti()
            ' The combo boxes are refilled and a new number is requested, which prepares the form
            ' for the next invoice.
            numerofattura()

        Else
            MsgBox("Dati insufficienti per registrare la Fattura!!!", MsgBoxStyle.Critical)

        End If
    End Sub

    ''' <summary>
    ''' Turns the VAT-inclusive amount in TextBox12 into the net amount, using the rate in ComboBox3
    ''' that matches one of the four configured rates.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim x As Double
        Dim y As Integer
        Dim z As Double

        ' The text is converted with the current culture, so "122,00" gives 122 under Italian
        ' settings.
        x = TextBox12.Text

        ' If ComboBox3 matches none of the four rates, y stays 0 and the amount is left unchanged.
        Select Case ComboBox3.Text

            Case Principale.IVA1.Text
                y = Principale.IVA1.Text

            Case Principale.IVA2.Text
                y = Principale.IVA2.Text

            Case Principale.IVA3.Text
                y = Principale.IVA3.Text

            Case Principale.IVA4.Text
                y = Principale.IVA4.Text

        End Select

        ' Gross divided by one plus the rate: 122 at 22 gives 122 / 1.22 = 100.
        z = x / (1 + (y / 100))
        TextBox12.Text = Math.Round(z, 3, MidpointRounding.AwayFromZero)
        ' The button is disabled after one use, so the VAT cannot be removed twice from the same
        ' amount.
        Button4.Enabled = False

    End Sub

End Class
