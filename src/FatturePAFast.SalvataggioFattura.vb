' Saves the invoice shown on the form into a set of tables whose names all carry the
' TipoTrasmissione suffix, inside one OleDb transaction on the shared objConnection. SalvaFtPR
' first reads the highest DocFtPA ID and inserts the document row with it. It then reads the new
' document's ID back as NumDT. NumDT becomes IDFattura in the header rows (DT, CP, RF, CC, TI) and
' in the body rows (DG, an optional CP, one DL row plus one text row per grid line, and payment).
' Each max(ID) read must follow the insert it refers to, since the value it returns keys the rows
' written after it. The class members TipoTrasmissione, CodTipoDocumento, CodCondizioniPagamento
' and CodPagamento must be set before the call, as must the form controls.
Imports System.Data.OleDb

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    '=============================================
    '    SALVA IN DATABASE LE INFO FATTURA PA
    '=============================================


    Private Sub SalvaFtPR()

        ' Writes one invoice as a document row and then one row in each header and body table, all
        ' keyed by the new document ID. All inserts run in one transaction; an exception partway
        ' leaves it uncommitted, and closing the connection rolls it back.
        If objConnection.State = ConnectionState.Closed Then
            ' The connection is opened here only when it is closed. The Finally block closes it in
            ' every case, so it is always closed when the method returns.
            objConnection.Open()
        End If
        ' Every command below is given this transaction. OleDb refuses to run a command on a
        ' connection with a pending transaction unless the command is enlisted in it.
        Dim Transazione As OleDbTransaction = objConnection.BeginTransaction()
        ' There is no Catch, so any exception reaches the caller after Finally has closed the
        ' connection.
        Try

        Dim cmdFatturaDocumento As OleDb.OleDbCommand
        Dim cmdFatturaIntestazioneDatiTrasmissione As OleDb.OleDbCommand
        Dim cmdFatturaIntestazioneCedentePrestatore As OleDb.OleDbCommand
        Dim cmdFatturaIntestazioneRappresentanteFiscale As OleDb.OleDbCommand
        Dim cmdFatturaIntestazioneCessionarioCommittente As OleDb.OleDbCommand
        Dim cmdFatturaIntestazioneTerzoIntermediario As OleDb.OleDbCommand
        Dim cmdFatturaCorpoDatiGenerali As OleDb.OleDbCommand
        Dim cmdFatturaCorpoDatiPagamento As OleDb.OleDbCommand

        Dim IDFatt As Integer = 0

        Dim daFatturaDocumento As OleDb.OleDbDataAdapter
        Dim daFatturaIntestazioneDatiTrasmissione As OleDb.OleDbDataAdapter
        Dim daFatturaIntestazioneCedentePrestatore As OleDb.OleDbDataAdapter
        Dim daFatturaIntestazioneRappresentanteFiscale As OleDb.OleDbDataAdapter
        Dim daFatturaIntestazioneCessionarioCommittente As OleDb.OleDbDataAdapter
        Dim daFatturaIntestazioneTerzoIntermediario As OleDb.OleDbDataAdapter
        Dim daFatturaCorpoDatiGenerali As OleDb.OleDbDataAdapter
        Dim daFatturaCorpoDatiPagamento As OleDb.OleDbDataAdapter

        Dim rdNumDT As OleDb.OleDbDataReader
        Dim FatturaID As Integer
        Dim Coll As Integer
        Dim rdIDFatt As OleDb.OleDbDataReader
        Dim NumDT As Object

        Dim PGCC As String
        Dim Estero As String
        Dim PGRapp As String
        Dim PGTerzo As String
        Dim SiREA As String
        Dim RappresentanteFiscale As Integer
        Dim AnagraficaRF As Integer
        Dim SiRapp As String

        Dim cmdIDFatt As OleDb.OleDbCommand
        Dim cmdNumDT As OleDb.OleDbCommand

        Dim SApA As String
        Dim SiStabile As String
        Dim SpA As String

        ' The highest ID in DocFtPA plus TipoTrasmissione, the row SalvaDOC has just written, is
        ' stored in the DOC column of the new document.
        Dim StrSQL As Object = "SELECT max(ID) FROM DocFtPA" + TipoTrasmissione
        cmdIDFatt = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        rdIDFatt = cmdIDFatt.ExecuteReader
        rdIDFatt.Read()
        ' If DocFtPA is empty, max(ID) is DBNull and assigning it to an Integer throws, so the
        ' save stops before any insert.
        IDFatt = rdIDFatt(0)
        rdIDFatt.Close()

        ' FatturaID is fixed at 1. It is written as FattID here and as IDFatt in the pension fund
        ' and payment rows, while the DG and DL rows write a literal 1 into IDFatt.
        FatturaID = 1

        ' FT Documento
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + " (FattID,Numero,Anno,Mese,Giorno,Numerazione,Generata,Firmata,Spedita,Archiviata,DOC,ModChiaro,ModXML,NomeFile,FileFirmato) VALUES "
        StrSQL &= "(" & FatturaID & ",?,?,?,?,"
        ' Only FattID and DOC are concatenated into the text. The seven ? markers are bound by
        ' position, not by their @ names, so the AddWithValue calls must stay in VALUES order:
        ' Numero, Anno, Mese, Giorno, Numerazione, ModXML, NomeFile.
        StrSQL &= "?,'NO','NO','NO','NO'," & IDFatt & ",'',?,?,'')"
        cmdFatturaDocumento = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        cmdFatturaDocumento.Parameters.AddWithValue("@Numero", TextBox75.Text)
        ' TextBox74 must hold year, month and day at characters 0-3, 5-6 and 8-9, with separators
        ' at 4 and 7. Text shorter than ten characters makes Substring throw.
        cmdFatturaDocumento.Parameters.AddWithValue("@Anno", TextBox74.Text.Substring(0, 4))
        cmdFatturaDocumento.Parameters.AddWithValue("@Mese", TextBox74.Text.Substring(5, 2))
        cmdFatturaDocumento.Parameters.AddWithValue("@Giorno", TextBox74.Text.Substring(8, 2))
        cmdFatturaDocumento.Parameters.AddWithValue("@Numerazione", TextBox1.Text)
        cmdFatturaDocumento.Parameters.AddWithValue("@ModXML", TextBox172.Text)
        ' For example, "it" + "123" + "_" + "0001" gives "IT123_0001.xml". TextBox4 is also stored
        ' as ProgressivoInvio in the DT row.
        cmdFatturaDocumento.Parameters.AddWithValue("@NomeFile", ComboBox1.Text.ToUpper + TextBox3.Text + "_" + TextBox4.Text + ".xml")
        ' An INSERT returns no result set, so ExecuteScalar yields Nothing and the adapter
        ' variable stays Nothing. Only the side effect of the insert matters, and the same holds
        ' for every later insert.
        daFatturaDocumento = CType(cmdFatturaDocumento.ExecuteScalar, OleDbDataAdapter)

        ' This reads the highest document ID inside the same transaction and takes it as the new
        ' document's ID. Each later row carries it as IDFattura.
        StrSQL = "SELECT max(ID) FROM FattureElettroniche" + TipoTrasmissione
        cmdNumDT = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        rdNumDT = cmdNumDT.ExecuteReader
        rdNumDT.Read()
        ' NumDT stays an Object and is joined into every later statement by its string form, with
        ' no quotes.
        NumDT = rdNumDT(0)
        rdNumDT.Close()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' FT Intestazione DT
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaDT (IDFattura,IDPaese,IDCodice,ProgressivoInvio,FormatoTrasmissione,CodiceDestinatario,Telefono,Mail,PEC) VALUES "
        ' Text values have each single quote doubled, so O'Neil is written as 'O''Neil'.
        ' TipoTrasmissione is joined unescaped into FormatoTrasmissione as well as into every
        ' table name. Telefono and Mail are left empty.
        StrSQL &= "(" & NumDT & ",'" & ComboBox1.Text.Replace("'", "''") & "','" & TextBox14.Text.Replace("'", "''") & "','" & TextBox4.Text.Replace("'", "''") & "','" & TipoTrasmissione & "','" & TextBox6.Text.Replace("'", "''") & "',"
        StrSQL &= "'','','" + TextBox209.Text.Replace("'", "''") + "')"
        cmdFatturaIntestazioneDatiTrasmissione = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaIntestazioneDatiTrasmissione = CType(cmdFatturaIntestazioneDatiTrasmissione.ExecuteScalar, OleDbDataAdapter)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        ' FT Intestazione CP
        ' Estero is written into PGCP: the seller is stored as a company ("SI", its Denominazione),
        ' as the XML gives it. Of the other flags only SiREA comes from the form; the rest are "NO".
        Estero = "SI"
        ' SO is written as "NO", and the permanent establishment address columns that follow are
        ' left empty.
        SiStabile = "NO"
        SiREA = "NO"
        ' Only the REA flag depends on CheckBox3. UfficioREA and NumREA are taken from TextBox11
        ' and TextBox12 whether or not it is checked.
        If CheckBox3.Checked Then
            SiREA = "SI"
        End If
        SpA = "NO"
        SApA = "NO"
        Dim Ssrl As String = "NO"
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaCP "
        StrSQL &= "(IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
        StrSQL &= "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
        StrSQL &= "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"
        StrSQL &= "SO, IndirizzoSO, CivicoSO, CAPSO, "
        StrSQL &= "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"
        StrSQL &= "SL,TelCP,FaxCP,MailCP,RifAmCP) VALUES "
        ' IDPaeseCP reuses ComboBox1, the country also written as IDPaese in the DT row. The
        ' fiscal code, name, surname, title and EORI columns are left empty.
        StrSQL &= "(" & NumDT & ",'" & ComboBox1.Text.Replace("'", "''") & "','" & TextBox3.Text.Replace("'", "''") & "','','" & Estero & "','" & TextBox13.Text.Replace("'", "''") & "','','','','',"
        ' The four Albo columns are empty and RegFisc comes from ComboBox61. The address follows:
        ' TextBox23 to TextBox27, then TextBox7 as NazioneCP.
        StrSQL &= "'','','','','" + ComboBox61.Text.Replace("'", "''") + "',"
        StrSQL &= "'" + TextBox23.Text.Replace("'", "''") + "','" + TextBox24.Text.Replace("'", "''") + "','" + TextBox25.Text.Replace("'", "''") + "','" + TextBox26.Text.Replace("'", "''") + "','" + TextBox27.Text.Replace("'", "''") + "','" + TextBox7.Text.Replace("'", "''") + "',"
        StrSQL &= "'" + SiStabile + "','','','',"
        StrSQL &= "'','','" + SiREA + "','" + TextBox11.Text.Replace("'", "''") + "','" + TextBox12.Text.Replace("'", "''") + "','" + SpA + "','" + SApA + "','" + Ssrl + "','','',"
        ' ComboBox8 fills SL. TelCP, FaxCP, MailCP and RifAmCP are left empty.
        StrSQL &= "'" + ComboBox8.Text.Replace("'", "''") + "','','','','')"
        cmdFatturaIntestazioneCedentePrestatore = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaIntestazioneCedentePrestatore = CType(cmdFatturaIntestazioneCedentePrestatore.ExecuteScalar, OleDbDataAdapter)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' FT Intestazione RF
        PGRapp = "NO"
        ' No fiscal representative is taken from the form. RF is "NO" and the identifying columns
        ' are empty, but the row is still inserted under NumDT.
        SiRapp = "NO"
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaRF (IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"
        StrSQL &= ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF) VALUES "
        StrSQL &= "(" & NumDT & ",'" & SiRapp & "','','','','" & PGRapp & "',"
        StrSQL &= "'','','',"
        StrSQL &= "'','')"
        cmdFatturaIntestazioneRappresentanteFiscale = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaIntestazioneRappresentanteFiscale = CType(cmdFatturaIntestazioneRappresentanteFiscale.ExecuteScalar, OleDbDataAdapter)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' FT Intestazione CC
        ' The customer is stored as a company (PGCC "SI", its DenominazioneCC), as the XML gives it.
        PGCC = "SI"
        ' StabOrg, RaprFisc and FRAnagrafica are written unquoted as 0, unlike the "SI"/"NO" text
        ' flags of the other sections.
        Dim StabileOrganizzazione As Integer = 0
        RappresentanteFiscale = 0
        AnagraficaRF = 0
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaCC (IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"
        StrSQL &= ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
        StrSQL &= "StabOrg,SOindirizzo,SOnumciv,SOCAP,SOComune,SOProvincia,RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,"
        StrSQL &= "RFNome,RFCognime) VALUES "
        ' IDPaeseCC comes from ComboBox7 and IDCodiceCC from TextBox56. CodiceFiscaleCC is empty
        ' and DenominazioneCC comes from TextBox54.
        StrSQL &= "(" & NumDT & ",'" & ComboBox7.Text.Replace("'", "''") & "','" & TextBox56.Text.Replace("'", "''") & "','','" & PGCC & "',"
        StrSQL &= "'" + TextBox54.Text.Replace("'", "''") + "','','',"
        StrSQL &= "'','',"
        ' Address order: TextBox63 street, TextBox62 civic number, TextBox61 CAP, TextBox60
        ' comune, TextBox59 province, then TextBox8 as NazioneCC.
        StrSQL &= "'" + TextBox63.Text.Replace("'", "''") + "','" + TextBox62.Text.Replace("'", "''") + "',"
        StrSQL &= "'" + TextBox61.Text.Replace("'", "''") + "','" + TextBox60.Text.Replace("'", "''") + "',"
        StrSQL &= "'" + TextBox59.Text.Replace("'", "''") + "','" + TextBox8.Text.Replace("'", "''") + "',"
        StrSQL &= "" & StabileOrganizzazione & ",'','',"
        StrSQL &= "'','','',"
        StrSQL &= "" & RappresentanteFiscale & ",'','',"
        StrSQL &= "" & AnagraficaRF & ",'','','')"
        cmdFatturaIntestazioneCessionarioCommittente = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaIntestazioneCessionarioCommittente = CType(cmdFatturaIntestazioneCessionarioCommittente.ExecuteScalar, OleDbDataAdapter)

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' FT Intestazione TI
        PGTerzo = "NO"
        ' This follows the RF pattern: TI is "NO", and the identifying fields and
        ' SoggettoEmittente are empty.
        Dim SiTerzoIntermediario As String = "NO"
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "IntestazioneSalvaTI (IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
        StrSQL &= ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente) VALUES "
        StrSQL &= "(" & NumDT & ",'" & SiTerzoIntermediario & "','','','','" & PGTerzo & "',"
        StrSQL &= "'','','',"
        StrSQL &= "'','','')"
        cmdFatturaIntestazioneTerzoIntermediario = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaIntestazioneTerzoIntermediario = CType(cmdFatturaIntestazioneTerzoIntermediario.ExecuteScalar, OleDbDataAdapter)


        ' =====================
        '    CORPO
        ' =====================

        '  FT Corpo DG
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiGeneraliDG (IDFattura,IDFatt,"
        StrSQL &= "TipoDocumento,Divisa,Data,Numero,"
        StrSQL &= "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
        StrSQL &= "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
        StrSQL &= " Causale,Art73) VALUES "
        ' CheckBox2 controls withholding. When checked, Ritenuta, ImportoRitenuta,
        ' AliquotaRitenuta and CausaleRitenuta come from ComboBox13, TextBox76, TextBox77 and
        ' ComboBox14. When unchecked they are "NO" and empty.
        If CheckBox2.Checked Then
            StrSQL &= "(" & NumDT & ",1,"
            ' Data holds the whole TextBox74 text, not split. Divisa is fixed to EUR.
            ' CodTipoDocumento is joined without quote doubling.
            StrSQL &= "'" + CodTipoDocumento + "','EUR','" + TextBox74.Text.Replace("'", "''") + "','" + TextBox75.Text.Replace("'", "''") + "',"
            StrSQL &= "'" + TextBox1.Text.Replace("'", "''") + "','" + ComboBox13.Text.Replace("'", "''") + "','" + TextBox76.Text.Replace("'", "''") + "','" + TextBox77.Text.Replace("'", "''") + "',"
            ' ImportoTotDocumento is read from DataGridView3 column 1, row 0, in both branches.
            ' That cell must exist and hold a value, or ToString throws.
            StrSQL &= "'" + ComboBox14.Text.Replace("'", "''") + "','','" + DataGridView3.Item(1, 0).Value.ToString.Replace("'", "''") + "','',"
            StrSQL &= "'','')"
        Else
            StrSQL &= "(" & NumDT & ",1,"
            StrSQL &= "'" + CodTipoDocumento + "','EUR','" + TextBox74.Text.Replace("'", "''") + "','" + TextBox75.Text.Replace("'", "''") + "',"
            StrSQL &= "'" + TextBox1.Text.Replace("'", "''") + "','NO','','',"
            StrSQL &= "'','','" + DataGridView3.Item(1, 0).Value.ToString.Replace("'", "''") + "','',"
            StrSQL &= "'','')"
        End If
        cmdFatturaCorpoDatiGenerali = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaCorpoDatiGenerali = CType(cmdFatturaCorpoDatiGenerali.ExecuteScalar, OleDbDataAdapter)


        ' FT Corpo CP
        If CheckBox10.Checked Then
            ' The pension fund row goes, like every other section, to the family that
            ' TipoTrasmissione picks, where the load and the delete look for it.
            StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiGeneraliCP (IDFattura,IDFatt,Tipo,Importo,"
            StrSQL &= "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione)"
            StrSQL &= " VALUES "
            ' Column mapping: Tipo from ComboBox16, Importo from TextBox83, Aliquota from
            ' TextBox82, Imponibile from TextBox81, AliquotaIVA from TextBox84, Ritenuta from
            ' ComboBox15, Natura from TextBox85 and RifAmministrazione from TextBox86.
            StrSQL &= "(" & NumDT & "," & FatturaID & ",'" & ComboBox16.Text.Replace("'", "''") & "','" & TextBox83.Text.Replace("'", "''") & "',"
            StrSQL &= "'" + TextBox82.Text.Replace("'", "''") + "','" + TextBox81.Text.Replace("'", "''") + "','" + TextBox84.Text.Replace("'", "''") + "',"
            StrSQL &= "'" + ComboBox15.Text.Replace("'", "''") + "','" + TextBox85.Text.Replace("'", "''") + "','" + TextBox86.Text.Replace("'", "''") + "')"
            Dim cmdFatturaCorpoCassa As OleDb.OleDbCommand = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
            Dim daFatturaCorpoCassa As OleDb.OleDbDataAdapter = CType(cmdFatturaCorpoCassa.ExecuteScalar, OleDbDataAdapter)
        End If

        Coll = 0
        Dim r As Integer = 0

        ' Since r is 0, the loop writes a DL row and a text row for each grid row in order. An
        ' empty grid writes neither.
        For i As Integer = r To DataGridView1.RowCount - 1
            Dim cmdFatturaCorpoDettaglioLinee, cmdRigaTesto As OleDb.OleDbCommand
            Dim daFatturaCorpoDettaglioLinee, daRigaTesto As OleDb.OleDbDataAdapter
            Dim rdIDLinea As OleDb.OleDbDataReader
            Dim cmdIDLinea As OleDb.OleDbCommand

            ' campo DESC
            Dim Descrizione As String = DataGridView1.Item(3, i).Value.ToString.Replace("'", "''")
            ' For example, a 260-character escaped text keeps its first 250 characters plus "...",
            ' giving 253 characters.
            If Descrizione.Length > 250 Then
                Dim Tronca As String = Descrizione.Substring(0, 250)
                ' An odd run of quotes at the cut means the last quote is half of a doubled pair.
                ' Dropping it keeps the literal well formed: a cut ending in "x'" is shortened to
                ' 249 characters.
                If (Tronca.Length - Tronca.TrimEnd("'"c).Length) Mod 2 = 1 Then Tronca = Tronca.Substring(0, 249)
                Descrizione = Tronca + "..."
            End If

            ' FT Corpo Linee
            StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiBeniServiziDL (IDFattura, IDFatt, LineaID,"
            StrSQL &= "NumLinea, Tipo, Descrizione,"
            StrSQL &= "Qta, UnMisura, DataInizioPeriodo,"
            StrSQL &= "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
            StrSQL &= "AliqIva, Ritenuta, Natura,"
            StrSQL &= "RifAmministrazione, AliquotaIVA, Natura2,"
            StrSQL &= "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
            StrSQL &= "Imposta, EsigibilitaIVA, RifNormativo)"
            StrSQL &= " VALUES "
            ' LineaID is the zero-based grid index and NumLinea is one-based, so row 0 gives '0'
            ' and '1'. Every value is written as quoted text.
            StrSQL &= "(" & NumDT & ",1,'" & i.ToString & "',"
            StrSQL &= "'" + Int(i + 1).ToString + "','','" + Descrizione + "',"
            ' Grid columns: 1 Qta, 0 UnMisura, 4 PrezzoUnitario, 8 PrezzoTotale, 6 AliqIva, 10
            ' Natura. Columns 6 and 10 are written again as AliquotaIVA and Natura2. Both period
            ' dates get the literal 'AAAA-MM-GG'.
            StrSQL &= "'" + DataGridView1.Item(1, i).Value.ToString.Replace("'", "''") + "','" + DataGridView1.Item(0, i).Value.ToString.Replace("'", "''") + "','AAAA-MM-GG',"
            StrSQL &= "'AAAA-MM-GG','" + DataGridView1.Item(4, i).Value.ToString.Replace("'", "''") + "','" + DataGridView1.Item(8, i).Value.ToString.Replace("'", "''") + "',"
            StrSQL &= "'" + DataGridView1.Item(6, i).Value.ToString.Replace("'", "''") + "','','" + DataGridView1.Item(10, i).Value.ToString.Replace("'", "''") + "',"
            StrSQL &= "'','" + DataGridView1.Item(6, i).Value.ToString.Replace("'", "''") + "','" + DataGridView1.Item(10, i).Value.ToString.Replace("'", "''") + "',"
            ' SpeseAccessorie and Arrotondamento are '0'. ImponibileImporto comes from column 5
            ' with a comma turned into a dot, so "100,50" is stored as "100.50".
            StrSQL &= "'0','0','" + DataGridView1.Item(5, i).Value.ToString.Replace("'", "''").Replace(",", ".") + "',"
            ' Imposta is column 8 minus column 5, e.g. 122 - 100 = 22. Both are stored with a dot,
            ' as Fatture Elettroniche PA/PR put them unquoted into their summary rows.
            StrSQL &= "'" + (DataGridView1.Item(8, i).Value - DataGridView1.Item(5, i).Value).ToString.Replace("'", "''").Replace(",", ".") + "','I','')"
            cmdFatturaCorpoDettaglioLinee = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
            daFatturaCorpoDettaglioLinee = CType(cmdFatturaCorpoDettaglioLinee.ExecuteScalar, OleDbDataAdapter)


            ' ID corpo linea
            Coll = 0
            ' Read straight after the line insert, max(ID) is taken as that line's ID. It becomes
            ' IDRiga, linking the text row to its DL row.
            StrSQL = "SELECT max(ID) FROM FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiBeniServiziDL"
            cmdIDLinea = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
            rdIDLinea = cmdIDLinea.ExecuteReader
            rdIDLinea.Read()
            Coll = rdIDLinea(0)
            rdIDLinea.Close()

            ' This row stores the full column 3 text, not the truncated Descrizione. A description
            ' longer than 250 characters is kept whole only here.
            StrSQL = "INSERT INTO RigheFt" + TipoTrasmissione + "1000 (IDFatt,IDRiga, Testo) VALUES (" & NumDT & "," & Coll & ",'" & DataGridView1.Item(3, i).Value.ToString.Replace("'", "''") & "')"
            cmdRigaTesto = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
            daRigaTesto = CType(cmdRigaTesto.ExecuteScalar, OleDbDataAdapter)

        Next

        ' Pagamento
        StrSQL = "INSERT INTO FattureElettroniche" + TipoTrasmissione + "CorpoSalvaDatiPagamento (IDFattura, IDFatt, CondizioniPagamento,"
        StrSQL &= "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
        StrSQL &= "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
        StrSQL &= "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
        StrSQL &= "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
        StrSQL &= "IBAN, ABI, CAB,"
        StrSQL &= "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
        StrSQL &= "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento)"
        StrSQL &= " VALUES "
        ' CodCondizioniPagamento and CodPagamento fill CondizioniPagamento and ModalitaPagamento,
        ' joined without quote doubling. TextBox196 fills IBAN, and the other columns are empty.
        StrSQL &= "(" & NumDT & "," & FatturaID & ",'" & CodCondizioniPagamento & "',"
        StrSQL &= "'','" + CodPagamento + "','',"
        StrSQL &= "'','','',"
        StrSQL &= "'','','',"
        StrSQL &= "'','','',"
        StrSQL &= "'" + TextBox196.Text.Replace("'", "''") + "','','',"
        StrSQL &= "'','','',"
        StrSQL &= "'','','')"
        cmdFatturaCorpoDatiPagamento = New OleDb.OleDbCommand(StrSQL, objConnection, Transazione)
        daFatturaCorpoDatiPagamento = CType(cmdFatturaCorpoDatiPagamento.ExecuteScalar, OleDbDataAdapter)
        ' The commit is reached only when every insert above has succeeded. It is the last
        ' statement in Try, so closing the connection afterwards keeps the saved rows.
        Transazione.Commit()

        Finally
        ' The connection is closed even when it was already open before this method ran. Closing
        ' it before the commit rolls back the transaction and releases any open reader.
        If objConnection.State = ConnectionState.Open Then objConnection.Close()
        End Try

    End Sub


End Class
