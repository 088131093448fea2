' Builds the preview of an electronic invoice in the FatturaElettronica v1.2 XML layout from the
' form's text boxes, combo boxes, check boxes and two grids, and shows the result in TextBox172.
' Header, general data and line details come straight from the controls. For the summaries, the
' rows of DataGridView1 are copied into the DatiRiepilogoLinee table over objConnectionFTPA, so
' that SQL can group them by VAT rate and, for the zero rate, by nature. Taxable amounts per rate
' come from DataGridView2, and the rate texts come from the Principale form. The taxes computed
' there fill the Imposta array, which the payment total then reads.
Partial Public Class FatturePAFast
    Inherits Form

    ''' <summary>
    ''' Rebuilds the whole document on every call by string concatenation, with tab indentation and
    ''' CRLF line ends. Values go in as typed except where a Replace is shown, and decimal commas
    ''' are turned into dots. There are three side effects: TextBox7 and TextBox8 may be rewritten,
    ''' DatiRiepilogoLinee is emptied and refilled, and the shared connection ends closed.
    ''' </summary>
    Private Sub VisualizzazioneXML()
        'per la norma se lo stato è Italia si deve scrivere IT
        If TextBox7.Text.Replace(" ", "") = "" Or TextBox7.Text = "ITALIA" Then
            TextBox7.Text = "IT"
        End If
        If TextBox8.Text.Replace(" ", "") = "" Or TextBox8.Text = "ITALIA" Then
            TextBox8.Text = "IT"
        End If
        Dim VARCassaPrev As Double
        ' After the ReDim further down, slots 0 to 4 exist. Slot n pairs with row n of
        ' DataGridView2 and with the rate text IVA(n+1) on the Principale form.
        Dim ImponibileImporto() As Double
        Dim Imposta() As Double
        ' Set to 0 and never reassigned, so the term it feeds in the zero-rate Imposta is always
        ' 0.
        Dim MaxImponibile As Double
        Dim RitenutaAcconto As Double
        Dim TotaleFattura As Double
        Dim RitenutaErrore As Exception
        Dim CassaErrore As Exception
        Dim VARTextBox164 As Double
        Dim VARcomando As Object
        Dim objCMD As OleDb.OleDbCommand
        Dim objCMD1 As OleDb.OleDbCommand
        Dim VARdataadapter As OleDb.OleDbDataAdapter
        Dim objREADER As OleDb.OleDbDataReader
        Dim objREADER1 As OleDb.OleDbDataReader
        Dim objREADER2 As OleDb.OleDbDataReader
        Dim objREADER3 As OleDb.OleDbDataReader
        Dim NumRighe As Integer
        Dim NumAliquote As Integer
        Dim NumIVAZero As Integer
        Dim IndiceIVA As Integer
        Dim NumNature As Integer
        Dim xml As String = ""
        Dim TAB As String = vbTab
        ' Cleared first; it receives the finished XML only after every block has been appended.
        VARTextBox172 = ""
        xml = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf
        xml &= "<p:FatturaElettronica xsi:schemaLocation=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" & vbCrLf
        xml &= "fatturaordinaria_v1.2.xsd "" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""" & vbCrLf
        xml &= "xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2""" & vbCrLf
        ' The same F-prefixed TipoTrasmissione value is repeated in FormatoTrasmissione, so the
        ' two must change together.
        xml &= "xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" versione=""F" & TipoTrasmissione & """>" & vbCrLf
        xml &= TAB & "<FatturaElettronicaHeader>" & vbCrLf
        xml &= TAB & TAB & "<DatiTrasmissione>" & vbCrLf
        xml &= TAB & TAB & TAB & "<IdTrasmittente>" & vbCrLf
        ' VARCombobox1 supplies the country both for the transmitter and for the seller's VAT id.
        xml &= TAB & TAB & TAB & TAB & "<IdPaese>" & VARCombobox1 & "</IdPaese>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<IdCodice>" & TextBox14.Text & "</IdCodice>" & vbCrLf
        xml &= TAB & TAB & TAB & "</IdTrasmittente>" & vbCrLf
        ' Strips the "NNNNN" placeholder, so an untouched box yields an empty element.
        xml &= TAB & TAB & TAB & "<ProgressivoInvio>" & TextBox4.Text.Replace("NNNNN", "") & "</ProgressivoInvio>" & vbCrLf
        xml &= TAB & TAB & TAB & "<FormatoTrasmissione>F" & TipoTrasmissione & "</FormatoTrasmissione>" & vbCrLf
        xml &= TAB & TAB & TAB & "<CodiceDestinatario>" & TextBox6.Text & "</CodiceDestinatario>" & vbCrLf
        ' The PEC address is written only when RadioButton2 is selected and the box is not empty.
        If RadioButton2.Checked AndAlso TextBox209.Text <> "" Then
            xml &= TAB & TAB & "<PECDestinatario>" & TextBox209.Text & "</PECDestinatario>" & vbCrLf
        End If
        xml &= TAB & TAB & "</DatiTrasmissione>" & vbCrLf
        xml &= TAB & TAB & "<CedentePrestatore>" & vbCrLf
        xml &= TAB & TAB & TAB & "<DatiAnagrafici>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<IdFiscaleIVA>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & TAB & "<IdPaese>" & VARCombobox1 & "</IdPaese>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & TAB & "<IdCodice>" & TextBox3.Text & "</IdCodice>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "</IdFiscaleIVA>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Anagrafica>" & vbCrLf
        ' In names an ampersand becomes the letter e, while the address and town fields below
        ' escape & and < as entities. Other characters pass through unchanged.
        xml &= TAB & TAB & TAB & TAB & TAB & "<Denominazione>" & TextBox13.Text.Replace("&", "e") & "</Denominazione>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "</Anagrafica>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<RegimeFiscale>" & TextBox22.Text & "</RegimeFiscale>" & vbCrLf
        xml &= TAB & TAB & TAB & "</DatiAnagrafici>" & vbCrLf
        xml &= TAB & TAB & TAB & "<Sede>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Indirizzo>" & TextBox23.Text.Replace("&", "&amp;").Replace("<", "&lt;") & "</Indirizzo>" & vbCrLf
        If TextBox24.Text <> "" Then
            xml &= TAB & TAB & TAB & TAB & "<NumeroCivico>" & TextBox24.Text & "</NumeroCivico>" & vbCrLf
        End If
        xml &= TAB & TAB & TAB & TAB & "<CAP>" & TextBox25.Text & "</CAP>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Comune>" & TextBox26.Text.Replace("&", "&amp;").Replace("<", "&lt;") & "</Comune>" & vbCrLf
        ' Parentheses are stripped, so "(MI)" becomes "MI".
        xml &= TAB & TAB & TAB & TAB & "<Provincia>" & TextBox27.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Nazione>" & TextBox7.Text & "</Nazione>" & vbCrLf
        xml &= TAB & TAB & TAB & "</Sede>" & vbCrLf
        ' The REA block, including its liquidation state from ComboBox8, appears only when
        ' CheckBox3 is checked.
        If CheckBox3.Checked = True Then
            xml &= TAB & TAB & TAB & "<IscrizioneREA>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<Ufficio>" & TextBox11.Text & "</Ufficio>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<NumeroREA>" & TextBox12.Text & "</NumeroREA>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<StatoLiquidazione>" & ComboBox8.Text & "</StatoLiquidazione>" & vbCrLf
            xml &= TAB & TAB & TAB & "</IscrizioneREA>" & vbCrLf
        End If
        xml &= TAB & TAB & "</CedentePrestatore>" & vbCrLf
        xml &= TAB & TAB & "<CessionarioCommittente>" & vbCrLf
        xml &= TAB & TAB & TAB & "<DatiAnagrafici>" & vbCrLf
        ' The buyer id is chosen by length. Eleven characters produce IdFiscaleIVA with the
        ' VARCombobox7 country, sixteen produce CodiceFiscale, and any other length, empty
        ' included, produces neither.
        If TextBox56.TextLength = 11 Then
            xml &= TAB & TAB & TAB & TAB & "<IdFiscaleIVA>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<IdPaese>" & VARCombobox7 & "</IdPaese>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<IdCodice>" & TextBox56.Text & "</IdCodice>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "</IdFiscaleIVA>" & vbCrLf
        End If
        If TextBox56.TextLength = 16 Then
            xml &= TAB & TAB & TAB & TAB & "<CodiceFiscale>" & TextBox56.Text & "</CodiceFiscale>" & vbCrLf
        End If
        xml &= TAB & TAB & TAB & TAB & "<Anagrafica>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & TAB & "<Denominazione>" & TextBox54.Text.Replace("&", "e") & "</Denominazione>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "</Anagrafica>" & vbCrLf
        xml &= TAB & TAB & TAB & "</DatiAnagrafici>" & vbCrLf
        xml &= TAB & TAB & TAB & "<Sede>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Indirizzo>" & TextBox63.Text.Replace("&", "&amp;").Replace("<", "&lt;") & "</Indirizzo>" & vbCrLf
        If TextBox62.Text <> "" Then
            xml &= TAB & TAB & TAB & TAB & "<NumeroCivico>" & TextBox62.Text & "</NumeroCivico>" & vbCrLf
        End If
        xml &= TAB & TAB & TAB & TAB & "<CAP>" & TextBox61.Text & "</CAP>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Comune>" & TextBox60.Text.Replace("&", "&amp;").Replace("<", "&lt;") & "</Comune>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Provincia>" & TextBox59.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Nazione>" & TextBox8.Text & "</Nazione>" & vbCrLf
        xml &= TAB & TAB & TAB & "</Sede>" & vbCrLf
        xml &= TAB & TAB & "</CessionarioCommittente>" & vbCrLf
        xml &= TAB & "</FatturaElettronicaHeader>" & vbCrLf
        xml &= TAB & "<FatturaElettronicaBody>" & vbCrLf
        xml &= TAB & TAB & "<DatiGenerali>" & vbCrLf
        xml &= TAB & TAB & TAB & "<DatiGeneraliDocumento>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<TipoDocumento>" & CodTipoDocumento & "</TipoDocumento>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<Divisa>EUR</Divisa>" & vbCrLf
        ' Removes the "AAAA-MM-GG" placeholder, so an unedited box gives an empty Data element.
        xml &= TAB & TAB & TAB & TAB & "<Data>" & TextBox74.Text.Replace("AAAA-MM-GG", "") & "</Data>" & vbCrLf
        ' The number joins TextBox75, the first four characters of the date and TextBox1 with
        ' slashes; for example, 15 and PA give "15/<first four date characters>/PA". A date of
        ' four characters or fewer falls back to the literal AAAA placeholder.
        If TextBox74.TextLength > 4 Then
            xml &= TAB & TAB & TAB & TAB & "<Numero>" & TextBox75.Text & "/" & TextBox74.Text.Substring(0, 4) & "/" & TextBox1.Text & "</Numero>" & vbCrLf
        Else
            xml &= TAB & TAB & TAB & TAB & "<Numero>" & TextBox75.Text & "/AAAA/PA</Numero>" & vbCrLf
        End If
        Try
            ' Implicit String-to-Double conversion in the current culture. Text that does not
            ' convert, empty included, leaves 0, and this value is what the payment total
            ' subtracts.
            RitenutaAcconto = TextBox76.Text
        Catch RitenutaErrore
            RitenutaAcconto = 0
        End Try
        If CheckBox2.Checked = True Then
            xml &= TAB & TAB & TAB & TAB & "<DatiRitenuta>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<TipoRitenuta>" & ComboBox13.Text & "</TipoRitenuta>" & vbCrLf
            ' Amounts are written as typed, with only commas turned into dots; they are not
            ' reformatted or rounded.
            xml &= TAB & TAB & TAB & TAB & TAB & "<ImportoRitenuta>" & TextBox76.Text.Replace(",", ".") & "</ImportoRitenuta>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<AliquotaRitenuta>" & TextBox77.Text.Replace(",", ".") & "</AliquotaRitenuta>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<CausalePagamento>" & TextBox78.Text & "</CausalePagamento>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "</DatiRitenuta>" & vbCrLf
        End If

        Try
            ' Converted the same way as the withholding. VARCassaPrev is added to the payment
            ' total, while the summary reads TextBox83 again directly.
            VARCassaPrev = TextBox83.Text
        Catch CassaErrore
            VARCassaPrev = 0
        End Try

        If CheckBox10.Checked Then
            xml &= TAB & TAB & TAB & TAB & "<DatiCassaPrevidenziale>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<TipoCassa>" & ComboBox16.Text & "</TipoCassa>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<AlCassa>" & TextBox82.Text.Replace(",", ".") & "</AlCassa>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & TAB & "<ImportoContributoCassa>" & TextBox83.Text.Replace(",", ".") & "</ImportoContributoCassa>" & vbCrLf
            ' Compared as text: only an exact "0.00" (or "0,00") suppresses ImponibileCassa, so
            ' "0" or an empty box still writes it.
            If TextBox83.Text.Replace(",", ".") <> "0.00" Then
                xml &= TAB & TAB & TAB & TAB & TAB & "<ImponibileCassa>" & TextBox81.Text.Replace(",", ".") & "</ImponibileCassa>" & vbCrLf
            End If
            xml &= TAB & TAB & TAB & TAB & TAB & "<AliquotaIVA>" & TextBox84.Text.Replace(",", ".") & "</AliquotaIVA>" & vbCrLf
            ' Ritenuta is written unless the combo reads "NO" or is empty.
            If ComboBox15.Text <> "NO" And ComboBox15.Text <> "" Then
                xml &= TAB & TAB & TAB & TAB & TAB & "<Ritenuta>" & ComboBox15.Text & "</Ritenuta>" & vbCrLf
            End If
            ' Natura goes in only for a zero rate, recognised when ControlloDecimali's output with
            ' dots equals "0.00". The line loop below applies the same test to each row.
            If ControlloDecimali(TextBox84.Text).Replace(",", ".") = "0.00" Then
                xml &= TAB & TAB & TAB & TAB & TAB & "<Natura>" & TextBox85.Text & "</Natura>" & vbCrLf
            End If
            If TextBox86.Text.Replace(",", ".") <> "" Then
                xml &= TAB & TAB & TAB & TAB & TAB & "<RiferimentoAmministrazione>" & TextBox86.Text.Replace(",", ".") & "</RiferimentoAmministrazione>" & vbCrLf
            End If
            xml &= TAB & TAB & TAB & TAB & "</DatiCassaPrevidenziale>" & vbCrLf
        End If
        xml &= TAB & TAB & TAB & "</DatiGeneraliDocumento>" & vbCrLf
        xml &= TAB & TAB & "</DatiGenerali>" & vbCrLf
        xml &= TAB & TAB & "<DatiBeniServizi>" & vbCrLf

        ' Grid columns used: 0 is the unit, 1 the quantity, 3 the description, 5 the line total, 6
        ' the VAT rate and 10 the nature. Column 8 is read only by the summary insert. Line
        ' numbers start at 1.
        For i As Integer = 0 To DataGridView1.RowCount - 1 Step 1 ' i Seriale
            'numerazione
            xml &= TAB & TAB & TAB & "<DettaglioLinee>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<NumeroLinea>" & Int(i + 1).ToString & "</NumeroLinea>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<Descrizione>" & Convert.ToString(DataGridView1.Item(3, i).Value).Replace("&", "e") & "</Descrizione>" & vbCrLf
            ' The extra Replace collapses a doubled ".00.00" ending into ".00".
            xml &= TAB & TAB & TAB & TAB & "<Quantita>" & ControlloDecimali(DataGridView1.Item(1, i).Value.ToString).Replace(",", ".").Replace(".00.00", ".00") & "</Quantita>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<UnitaMisura>" & DataGridView1.Item(0, i).Value & "</UnitaMisura>" & vbCrLf
            ' Unit price is the line total divided by the quantity. Both cell texts get dots
            ' turned into commas and are multiplied by 1 to force numeric conversion, so this
            ' expects comma as the culture's decimal separator. For example, total 30 and quantity
            ' 4 give 7.5. A zero quantity does not throw here, since the division is on Double.
            VARTextBox164 = (DataGridView1.Item(5, i).Value.ToString.Replace(".", ",") * 1) / (DataGridView1.Item(1, i).Value.ToString.Replace(".", ",") * 1) * 1
            xml &= TAB & TAB & TAB & TAB & "<PrezzoUnitario>" & ControlloDecimali(VARTextBox164.ToString).Replace(",", ".") & "</PrezzoUnitario>" & vbCrLf
            ' Reassigned to the raw line total for PrezzoTotale.
            VARTextBox164 = DataGridView1.Item(5, i).Value
            xml &= TAB & TAB & TAB & TAB & "<PrezzoTotale>" & ControlloDecimali(VARTextBox164.ToString).Replace(",", ".") & "</PrezzoTotale>" & vbCrLf
            xml &= TAB & TAB & TAB & TAB & "<AliquotaIVA>" & ControlloDecimali(DataGridView1.Item(6, i).Value).Replace(",", ".") & "</AliquotaIVA>" & vbCrLf
            If ControlloDecimali(DataGridView1.Item(6, i).Value).Replace(",", ".") = "0.00" Then
                xml &= TAB & TAB & TAB & TAB & "<Natura>" & DataGridView1.Item(10, i).Value & "</Natura>" & vbCrLf
            End If
            xml &= TAB & TAB & TAB & "</DettaglioLinee>" & vbCrLf
        Next
        MaxImponibile = 0
        ' Allocated outside the row check, so the payment total can read Imposta slots 0 to 3 even
        ' when the grid is empty; they then stay 0.
        ReDim ImponibileImporto(4)
        ReDim Imposta(4)
        ' The summary needs at least one grid row. The Finally closes open readers and the
        ' connection even when a query or conversion throws, but the exception still propagates
        ' out of the method.
        If DataGridView1.RowCount > 0 Then
            Try
            ' Opens the connection only if it is closed, yet the Finally closes it whenever it is
            ' open. The connection therefore ends closed even if the caller had left it open.
            If objConnectionFTPA.State = ConnectionState.Closed Then
                objConnectionFTPA.Open()
            End If
            ' Empties the scratch table first; otherwise rows from a previous preview would be
            ' counted and summed together with these.
            VARcomando = "DELETE * FROM DatiRiepilogoLinee"
            objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
            VARdataadapter = objCMD.ExecuteScalar()

            'aggiungo alla tabella temporanea i dati
            For v As Integer = 0 To DataGridView1.RowCount - 1 Step 1
                VARTextBox164 = DataGridView1.Item(5, v).Value
                ' Each row stores index v, invoice id 1, line number v+1 and the nature as a
                ' literal with single quotes doubled. SpeseAccessorie and Arrotondamento are 0,
                ' Imponibile is the line total, and Imposta is column 8 / 100 × column 6; for
                ' example, 100 and 22 give 22.
                VARcomando = "INSERT INTO DatiRiepilogoLinee (ID_Riga,ID_Fattura,NumLinea,IVA,Natura,SpeseAccessorie,Arrotondamento,Imponibile,Imposta,EsigibilitaIVA,RifNormativa) VALUES "
                VARcomando &= "(" & v & ",1," & Int(v + 1) & ",?,'" & DataGridView1.Item(10, v).Value.ToString.Replace("'", "''") & "',0,0," & ControlloDecimali(VARTextBox164).Replace(",", ".") & "," & ControlloDecimali((DataGridView1.Item(8, v).Value / 100) * (DataGridView1.Item(6, v).Value)).Replace(",", ".") & ",?,'')"
                objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                ' OleDb binds ? markers by position, so these two AddWithValue calls must stay in
                ' the IVA-then-EsiIVA order of the markers in the SQL text.
                objCMD.Parameters.AddWithValue("@IVA", DataGridView1.Item(6, v).Value)
                ' Concatenating with "" turns a Nothing EsiIVA into an empty string.
                objCMD.Parameters.AddWithValue("@EsiIVA", EsiIVA & "")
                VARdataadapter = objCMD.ExecuteScalar()
            Next
            'controllo se esistono delle righe
            VARcomando = "SELECT count(*) FROM DatiRiepilogoLinee"
            objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
            objREADER = objCMD.ExecuteReader()
            objREADER.Read()
            NumRighe = objREADER.Item(0)
            objREADER.Close()
            ' NumRighe is 0 only if the inserts stored nothing, in which case no summary block is
            ' written.
            If NumRighe > 0 Then
                'prendo il numero ddei distinc per l'aliquota IVA
                VARcomando = "SELECT count(*) FROM (Select distinct(IVA) FROM DatiRiepilogoLinee)"
                objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                objREADER = objCMD.ExecuteReader()
                objREADER.Read()
                NumAliquote = objREADER.Item(0)
                objREADER.Close()
                'prendo il numero ddei IVA 0
                VARcomando = "SELECT count(*) FROM DatiRiepilogoLinee WHERE IVA=0"
                objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                objREADER = objCMD.ExecuteReader()
                objREADER.Read()
                NumIVAZero = objREADER.Item(0)
                objREADER.Close()

                ' One slot per summary index. Only the slot whose rate equals ComboBox5 receives
                ' the cassa contribution.
                Dim VARCassaPrevidenziale(4) As Double

                'ciclo per caricare le variabili
                For i = 0 To 4 Step 1
                    VARCassaPrevidenziale(i) = 0
                Next
                For y = 0 To 4 Step 1
                    ImponibileImporto(y) = 0
                Next

                VARcomando = "SELECT distinct(IVA) FROM DatiRiepilogoLinee"
                objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                objREADER = objCMD.ExecuteReader()
                ' Each distinct rate opens one DatiRiepilogo. The zero rate may open more, one per
                ' nature, and the closing tag after the If ends whichever block is still open.
                For y = 0 To NumAliquote - 1 Step 1
                    xml &= TAB & TAB & TAB & "<DatiRiepilogo>" & vbCrLf
                    objREADER.Read()
                    IndiceIVA = 0
                    If objREADER.Item(0) <> 0 Then
                        ' Matches the rate read from the table against the four rate texts on the
                        ' Principale form by loose comparison. A rate that matches none keeps
                        ' index 0 and so reuses row 0 of DataGridView2.
                        Select Case objREADER.Item(0)
                            Case My.Forms.Principale.IVA1.Text
                                IndiceIVA = 0
                            Case My.Forms.Principale.IVA2.Text
                                IndiceIVA = 1
                            Case My.Forms.Principale.IVA3.Text
                                IndiceIVA = 2
                            Case My.Forms.Principale.IVA4.Text
                                IndiceIVA = 3
                        End Select

                        If CheckBox10.Checked Then
                            ' Adds the cassa contribution to the taxable amount only when the box
                            ' is checked and ComboBox5 names this rate.
                            If ComboBox5.Text = objREADER.Item(0) Then
                                VARCassaPrevidenziale(IndiceIVA) = TextBox83.Text
                            End If
                        End If
                        ' The taxable amount per rate comes from DataGridView2 column 0, not from
                        ' the scratch table, plus any cassa. The tax is that amount / 100 times
                        ' the column 1 rate with "%" removed, rounded to 2 decimals with halves
                        ' away from zero. For example, 100 plus 4 cassa at "22%" gives 104 and
                        ' 22.88.
                        ImponibileImporto(IndiceIVA) = (DataGridView2.Item(0, IndiceIVA).Value * 1 + VARCassaPrevidenziale(IndiceIVA) * 1)
                        ' Stored back as a Double through ControlloDecimali's string, and the
                        ' payment total sums these slots. The Imposta element below recomputes the
                        ' same expression instead of reading this slot.
                        Imposta(IndiceIVA) = ControlloDecimali(Math.Round(((ImponibileImporto(IndiceIVA) / 100) * DataGridView2.Item(1, IndiceIVA).Value.ToString.Replace("%", "")), 2, MidpointRounding.AwayFromZero))
                        xml &= TAB & TAB & TAB & TAB & "<AliquotaIVA>" & ControlloDecimali(objREADER.Item(0)).Replace(",", ".") & "</AliquotaIVA>" & vbCrLf
                        xml &= TAB & TAB & TAB & TAB & "<ImponibileImporto>" & ControlloDecimali(ImponibileImporto(IndiceIVA).ToString).Replace(",", ".") & "</ImponibileImporto>" & vbCrLf
                        xml &= TAB & TAB & TAB & TAB & "<Imposta>" & ControlloDecimali(Math.Round(((ImponibileImporto(IndiceIVA) / 100) * DataGridView2.Item(1, IndiceIVA).Value.ToString.Replace("%", "")), 2, MidpointRounding.AwayFromZero)).Replace(",", ".") & "</Imposta>" & vbCrLf
                        ' Only the first row with this rate is read, so its EsigibilitaIVA and
                        ' RifNormativa stand for every row sharing the rate. Empty values leave
                        ' the elements out.
                        VARcomando = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=?"
                        objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                        objCMD.Parameters.AddWithValue("@IVA", objREADER.Item(0))
                        objREADER1 = objCMD.ExecuteReader()
                        objREADER1.Read()
                        If objREADER1.Item(0) <> "" Then
                            xml &= TAB & TAB & TAB & TAB & "<EsigibilitaIVA>" & objREADER1.Item(0) & "</EsigibilitaIVA>" & vbCrLf
                        End If
                        If objREADER1.Item(1) <> "" Then
                            xml &= TAB & TAB & TAB & TAB & "<RiferimentoNormativo>" & objREADER1.Item(1) & "</RiferimentoNormativo>" & vbCrLf
                        End If
                        objREADER1.Close()
                    Else
                        If NumIVAZero > 0 Then

                            ' The count of distinct natures among zero-rate rows bounds the loop
                            ' over the nature reader that follows.
                            VARcomando = "SELECT count(*) FROM (Select distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0)"
                            objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                            objREADER1 = objCMD.ExecuteReader()
                            objREADER1.Read()
                            NumNature = objREADER1.Item(0)
                            objREADER1.Close()

                            VARcomando = "SELECT distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0"
                            objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                            objREADER1 = objCMD.ExecuteReader()

                            For a As Integer = 0 To NumNature - 1 Step 1
                                ' From the second nature on, the previous block is closed and a
                                ' new one opened, so each nature gets its own DatiRiepilogo.
                                If a > 0 Then xml &= TAB & TAB & TAB & "</DatiRiepilogo>" & vbCrLf & TAB & TAB & TAB & "<DatiRiepilogo>" & vbCrLf
                                objREADER1.Read()
                                ' Sums only the rows of this nature; the nature is embedded as a
                                ' literal with single quotes doubled rather than as a parameter.
                                VARcomando = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & objREADER1.Item(0).ToString.Replace("'", "''") & "'"

                                objCMD1 = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                                objREADER2 = objCMD1.ExecuteReader()
                                objREADER2.Read()
                                xml &= TAB & TAB & TAB & TAB & "<AliquotaIVA>0.00</AliquotaIVA>" & vbCrLf
                                xml &= TAB & TAB & TAB & TAB & "<Natura>" & objREADER1.Item(0) & "</Natura>" & vbCrLf
                                xml &= TAB & TAB & TAB & TAB & "<ImponibileImporto>" & ControlloDecimali(objREADER2.Item(2)).Replace(",", ".") & "</ImponibileImporto>" & vbCrLf

                                ' With MaxImponibile 0 and the outer rate 0, the subtracted term
                                ' is 0, so the element is the summed Imposta divided by 10000. For
                                ' example, a sum of 220 gives 0.022 before ControlloDecimali.
                                xml &= TAB & TAB & TAB & TAB & "<Imposta>" & ControlloDecimali((objREADER2.Item(3) - (MaxImponibile / 100 * objREADER.Item(0))) / 10000).Replace(",", ".") & "</Imposta>" & vbCrLf

                                ' As for non-zero rates, the first row of this nature supplies
                                ' EsigibilitaIVA and RifNormativa.
                                VARcomando = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & objREADER1.Item(0).ToString.Replace("'", "''") & "'"
                                objCMD = New OleDb.OleDbCommand(VARcomando, objConnectionFTPA)
                                objREADER3 = objCMD.ExecuteReader()
                                objREADER3.Read()
                                If objREADER3.Item(0) <> "" Then
                                    xml &= TAB & TAB & TAB & TAB & "<EsigibilitaIVA>" & objREADER3.Item(0) & "</EsigibilitaIVA>" & vbCrLf
                                End If
                                If objREADER3.Item(1) <> "" Then
                                    xml &= TAB & TAB & TAB & TAB & "<RiferimentoNormativo>" & objREADER3.Item(1) & "</RiferimentoNormativo>" & vbCrLf
                                End If

                                ' Inner readers are closed on every iteration, so the next nature
                                ' can reuse the same variables.
                                objREADER3.Close()
                                objREADER2.Close()
                            Next
                            objREADER1.Close()
                        End If
                    End If
                    xml &= TAB & TAB & TAB & "</DatiRiepilogo>" & vbCrLf
                Next
                objREADER.Close()
            End If
            Finally
            ' Closed innermost first, then the connection. The IsNot Nothing checks cover readers
            ' never created when a branch is skipped or an earlier step throws.
            If objREADER3 IsNot Nothing AndAlso Not objREADER3.IsClosed Then objREADER3.Close()
            If objREADER2 IsNot Nothing AndAlso Not objREADER2.IsClosed Then objREADER2.Close()
            If objREADER1 IsNot Nothing AndAlso Not objREADER1.IsClosed Then objREADER1.Close()
            If objREADER IsNot Nothing AndAlso Not objREADER.IsClosed Then objREADER.Close()
            If objConnectionFTPA.State = ConnectionState.Open Then
                objConnectionFTPA.Close()
            End If
            End Try
        End If
        xml &= TAB & TAB & "</DatiBeniServizi>" & vbCrLf
        xml &= TAB & TAB & "<DatiPagamento>" & vbCrLf
        xml &= TAB & TAB & TAB & "<CondizioniPagamento>" & CodCondizioniPagamento & "</CondizioniPagamento>" & vbCrLf
        xml &= TAB & TAB & TAB & "<DettaglioPagamento>" & vbCrLf
        xml &= TAB & TAB & TAB & TAB & "<ModalitaPagamento>" & CodPagamento & "</ModalitaPagamento>" & vbCrLf
        Try
            TotaleFattura = 0
            ' Adds the four DataGridView2 taxable cells, the cassa, and the four Imposta slots,
            ' then subtracts the withholding. With both boxes checked: 100 + 4 + 22.88 − 20 =
            ' 106.88. Slot 4 is never added, and zero-rate summary taxes do not enter the array.
            For i = 0 To 3 Step 1
                TotaleFattura = TotaleFattura + DataGridView2.Item(0, i).Value
            Next
            ' VARCassaPrev is added only when CheckBox10 is checked.
            If CheckBox10.Checked Then TotaleFattura = TotaleFattura + VARCassaPrev
            For w = 0 To 3 Step 1
                TotaleFattura = TotaleFattura + Imposta(w)
            Next

            ' The withholding is subtracted only when CheckBox2 is checked, although
            ' RitenutaAcconto is parsed regardless.
            If CheckBox2.Checked Then TotaleFattura = TotaleFattura - RitenutaAcconto
            xml &= TAB & TAB & TAB & TAB & "<ImportoPagamento>" & ControlloDecimali(TotaleFattura.ToString).Replace(",", ".") & "</ImportoPagamento>" & vbCrLf
        Catch erro As Exception
            ' Any failure, such as an empty or non-numeric grid cell, writes 0.00 instead of
            ' stopping the preview.
            xml &= TAB & TAB & TAB & TAB & "<ImportoPagamento>0.00</ImportoPagamento>" & vbCrLf
        End Try

        ' The IBAN is written only when it is exactly 27 characters; any other length leaves the
        ' element out without notice.
        If TextBox196.Text <> "" And TextBox196.TextLength = 27 Then
            xml &= TAB & TAB & TAB & TAB & "<IBAN>" & TextBox196.Text & "</IBAN>" & vbCrLf
        End If
        xml &= TAB & TAB & TAB & "</DettaglioPagamento>" & vbCrLf
        xml &= TAB & TAB & "</DatiPagamento>" & vbCrLf

        xml &= TAB & "</FatturaElettronicaBody>" & vbCrLf
        xml &= "</p:FatturaElettronica>" & vbCrLf
        ' Both the field and the box end up holding the same finished text.
        VARTextBox172 = xml
        TextBox172.Text = VARTextBox172
    End Sub

End Class
