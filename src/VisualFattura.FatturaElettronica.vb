' Saves the form's current invoice as a set of electronic-invoice rows in an OleDb database.
' SalvaFtPR first writes a number/year row in DocFtPA and reads back its ID. It then inserts the
' main FattureElettroniche row and reads back that row's ID, which keys every header, body, line
' and payment row written after it. Seller data comes from the Mio* values, buyer data from the
' text boxes, invoice lines from DataGridView1 and the document total from DataGridView3. The
' connection is opened whenever it is found closed and is closed again at the end.
Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both IDs are read back with max(ID) straight after their insert. The rows are linked
    ''' correctly only if no other insert reaches those tables in between. Every statement runs on
    ''' the shared objConnection, one after another, with no transaction, so a failure partway
    ''' leaves the rows already written in place.
    ''' </summary>
    Private Sub SalvaFtPR()

        Dim NFatt As String

        Dim myCmd0, myCmdD1, myCmdD2, myCmdH1, myCmdR1, myCmdC1, myCmdT1, myCmdP1 As OleDb.OleDbCommand

        Dim AR, wRF, EMT, SDA, CC, TI, Pagam, FtID, i As Integer

        Dim myData0, myDataD1, myDataD2, myDataH1, myDataR1, myDataC1, myDataT1, myDataP1 As OleDb.OleDbDataAdapter
        Dim myRecord, myRecord1 As OleDb.OleDbDataReader
        Dim NewAR As Integer


        Dim MdP As String
        Dim FtIDx As Object

        Dim RF0, RF1, RF2, RF3, CP1, CPF, CPP, SN, SNN, SNS, SNP, PLI, CPR As String
        Dim GS0, GS1, GS2, GS3, GS4, GS5, CS1, CS2, CS3, CS4, SD1, SD2, SD3, ArG As String
        Dim myCmdD21 As OleDb.OleDbCommand
        Dim Stringa2 As String

        Dim FKNum, Anno, b, ArtQI As String
        Dim Mese1, Mese, NumFat, NumFT As String

        Dim CodContab, PF, Stringa, PFD As String
        Dim CF0, CF1, CF2, CF3 As String

        ' NFatt is appended to every table name below and is also stored as FormatoTrasmissione,
        ' so changing it moves all inserts to other tables.
        NFatt = "PR12"

        ' NumFT is used twice: as ProgressivoInvio in the transmission header and inside the file
        ' name. For example, MioCF "abc" and NumFT "00001" give "IT_ABC_00001.xml".
        NumFT = CalcolaProgressivo()

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If

        FtID = 0

        ' The invoice's own number/year row is written first, as FatturePR12's SalvaDOC does, so
        ' the highest DocFtPA ID is its own; it is stored as FattID, DOC and each line's IDFatt.
        myCmdD21 = New OleDb.OleDbCommand("INSERT INTO DocFtPA" & NFatt & " (Numero,Anno) VALUES (?,?)", objConnection)
        ' CInt throws on non-numeric combo text. At this point nothing has been written yet.
        myCmdD21.Parameters.AddWithValue("@Numero", CInt(ComboBox7.Text))
        myCmdD21.Parameters.AddWithValue("@Anno", CInt(ComboBox1.Text))
        myData0 = CType(myCmdD21.ExecuteScalar(), OleDb.OleDbDataAdapter)

        MdP = "SELECT max(ID) FROM DocFtPA" & NFatt
        myCmdD21 = New OleDb.OleDbCommand(MdP, objConnection)
        myRecord1 = myCmdD21.ExecuteReader()

        myRecord1.Read()
        ' FtID stays 0 only if max(ID) comes back null. The value is written into the main row as
        ' FattID and as DOC.
        If Not IsDBNull(myRecord1.Item(0)) Then FtID = myRecord1.Item(0)

        myRecord1.Close()

        CP1 = " "
        '--------------------------------------------------------------------------

        NewAR = FtID

        ' CS1 becomes the Numerazione column of the main row.
        CS1 = ""

        Dim Stab1 As String

        Stab1 = ComboBox11.Text


        ' Only trailing spaces are trimmed, so a blank ComboBox11 gives "PA". Any other text is
        ' prefixed with "P", for example "B" gives "PB".
        If Stab1.TrimEnd(" "c) = "" Then
            CS1 = "PA"

        Else
            CS1 = "P" & ComboBox11.Text

        End If


        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & " (FattID,Numero,Anno,Mese,Giorno,Numerazione,Generata,Firmata,Spedita,Archiviata,DOC,ModChiaro,ModXML,NomeFile,FileFirmato) VALUES "
        ' The day comes from column 2 of DataGridView4's current row, so a row must be selected.
        ' Number, year and month are converted with CLng and written unquoted.
        CP1 = CP1 & "(" & NewAR & "," & CLng(ComboBox7.Text) & "," & CLng(ComboBox1.Text) & "," & CLng(ComboBox9.Text) & "," & CLng(DataGridView4.Item(2, DataGridView4.CurrentRow.Index).Value) & ","


        ' The Generata, Firmata, Spedita and Archiviata flags all start as 'NO'. ModXML takes
        ' TextBox172, and the file name upper-cases the tax code but not NumFT.
        CP1 = CP1 & "'" & CS1.Replace("'", "''") & "','NO','NO','NO','NO'," & FtID & ",'','" & TextBox172.Text.Replace("'", "''") & "','IT_" & (MioCF.ToUpper & "_" & NumFT).Replace("'", "''") & ".xml','')"

        myCmd0 = New OleDb.OleDbCommand(CP1, objConnection)
        myData0 = CType(myCmd0.ExecuteScalar(), OleDb.OleDbDataAdapter)


        '--------------------------------------------------------------------------
        CP1 = "SELECT max(ID) FROM FattureElettroniche" & NFatt
        myCmd0 = New OleDb.OleDbCommand(CP1, objConnection)
        myRecord = myCmd0.ExecuteReader()

        myRecord.Read()
        ' FtIDx keeps the database's value as Object. It is concatenated unquoted as IDFattura
        ' into every following insert.
        FtIDx = myRecord.Item(0)

        myRecord.Close()


        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If


        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "IntestazioneSalvaDT (IDFattura,IDPaese,IDCodice,ProgressivoInvio,FormatoTrasmissione,CodiceDestinatario,Telefono,Mail,PEC) VALUES "
        ' IDCodice is the tax code, FormatoTrasmissione is NFatt and CodiceDestinatario is the
        ' fixed text '0000000'. Telephone, mail and PEC are left empty.
        CP1 = CP1 & "(" & FtIDx & ",'IT','" & MioCF.Replace("'", "''") & "','" & NumFT & "','" & NFatt & "','0000000',"
        CP1 = CP1 & "'','','')"
        myCmdD1 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataD1 = CType(myCmdD1.ExecuteScalar(), OleDb.OleDbDataAdapter)

        '--------------------------------------------------------------------------

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If

        ' The seller is stored as a company (PGCP "SI", its Denominazione), as the XML gives it;
        ' the "NO" flags fill the seller record's other yes/no columns.
        RF3 = "SI"
        RF0 = "NO"

        RF1 = "NO"

        RF2 = "NO"


        CF3 = "NO"


        CPR = "NO"


        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If


        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "IntestazioneSalvaCP "

        CP1 = CP1 & "(IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
        CP1 = CP1 & "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
        CP1 = CP1 & "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"

        CP1 = CP1 & "SO, IndirizzoSO, CivicoSO, CAPSO, "
        CP1 = CP1 & "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"

        CP1 = CP1 & "SL,TelCP,FaxCP,MailCP,RifAmCP) VALUES "

        ' IDCodiceCP gets the VAT number and CodiceFiscaleCP the tax code. Name, surname, title
        ' and EORI stay empty because the seller is written as a denomination.
        CP1 = CP1 & "(" & FtIDx & ",'IT','" & MioPiva.Replace("'", "''") & "','" & MioCF.Replace("'", "''") & "','" & RF3 & "','" & MioDenominazione.Replace("'", "''") & "','','','','',"
        CP1 = CP1 & "'','','','','RF18 Altro',"
        CP1 = CP1 & "'" & MioVia.Replace("'", "''") & "','" & MioNciv.Replace("'", "''") & "','" & MioCAP.Replace("'", "''") & "','" & MioComune.Replace("'", "''") & "','" & MioProvincia.Replace("'", "''") & "','IT',"
        ' RF0 fills the SO column, and the registered-office address columns after it are empty.
        CP1 = CP1 & "'" & RF0 & "','','','',"

        CP1 = CP1 & "'','','" & RF1 & "','','','" & RF2 & "','" & CF3 & "','" & CPR & "','','',"

        CP1 = CP1 & "'LS','','','','')"
        myCmdH1 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataH1 = CType(myCmdH1.ExecuteScalar(), OleDb.OleDbDataAdapter)

        '--------------------------------------------------------------------------

        If objConnection.State = ConnectionState.Closed Then

            objConnection.Open()

        End If

        SD1 = "NO"
        SD3 = "NO"

        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "IntestazioneSalvaRF (IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"

        CP1 = CP1 & ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF) VALUES "

        ' Both the RF flag and PGRF are "NO" and every identity field is empty, so this row
        ' records no fiscal representative.
        CP1 = CP1 & "(" & FtIDx & ",'" & SD3 & "','','','','" & SD1 & "',"

        CP1 = CP1 & "'','','',"

        CP1 = CP1 & "'','')"

        myCmdR1 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataR1 = CType(myCmdR1.ExecuteScalar(), OleDb.OleDbDataAdapter)

        '--------------------------------------------------------------------------

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If

        CF1 = "NO"

        ' CF3 was "NO" when the seller row was written. It is reused here as 0 only after that
        ' insert has run. CF2, CF0 and CF3 are written unquoted into StabOrg, RaprFisc and
        ' FRAnagrafica.
        CF2 = 0
        CF0 = 0
        CF3 = 0

        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "IntestazioneSalvaCC (IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"

        CP1 = CP1 & ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
        CP1 = CP1 & "StabOrg,SOindirizzo,SOnumciv,SOCAP,SOComune,SOProvincia,RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,"
        CP1 = CP1 & "RFNome,RFCognime) VALUES "

        ' IDCodiceCC comes from TextBox8 and CodiceFiscaleCC from TextBox9. PGCC is "NO", so the
        ' buyer is described by name and surname.
        CP1 = CP1 & "(" & FtIDx & ",'IT','" & TextBox8.Text.Replace("'", "''") & "','" & TextBox9.Text.Replace("'", "''") & "','" & CF1 & "',"

        ' The denomination is the surname (TextBox19) and the name (TextBox21) joined by a space.
        ' Each part is also stored on its own, the name as NomeCC and the surname as CognomeCC.
        CP1 = CP1 & "'" & TextBox19.Text.Replace("'", "''") & " " & TextBox21.Text.Replace("'", "''") & "','" & TextBox21.Text.Replace("'", "''") & "','" & TextBox19.Text.Replace("'", "''") & "',"

        CP1 = CP1 & "'','',"

        ' Columns map in order: TextBox4 is the street and TextBox5 the civic number, then
        ' TextBox7 is the CAP and TextBox3 the municipality. TextBox22 is the province, and the
        ' nation is fixed to 'IT'.
        CP1 = CP1 & "'" & TextBox4.Text.Replace("'", "''") & "','" & TextBox5.Text.Replace("'", "''") & "',"
        CP1 = CP1 & "'" & TextBox7.Text.Replace("'", "''") & "','" & TextBox3.Text.Replace("'", "''") & "',"

        CP1 = CP1 & "'" & TextBox22.Text.Replace("'", "''") & "','IT',"

        CP1 = CP1 & "" & CF2 & ",'','',"

        CP1 = CP1 & "'','','',"

        CP1 = CP1 & "" & CF0 & ",'','',"

        CP1 = CP1 & "" & CF3 & ",'','','')"

        myCmdC1 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataC1 = CType(myCmdC1.ExecuteScalar(), OleDb.OleDbDataAdapter)

        '--------------------------------------------------------------------------

        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()

        End If
        PLI = "NO"
        SD2 = "NO"
        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "IntestazioneSalvaTI (IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
        CP1 = CP1 & ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente) VALUES "

        ' TI and PGTI are both "NO" and the rest is empty, so no third-party issuer is recorded.
        CP1 = CP1 & "(" & FtIDx & ",'" & SD2 & "','','','','" & PLI & "',"

        CP1 = CP1 & "'','','',"

        CP1 = CP1 & "'','','')"

        myCmdT1 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataT1 = CType(myCmdT1.ExecuteScalar(), OleDb.OleDbDataAdapter)

        '-------------------------------------------------------------------------------
        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "CorpoSalvaDatiGeneraliDG (IDFattura,IDFatt,"
        CP1 = CP1 & "TipoDocumento,Divisa,Data,Numero,"
        CP1 = CP1 & "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
        CP1 = CP1 & "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
        CP1 = CP1 & " Causale,Art73) VALUES "

        ' IDFatt is the constant 1, which matches the value given to each line and the payment
        ' row.
        CP1 = CP1 & "(" & FtIDx & ",1,"
        ' Numero is the same ComboBox7 text used as a number above, here quoted as text. The date
        ' comes from DataFtPr.
        CP1 = CP1 & "'TD02','EUR','" & DataFtPr() & "','" & ComboBox7.Text.Replace("'", "''") & "',"
        CP1 = CP1 & "'" & ComboBox11.Text.Replace("'", "''") & "','NO','','',"
        ' The document total is read from row 0, column 1 of DataGridView3, so that grid needs at
        ' least one row.
        CP1 = CP1 & "'','','" & DataGridView3.Item(1, 0).Value.ToString.Replace("'", "''") & "','',"
        CP1 = CP1 & "'','')"
        myCmdD2 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataD2 = CType(myCmdD2.ExecuteScalar(), OleDb.OleDbDataAdapter)

        '-------------------------------------------------------------------------------
        For i = 0 To DataGridView1.RowCount - 1

            CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "CorpoSalvaDatiBeniServiziDL (IDFattura, IDFatt, LineaID,"
            CP1 = CP1 & "NumLinea, Tipo, Descrizione,"
            CP1 = CP1 & "Qta, UnMisura, DataInizioPeriodo,"
            CP1 = CP1 & "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
            CP1 = CP1 & "AliqIva, Ritenuta, Natura,"
            CP1 = CP1 & "RifAmministrazione, AliquotaIVA, Natura2,"
            CP1 = CP1 & "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
            CP1 = CP1 & "Imposta, EsigibilitaIVA, RifNormativo)"
            CP1 = CP1 & " VALUES "

            ' LineaID is zero-based and NumLinea one-based. For example, the third row (i = 2)
            ' gives LineaID '2' and NumLinea '3'.
            CP1 = CP1 & "(" & FtIDx & ",1,'" & i.ToString & "',"
            CP1 = CP1 & "'" & Int(i + 1).ToString & "','','" & DataGridView1.Item(3, i).Value.ToString.Replace("'", "''") & "',"
            ' Quantity comes from column 1. Unit and period dates are the fixed texts 'n' and
            ' 'AAAA-MM-GG'.
            CP1 = CP1 & "'" & DataGridView1.Item(1, i).Value.ToString.Replace("'", "''") & "','n','AAAA-MM-GG',"
            ' The unit price is column 4 and the line total column 8.
            CP1 = CP1 & "'AAAA-MM-GG','" & DataGridView1.Item(4, i).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(8, i).Value.ToString.Replace("'", "''") & "',"
            ' Column 6 is written twice, as AliqIva here and again as AliquotaIVA below.
            CP1 = CP1 & "'" & DataGridView1.Item(6, i).Value.ToString.Replace("'", "''") & "','','',"

            CP1 = CP1 & "'','" & DataGridView1.Item(6, i).Value.ToString.Replace("'", "''") & "','',"

            ' Taxable amount and tax are stored with a dot, as Fatture Elettroniche PR puts them
            ' unquoted into its summary rows.
            CP1 = CP1 & "'0','0','" & DataGridView1.Item(5, i).Value.ToString.Replace("'", "''").Replace(",", ".") & "',"
            ' Imposta is column 8 minus column 5, computed on the cells' Object values through
            ' late binding. For example, 122 minus 100 gives 22, and under a comma-decimal culture
            ' 22,5 becomes "22.5". EsigibilitaIVA is fixed to 'I'.
            CP1 = CP1 & "'" & (DataGridView1.Item(8, i).Value - DataGridView1.Item(5, i).Value).ToString.Replace("'", "''").Replace(",", ".") & "','I','')"

            ' Each line gets its own command, so a failing row stops the loop after the earlier
            ' lines are already stored.
            myCmdD1 = New OleDb.OleDbCommand(CP1, objConnection)
            myDataD1 = CType(myCmdD1.ExecuteScalar(), OleDb.OleDbDataAdapter)
        Next

        CP1 = "INSERT INTO " & "FattureElettroniche" & NFatt & "CorpoSalvaDatiPagamento (IDFattura, IDFatt, CondizioniPagamento,"
        CP1 = CP1 & "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
        CP1 = CP1 & "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
        CP1 = CP1 & "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
        CP1 = CP1 & "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
        CP1 = CP1 & "IBAN, ABI, CAB,"
        CP1 = CP1 & "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
        CP1 = CP1 & "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento)"

        CP1 = CP1 & " VALUES "

        ' The payment row carries only the keys and leaves every payment field empty. It is still
        ' needed so that the invoice has a payment record linked by IDFattura.
        CP1 = CP1 & "(" & FtIDx & ",1,'',"
        CP1 = CP1 & "'','','',"
        CP1 = CP1 & "'','','',"
        CP1 = CP1 & "'','','',"
        CP1 = CP1 & "'','','',"
        CP1 = CP1 & "'','','',"
        CP1 = CP1 & "'','','',"
        CP1 = CP1 & "'','','')"

        myCmdD2 = New OleDb.OleDbCommand(CP1, objConnection)
        myDataD2 = CType(myCmdD2.ExecuteScalar(), OleDb.OleDbDataAdapter)

        ' The connection is closed only when this point is reached.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

End Class
