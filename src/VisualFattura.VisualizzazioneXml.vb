' Builds the XML text of an Italian FatturaElettronica v1.2 invoice (format FPR12) by string
' concatenation and shows it in TextBox172. Issuer data come from the Mio helper functions and
' CalcolaProgressivo, customer data from the form's text boxes, and one DettaglioLinee block comes
' from each row of DataGridView1. The VAT summary is built by copying the grid rows into the
' DatiRiepilogoLinee table of a local Access database and then querying it per distinct rate. For
' non-zero rates, the taxable amount and the rate are read from DataGridView2 at a row index found
' by matching the rate against IVA1 to IVA4 on the Principale form.
Imports MySql.Data.MySqlClient
Imports System.Text
Imports System.Xml
Imports System.Data.OleDb

Partial Public Class VisualFattura
    Inherits System.Windows.Forms.Form

    Private Sub VisualizzazioneXML()
        ' The Access file FTPADB.mdb must sit next to the executable; the Jet 4.0 OLEDB provider
        ' only loads in a 32-bit process.
        Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Application.StartupPath() + "\FTPADB.mdb;Persist Security Info=False"
        Dim objConnectionAccess As New OleDb.OleDbConnection(ConnectionString)

        Dim str_XML_FPR12 As String = ""
        ' Tabs only indent the output for readability; the nesting depth is set by how many Spazio
        ' precede each tag and has no effect on the XML structure.
        Dim Spazio As String = vbTab
        ' The same value feeds both the root versione attribute and FormatoTrasmissione, each
        ' prefixed with F, giving "FPR12" in both places.
        Dim Versione As String = "PR12"

        str_XML_FPR12 = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & "<p:FatturaElettronica xsi:schemaLocation=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & "fatturaordinaria_v1.2.xsd "" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & "xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2""" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & "xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" versione=""F" & Versione & """>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & "<FatturaElettronicaHeader>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "<DatiTrasmissione>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<IdTrasmittente>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdPaese>IT</IdPaese>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdCodice>" & MioCF() & "</IdCodice>" & vbCrLf   'CF DITTA ANZICHE' PIVA
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</IdTrasmittente>" & vbCrLf
        ' The progressive number comes from CalcolaProgressivo, which is called once per build of
        ' the XML.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<ProgressivoInvio>" & CalcolaProgressivo() & "</ProgressivoInvio>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<FormatoTrasmissione>F" & Versione & "</FormatoTrasmissione>" & vbCrLf
        ' The recipient code is fixed at seven zeros, so no routing code from the form is used.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<CodiceDestinatario>0000000</CodiceDestinatario>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "</DatiTrasmissione>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "<CedentePrestatore>" & vbCrLf

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<DatiAnagrafici>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdFiscaleIVA>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdPaese>IT</IdPaese>" & vbCrLf
        ' The issuer's VAT id block reuses MioCF, the same value written to IdTrasmittente above.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdCodice>" & MioCF() & "</IdCodice>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "</IdFiscaleIVA>" & vbCrLf

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Anagrafica>" & vbCrLf
        ' An ampersand in the issuer name is replaced with the letter e instead of being escaped,
        ' so the raw value never breaks the XML on that character.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & Spazio & "<Denominazione>" & MioDenominazione().Replace("&", "e") & "</Denominazione>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "</Anagrafica>" & vbCrLf
        ' The fiscal regime is fixed at RF18 for every invoice.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<RegimeFiscale>RF18</RegimeFiscale>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</DatiAnagrafici>" & vbCrLf

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<Sede>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Indirizzo>" & MioVia() & "</Indirizzo>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<NumeroCivico>" & MioNciv() & "</NumeroCivico>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<CAP>" & MioCAP() & "</CAP>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Comune>" & MioComune() & "</Comune>" & vbCrLf
        ' Parentheses are stripped so that a value stored as "(MI)" is written as "MI".
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Provincia>" & MioProvincia().Replace("(", "").Replace(")", "") & "</Provincia>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Nazione>IT</Nazione>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</Sede>" & vbCrLf

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "</CedentePrestatore>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "<CessionarioCommittente>" & vbCrLf


        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<DatiAnagrafici>" & vbCrLf

        ' When the VAT number box has text, the customer is identified by IdFiscaleIVA with
        ' country IT; otherwise only the fiscal code from TextBox9 is written, even if it is
        ' empty.
        If TextBox8.Text <> "" Then 'P_iva
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdFiscaleIVA>" & vbCrLf
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdPaese>IT</IdPaese>" & vbCrLf
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & Spazio & "<IdCodice>" & TextBox8.Text & "</IdCodice>" & vbCrLf
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "</IdFiscaleIVA>" & vbCrLf
        Else

            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<CodiceFiscale>" & TextBox9.Text & "</CodiceFiscale>" & vbCrLf

        End If

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Anagrafica>" & vbCrLf
        ' Surname and name are joined with a space and escaped with SecurityElement.Escape, so
        ' characters such as & and < become entities.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & Spazio & "<Denominazione>" & System.Security.SecurityElement.Escape(TextBox19.Text + " " + TextBox21.Text) & "</Denominazione>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "</Anagrafica>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</DatiAnagrafici>" & vbCrLf

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<Sede>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Indirizzo>" & TextBox4.Text & "</Indirizzo>" & vbCrLf
        ' The street number element is optional and is left out entirely when TextBox5 is empty.
        If TextBox5.Text <> "" Then
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<NumeroCivico>" & TextBox5.Text & "</NumeroCivico>" & vbCrLf
        End If
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<CAP>" & TextBox7.Text & "</CAP>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Comune>" & TextBox3.Text & "</Comune>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Provincia>" & TextBox22.Text.Replace("(", "").Replace(")", "") & "</Provincia>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Nazione>IT</Nazione>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</Sede>" & vbCrLf

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "</CessionarioCommittente>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & "</FatturaElettronicaHeader>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & "<FatturaElettronicaBody>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "<DatiGenerali>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<DatiGeneraliDocumento>" & vbCrLf
        ' The document type is always TD01 and the currency EUR.
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<TipoDocumento>TD01</TipoDocumento>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Divisa>EUR</Divisa>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Data>" & DataFtPr() & "</Data>" & vbCrLf
        ' The invoice number joins three combo values with slashes, so values "7", "B" and "C"
        ' produce "7/B/C".
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Numero>" & ComboBox7.Text & "/" + ComboBox1.Text & "/" + ComboBox11.Text & "</Numero>" & vbCrLf
        Dim ImportoTotaleDocumento As Double
        Dim Arrotondamento As Double
        Try
            ImportoTotaleDocumento = "0.00"
        Catch ex As Exception
            ImportoTotaleDocumento = 0
        End Try
        Try
            Arrotondamento = "0.00"
        Catch ex As Exception
            Arrotondamento = 0
        End Try
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</DatiGeneraliDocumento>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "</DatiGenerali>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "<DatiBeniServizi>" & vbCrLf

        Dim i As Integer
        ' Each grid row becomes one DettaglioLinee; with zero rows the body has an empty
        ' DatiBeniServizi and no summary.
        For i = 0 To DataGridView1.RowCount - 1
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<DettaglioLinee>" & vbCrLf
            ' Line numbers are 1-based, so grid row 0 becomes NumeroLinea 1.
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<NumeroLinea>" & Int(i + 1).ToString & "</NumeroLinea>" & vbCrLf
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Descrizione>" & System.Security.SecurityElement.Escape(Convert.ToString(DataGridView1.Item(3, i).Value)) & "</Descrizione>" & vbCrLf
            ' Column 1 holds the quantity as text; a comma decimal such as "2,5" is written as
            ' "2.5".
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Quantita>" & DataGridView1.Item(1, i).Value.Replace(",", ".") & "</Quantita>" & vbCrLf
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<UnitaMisura>" & DataGridView1.Item(0, i).Value & "</UnitaMisura>" & vbCrLf

            ' The unit price is derived as the row total in column 5 divided by the quantity in
            ' column 1, with dots turned into commas before the implicit conversion to Double,
            ' which relies on a comma-decimal culture: "10.50" and "3" become 10,50 / 3 = 3.5.
            Dim ImpPrezzoUnitario As Double = ((DataGridView1.Item(5, i).Value.ToString.Replace(".", ",") * 1) / (DataGridView1.Item(1, i).Value.ToString.Replace(".", ",") * 1)) * 1
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<PrezzoUnitario>" & ControlloDecimali(ImpPrezzoUnitario.ToString).Replace(",", ".") & "</PrezzoUnitario>" & vbCrLf
            ' The row total in column 5 is written unchanged as PrezzoTotale; a zero quantity in
            ' column 1 makes the division above fail or give an infinite value.
            Dim Ricavo As Double = DataGridView1.Item(5, i).Value
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<PrezzoTotale>" & ControlloDecimali(Ricavo.ToString).Replace(",", ".") & "</PrezzoTotale>" & vbCrLf
            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<AliquotaIVA>" & ControlloDecimali(DataGridView1.Item(6, i).Value).Replace(",", ".") & "</AliquotaIVA>" & vbCrLf
            ' Natura, taken from column 10, is written only when the rate cell text is exactly
            ' "0.00"; a value such as "0" does not match.
            If DataGridView1.Item(6, i).Value = "0.00" Then
                str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Natura>" & DataGridView1.Item(10, i).Value & "</Natura>" & vbCrLf
            End If

            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</DettaglioLinee>" & vbCrLf
        Next i

        ' This "S" is what gets stored in the EsigibilitaIVA column of every summary row inserted
        ' below.
        Dim SpeseAccessorieNegative1 As String = "S"

        Dim RicavoMerce As Double = 0
        ' Both arrays have five slots, indexes 0 to 4, while the rate mapping below picks only
        ' indexes 0 to 3.
        Dim VATT(4) As Double
        Dim VAT2(4) As Double
        ' The database is touched only when the grid has rows; the Finally block closes the
        ' connection even when a query throws, but the exception still propagates and TextBox172
        ' is then not updated.
        If DataGridView1.RowCount > 0 Then
            If objConnectionAccess.State = ConnectionState.Closed Then
                objConnectionAccess.Open()
            End If
            Try
            'rimuovo dati dalla tabella di appoggio
            Dim str As String = "DELETE * FROM DatiRiepilogoLinee"
            Dim sqlcommand As New OleDbCommand(str, objConnectionAccess)
            ' The DELETE is run through ExecuteScalar; the returned value is not used for anything
            ' afterwards.
            Dim adp As OleDbDataAdapter = sqlcommand.ExecuteScalar()
            Dim RicavoTot As Double
            For i = 0 To DataGridView1.RowCount - 1
                RicavoTot = DataGridView1.Item(5, i).Value
                'Ricavo x linea
                str = "INSERT INTO DatiRiepilogoLinee (ID_Riga,ID_Fattura,NumLinea,IVA,Natura,SpeseAccessorie,Arrotondamento,Imponibile,Imposta,EsigibilitaIVA,RifNormativa) VALUES "
                ' Each row is stored with ID_Fattura 1, an empty Natura, zero expenses and
                ' rounding, Imponibile from column 5 and Imposta as column 8 divided by 100 times
                ' the rate in column 6, so 200 at 22 gives 44. The rate cell is inserted unquoted,
                ' so its text must be a valid numeric SQL literal.
                str = str & "(" & CStr(i) & ",1," & Int(i + 1).ToString & "," & DataGridView1.Item(6, i).Value & ",'',0,0," & ControlloDecimali(RicavoTot).Replace(",", ".") & "," & ControlloDecimali(DataGridView1.Item(8, i).Value / 100 * DataGridView1.Item(6, i).Value).Replace(",", ".") & ",'" & SpeseAccessorieNegative1 & "','')"
                sqlcommand = New OleDbCommand(str, objConnectionAccess)
                adp = sqlcommand.ExecuteScalar()
            Next

            'ciclo tabella riepilogo linee
            str = "SELECT count(*) FROM DatiRiepilogoLinee"
            Dim command = New OleDbCommand((str), objConnectionAccess)
            Dim rdr As OleDbDataReader = command.ExecuteReader()
            Dim RigheConteggio As Integer
            rdr.Read()
            ' The total row count only decides whether any summary is built; it equals the grid
            ' row count when every insert succeeded.
            RigheConteggio = rdr(0)
            rdr.Close()
            If RigheConteggio > 0 Then
                ' ps is the number of distinct rates, which fixes how many DatiRiepilogo blocks
                ' are emitted and how many rows are read from rdr1.
                str = "SELECT count(*) FROM (Select distinct(IVA) FROM DatiRiepilogoLinee)"
                Dim command2 = New OleDbCommand((str), objConnectionAccess)
                Dim rdr2 As OleDbDataReader = command2.ExecuteReader()
                rdr2.Read()
                Dim ps As Integer = rdr2(0)
                rdr2.Close()
                ' y counts zero-rate rows and gates the Natura grouping in the zero-rate branch.
                str = "SELECT count(*) FROM DatiRiepilogoLinee WHERE IVA=0"
                Dim command3 = New OleDbCommand((str), objConnectionAccess)
                Dim rdr3 As OleDbDataReader = command3.ExecuteReader()
                rdr3.Read()
                Dim y As Integer = rdr3(0)
                rdr3.Close()
                ' VAT99 stays all zeros, so each VATT entry below ends up equal to the
                ' DataGridView2 value alone.
                Dim VAT99(4) As Double
                For j = 0 To 4 Step 1
                    VAT99(j) = 0
                Next
                For i = 0 To 4 Step 1
                    VATT(i) = 0
                Next
                str = "SELECT distinct(IVA) FROM DatiRiepilogoLinee"
                Dim command1 = New OleDbCommand(str, objConnectionAccess)
                Dim rdr1 As OleDbDataReader = command1.ExecuteReader()
                ' Each iteration reads exactly one distinct rate, and since ps matches the number
                ' of distinct rows every Read returns a row.
                For i = 0 To ps - 1 Step 1

                    str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "<DatiRiepilogo>" & vbCrLf

                    rdr1.Read()
                    Dim c As Integer = 0
                    If rdr1(0) <> 0 Then
                        ' The rate is compared with the text of IVA1 to IVA4 on the Principale
                        ' form to pick the DataGridView2 row index; when none matches, c stays 0
                        ' and the first row's figures are used.
                        Select Case rdr1(0)
                            Case My.Forms.Principale.IVA1.Text
                                c = 0
                            Case My.Forms.Principale.IVA2.Text
                                c = 1
                            Case My.Forms.Principale.IVA3.Text
                                c = 2
                            Case My.Forms.Principale.IVA4.Text
                                c = 3
                        End Select

                        ' Column 0 of DataGridView2 at row c is taken as the taxable amount for
                        ' this rate.
                        VATT(c) = (DataGridView2.Item(0, c).Value * 1) + (VAT99(c) * 1)
                        ' Column 1 holds the rate with a percent sign, stripped before use; 100
                        ' taxable at "22%" gives 100 / 100 * 22 = 22.00, with halves rounded away
                        ' from zero.
                        VAT2(c) = ControlloDecimali(Math.Round((VATT(c) / 100) * (DataGridView2.Item(1, c).Value.ToString.Replace("%", "")), 2, MidpointRounding.AwayFromZero))

                        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<AliquotaIVA>" & ControlloDecimali(rdr1(0)).Replace(",", ".") & "</AliquotaIVA>" & vbCrLf
                        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<ImponibileImporto>" & ControlloDecimali(VATT(c).ToString).Replace(",", ".") & "</ImponibileImporto>" & vbCrLf 'Imponibile iva 20/10/4
                        ' The tax is recomputed with the same formula as VAT2 rather than read
                        ' from the array.
                        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Imposta>" & ControlloDecimali(Math.Round((VATT(c) / 100) * (DataGridView2.Item(1, c).Value.ToString.Replace("%", "")), 2, MidpointRounding.AwayFromZero)).Replace(",", ".") & "</Imposta>" & vbCrLf

                        ' Only the first stored row for this rate is read, so its EsigibilitaIVA
                        ' and RifNormativa stand for the whole rate; with the rows inserted above,
                        ' this gives "S" and an empty reference.
                        str = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=" & rdr1(0)
                        Dim command4 = New OleDbCommand((str), objConnectionAccess)
                        Dim rdr4 As OleDbDataReader = command4.ExecuteReader()
                        rdr4.Read()
                        'EsigibilitaIVA facoltativo
                        If rdr4(0) <> ("") Then
                            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<EsigibilitaIVA>" & rdr4(0) & "</EsigibilitaIVA>" & vbCrLf
                        End If
                        'RiferimentoNormativo facoltativo
                        If rdr4(1) <> ("") Then
                            str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<RiferimentoNormativo>" & rdr4(1) & "</RiferimentoNormativo>" & vbCrLf
                        End If
                        rdr4.Close()


                    Else
                        ' Zero-rate rows are summarised per distinct Natura, with their stored
                        ' amounts summed per group.
                        If y > 0 Then
                            str = "SELECT count(*) FROM (Select distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0)"
                            Dim command6 = New OleDbCommand((str), objConnectionAccess)
                            Dim rdr6 As OleDbDataReader = command6.ExecuteReader()
                            rdr6.Read()
                            Dim Costanti As Integer = rdr6(0)
                            rdr6.Close()
                            str = "SELECT distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0"
                            Dim command7 = New OleDbCommand(str, objConnectionAccess)
                            Dim rdr7 As OleDbDataReader = command7.ExecuteReader()
                            For q = 0 To Costanti - 1 Step 1
                                rdr7.Read()
                                'SpeseAccessorie,Arrotondamento,Imponibile,Imposta
                                str = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" + rdr7(0).ToString.Replace("'", "''") + "'"
                                Dim command8 = New OleDbCommand((str), objConnectionAccess)
                                Dim rdr8 As OleDbDataReader = command8.ExecuteReader()
                                rdr8.Read()
                                'Aliquota IVA (0.00)
                                str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<AliquotaIVA>0.00</AliquotaIVA>" & vbCrLf
                                str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Natura>" & rdr7(0) & "</Natura>" & vbCrLf
                                ' The taxable amount for this nature is the summed Imponibile
                                ' column.
                                str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<ImponibileImporto>" & ControlloDecimali(rdr8(2)).Replace(",", ".") & "</ImponibileImporto>" & vbCrLf
                                ' The tax starts from the summed Imposta column; the subtracted
                                ' term is zero here because RicavoMerce stays 0 and the rate in
                                ' this branch is 0.
                                str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<Imposta>" & ControlloDecimali((rdr8(3) - (RicavoMerce / 100) * rdr1(0)) / 10000).Replace(",", ".") & "</Imposta>" & vbCrLf

                                'EsigibilitaIVA facoltativo
                                str = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" + rdr7(0).ToString.Replace("'", "''") + "'"
                                Dim command4 = New OleDbCommand((str), objConnectionAccess)
                                Dim rdr4 As OleDbDataReader = command4.ExecuteReader()
                                rdr4.Read()
                                If rdr4(0) <> ("") Then
                                    str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<EsigibilitaIVA>" & rdr4(0) & "</EsigibilitaIVA>" & vbCrLf
                                End If
                                If rdr4(1) <> ("") Then
                                    str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & Spazio & "<RiferimentoNormativo>" & rdr4(1) & "</RiferimentoNormativo>" & vbCrLf
                                End If
                                rdr4.Close()
                                rdr8.Close()
                            Next
                            rdr7.Close()
                        End If
                    End If

                    ' Every distinct rate, zero or not, gets its own DatiRiepilogo wrapper, so a
                    ' zero-rate entry places all its Natura groups inside one wrapper.
                    str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & Spazio & Spazio & "</DatiRiepilogo>" & vbCrLf

                Next
                ' The distinct-rate reader is closed only after all nested queries have been run
                ' and their readers closed.
                rdr1.Close()
            End If
            Finally
            If objConnectionAccess.State = ConnectionState.Open Then
                objConnectionAccess.Close()

            End If
            End Try

        End If

        str_XML_FPR12 = str_XML_FPR12 & Spazio & Spazio & "</DatiBeniServizi>" & vbCrLf
        str_XML_FPR12 = str_XML_FPR12 & Spazio & "</FatturaElettronicaBody>" & vbCrLf

        ' The root element is closed here, so the text is complete only once every section above
        ' has been appended.
        str_XML_FPR12 = str_XML_FPR12 & "</p:FatturaElettronica>" & vbCrLf

        Dim Mio_XML_F As String = ""
        Mio_XML_F = str_XML_FPR12

        ' The finished XML is only displayed here; nothing in this method saves it to disk.
        TextBox172.Text = Mio_XML_F
        ' objConnection is a connection held at class level, separate from the Access connection
        ' used above, and is closed here if it was left open.
        If objConnection.State = ConnectionState.Open Then
            objConnection.Close()
        End If

    End Sub

End Class
