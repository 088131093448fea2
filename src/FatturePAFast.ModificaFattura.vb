' Saves the invoice currently on the form as a new set of electronic-invoice rows, linked to an
' existing document found by its year and number. ModificaFtPR opens the shared connection if
' needed and starts one transaction. It finds the DocFtPA row, inserts a header row, and reads
' back the header's new ID. That ID becomes IDFattura in every section row that follows:
' transmission, seller, representative, customer, issuer, general data, an optional pension fund
' row, one line row plus a full-text row per grid row, and payment. Every table name ends with or
' embeds TipoTrasmissione, so that string picks the table family for the whole save. Nothing is
' committed until the payment row is in.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class FatturePAFast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads its inputs straight from form controls. TextBox147 and TextBox57 must name an existing
    ''' document, TextBox74 must hold a ten-character YYYY-MM-DD text, and DataGridView3 must have
    ''' at least one row, or a conversion or cell access throws.
    ''' </summary>
    Private Sub ModificaFtPR()
        ' BeginTransaction needs an open connection, so the connection is opened first when it is
        ' closed.
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Every command below is built with trans, because OleDb refuses to execute a command that
        ' lacks the pending transaction on its connection.
        Dim trans As OleDb.OleDbTransaction = objConnection.BeginTransaction()
        Try

        Dim myCommand0 As OleDb.OleDbCommand
        Dim myCommand1 As OleDb.OleDbCommand
        Dim myCommand2 As OleDb.OleDbCommand
        Dim myCommand3 As OleDb.OleDbCommand
        Dim myCommand4 As OleDb.OleDbCommand
        Dim myCommand5 As OleDb.OleDbCommand
        Dim myCommand6 As OleDb.OleDbCommand
        Dim myCommand7 As OleDb.OleDbCommand
        Dim IDFattElConsegnata As Integer = 0
        Dim rowRange As OleDb.OleDbDataAdapter
        Dim rowRange1 As OleDb.OleDbDataAdapter
        Dim rowRange2 As OleDb.OleDbDataAdapter
        Dim rowRange3 As OleDb.OleDbDataAdapter
        Dim rowRange4 As OleDb.OleDbDataAdapter
        Dim rowRange5 As OleDb.OleDbDataAdapter
        Dim rowRange6 As OleDb.OleDbDataAdapter
        Dim rowRange7 As OleDb.OleDbDataAdapter

        Dim myReadera As OleDb.OleDbDataReader

        Dim n As Integer
        Dim m As Integer
        Dim IDFtNuova As Object
        Dim ModChiaro As String
        Dim ModXML As String
        Dim FormTrasm As String
        Dim progressivo As String
        Dim SoggEm As String
        Dim CFTI As String
        Dim RegimeFiscale As String
        Dim n1 As Integer
        Dim n2 As Integer
        Dim CFCC As String
        Dim numDL As Integer
        Dim Numerazione As String
        Dim myCommand8 As OleDb.OleDbCommand
        Dim rowRange8 As OleDb.OleDbDataAdapter

        Dim r As Integer
        Dim Descrizione As String
        ' CLng turns the year and number text into numbers and ToString turns them back, so "0042"
        ' is sent as 42 and non-numeric text throws before any insert.
        Dim sSQL0(5) As String
        sSQL0(0) = "SELECT ID FROM DocFtPA"
        sSQL0(1) = TipoTrasmissione
        sSQL0(2) = " WHERE Anno="
        sSQL0(3) = CLng(TextBox147.Text).ToString
        sSQL0(4) = " AND  Numero="
        sSQL0(5) = CLng(TextBox57.Text).ToString
        Dim sSQL As Object = String.Concat(sSQL0)
        Dim myCommand17 As New OleDb.OleDbCommand(sSQL, objConnection, trans)
        Dim myReaderDocFtPa As OleDbDataReader = myCommand17.ExecuteReader
        'Read the data to a DataReader
        myReaderDocFtPa.Read()
        ' Read's result is not tested. When no document matches, Item(0) has no current row and
        ' throws, so nothing is written.
        IDFattElConsegnata = myReaderDocFtPa.Item(0)
        myReaderDocFtPa.Close()

        ' n = 1 is the header's FattID and the IDFatt of the pension fund and payment rows.
        n = 1
        ' The four workflow flags start at 'NO', DOC points to the found document, ModChiaro is
        ' empty and ModXML takes TextBox172. NomeFile is uppercase country + TextBox3 + "_" +
        ' TextBox4 + ".xml", e.g. "it", "123", "00001" gives IT123_00001.xml.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & " (FattID,Numero,Anno,Mese,Giorno,Numerazione,Generata,Firmata,Spedita,Archiviata,DOC,ModChiaro,ModXML,NomeFile,FileFirmato) VALUES "
        ' Year, month and day are cut from TextBox74 at fixed offsets 0–3, 5–6 and 8–9. CLng drops
        ' leading zeros, so a month of "03" is stored as 3.
        sSQL = sSQL & "(" & CStr(n) & "," & CLng(TextBox75.Text).ToString & "," & CLng(TextBox74.Text.Substring(0, 4)).ToString & "," & CLng(TextBox74.Text.Substring(5, 2)).ToString & "," & CLng(TextBox74.Text.Substring(8, 2)).ToString & ","
        sSQL = sSQL & "'" & TextBox1.Text.Replace("'", "''") & "','NO','NO','NO','NO'," & IDFattElConsegnata & ",'','" & TextBox172.Text.Replace("'", "''") & "','" & (ComboBox1.Text.ToUpper & TextBox3.Text & "_" & TextBox4.Text).Replace("'", "''") & ".xml','')"
        myCommand0 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange = myCommand0.ExecuteScalar
        ' The new header ID is the highest ID among this document's rows: the row just inserted.
        sSQL = "SELECT max(ID) FROM FattureElettroniche" & TipoTrasmissione & " WHERE DOC=?"
        ' OleDb binds "?" placeholders by position, not by name, so the single parameter fills the
        ' single marker.
        Dim myCommand1a As New OleDb.OleDbCommand(sSQL, objConnection, trans)
        myCommand1a.Parameters.AddWithValue("?", IDFattElConsegnata)
        myReadera = myCommand1a.ExecuteReader
        myReadera.Read()
        ' IDFtNuova keeps the provider's value as Object and is concatenated as text into every
        ' later statement's VALUES list.
        IDFtNuova = myReadera.Item(0)
        myReadera.Close()


        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If


        ' The transmission row reuses TextBox4 as ProgressivoInvio, the same text as the file name
        ' suffix. FormatoTrasmissione is TipoTrasmissione itself and Telefono and Mail are stored
        ' empty.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "IntestazioneSalvaDT (IDFattura,IDPaese,IDCodice,ProgressivoInvio,FormatoTrasmissione,CodiceDestinatario,Telefono,Mail,PEC) VALUES "
        sSQL = sSQL & "(" & IDFtNuova & ",'" & ComboBox1.Text.Replace("'", "''") & "','" & TextBox14.Text.Replace("'", "''") & "','" & TextBox4.Text.Replace("'", "''") & "','" & TipoTrasmissione & "','" & TextBox6.Text.Replace("'", "''") & "',"
        sSQL = sSQL & "'','','" & TextBox209.Text.Replace("'", "''") & "')"

        myCommand1 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange1 = myCommand1.ExecuteScalar
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ' Values bind to columns by position, not by variable name. RegimeFiscale lands in PGCP
        ' ("SI": the seller is a company, as the XML gives it), CFTI in SO, and so on, so every
        ' literal must stay aligned with its column.
        RegimeFiscale = "SI"
        CFTI = "NO"
        SoggEm = "NO"
        CFCC = "NO"
        progressivo = "NO"
        Descrizione = "NO"
        ' There are 40 columns and 40 values. RegFisc comes from ComboBox61 and the address from
        ' TextBox23–27 with nation TextBox7. REA, SpA, SApA and Srl get "NO" through SoggEm, CFCC,
        ' progressivo and Descrizione, and SL is the literal 'LS'.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "IntestazioneSalvaCP "
        sSQL = sSQL & "(IDFattura,IDPaeseCP,IDCodiceCP,CodiceFiscaleCP,PGCP,DenominazioneCP,NomeCP,CognomeCP,TitoloCP,EoriCP,"
        sSQL = sSQL & "AlboProf,ProvProf,NumProf,DataProf,RegFisc,"
        sSQL = sSQL & "IndirizzoCP, CivicoCP, CAPCP, ComuneCP, ProvinciaCP, NazioneCP,"
        sSQL = sSQL & "SO, IndirizzoSO, CivicoSO, CAPSO, "
        sSQL = sSQL & "ComuneSO,ProvSO,REA,UfficioREA,NumREA,SpA,SApA,Srl,Capitale,SU,"
        sSQL = sSQL & "SL,TelCP,FaxCP,MailCP,RifAmCP) VALUES "
        sSQL = sSQL & "(" & IDFtNuova & ",'" & ComboBox1.Text.Replace("'", "''") & "','" & TextBox3.Text.Replace("'", "''") & "','','" & RegimeFiscale & "','" & TextBox13.Text.Replace("'", "''") & "','','','','',"
        sSQL = sSQL & "'','','','','" & ComboBox61.Text.Replace("'", "''") & "',"
        sSQL = sSQL & "'" & TextBox23.Text.Replace("'", "''") & "','" & TextBox24.Text.Replace("'", "''") & "','" & TextBox25.Text.Replace("'", "''") & "','" & TextBox26.Text.Replace("'", "''") & "','" & TextBox27.Text.Replace("'", "''") & "','" & TextBox7.Text.Replace("'", "''") & "',"
        sSQL = sSQL & "'" & CFTI & "','','','',"
        sSQL = sSQL & "'','','" & SoggEm & "','','','" & CFCC & "','" & progressivo & "','" & Descrizione & "','','',"
        sSQL = sSQL & "'LS','','','','')"

        myCommand2 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange2 = myCommand2.ExecuteScalar
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        ModChiaro = "NO"
        ModXML = "NO"
        ' Here too values follow column order: RF takes ModXML and PGRF takes ModChiaro, both
        ' "NO", and the other nine representative fields are empty.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "IntestazioneSalvaRF (IDFattura,RF,IDPaeseRF,IDCodiceRF,CodiceFiscaleRF"
        sSQL = sSQL & ",PGRF,DenominazioneRF,NomeRF,CognomeRF,TitoloRF,EoriRF) VALUES "
        sSQL = sSQL & "(" & IDFtNuova & ",'" & ModXML & "','','','','" & ModChiaro & "',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "'','')"
        myCommand3 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange3 = myCommand3.ExecuteScalar
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        FormTrasm = "SI"
        n1 = 0
        n2 = 0
        m = 0
        ' The customer row has 29 columns. Identity comes from ComboBox7, TextBox56 and TextBox54,
        ' and the address from TextBox63 down to TextBox59 plus nation TextBox8. StabOrg, RaprFisc
        ' and FRAnagrafica receive the unquoted numbers n1, n2 and m, all 0, while every other
        ' field is quoted text.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "IntestazioneSalvaCC (IDFattura,IDPaeseCC,IDCodiceCC,CodiceFiscaleCC"
        sSQL = sSQL & ",PGCC,DenominazioneCC,NomeCC,CognomeCC,TitoloCC,EoriCC,IndirizzoCC,CivicoCC,CAPCC,ComuneCC,ProvCC,NazioneCC,"
        sSQL = sSQL & "StabOrg,SOindirizzo,SOnumciv,SOCAP,SOComune,SOProvincia,RaprFisc,RFIDPaese,RFIDCodice,FRAnagrafica,RFDenominazione,"
        sSQL = sSQL & "RFNome,RFCognime) VALUES "
        ' FormTrasm fills PGCC ("SI": the customer is a company, its DenominazioneCC, as the XML gives it).
        sSQL = sSQL & "(" & IDFtNuova & ",'" & ComboBox7.Text.Replace("'", "''") & "','" & TextBox56.Text.Replace("'", "''") & "','','" & FormTrasm & "',"
        sSQL = sSQL & "'" & TextBox54.Text.Replace("'", "''") & "','','',"
        sSQL = sSQL & "'','',"
        sSQL = sSQL & "'" & TextBox63.Text.Replace("'", "''") & "','" & TextBox62.Text.Replace("'", "''") & "',"
        sSQL = sSQL & "'" & TextBox61.Text.Replace("'", "''") & "','" & TextBox60.Text.Replace("'", "''") & "',"
        sSQL = sSQL & "'" & TextBox59.Text.Replace("'", "''") & "','" & TextBox8.Text.Replace("'", "''") & "',"
        sSQL = sSQL & "" & CStr(n1) & ",'','',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "" & CStr(n2) & ",'','',"
        sSQL = sSQL & "" & CStr(m) & ",'','','')"

        myCommand4 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange4 = myCommand4.ExecuteScalar
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        SoggEm = "NO"
        Numerazione = "NO"
        ' In the issuer row TI takes Numerazione and PGTI takes SoggEm, both "NO".
        ' SoggettoEmittente, the last column, is stored empty.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "IntestazioneSalvaTI (IDFattura,TI,IDPaeseTI,IDCodiceTI,CodiceFiscaleTI"
        sSQL = sSQL & ",PGTI,DenominazioneTI,NomeTI,CognomeTI,TitoloTI,EoriTI,SoggettoEmittente) VALUES "
        sSQL = sSQL & "(" & IDFtNuova & ",'" & Numerazione & "','','','','" & SoggEm & "',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "'','','')"
        myCommand5 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange5 = myCommand5.ExecuteScalar
        'Inserimento Dati Generali
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiGeneraliDG (IDFattura,IDFatt,"
        sSQL = sSQL & "TipoDocumento,Divisa,Data,Numero,"
        sSQL = sSQL & "Numerazione,Ritenuta,ImportoRitenuta,AliquotaRitenuta,"
        sSQL = sSQL & "CausaleRitenuta,Bollo,ImportoTotDocumento,Arrotondamento,"
        sSQL = sSQL & " Causale,Art73) VALUES "
        ' With CheckBox2 ticked, the withholding fields come from ComboBox13, TextBox76, TextBox77
        ' and ComboBox14. Otherwise Ritenuta is 'NO' and amount, rate and cause stay empty.
        If CheckBox2.Checked = True Then
            sSQL = sSQL & "(" & IDFtNuova & ",1,"
            sSQL = sSQL & "'" & CodTipoDocumento & "','EUR','" & TextBox74.Text.Replace("'", "''") & "','" & TextBox75.Text.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & TextBox1.Text.Replace("'", "''") & "','" & ComboBox13.Text.Replace("'", "''") & "','" & TextBox76.Text.Replace("'", "''") & "','" & TextBox77.Text.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & ComboBox14.Text.Replace("'", "''") & "','','" & DataGridView3.Item(1, 0).Value.ToString.Replace("'", "''") & "','',"
            sSQL = sSQL & "'','')"
        Else
            sSQL = sSQL & "(" & IDFtNuova & ",1,"
            sSQL = sSQL & "'" & CodTipoDocumento & "','EUR','" & TextBox74.Text.Replace("'", "''") & "','" & TextBox75.Text.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & TextBox1.Text.Replace("'", "''") & "','NO','','',"
            sSQL = sSQL & "'','','" & DataGridView3.Item(1, 0).Value.ToString.Replace("'", "''") & "','',"
            sSQL = sSQL & "'','')"
        End If

        myCommand6 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange6 = myCommand6.ExecuteScalar
        ' At most one pension fund row is written, and only when CheckBox10 is ticked. Tipo comes
        ' from ComboBox16, amounts and rates from TextBox81–84, Ritenuta from ComboBox15, and
        ' Natura and reference from TextBox85–86.
        If CheckBox10.Checked = True Then
            ' The pension fund row goes, like every other section, to the family that
            ' TipoTrasmissione picks, where the load and the delete look for it.
            sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiGeneraliCP (IDFattura,IDFatt,Tipo,Importo,"
            sSQL = sSQL & "Aliquota,Imponibile,AliquotaIVA,Ritenuta,Natura,RifAmministrazione)"
            sSQL = sSQL & " VALUES "
            sSQL = sSQL & "(" & IDFtNuova & "," & CStr(n) & ",'" & ComboBox16.Text.Replace("'", "''") & "','" & TextBox83.Text.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & TextBox82.Text.Replace("'", "''") & "','" & TextBox81.Text.Replace("'", "''") & "','" & TextBox84.Text.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & ComboBox15.Text.Replace("'", "''") & "','" & TextBox85.Text.Replace("'", "''") & "','" & TextBox86.Text.Replace("'", "''") & "')"
            Dim myCommand2a As New OleDb.OleDbCommand(sSQL, objConnection, trans)
            Dim rowRangea As OleDb.OleDbDataAdapter = myCommand2a.ExecuteScalar

        End If
        numDL = 0

        ' Each grid row gives one line row and one full-text row. An empty grid writes neither,
        ' and the payment row still follows.
        For r = 0 To DataGridView1.RowCount - 1

            Descrizione = (DataGridView1.Item(3, r).Value.ToString)

            ' The stored description is capped at 253 characters: 250 kept plus "...". A
            ' 300-character text loses its last 50, and the untruncated text goes to the RigheFt
            ' table below.
            If Descrizione.Length > 250 Then
                Descrizione = Descrizione.Substring(0, 250) & "..."
            End If

            ' There are 24 columns. LineaID is the zero-based r and NumLinea is r + 1, so the
            ' first row gets '0' and '1'. Grid columns 1, 0, 4, 8, 6, 10 and 5 give quantity,
            ' unit, unit price, total, VAT rate, nature and taxable amount. Rate and nature are
            ' written twice, and both period dates hold the literal 'AAAA-MM-GG'.
            sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiBeniServiziDL (IDFattura, IDFatt, LineaID,"
            sSQL = sSQL & "NumLinea, Tipo, Descrizione,"
            sSQL = sSQL & "Qta, UnMisura, DataInizioPeriodo,"
            sSQL = sSQL & "DataFinePeriodo, PrezzoUnitario, PrezzoTotale,"
            sSQL = sSQL & "AliqIva, Ritenuta, Natura,"
            sSQL = sSQL & "RifAmministrazione, AliquotaIVA, Natura2,"
            sSQL = sSQL & "SpeseAccessorie, Arrotondamento, ImponibileImporto,"
            sSQL = sSQL & "Imposta, EsigibilitaIVA, RifNormativo)"
            sSQL = sSQL & " VALUES "
            sSQL = sSQL & "(" & IDFtNuova & ",1,'" & r.ToString & "',"
            sSQL = sSQL & "'" & (Int(r + 1)).ToString & "','','" & Descrizione.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & DataGridView1.Item(1, r).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(0, r).Value.ToString.Replace("'", "''") & "','AAAA-MM-GG',"
            sSQL = sSQL & "'AAAA-MM-GG','" & DataGridView1.Item(4, r).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(8, r).Value.ToString.Replace("'", "''") & "',"
            sSQL = sSQL & "'" & DataGridView1.Item(6, r).Value.ToString.Replace("'", "''") & "','','" & DataGridView1.Item(10, r).Value.ToString.Replace("'", "''") & "',"
            sSQL = sSQL & "'','" & DataGridView1.Item(6, r).Value.ToString.Replace("'", "''") & "','" & DataGridView1.Item(10, r).Value.ToString.Replace("'", "''") & "',"
            ' Only the taxable amount and the tax have commas turned into dots, e.g. "100,50"
            ' becomes "100.50". The other amounts keep the cell's text as shown.
            sSQL = sSQL & "'0','0','" & DataGridView1.Item(5, r).Value.ToString.Replace("'", "''").Replace(",", ".") & "',"
            ' The tax is the line total minus the taxable amount in column 5, computed late-bound
            ' from the cell values. A total of 122 and a taxable amount of 100 give 22.
            ' EsigibilitaIVA is always 'I'. Both amounts are stored with a dot, as Fatture
            ' Elettroniche PA/PR put them unquoted into their summary rows.
            sSQL = sSQL & "'" & (DataGridView1.Item(8, r).Value - DataGridView1.Item(5, r).Value).ToString.Replace("'", "''").Replace(",", ".") & "','I','')"
            myCommand7 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
            rowRange7 = myCommand7.ExecuteScalar
            numDL = 0
            'Lettura di max(ID) della tabella in oggetto
            sSQL = "SELECT max(ID) FROM FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiBeniServiziDL WHERE IDFattura=?"
            Dim myCommand6a As New OleDb.OleDbCommand(sSQL, objConnection, trans)
            myCommand6a.Parameters.AddWithValue("?", IDFtNuova)
            Dim myReader3 As OleDb.OleDbDataReader = myCommand6a.ExecuteReader
            'Read the data to a DataReader
            myReader3.Read()
            numDL = myReader3.Item(0)
            myReader3.Close()

            ' The RigheFt table stores the complete grid description, with only quotes doubled,
            ' keyed by header ID and line ID.
            sSQL = "INSERT INTO RigheFt" & TipoTrasmissione & "1000 (IDfatt,IDRiga,Testo) VALUES ("
            sSQL = sSQL & IDFtNuova & "," & CStr(numDL) & ",'" & DataGridView1.Item(3, r).Value.ToString.Replace("'", "''") & "')"
            Dim myCommand6b As New OleDb.OleDbCommand(sSQL, objConnection, trans)
            Dim rowRange6b As OleDb.OleDbDataAdapter = myCommand6b.ExecuteScalar

        Next

        ' Exactly one payment row is written, with 24 columns. Conditions and method come from
        ' CodCondizioniPagamento and CodPagamento, IBAN from TextBox196, and the amount, due dates
        ' and bank codes stay empty.
        sSQL = "INSERT INTO FattureElettroniche" & TipoTrasmissione & "CorpoSalvaDatiPagamento (IDFattura, IDFatt, CondizioniPagamento,"
        sSQL = sSQL & "Beneficiario, ModalitaPagamento, DataRifTerminiPagamento,"
        sSQL = sSQL & "GiorniTerminiPagamento, DataScadenzaPagamento, OmportoPagamento,"
        sSQL = sSQL & "CodUfficioPostale, CognomeQuietanza, NomeQuietanza,"
        sSQL = sSQL & "CFQuietanza, TitoloQuietanza, IstitutoFinanziario,"
        sSQL = sSQL & "IBAN, ABI, CAB,"
        sSQL = sSQL & "BIC, ScontoPagamentoAnticipato, DataLimitePagamentoAnticipato,"
        sSQL = sSQL & "PenalitaPagamentoRitardato, DataDecorrenzaPenale, CodicePagamento)"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "(" & IDFtNuova & "," & CStr(n) & ",'" & CodCondizioniPagamento & "',"
        sSQL = sSQL & "'','" & CodPagamento & "','',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "'" & TextBox196.Text.Replace("'", "''") & "','','',"
        sSQL = sSQL & "'','','',"
        sSQL = sSQL & "'','','')"
        myCommand8 = New OleDb.OleDbCommand(sSQL, objConnection, trans)
        rowRange8 = myCommand8.ExecuteScalar
        ' Commit is reached only after every insert and ID lookup has succeeded. An exception
        ' skips it and propagates to the caller once Finally has run.
        trans.Commit()
        Finally
        ' All INSERTs run in one transaction. If any step throws, closing the connection
        ' rolls back the pending transaction and releases open readers.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If
        End Try
    End Sub
End Class
