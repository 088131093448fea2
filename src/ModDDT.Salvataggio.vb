' Saves the edits made on this form to an existing DDT record, and drives the year and month
' selectors used to pick that record. emettifattura first finds the DDT ID from the number and
' year combos. It then rewrites the header row, the issuer block, the customer block, the line
' items, the Table02 record and an Operazioni log entry, all through the shared objConnection.
' Only the line items run inside a transaction; every other statement takes effect as soon as it
' executes. Choosing a year fills the month combo through riempimesi and resets the number combo,
' whose values the save reads back. The small key and click handlers keep the three amount boxes
' to digits with a comma decimal.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class ModDDT
   Inherits Form

   ' Set by emettifattura: True only when the note was saved.
   Private Salvato As Boolean

   ''' <summary>
   ''' Writes the form's current values back into the DDT identified by ComboBox7 (number) and
   ''' ComboBox1 (year), in this order: header update, issuer copy from DatiDDT, customer copy, line
   ''' replacement, Table02 upsert, Operazioni log. Errors jump to GestioneErrore, and the success
   ''' path also falls into that label. There any pending transaction is rolled back and the
   ''' connection closed. Only a nonzero Err.Number shows a message and appends to Error.log.
   ''' </summary>
   Private Sub emettifattura()
      Dim SC As Double
      Dim SCP As String
      Dim IVA As String
      Dim TOTIVA As String
      Dim logo As String
      Dim CONTROLLO_CLI As Integer
      Dim ANNO_ATTUALE As Integer
      Dim MESE_ATTUALE As Integer
      Dim GIORNO_ATTUALE As Integer
      Dim nome As String = ""
      Dim cognome As String = ""
      Dim via As String = ""
      Dim citta As String = ""
      Dim cap As String = ""
      Dim nazione As String = ""
      Dim piva As String = ""
      Dim cf As String = ""
      Dim provincia As String = ""
      Dim intest As String = ""
      Dim ragsoc As String = ""
      Dim comClie As OleDbCommand
      Dim readClie As OleDbDataReader
      Dim ClieAdap As OleDbDataAdapter
      Dim SQLClie As String
      Dim numfat As Integer
      Dim comfat As OleDbCommand
      Dim readfat As OleDbDataReader
      Dim strfat As String
      Dim comCliFat As OleDbCommand
      Dim readcliFat As OleDbDataReader
      Dim VarControlloFT As Object
      Dim ControlloCliTESTATA As Integer
      Dim ControlloTESTATA As Integer
      Dim readCiscon As OleDbDataReader
      'CAMPI DI TESTO TABELLA CONTENUTOFAT
      Dim RIFERIMENTO As String
      Dim Descrizione01 As String
      Dim Descrizione02 As String
      Dim Descrizione03 As String
      Dim Descrizione04 As String
      Dim Descrizione05 As String
      Dim Descrizione06 As String
      Dim Q As String
      Dim UN As String
      Dim PREZZOU As String
      Dim IMPORTO As String
      Dim SCONTO As String
      '-----------------------------------------------------
      Dim TipoScelto As String

      '------------------------------------------------------READER E COMMAND
      Dim dataCom As OleDbCommand
      Dim idTesta As Integer
      Dim idfatt As OleDbCommand
      Dim numFatt As String
      Dim readerIDFAT As OleDbDataReader
      Dim totrighe As OleDbCommand
      Dim readtotrighe As OleDbDataReader
      Dim NRIGHE As Integer
      Dim comIntest As OleDbCommand
      Dim readerIntest As OleDbDataReader
      Dim comCliente As OleDbCommand
      Dim readerCliente As OleDbDataReader
      Dim comContenuto As OleDbCommand
      Dim readerContenuto As OleDbDataReader
      Dim COMMESSA As OleDbCommand
      Dim readcommessa As OleDbDataReader
      Dim countnumero As Integer
      Dim trovatesta As OleDbDataReader
      Dim percorsoLogo As OleDbDataReader
      Dim DataAdapterTestata As OleDbDataAdapter
      Dim DataAdapterCliente As OleDbDataAdapter
      Dim DataAdapteridCliente As OleDbDataAdapter
      Dim dataAdapterContenuto As OleDbDataAdapter
      Dim dataadapterCliFat As OleDbDataAdapter
      Dim DataAdapterLogo As OleDbDataAdapter
      Dim DataAdapterCommessa As OleDbDataAdapter
      Dim DataAdapterIDFATT As OleDbDataAdapter
      Dim dataAdapterDati As OleDbDataAdapter
      Dim dataAdapterCiscon As OleDbDataAdapter
      'ALIQUOTA IVA*
      Dim aliquotaIVA As Double
      Dim Calcolo As String
      'Caratteristiche Libere
      Dim dataAdapterCaratt As OleDbDataAdapter
      Dim Caratteristica01 As String
      Dim Caratteristica02 As String
      Dim Caratteristica03 As String
      Dim Caratteristica04 As String
      Dim readercarat As OleDbDataReader
      Dim readerCarattFat As OleDbDataReader
      Dim dataCarat As OleDbCommand
      Dim SCADENZA As Date
      Dim IntestazionePag As String
      Dim read06 As OleDbDataReader
      Dim COMAZIENDA As OleDbCommand
      Dim Com06 As OleDbCommand
      '-----------------------------TIPO PAGAMENTO--------------------------------------
      Dim NuovoTipo As String
      Dim TipoValuta As String
      Dim commandVocFat As OleDbCommand
      Dim TrovatoVociFatt As Integer
      Dim restableFattura As OleDbDataReader
      Dim dataAdapterTableVoci As OleDbDataAdapter
      Dim RIFER03 As String
      Dim RIFER02 As String
      Dim RIFER04 As String
      Dim RIFER05 As String
      Dim MiaDataCon1() As String
      Dim dataCon1 As Object
      Dim RIFER03F As String
      Dim RIFER02F As String
      Dim RIFER04F As String
      Dim RIFER05F As String
      Dim dataCon1F As Object
      Dim dataAdapterTableVociF As OleDbDataAdapter
      Dim oggetto As Object
      Dim COMMAND As OleDbCommand
      Dim READER As OleDbDataReader
      Dim DataAdapterOperazioni As OleDbDataAdapter
      '----------------------- VARIABILI PER TESTO DA INSERIRE NELLO STORICO-----------------------
      Dim G As String
      Dim M As String
      Dim S As String
      Dim Utente As String
      Dim VarTestoSto As String
      Dim dataCom1 As OleDbCommand

      '---------------------------- INIZIALIZZAZIONE VARIABILI ------------------------------
      ANNO_ATTUALE = 0
      MESE_ATTUALE = 0
      GIORNO_ATTUALE = 0
      ragsoc = ""
      ControlloCliTESTATA = 0
      ControlloTESTATA = 0
      TOTIVA = ""
      logo = ""
      countnumero = 0
      '###############################################################################################
      '--------------------------------------------------------------------------------------------
      '----------------------------------CONTROLLO NUMERO FATTURA----------------------------------
      '--------------------------------------------------------------------------------------------
      '################################################################################################
      '-----------PRELEVO LE INFORMAZIONI INERENTI LA FATTURA-----------
      Dim dataAdapterClie As OleDbDataAdapter
      Dim dataCliDDT As OleDbCommand
      Dim readCliFatt As OleDbDataReader
      Dim numero As Integer
      Dim strCliFatt As String
      Dim CONTROLLO_FATT As String
      Dim oggi As Date
      Dim comDdt As OleDbCommand
      Dim READDDT As OleDbDataReader
      Dim serieDDT As Integer
      Dim Str01 As String
      'Variabili per Cliente Fatura
      Dim Str02 As String
      Dim nome01 As String
      Dim nome05 As String
      Dim nome02 As String
      Dim nome03 As String
      Dim nome04 As String
      Dim cognome01 As String
      Dim via01 As String
      Dim citta01 As String
      Dim cap01 As String
      Dim nazione01 As String
      Dim piva01 As String
      Dim cf01 As String
      Dim provincia01 As String
      Dim intest01 As String
      Dim ragsoc01 As String
      Dim commandOCC As OleDbCommand
      Dim readerServ As OleDbDataReader
      Dim dataAdapterServ As OleDbDataAdapter
      Dim StrCheck As String
      Dim TestoRicerca As String
      Dim NomeCl As String
      Dim nome11 As String
      Dim nome06 As String
      Dim nome07 As String
      Dim nome08 As String
      Dim nome09 As String
      Dim nome10 As String
      Dim dataComC As OleDbCommand
      Dim txtNome02 As String
      Dim txtNome03 As String
      Dim txtCognome02 As String
      Dim txtCognome03 As String
      Dim txtCliente02 As String
      Dim txtCliente03 As String
      'VARIABILI PER STATO e PROVINCIA
      Dim readerSP As OleDbDataReader
      Dim TestoSP As String
      Dim txtProv02 As String
      Dim txtCaso03 As String
      Dim txtProv03 As String
      Dim txtNome09 As String
      Dim txtNome10 As String
      Dim utentenot As String
      '------------------------------------------------------------------------------------------
      'INFORMAZIONI FATTURA
      Dim cmd As New OleDbCommand
      Dim transazione As OleDbTransaction = Nothing
      ' Reset first, so that a failure at any later step leaves Salvato False for the caller.
      Salvato = False
      ' From here on, every runtime error, including a missing DDT row, jumps to GestioneErrore
      ' instead of throwing to the caller.
      On Error GoTo GestioneErrore
      If objConnection.State = ConnectionState.Closed Then
         objConnection.Open()
      End If
      cmd.Connection = objConnection
      '---------------------------Prelevo il numero dell'ID che corrisponde allla fattura-----------------------
      Dim sql As String
      Dim strdata As String

      'INFORMAZIONI TABELLA TESTATA FATTURA
      Dim datapag As Date
      datapag = (DateTime.Now.Date)
      Dim GiornoOggi As Integer
      Dim Mese As Integer
      Dim Anno As Integer
      GiornoOggi = datapag.Day
      Mese = datapag.Month
      Anno = datapag.Year

      ' Number and year are concatenated unquoted, so both combos must hold numeric text; the
      ' query is expected to match one row.
      sql = "SELECT ID FROM DDT WHERE Numero=" & (ComboBox7.Text) & " AND Anno=" & (ComboBox1.Text) & ""
      idfatt = New OleDbCommand(sql, objConnection)
      readerIDFAT = idfatt.ExecuteReader
      ' The result of Read is not checked: when no DDT has that number and year, Item(0) raises an
      ' error and the handler ends the save before anything is written.
      readerIDFAT.Read()
      idTesta = readerIDFAT.Item(0)
      readerIDFAT.Close()
      '------------------------------------------

      '------------------------------IMPOSTO IL GIORNO PER RISTAMPARE LA FATTURA NELLO STESSO GIORNO IN CUI E' STATA CREATA INZIALMENTE
      If Not (TextBox1.Text = "") Then
         GIORNO = TextBox1.Text
      End If
      Dim comtest1 As OleDb.OleDbCommand

      ' OLE DB binds ? placeholders by position, not by name, so the AddWithValue calls below must
      ' stay in the order Numero, Giorno, Mese, Anno, Pagamento, ST, SIN, SIM. The names passed
      ' are ignored. ID is concatenated because it is an integer read from the database.
      strdata = ("UPDATE DDT SET Numero=?,Giorno=?,Mese=?,Anno=?,Pagamento=?,ST=?,SIN=?,SIM=? WHERE ID=" & idTesta & "")


      '--------------Creazione di un comando che esegue una query ossia un'istruzione SQL valida
      comtest1 = New OleDbCommand(strdata, objConnection)
      comtest1.Parameters.AddWithValue("Numero", ComboBox7.Text)
      comtest1.Parameters.AddWithValue("Giorno", GIORNO)
      comtest1.Parameters.AddWithValue("Mese", ComboBox9.Text)
      comtest1.Parameters.AddWithValue("Anno", ComboBox1.Text)
      comtest1.Parameters.AddWithValue("Pagamento", ComboBox4.Text)
      ' ST, SIN and SIM come from the three boxes whose key handlers below accept only digits,
      ' comma and backspace.
      comtest1.Parameters.AddWithValue("ST", TextBox15.Text)
      comtest1.Parameters.AddWithValue("SIN", TextBox16.Text)
      comtest1.Parameters.AddWithValue("SIM", TextBox17.Text)
      DataAdapterTestata = comtest1.ExecuteScalar
      '-----------------------------------------------------------------------------------
      Dim comfat1 As OleDbCommand
      ' DatiDDT is counted first because its data is copied only when the table holds exactly one
      ' row.
      strfat = "SELECT count(*) FROM DatiDDT"
      comfat1 = New OleDbCommand(strfat, objConnection)
      readfat = comfat1.ExecuteReader
      readfat.Read()
      VarControlloFT = readfat.Item(0)
      readfat.Close()
      ' With zero or several rows the issuer variables, logo included, stay empty strings, and the
      ' update below then writes those empty strings into IntestazioneDDT.
      If VarControlloFT = 1 Then
         'INTESTAZIONE
         Dim comfat3 As OleDbCommand
         strfat = "SELECT * FROM DatiDDT"
         comfat3 = New OleDbCommand(strfat, objConnection)
         readfat = comfat3.ExecuteReader
         readfat.Read()
         ' Columns are read by ordinal, 1 through 10, skipping ordinal 0, so the DatiDDT column
         ' order must not change.
         cognome = readfat.Item(1).ToString
         nome = readfat.Item(2).ToString
         ragsoc = readfat.Item(3).ToString
         via = readfat.Item(4).ToString
         cap = readfat.Item(5).ToString
         citta = readfat.Item(6).ToString
         nazione = readfat.Item(7).ToString
         piva = readfat.Item(8).ToString
         cf = readfat.Item(9).ToString
         logo = readfat.Item(10).ToString
         'AGGIORNAMENTO DEI CAMPI NON OBBLIGATORI AL MOMENTO DELLA CONFERMA
         Dim combo As OleDbCommand
         ' Each apostrophe is doubled because the values are later placed inside single-quoted SQL
         ' literals; for example Via dell'Orto becomes Via dell''Orto in the statement and is
         ' stored as Via dell'Orto.
         cognome = cognome.Replace("'", "''")
         nome = nome.Replace("'", "''")
         ragsoc = ragsoc.Replace("'", "''")
         via = via.Replace("'", "''")
         cap = cap.Replace("'", "''")
         citta = citta.Replace("'", "''")
         nazione = nazione.Replace("'", "''")
         piva = piva.Replace("'", "''")
         cf = cf.Replace("'", "''")
         logo = logo.Replace("'", "''")
         readfat.Close()
      End If
      'QUERY PER AGGIORNARE TESTATA DDT
      '------------------------------------------------------------------------------------------------------------------------------------
      Dim COMTEST As OleDbCommand
      ' The IntestazioneDDT row is located by its Fattura column, which holds the DDT ID found
      ' above.
      strdata = ("UPDATE IntestazioneDDT SET Nome='" & cognome & "',Via='" & nome & "',N='" & ragsoc & "',CAP='" & via & "',Citta='" & cap & "',Stato='" & citta & "',Piva='" & nazione & "',CF='" & piva & "',Reg='" & cf & "',Logo='" & logo & "' WHERE Fattura=" & idTesta & "")
      COMTEST = New OleDbCommand(strdata, objConnection)
      DataAdapterLogo = COMTEST.ExecuteScalar()

      'QUERY PER AGGIORNAMENTO DEL FORNITORE***
      '-----------------------------------------
      Dim comfatt As OleDbCommand
      Dim readfatt As OleDbDataReader
      Dim strfatt As String

      ' A negative SelectedIndex, meaning nothing is chosen in ComboBox8, becomes ID 0, so CLIENTE
      ' is not indexed with -1 here.
      strfatt = ("SELECT count(*) FROM Fornitori WHERE ID=" & If(ComboBox8.SelectedIndex < 0, 0, CLIENTE(ComboBox8.SelectedIndex)) & "")
      comfatt = New OleDbCommand(strfatt, objConnection)
      readfatt = comfatt.ExecuteReader
      readfatt.Read()
      ' The Fornitori record is copied only when exactly one row matches and CheckBox2 is checked;
      ' in every other case the customer data typed on the form is saved instead.
      If readfatt.Item(0) = 1 And CheckBox2.Checked Then
         strfatt = ("SELECT * FROM Fornitori WHERE ID=" & CLIENTE(ComboBox8.SelectedIndex) & "")
         COMMESSA = New OleDbCommand(strfatt, objConnection)
         readcommessa = COMMESSA.ExecuteReader()
         readcommessa.Read()

         ' Fornitori columns are read by ordinal (1, 2, 3, 8, 9, 10, 7, 17, 4, 31, 11), so
         ' inserting or reordering columns in that table shifts every field.
         ragsoc = readcommessa.Item(1).ToString
         cognome = readcommessa.Item(2).ToString
         nome = readcommessa.Item(3).ToString
         via = readcommessa.Item(8).ToString
         cap = readcommessa.Item(9).ToString
         citta = readcommessa.Item(10).ToString
         nazione = readcommessa.Item(7).ToString
         piva = readcommessa.Item(17).ToString
         cf = readcommessa.Item(4).ToString
         provincia = readcommessa.Item(31).ToString
         intest = readcommessa.Item(11).ToString

         'QUERY PER AGGIORNAMENTO DEL FORNITORE***---*-* AGGIORNAMENTO CON IL checkbox2 NON VISIBILE
         '-----------------------------------------
         ragsoc = ragsoc.Replace("'", "''")
         cognome = cognome.Replace("'", "''")
         nome = nome.Replace("'", "''")
         via = via.Replace("'", "''")
         cap = cap.Replace("'", "''")
         citta = citta.Replace("'", "''")
         nazione = nazione.Replace("'", "''")
         piva = piva.Replace("'", "''")
         cf = cf.Replace("'", "''")
         provincia = provincia.Replace("'", "''")
         intest = intest.Replace("'", "''")
         readcommessa.Close()
         ' Intestazione is saved as R when RadioButton1 is checked and as CN otherwise; the form
         ' branch below repeats the same rule.
         Dim TipoIntest As Object = ""
         If RadioButton1.Checked = True Then
            TipoIntest = ("R")
         Else
            TipoIntest = ("CN")
         End If
         Dim comC As OleDbCommand

         ' The filter is Fattura = DDT ID, so only the customer row belonging to this DDT changes.
         strfatt = ("UPDATE ClienteDDT SET RagSociale='" & ragsoc & "',Cognome='" & cognome & "',Nome='" & nome & "',Via='" & via & "',N='" & cap & "',CAP='" & citta & "',Città='" & nazione & "',Piva='" & piva & "',CF='" & cf & "',Stato='" & intest & "',Provincia='" & provincia & "',Intestazione='" & TipoIntest & "' WHERE Fattura=" & idTesta)

         comC = New OleDbCommand(strfatt, objConnection)
         DataAdapterCliente = comC.ExecuteScalar()
      Else
         'INSERISCE I DATI CON L'ULTIMA MODIFICA DEL 06/11/2013
         ' ------------------------------------------------------------
         MsgBox("IL DDT sarà emessa con i dati visualizzati.", MsgBoxStyle.Exclamation)
         'PUNTI FANTASMI PER EVITARE CONSIDERAZIONI ERRATE SUL DATO INSERITO
         '---------------------------------------------------------------------------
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

         'PRELEVO I VALORI IMMESSI NELLA SCHEDA CON L'OBIETTIVO DI SALVARLI NELLA TESTATA DDT
         '-----------------------------------------
         ragsoc = TextBox20.Text
         cognome = TextBox19.Text
         nome = TextBox21.Text
         via = TextBox4.Text
         cap = TextBox5.Text
         citta = TextBox7.Text
         nazione = TextBox3.Text
         piva = TextBox8.Text
         cf = TextBox9.Text
         provincia = TextBox22.Text
         intest = TextBox18.Text

         Dim TipoInt As Object = ""
         If RadioButton1.Checked = True Then
            TipoInt = ("R")
         Else
            TipoInt = ("CN")
         End If

         'QUERY PER AGGIORNAMENTO DEI CAMPI NON OBBLIGATORI AL MOMENTO DELLA CONFERMA
         '------------------------------------------------------------------------------------------------------------------------------------
         strfatt = ("UPDATE ClienteDDT SET RagSociale='" & ragsoc & "',Cognome='" & cognome & "',Nome='" & nome & "',Via='" & via & "',N='" & cap & "',CAP='" & citta & "',Città='" & nazione & "',Piva='" & piva & "',CF='" & cf & "',Stato='" & intest & "',Provincia='" & provincia & "',Intestazione='" & TipoInt & "' WHERE Fattura=" & idTesta)
         ' VB names are case-insensitive, so COMFAT is the comfat command declared at the top of
         ' the method.
         COMFAT = New OleDbCommand(strfatt, objConnection)
         DataAdapterCliente = COMFAT.ExecuteScalar()
         'PUNTI FANTASMI PER PERMETTERE LA RITRASFOMAZIONE DEI DATI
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

      'ELIMINA I DATI NELLA TABELLA DELLE VOCI DELLA FATTURA
      '-----------------------------------------------------

      '----------------ELIMINO I DATI GIA' PRESENTI-----------------------
      strdata = ("DELETE FROM ContenutoDDT WHERE Fattura=" & idTesta & "")
      ' A transaction wraps the lines, so an error partway rolls back and keeps the saved lines.
      transazione = objConnection.BeginTransaction()
      comDDT = New OleDbCommand(strdata, objConnection)
      ' While a local transaction is open, OleDb requires each command on that connection to have
      ' Transaction set; the insert command in the loop does the same.
      comDDT.Transaction = transazione
      dataAdapterContenuto = comDDT.ExecuteScalar()
      'INFORMAZIONI TABELLA CONTENUTODDT
      '-----------------------------------------------------------------------------------------------------------------------------
      Dim Imponibile As Double
      Dim comRIGHE As OleDbCommand
      Dim readerRIGHE As OleDbDataReader
      Dim NumeroRigheDdt As Integer
      Dim COM_RIGHE_VOCI_FATT As OleDbCommand
      Dim READER_RIGHE_VOCI_FATT As OleDbDataReader
      '-----------------------------------------------------------------------------------------------------------------------------
      For NumeroRigheDdt = 0 To DataGridView1.RowCount - 1
         ' Cells are read by column index: 3 goes to Descrizione, 0 to Un, 1 to Quantità, 4 to
         ' PrezzoUni, 7 to Sconto and 2 to CODICE. Cell 6 only selects the VAT rate, and cell 5 is
         ' not read.
         Descrizione01 = DataGridView1.Rows(NumeroRigheDdt).Cells(3).Value
         Descrizione02 = DataGridView1.Rows(NumeroRigheDdt).Cells(0).Value
         Descrizione03 = DataGridView1.Rows(NumeroRigheDdt).Cells(1).Value
         Descrizione04 = DataGridView1.Rows(NumeroRigheDdt).Cells(2).Value
         Descrizione05 = DataGridView1.Rows(NumeroRigheDdt).Cells(4).Value
         Descrizione06 = DataGridView1.Rows(NumeroRigheDdt).Cells(6).Value
         SCONTO = DataGridView1.Rows(NumeroRigheDdt).Cells(7).Value
         Q = DataGridView1.Rows(NumeroRigheDdt).Cells(2).Value
         '--------------NUOVO CONTROLLO PER iva ------------------------------------------------------------------------------------
         aliquotaIVA = 0
         If Descrizione06 = "4" Then
            aliquotaIVA = 0.04
         End If
         If Descrizione06 = "10" Then
            aliquotaIVA = 0.1
         End If
         If Descrizione06 = "20" Then
            aliquotaIVA = 0.2
         End If
         If Descrizione06 = "Esente" Then
            aliquotaIVA = 0
         End If
         '------------------------------------------------------------------------------------------------------------------------
         strdata = "INSERT INTO ContenutoDDT (Fattura,Descrizione,Un,Quantità,PrezzoUni,AliquotaIVA,Sconto,CODICE) VALUES (" & idTesta & ",?,?,?,?,?,?,?)"
         comcontenuto = New OleDbCommand(strdata, objConnection)
         comcontenuto.Transaction = transazione
         comcontenuto.Parameters.AddWithValue("Descrizione", Descrizione01)
         comcontenuto.Parameters.AddWithValue("Un", Descrizione02)
         comcontenuto.Parameters.AddWithValue("Quantità", Descrizione03)
         comcontenuto.Parameters.AddWithValue("PrezzoUni", Descrizione05)
         comcontenuto.Parameters.AddWithValue("AliquotaIVA", aliquotaIVA)
         comcontenuto.Parameters.AddWithValue("Sconto", SCONTO)
         comcontenuto.Parameters.AddWithValue("CODICE", Q)
         dataAdapterContenuto = comcontenuto.ExecuteScalar()
      Next
      ' Commit makes the delete and all inserts permanent together. Clearing the variable
      ' afterwards stops the handler from rolling back an already committed transaction when a
      ' later step fails.
      transazione.Commit()
      transazione = Nothing
      '20/05

      '-------------------------------VERIFICO SE IL REPARTO È STATO GIA' INSERITO NELLA TABELLA TABLE02 ----------------------------------'
      strfat = "SELECT count(CampoA2) FROM Table02 WHERE CampoA1='" & idTesta & "'"

      Dim comfat4 As OleDbCommand
      Dim readfat4 As OleDbDataReader
      comfat4 = New OleDbCommand(strfat, objConnection)
      readfat4 = comfat4.ExecuteReader
      readfat4.Read()
      Dim RepartoEsiste As Integer
      RepartoEsiste = readfat4.Item(0)
      readfat4.Close()
      Dim RepartoDDT As String
      Dim TitleDDT As String
      Dim TitleReparD As String
      Dim AutorizsaDDT As String
      Dim DataFatt As Date
      Dim RepartoDDT01 As String
      Dim Autorizza01 As String
      Dim TitleR01 As String
      Dim TitleDDT01 As String
      If RepartoEsiste > 0 Then
         '-------------------------------------SE IL NUMERO DI RECORD E' MAGGIORE DI UNA FATTURA E VISUALIZZATA LA CONDIZIONE DI SOTTO----------------------------------------------------'
         RepartoDDT = TextBox23.Text
         TitleDDT = TextBox25.Text
         TitleReparD = TextBox24.Text
         AutorizsaDDT = TextBox26.Text
         DataFatt = (DateTimePicker1.Value.Date)
         ' The date is written as month/day/year, the order the Access SQL dialect reads inside #
         ' date literals; the 7th of month 3 becomes 3/7/ followed by the year.
         dataCon1 = DataFatt.Month & "/" & DataFatt.Day & "/" & DataFatt.Year
         TitleDDT = TitleDDT.ToString.Replace("'", "''")
         TitleReparD = TitleReparD.ToString.Replace("'", "''")
         RepartoDDT = RepartoDDT.ToString.Replace("'", "''")
         AutorizsaDDT = AutorizsaDDT.ToString.Replace("'", "''")
         '----------------------------------------ESECUZIONE DELLA QUERY------------------------------------------------------------------------------------------------------'
         strfat = "UPDATE Table02 SET CampoA2='" & RepartoDDT & "', CampoA3='" & AutorizsaDDT & "', CampoA4='" & TitleDDT & "', CampoA5='" & TitleReparD & "', Data01=#" & dataCon1 & "# WHERE CampoA1='" & idTesta & "'"
         Dim comfat5 As OleDbCommand
         Dim dataAdapterTableVociFat As OleDbDataAdapter
         comfat5 = New OleDbCommand(strfat, objConnection)
         dataAdapterTableVociFat = comfat5.ExecuteScalar
      Else
         '-------------------------------------------SE IL NUMERO DI FATTURA CORRISPONDE AD UN NUOVO DOCUMENTO VERRA ESEGUITA LA STRINGA DI SOTTO-------------------------------------------'
         RepartoDDT01 = TextBox23.Text
         Autorizza01 = TextBox26.Text
         TitleR01 = TextBox24.Text
         TitleDDT01 = TextBox25.Text
         DataFatt = (DateTimePicker1.Value.Date)
         Dim dataCon01 As Object
         dataCon01 = DataFatt.Month & "/" & DataFatt.Day & "/" & DataFatt.Year
         RepartoDDT01 = RepartoDDT01.ToString.Replace("'", "''")
         TitleR01 = TitleR01.ToString.Replace("'", "''")
         Autorizza01 = Autorizza01.ToString.Replace("'", "''")
         TitleDDT01 = TitleDDT01.ToString.Replace("'", "''")
         'E EFFETTUA L'INSERIMENTO 
         '--------------------------ESECUZIONE DELLA QUERY----------------------------------------------------------------
         strfat = "INSERT INTO Table02 (CampoA1,CampoA2,CampoA3,CampoA4,CampoA5,Data01) VALUES ('" & idTesta & "','" & RepartoDDT01 & "','" & Autorizza01 & "','" & TitleDDT01 & "','" & TitleR01 & "',#" & dataCon01 & "#)"
         Dim comfat6 As OleDbCommand
         Dim readfat6 As OleDbDataReader
         Dim dataAdapterTableVociFat As OleDbDataAdapter
         comfat6 = New OleDbCommand(strfat, objConnection)
         dataAdapterTableVociFat = comfat6.ExecuteScalar()
      End If

      'INFORMAZIONI TABELLA OPERAZIONI
      '-------------------------------VARIABILI TEMPI E INFORMAZIONI-------------------------------
      If objConnection.State = ConnectionState.Closed Then
         objConnection.Open()
      End If
      Dim APICELIB As String
      ' The user name written to the log is the text of TextBox6 on the default Principale form
      ' instance, with apostrophes doubled for the SQL literal.
      APICELIB = My.Forms.Principale.TextBox6.Text
      APICELIB = APICELIB.Replace("'", "''")
      ' Hour and minute are joined without padding, so 9:05 is logged as 9:5. Data receives
      ' Now.Date as text in the current culture format. Testo records the number and year, for
      ' example Modificata la Fattura N°12 del followed by the year.
      strfat = "INSERT INTO Operazioni (Data,Ora,Testo,Utente) VALUES ('" & Now.Date & "','" & Now.Hour & ":" & Now.Minute & "','Modificata la Fattura N°" & ComboBox7.Text & " del " & ComboBox1.Text & "','" & APICELIB & "');"
      Dim com As OleDbCommand
      com = New OleDbCommand(strfat, objConnection)
      dataAdapterOperazioni = com.ExecuteScalar()
      '------------------------------------------------------------------------------------------
      If objConnection.State = ConnectionState.Open Then
         objConnection.Close()
      End If
      readfatt.Close()
      ' Set only after every step has run. Execution then falls through into GestioneErrore, where
      ' Err.Number is 0 and the method exits.
      Salvato = True
GestioneErrore:
      ' A live transaction reaches here only when an error strikes between BeginTransaction and
      ' Commit. Errors before or after it find this variable Nothing, and any statements already
      ' executed stay applied.
      If transazione IsNot Nothing Then transazione.Rollback()
      If objConnection.State = ConnectionState.Open Then
         objConnection.Close()
      End If
      ' Err.Number is converted to Boolean, so any nonzero code counts as an error.
      If Err.Number Then
         MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
         Dim logFile As String = Application.StartupPath & "\Error.log" ' Use Application.StartupPath for the startup directory 
         ' Appends one line per error to Error.log in the startup folder, stamped day/month/year
         ' and hour:minute; File.AppendAllText creates the file if it is missing.
         File.AppendAllText(logFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
      Else
         Exit Sub
      End If
   End Sub
   ''' <summary>
   ''' Only digits, backspace (code 8) and comma (code 44) pass; setting Handled swallows every
   ''' other key, matching the 0,00 format of the placeholder.
   ''' </summary>
   Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox15.KeyPress
      If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
         e.Handled = True          ' Disable key press.
      End If
   End Sub
   ''' <summary>
   ''' A click clears the 0,00 placeholder so a fresh value can be typed; any other text is left
   ''' untouched.
   ''' </summary>
   Private Sub TextBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox15.MouseClick
      If TextBox15.Text = "0,00" Then
         TextBox15.Text = ""
      End If
   End Sub
   ''' <summary>
   ''' Same rule as TextBox15. ST, SIN and SIM are saved the same way, so the three handlers should
   ''' stay in step.
   ''' </summary>
   Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox16.KeyPress
      If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
         e.Handled = True          ' Disable key press.
      End If
   End Sub
   ''' <summary>
   ''' Clears the 0,00 placeholder on click, as for TextBox15.
   ''' </summary>
   Private Sub TextBox16_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox16.MouseClick
      If TextBox16.Text = "0,00" Then
         TextBox16.Text = ""
      End If
   End Sub
   ''' <summary>
   ''' Same digit, comma and backspace filter as the other two amount boxes.
   ''' </summary>
   Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox17.KeyPress
      If Not IsNumeric(e.KeyChar) And Not Asc(e.KeyChar) = 8 And Not Asc(e.KeyChar) = 44 Then
         e.Handled = True          ' Disable key press.
      End If
   End Sub
   ''' <summary>
   ''' Clears the 0,00 placeholder on click, as for the other two amount boxes.
   ''' </summary>
   Private Sub TextBox17_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox17.MouseClick
      If TextBox17.Text = "0,00" Then
         TextBox17.Text = ""
      End If
   End Sub


   ''' <summary>
   ''' Swallowing every key means ComboBox1 can only take values picked from its list, and that
   ''' value is pasted unquoted into the year filters of riempimesi and emettifattura.
   ''' </summary>
   Private Sub ComboBox1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
      e.Handled = True
   End Sub

   ''' <summary>
   ''' Any choice other than the Selezionare prompt refreshes the months for that year and disables
   ''' and empties ComboBox7, so a number must be chosen again for the new year before saving.
   ''' </summary>
   Private Sub ComboBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
      If ComboBox1.Text <> "Selezionare" Then
         ComboBox9.Enabled = True
         Call riempimesi()
         ComboBox7.Enabled = False
         ComboBox7.Text = ""
         Call cancellafattura()
      End If
   End Sub

   ''' <summary>
   ''' Fills ComboBox9 with the distinct Mese values of the DDT rows for the year in ComboBox1. A
   ''' count query runs first and fixes how many rows the second query reads; when the count is 0
   ''' the combo shows Nessun DDT and is disabled.
   ''' </summary>
   Private Sub riempimesi()
      On Error GoTo Gestione_errore
      Dim cmd As New OleDbCommand
      If objConnection.State = ConnectionState.Closed Then
         objConnection.Open()
      End If
      cmd.Connection = objConnection
      Dim sql As String
      ' The year is concatenated unquoted, so a non-numeric ComboBox1 text makes the query fail
      ' and sends control to the handler.
      sql = "SELECT count(*) FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=" & ComboBox1.Text & ")"
      Dim reader As OleDbDataReader
      Dim com As OleDbCommand
      Dim x As Integer
      com = New OleDbCommand(sql, objConnection)
      reader = com.ExecuteReader()
      reader.Read()
      x = reader(0)
      reader.Close()
      ComboBox9.Items.Clear()
      ' Example: DDT rows in months 1, 1 and 4 give x = 2, so two items, 1 and 4, are added.
      If Not x = 0 Then
         Dim combodata As OleDbCommand
         Dim readerdata As OleDbDataReader
         sql = "SELECT Mese FROM (SELECT DISTINCT Mese FROM DDT WHERE Anno=" & ComboBox1.Text & ")"
         combodata = New OleDbCommand(sql, objConnection)
         readerdata = combodata.ExecuteReader()
         Dim B As Integer
         ' Reads exactly x rows, relying on the second query returning as many distinct months as
         ' the count reported.
         For B = 0 To x - 1
            readerdata.Read()
            ComboBox9.Items.Add(readerdata(0))
         Next
         readerdata.Close()
         ' Selezionare is placeholder text shown until a month is picked from the list.
         ComboBox9.Text = "Selezionare"
         ComboBox9.Enabled = True
      Else
         ComboBox9.Text = "Nessun DDT"
         ComboBox9.Enabled = False
      End If

      If objConnection.State = ConnectionState.Open Then
         objConnection.Close()
      End If
      ' Turns the handler off before the normal exit so nothing after it can jump to
      ' Gestione_errore.
      On Error GoTo 0
      Exit Sub
' Shows the message and appends one line to Error.log in the same format as emettifattura. Because
' the items were cleared before the queries, ComboBox9 may be left empty after a failure.
Gestione_errore:
      MsgBox("Unexpected error" & Err.Number.ToString & " in Form " & Me.Name.ToString & vbCrLf & "Contattare il Fornitore del Software per segnalare l'errore.")
      Dim logFile As String = Application.StartupPath & "\Error.log" ' Use Application.StartupPath for the startup directory 
      File.AppendAllText(logFile, DateTime.Now.Day.ToString & "/" & DateTime.Now.Month.ToString & "/" & DateTime.Now.Year.ToString & " Ora:" & DateTime.Now.Hour & ":" & DateTime.Now.Minute & " - Error Number: " & Err.Number & " Line:" & Err.Erl & " in Form " & Me.Name.ToString & " - Descrizione Tecnica: " & Err.Description & vbNewLine)
      Exit Sub
   End Sub
End Class
