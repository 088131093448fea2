' Turns the invoice on the form into an indented plain-text preview, reading form controls, the
' detail grids and a scratch table reached through objConnectionFTPA. The fixed party sections
' come first: transmission, supplier, optional fiscal representative, customer and optional
' intermediary. Then, for each document row, every detail grid is scanned in full and only rows
' whose key matches the document are used. The VAT summary is not added up in memory. The
' document's lines are written to the scratch table and summed there with SQL, grouped by rate
' and, for zero rate, by Natura. UNO and ValoreTemp are not declared in this method and outlive
' it, so each section resets UNO before it relies on it.
Imports System.Data.OleDb

Partial Public Class FatturePR12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole preview text from the form fields and the detail grids, one block per row
    ''' of DataGridView1, and assigns it to VARTextbox2 at the end. While DataGridView2 has rows, it
    ''' also rewrites the DatiRiepilogoLinee table once per document and reads the VAT summary back
    ''' from it.
    ''' </summary>
    Private Sub VisualizzazioneCiaro()
        ' The boxes below reach both previews (this one and VisualizzazioneXML) through these copies.
        VARCombobox2 = ComboBox2.Text : VARCombobox4 = ComboBox4.Text : VARCombobox5 = ComboBox5.Text
        ' These copies are taken fresh on each call. VARCombobox1 and VARCombobox3, used in the
        ' transmission and supplier sections, are not among them, so they carry whatever value
        ' they already hold.
        VARCombobox6 = ComboBox6.Text : VARCombobox7 = ComboBox7.Text : VARCombobox8 = ComboBox8.Text
        VARCombobox9 = ComboBox9.Text : VARCombobox10 = ComboBox10.Text : VARCombobox34 = ComboBox34.Text
        ' Indice is set from the document loop counter, and every read of DataGridView1 for the
        ' current document goes through it.
        Dim Indice As Integer
        Dim I, J As Integer
        ' There is one array per reference grid: purchase orders, contracts, agreements, receipts
        ' and linked invoices. Each is resized for every document and records which identifiers of
        ' that document have already been printed.
        Dim ArrayLineeG As String()
        Dim ArrayLineeS As String()
        Dim ArrayLineeC As String()
        Dim ArrayLineeC2 As String()
        Dim ArrayLineeF As String()
        ' TMP7 receives the row count of the scratch summary table once this document's lines are
        ' inserted, and decides whether the summary section is written at all.
        Dim TMP7 As Integer
        Dim RS As OleDbDataReader = Nothing
        Dim CMD As OleDbCommand = Nothing
        ' Cont24 holds the key of the document being written, taken from column 1 of
        ' DataGridView1. Each detail grid is filtered by comparing its own column 1 with this
        ' value.
        Dim Cont24 As Integer = 0
        ' QueryString holds each SQL text in turn: the delete, the inserts, the counts, the
        ' distinct lists and the grouped sums. Only strings are stored in it.
        Dim QueryString As Object = Nothing
        ' RivalsaINPS and AliquotaCassa come from the cassa grid for the current document. They
        ' affect only the rate group whose rate equals AliquotaCassa.
        Dim RivalsaINPS, AliquotaCassa As Double
        ' I_IMP is 0 when a line has no adjustment rows, 1 when the last adjustment applied was
        ' SC, and 2 otherwise. Only whether it is zero matters for the insert.
        Dim I_IMP As Integer
        Dim CMD21 As OleDbCommand = Nothing
        Dim DA21 As OleDbDataAdapter = Nothing
        ' Somma2 is the running taxable amount of one line after its adjustments, and Somma5 the
        ' tax recomputed from it. Both are rebuilt for each line of the document.
        Dim Somma2, Somma5 As Double
        Dim Somma23 As Double
        Dim RS22, RS23, RS24 As OleDbDataReader
        Dim CMD22, CMD23, CMD24 As OleDbCommand
        ' ContAliquote bounds the loop over distinct rates, Cont23 counts zero-rate rows, and
        ' Cont22 is the loop counter over the distinct rates.
        Dim Cont22, Cont23, ContAliquote As Integer
        ' A1 and A2 carry the recomputed taxable amount and tax as dot-decimal text, ready to be
        ' placed into the INSERT statement.
        Dim A1, A2 As String
        Dim RS25, RS26, RS27 As OleDbDataReader
        Dim CMD25, CMD26, CMD27 As OleDbCommand

        ' CONT27 is the number of distinct Natura codes among zero-rate rows and bounds the Natura
        ' loop. Cont271 is its counter.
        Dim CONT27, Cont271 As Integer

        ' The whole preview is built in this one string by repeated concatenation. Each step
        ' creates a new string holding everything so far, so the cost grows with the length of the
        ' preview.
        Dim TestoVisualizzazione20 As String = ""
        Dim NumeroSoci As String = ""
        ' One indentation level is four spaces; deeper nesting repeats it.
        Dim Tab As String = "    "

        '################################################################################
        TestoVisualizzazione20 = "Dati relativi alla trasmissione" & vbNewLine
        ' The country prefix from the combo and the code from the text box are joined with nothing
        ' between them.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Identificativo del trasmittente: " & VARCombobox1 & TextBox3.Text & vbNewLine
        ' Any NNNNN text is stripped from the value, so a field still holding only that text
        ' prints empty.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Progressivo di invio: " & TextBox4.Text.Replace("NNNNN", "") & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Formato trasmissione: " & TextBox5.Text & vbNewLine
        ' TextBox6 is printed here and tested again a few lines below to decide whether the PEC
        ' contact is printed.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Codice Amministrazione desatinataria: " & TextBox6.Text & vbNewLine
        ' The optional contacts add a line only when their box has text. An empty box leaves out
        ' the label as well, not just the value.
        If TextBox7.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Contatto telefonico del trasmittente: " & TextBox7.Text & vbNewLine
        If TextBox8.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Contatto e-mail del trasmittente: " & TextBox8.Text & vbNewLine
        ' The PEC contact is printed only when the recipient code is exactly 0000000; with any
        ' other code it is left out even if TextBox209 has a value.
        If TextBox6.Text = "0000000" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Contatto PEC del trasmittente: " & TextBox209.Text & vbNewLine
        ' Each section closes with one blank line, so the next heading starts after a gap.
        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
        '################################################################################
        '################################################################################
        TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati del cedente/prestatore" & vbNewLine

        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Anagrafici" & vbNewLine
        ' The supplier identifier joins the country copy and the number with no separator: IT and
        ' 123 print as IT123.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo fiscale ai fini IVA: " & VARCombobox2 & TextBox11.Text & vbNewLine
        ' The tax code line appears only when TextBox12 has text. The VAT identifier above is
        ' printed unconditionally, even when both parts are empty.
        If TextBox12.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice fiscale: " & TextBox12.Text & vbNewLine
        ' Checked means a company, so only the name is printed; otherwise the person fields are
        ' printed, with title and EORI only when filled.
        If RadioButton1.Checked = True Then
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Denominazione: " & TextBox13.Text & vbNewLine
        Else
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nome: " & TextBox14.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cognome: " & TextBox15.Text & vbNewLine
            If TextBox16.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Titolo: " & TextBox16.Text & vbNewLine
            If TextBox17.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "codEORI: " & TextBox17.Text & vbNewLine
        End If
        ' The three professional register fields are tested one by one, so any of them can appear
        ' without the others.
        If TextBox18.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Albo professionale: " & TextBox18.Text & vbNewLine
        If TextBox19.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia albo: " & TextBox19.Text & vbNewLine
        If TextBox20.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero iscrizione albo: " & TextBox20.Text & vbNewLine
        ' Both an empty field and the AAAA-MM-GG placeholder count as no registration date.
        If TextBox21.Text <> "" And TextBox21.Text <> "AAAA-MM-GG" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data iscrizione albo: " & TextBox21.Text & vbNewLine
        ' The tax regime line has no emptiness test and is printed even when TextBox22 is blank.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Regime fiscale: " & TextBox22.Text & vbNewLine

        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati della sede" & vbNewLine
        ' Street and house number are joined by a bare comma: Via Roma and 5 print as Via Roma,5.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Indirizzo: " & TextBox23.Text & "," & TextBox24.Text & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "CAP: " & TextBox25.Text & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Comune: " & TextBox26.Text & vbNewLine
        ' The province is printed only for IT; for any other country it is left out, while the
        ' permanent establishment block below always prints it.
        If VARCombobox3 = "IT" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia: " & TextBox27.Text & vbNewLine
        ' The country line is printed for any country, while the province line just before it
        ' depends on this value being IT.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nazione: " & VARCombobox3 & vbNewLine
        ' When CheckBox4 is checked, all five establishment fields are printed, each even if its
        ' box is empty. When it is clear, nothing of the block appears.
        If CheckBox4.Checked = True Then
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Stabile Organizzazione" & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Indirizzo: " & TextBox28.Text & "," & TextBox29.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "CAP: " & TextBox30.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Comune: " & TextBox31.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia: " & TextBox32.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nazione: " & TextBox33.Text & vbNewLine
        End If
        ' The REA heading, office province and registration number depend only on CheckBox5. The
        ' share capital, partner and liquidation lines inside are reached only when this box is
        ' checked.
        If CheckBox5.Checked = True Then
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Iscrizione REA" & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia ufficio registro imprese: " & TextBox34.Text & vbNewLine
            ' The REA number is printed as typed, with no emptiness test, once the block is
            ' enabled.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero di iscrizione: " & TextBox35.Text & vbNewLine
            ' Share capital appears when any one of the three boxes is checked.
            If CheckBox6.Checked = True Or CheckBox7.Checked = True Or CheckBox8.Checked = True Then
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Capitale sociale: " & TextBox36.Text & vbNewLine
            End If
            If CheckBox8.Checked = True Then
                ' Only SC gets the single-partner label; every other value, including an empty
                ' one, is labeled as multi-partner. NumeroSoci serves as a scratch suffix for
                ' labels from here on.
                If VARCombobox4 = "SC" Then
                    NumeroSoci = " (socio unico)"
                Else
                    NumeroSoci = " (società pluripersonale)"
                End If
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero soci: " & VARCombobox4 & NumeroSoci & vbNewLine
            End If
            ' Only LN reads as not in liquidation; every other value, including an empty one, is
            ' labeled as in liquidation.
            If VARCombobox5 = "LN" Then
                NumeroSoci = " (non in liquidazione)"
            Else
                NumeroSoci = " (in stato di liquidazione)"
            End If
            ' The liquidation line is printed whenever the REA block is shown, because it sits
            ' outside the CheckBox8 test.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Stato di liquidazione: " & VARCombobox5 & NumeroSoci & vbNewLine
        End If
        ' These contact lines come after the REA block ends, so they are printed whatever
        ' CheckBox5 holds, each only when its own box has text.
        If TextBox37.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Contatto telefonico Sede: " & TextBox37.Text & vbNewLine
        If TextBox38.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Contatto fax Sede: " & TextBox38.Text & vbNewLine
        If TextBox39.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Contatto e-mail Sede: " & TextBox39.Text & vbNewLine
        If TextBox40.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Riferimento amministrazione: " & TextBox40.Text & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine

        '################################################################################
        '################################################################################

        If CheckBox1.Checked = True Then
            ' When CheckBox1 is clear, the whole fiscal representative section is skipped, heading
            ' and trailing blank line included.
            TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati del rappresentante fiscale" & vbNewLine

            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Anagrafici" & vbNewLine
            ' The VAT identifier joins the combo copy and the number with nothing between them, as
            ' in the supplier section.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo fiscale ai fini IVA: " & VARCombobox6 & TextBox43.Text & vbNewLine
            If TextBox44.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice Fiscale: " & TextBox44.Text & vbNewLine
            ' RadioButton3 chooses the company name over the person fields, the same way
            ' RadioButton1 does for the supplier.
            If RadioButton3.Checked = True Then
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Denominazione: " & TextBox45.Text & vbNewLine
            Else
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nome: " & TextBox46.Text & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cognome: " & TextBox47.Text & vbNewLine
                If TextBox48.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Titolo: " & TextBox48.Text & vbNewLine
                If TextBox49.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "codEORI: " & TextBox49.Text & vbNewLine
            End If
            ' The blank line sits inside the CheckBox1 block, so an unchecked box adds no empty
            ' line either.
            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine

        End If

        '################################################################################
        '################################################################################

        TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati del cessionario/committente" & vbNewLine

        ' The customer section has no enabling check box and is written for every preview.
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Anagrafici" & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo fiscale ai fini IVA: " & VARCombobox7 & TextBox56.Text & vbNewLine
        If TextBox55.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice Fiscale: " & TextBox55.Text & vbNewLine
        ' RadioButton5 selects the company name. Otherwise name and surname are printed
        ' unconditionally, while title and EORI are printed only when filled.
        If RadioButton5.Checked = True Then
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Denominazione: " & TextBox54.Text & vbNewLine
        Else
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nome: " & TextBox53.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cognome: " & TextBox52.Text & vbNewLine
            If TextBox51.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Titolo: " & TextBox51.Text & vbNewLine
            If TextBox50.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "codEORI: " & TextBox50.Text & vbNewLine
        End If

        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati della sede" & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Indirizzo: " & TextBox63.Text & "," & TextBox62.Text & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "CAP: " & TextBox61.Text & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Comune: " & TextBox60.Text & vbNewLine
        ' The province is printed only when the refreshed customer country copy is exactly IT.
        If VARCombobox8 = "IT" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia: " & TextBox59.Text & vbNewLine
        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nazione: " & VARCombobox8 & vbNewLine
        ' This blank line comes before the optional establishment and representative blocks.
        ' Neither of those adds one of its own, so whatever heading follows comes directly after
        ' them.
        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
        ' When CheckBox29 is checked, all six establishment fields are printed, with no emptiness
        ' tests.
        If CheckBox29.Checked = True Then
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati dello Stabile Organizzativo" & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Indirizzo: " & TextBox215.Text & "," & TextBox214.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "CAP: " & TextBox213.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Comune: " & TextBox212.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia: " & TextBox211.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nazione: " & TextBox210.Text & vbNewLine
        End If
        If CheckBox30.Checked = True Then
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati del Rappresentante Fiscale" & vbNewLine
            ' Unlike the parties above, the customer's representative prints country and code on
            ' separate lines instead of one joined identifier.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Paese: " & TextBox223.Text & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice: " & TextBox222.Text & vbNewLine
            ' RadioButton13 picks the company name. Otherwise only name and surname are printed,
            ' with no title or EORI lines in this block.
            If RadioButton13.Checked = True Then
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Denominazione: " & TextBox220.Text & vbNewLine
            Else
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nome: " & TextBox219.Text & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cognome: " & TextBox218.Text & vbNewLine
            End If
        End If
        '################################################################################
        '################################################################################
        If CheckBox3.Checked = True Then
            ' The intermediary section depends only on CheckBox3 and ends with its own blank line.
            TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati del terzo intermediario" & vbNewLine

            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Anagrafici" & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo fiscale ai fini IVA: " & VARCombobox9 & TextBox70.Text & vbNewLine
            If TextBox69.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice Fiscale: " & TextBox69.Text & vbNewLine
            If RadioButton7.Checked = True Then
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Denominazione: " & TextBox68.Text & vbNewLine
            Else
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nome: " & TextBox67.Text & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cognome: " & TextBox66.Text & vbNewLine
                If TextBox65.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Titolo: " & TextBox65.Text & vbNewLine
                If TextBox64.Text <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "codEORI: " & TextBox64.Text & vbNewLine
            End If
            ' The issuing-subject line belongs to the intermediary block, so it is printed only
            ' when CheckBox3 is checked.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Soggetto emittente: " & VARCombobox10 & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
        End If
        '################################################################################
        '################################################################################


        For IND = 0 To DataGridView1.RowCount - 1

            ' Column 1 of the document grid is the document key; every detail grid below is
            ' filtered by comparing its own column 1 with this value.
            Cont24 = 0
            ' Cont24 is an Integer, so the cell value is converted on assignment. A key that is
            ' not a whole number throws here and stops the whole preview.
            Cont24 = DataGridView1.Item(1, IND).Value

            ' Indice always equals IND inside this loop. The document fields below read row
            ' Indice, while the detail grids are matched through Cont24.
            Indice = IND
            TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati generali del documento" & vbNewLine
            ' Document type and currency come from columns 2 and 3 as stored, with no placeholder
            ' handling.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Tipologia documento: " & DataGridView1.Item(2, Indice).Value & vbNewLine
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Valuta importi: " & DataGridView1.Item(3, Indice).Value & vbNewLine
            ' The AAAA-MM-GG placeholder is removed, so a date left unfilled prints as blank.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Data documento: " & DataGridView1.Item(4, Indice).Value.ToString.Replace("AAAA-MM-GG", "") & vbNewLine
            ' A column 6 that is empty or a single space counts as no suffix, so the number is
            ' printed with two parts only.
            If DataGridView1.Item(6, Indice).Value = "" Or DataGridView1.Item(6, Indice).Value = " " Then
                ' The year is the first four characters of the date in column 4, so that text must
                ' be at least four characters long or Substring throws. Here the date is used as
                ' stored, without the placeholder removal applied a few lines above. Example:
                ' number 12 with suffix A prints as 12, the year and A joined by slashes.
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Numero documento: " & DataGridView1.Item(5, Indice).Value & "/" & DataGridView1.Item(4, Indice).Value.ToString.Substring(0, 4) & vbNewLine
            Else
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Numero documento: " & DataGridView1.Item(5, Indice).Value & "/" & DataGridView1.Item(4, Indice).Value.ToString.Substring(0, 4) & "/" & DataGridView1.Item(6, Indice).Value & vbNewLine
            End If

            ' The withholding block appears when column 7 has text. Columns 8 to 10 are then
            ' printed as stored, even if empty.
            If DataGridView1.Item(7, Indice).Value <> "" Then
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Ritenuta di acconto" & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Tipologia ritenuta: " & DataGridView1.Item(7, Indice).Value & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Importo ritenuta: " & DataGridView1.Item(8, Indice).Value & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Aliquota ritenuta: " & DataGridView1.Item(9, Indice).Value & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Causale ritenuta: " & DataGridView1.Item(10, Indice).Value & vbNewLine
            End If
            ' Column 11 both enables the stamp duty block and supplies its amount.
            If DataGridView1.Item(11, Indice).Value <> "" Then
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Bollo" & vbNewLine
                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Importo bollo: " & DataGridView1.Item(11, Indice).Value & vbNewLine
            End If

            '############################################################# CASSA 
            For II = 0 To DataGridView5.RowCount - 1
                ' Every cassa row of this document is printed, each as its own block.
                If DataGridView5.Item(1, II).Value = Cont24 Then
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Cassa Previdenziale" & vbNewLine
                    ' NumeroSoci is emptied, so the type line below carries no suffix left over
                    ' from an earlier section.
                    NumeroSoci = ""
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Tipologia: " & DataGridView5.Item(2, II).Value & NumeroSoci & vbNewLine
                    ' Amount and rate are printed as stored, with no test for zero.
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Importo: " & DataGridView5.Item(3, II).Value & vbNewLine
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Aliquota: " & DataGridView5.Item(4, II).Value & vbNewLine
                    ' The tests on 0.00 compare text, so only that exact spelling of zero is
                    ' treated as absent.
                    If DataGridView5.Item(5, II).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Imponibile: " & DataGridView5.Item(5, II).Value & vbNewLine
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Aliquota IVA: " & DataGridView5.Item(6, II).Value & vbNewLine
                    ' The withholding flag is printed for any text other than NO or empty, so a
                    ' value such as SI appears.
                    If DataGridView5.Item(7, II).Value <> "NO" And DataGridView5.Item(7, II).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Ritenuta: " & DataGridView5.Item(7, II).Value & vbNewLine
                    ' Natura is printed only when the VAT rate text is exactly 0.00.
                    If DataGridView5.Item(6, II).Value = "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Natura: " & DataGridView5.Item(8, II).Value & vbNewLine
                    If DataGridView5.Item(9, II).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Riferimento Amministrazione: " & DataGridView5.Item(9, II).Value & vbNewLine
                End If
            Next
            '############################################################



            '############################################################# SCONTO MAGGIORAZIONE
            UNO = 0
            ' UNO records whether the section heading was written, so it appears once however many
            ' rows of this document match.
            For II = 0 To DataGridView6.RowCount - 1
                ' Several matching rows each add their own type, percentage and amount lines under
                ' the single heading.
                If DataGridView6.Item(1, II).Value = Cont24 Then
                    If UNO = 0 Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Sconto/Maggiorazione" & vbNewLine
                    UNO = 1
                    ' SC is labeled as a discount. Every other value, including an empty one, is
                    ' labeled as a surcharge.
                    If DataGridView6.Item(2, II).Value = "SC" Then
                        NumeroSoci = " (sconto)"
                    Else
                        NumeroSoci = " (maggiorazione)"
                    End If
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Tipologia: " & DataGridView6.Item(2, II).Value & NumeroSoci & vbNewLine
                    ' Percentage and amount are each left out only when the text is exactly 0.00,
                    ' so one row can show either, both or neither.
                    If DataGridView6.Item(3, II).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Percentuale: " & DataGridView6.Item(3, II).Value & vbNewLine
                    If DataGridView6.Item(4, II).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Importo: " & DataGridView6.Item(4, II).Value & vbNewLine
                End If
            Next
            ' Cleared so the totals flags below start from zero.
            UNO = 0

            '##########################
            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
            ' In a single-line If, the statement after the colon belongs to the If, so UNO is set
            ' only when the field is actually printed.
            If DataGridView1.Item(12, Indice).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Importo totale documento: " & DataGridView1.Item(12, Indice).Value & vbNewLine : UNO = 1
            If DataGridView1.Item(13, Indice).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Arrotondamento: " & DataGridView1.Item(13, Indice).Value & vbNewLine : UNO = 1
            If DataGridView1.Item(14, Indice).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Causale: " & DataGridView1.Item(14, Indice).Value & vbNewLine : UNO = 1
            ' Column 15 only switches the Art.73 line on. Its content is not printed.
            If DataGridView1.Item(15, Indice).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Art.73" & vbNewLine : UNO = 1
            ' The blank separator follows only if at least one of the four totals fields above was
            ' printed.
            If UNO = 1 Then
                ' UNO is cleared again here so the reference blocks that follow start from 0.
                TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                UNO = 0
            End If

            '############################################################################
            '############################################################################
            '############################################################################
            If DataGridView7.RowCount > 0 Then
                ' ReDim with RowCount gives RowCount + 1 slots, indexed like the grid rows. Each
                ' slot keeps the identifier printed from that row, so a later row of this document
                ' with the same identifier in column 3 is skipped. The array is rebuilt for every
                ' document, so one identifier can appear again under another document.
                ReDim ArrayLineeG(DataGridView7.RowCount)
                ' Every slot that pairs with a grid row is cleared to empty text before any
                ' identifier is recorded.
                For IV = 0 To DataGridView7.RowCount - 1
                    ArrayLineeG(IV) = ""
                Next

                ' The outer scan covers every row of the grid and skips rows of other documents.
                For IV = 0 To DataGridView7.RowCount - 1
                    If DataGridView7.Item(1, IV).Value = Cont24 Then
                        ' UNO is reset for each candidate row and set by the inner scan when the
                        ' identifier was already printed for this document.
                        UNO = 0
                        For IV2 = 0 To DataGridView7.RowCount - 1
                            ' The unused slots hold "", so a row whose identifier is empty matches
                            ' them and is never printed.
                            If DataGridView7.Item(3, IV).Value = ArrayLineeG(IV2) Then UNO = 1
                        Next
                        If UNO = 0 Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati dell'Ordine di Acquisto" & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo ordine di acquisto: " & DataGridView7.Item(3, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data Ordine Acquisto: " & DataGridView7.Item(4, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Num Item Ordine Acquisto: " & DataGridView7.Item(5, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CUP Ordine Acquisto: " & DataGridView7.Item(6, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CIG Ordine Acquisto: " & DataGridView7.Item(7, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                            ' The identifier is stored at this row's own index. The duplicate scan
                            ' reads all slots, so the position does not matter, only that the
                            ' value is recorded.
                            ArrayLineeG(IV) = DataGridView7.Item(3, IV).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If
            '############################################################################
            If DataGridView8.RowCount > 0 Then
                ' Same rule as the purchase orders: one block per distinct identifier in column 3
                ' within this document.
                ReDim ArrayLineeS(DataGridView8.RowCount)
                For IV = 0 To DataGridView8.RowCount - 1
                    ArrayLineeS(IV) = ""
                Next

                For IV = 0 To DataGridView8.RowCount - 1
                    If DataGridView8.Item(1, IV).Value = Cont24 Then
                        UNO = 0
                        For IV2 = 0 To DataGridView8.RowCount - 1
                            If DataGridView8.Item(3, IV).Value = ArrayLineeS(IV2) Then UNO = 1
                        Next
                        If UNO = 0 Then
                            ' The contract grid uses the same column layout as the orders grid:
                            ' identifier in 3, then date, item number, CUP and CIG in 4 to 7.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati del Contratto" & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo Contratto: " & DataGridView8.Item(3, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data Contratto: " & DataGridView8.Item(4, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Num Item Contratto: " & DataGridView8.Item(5, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CUP Contratto: " & DataGridView8.Item(6, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CIG Contratto: " & DataGridView8.Item(7, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                            ArrayLineeS(IV) = DataGridView8.Item(3, IV).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If
            '############################################################################
            If DataGridView9.RowCount > 0 Then
                ' Same rule as the purchase orders: one block per distinct identifier in column 3
                ' within this document.
                ReDim ArrayLineeC(DataGridView9.RowCount)
                For IV = 0 To DataGridView9.RowCount - 1
                    ArrayLineeC(IV) = ""
                Next

                For IV = 0 To DataGridView9.RowCount - 1
                    If DataGridView9.Item(1, IV).Value = Cont24 Then
                        UNO = 0
                        For IV2 = 0 To DataGridView9.RowCount - 1
                            If DataGridView9.Item(3, IV).Value = ArrayLineeC(IV2) Then UNO = 1
                        Next
                        If UNO = 0 Then
                            ' Agreements follow the same layout and the same
                            ' one-block-per-identifier rule.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati della Convenzione" & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo Convenzione: " & DataGridView9.Item(3, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data Convenzione: " & DataGridView9.Item(4, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Num Item Convenzione: " & DataGridView9.Item(5, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CUP Convenzione: " & DataGridView9.Item(6, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CIG Convenzione: " & DataGridView9.Item(7, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                            ArrayLineeC(IV) = DataGridView9.Item(3, IV).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If
            '############################################################################
            If DataGridView10.RowCount > 0 Then
                ' Same rule as the purchase orders: one block per distinct identifier in column 3
                ' within this document.
                ReDim ArrayLineeC2(DataGridView10.RowCount)
                For IV = 0 To DataGridView10.RowCount - 1
                    ArrayLineeC2(IV) = ""
                Next

                For IV = 0 To DataGridView10.RowCount - 1
                    If DataGridView10.Item(1, IV).Value = Cont24 Then
                        UNO = 0
                        For IV2 = 0 To DataGridView10.RowCount - 1
                            If DataGridView10.Item(3, IV).Value = ArrayLineeC2(IV2) Then UNO = 1
                        Next
                        If UNO = 0 Then
                            ' Receipts follow the same layout and the same
                            ' one-block-per-identifier rule.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati della Ricezione" & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo Ricezione: " & DataGridView10.Item(3, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data Ricezione: " & DataGridView10.Item(4, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Num Item Ricezione: " & DataGridView10.Item(5, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CUP Ricezione: " & DataGridView10.Item(6, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CIG Ricezione: " & DataGridView10.Item(7, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                            ArrayLineeC2(IV) = DataGridView10.Item(3, IV).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If
            '############################################################################
            If DataGridView11.RowCount > 0 Then
                ' Same rule as the purchase orders: one block per distinct identifier in column 3
                ' within this document.
                ReDim ArrayLineeF(DataGridView11.RowCount)
                For IV = 0 To DataGridView11.RowCount - 1
                    ArrayLineeF(IV) = ""
                Next

                For IV = 0 To DataGridView11.RowCount - 1
                    If DataGridView11.Item(1, IV).Value = Cont24 Then
                        UNO = 0
                        For IV2 = 0 To DataGridView11.RowCount - 1
                            If DataGridView11.Item(3, IV).Value = ArrayLineeF(IV2) Then UNO = 1
                        Next
                        If UNO = 0 Then
                            ' This heading is followed by an extra blank line, unlike the other
                            ' reference blocks, so the linked invoice fields start after a gap.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati della Fattura Collegata" & vbNewLine & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Identificativo Fattura Collegata: " & DataGridView11.Item(3, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data Fattura Collegata: " & DataGridView11.Item(4, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Num Item Fattura Collegata: " & DataGridView11.Item(5, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CUP Fattura Collegata: " & DataGridView11.Item(6, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cod. CIG Fattura Collegata: " & DataGridView11.Item(7, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                            ArrayLineeF(IV) = DataGridView11.Item(3, IV).Value
                        End If
                        UNO = 0
                    End If
                Next
            End If
            ' Cleared so the SAL heading is written once for the first matching row of this
            ' document.
            UNO = 0
            '############################################################################ SAL
            If DataGridView12.RowCount > 0 Then
                ' Each matching SAL row prints its own phase reference followed by a blank line.
                ' The heading appears once.
                For IV = 0 To DataGridView12.RowCount - 1
                    If DataGridView12.Item(1, IV).Value = Cont24 Then
                        If UNO = 0 Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati SAL" & vbNewLine
                            UNO = 1
                        End If
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Riferimento Fase: " & DataGridView12.Item(2, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                    End If
                Next
            End If
            UNO = 0
            '############################################################################
            UNO = 0
            '############################################################################ DDT
            If DataGridView13.RowCount > 0 Then
                ' One DDT heading per document, then number, date and line reference for each
                ' matching row. Column 2 of this grid is not printed.
                For IV = 0 To DataGridView13.RowCount - 1
                    If DataGridView13.Item(1, IV).Value = Cont24 Then
                        If UNO = 0 Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati DDT" & vbNewLine
                            UNO = 1
                        End If
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero DDT: " & DataGridView13.Item(3, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data DDT: " & DataGridView13.Item(4, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Riferimento Numero Linea: " & DataGridView13.Item(5, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                    End If
                Next
            End If
            UNO = 0
            '############################################################################
            UNO = 0
            '############################################################################ Dati Vettore
            If DataGridView14.RowCount > 0 Then
                ' Each matching carrier row is printed in full under a single heading, with
                ' identifier country and code unconditional and the rest mostly conditional on
                ' text.
                For IV = 0 To DataGridView14.RowCount - 1
                    If DataGridView14.Item(1, IV).Value = Cont24 Then
                        If UNO = 0 Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Dati Trasporto (Vettore)" & vbNewLine
                            UNO = 1
                        End If
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "ID Paese: " & DataGridView14.Item(3, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "ID Codice: " & DataGridView14.Item(4, IV).Value & vbNewLine
                        ' A nonempty company name is printed instead of the name and surname.
                        If DataGridView14.Item(5, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice Fiscale: " & DataGridView14.Item(5, IV).Value & vbNewLine
                        If DataGridView14.Item(6, IV).Value <> "" Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Denominazione: " & DataGridView14.Item(6, IV).Value & vbNewLine
                        Else
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nome: " & DataGridView14.Item(7, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Cognome: " & DataGridView14.Item(8, IV).Value & vbNewLine
                        End If
                        If DataGridView14.Item(9, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Tiotolo: " & DataGridView14.Item(9, IV).Value & vbNewLine
                        If DataGridView14.Item(10, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice EORI: " & DataGridView14.Item(10, IV).Value & vbNewLine
                        ' Licence, vehicle, transport reason, package count and description are
                        ' each printed only when their column has text.
                        If DataGridView14.Item(11, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero licenza guida: " & DataGridView14.Item(11, IV).Value & vbNewLine
                        If DataGridView14.Item(12, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Mezzo di trasporto: " & DataGridView14.Item(12, IV).Value & vbNewLine
                        If DataGridView14.Item(13, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Causale Trasporto: " & DataGridView14.Item(13, IV).Value & vbNewLine
                        If DataGridView14.Item(14, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero Colli: " & DataGridView14.Item(14, IV).Value & vbNewLine
                        If DataGridView14.Item(15, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Descrizione: " & DataGridView14.Item(15, IV).Value & vbNewLine
                        ' The weight fields and the pickup and start times follow the same rule:
                        ' each appears only when its column is not empty.
                        If DataGridView14.Item(16, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Peso unità di misura: " & DataGridView14.Item(16, IV).Value & vbNewLine
                        If DataGridView14.Item(17, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Peso lordo: " & DataGridView14.Item(17, IV).Value & vbNewLine
                        If DataGridView14.Item(18, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Peso netto: " & DataGridView14.Item(18, IV).Value & vbNewLine
                        If DataGridView14.Item(19, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data e ora ritiro: " & DataGridView14.Item(19, IV).Value & vbNewLine
                        If DataGridView14.Item(20, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data inizio trasporto: " & DataGridView14.Item(20, IV).Value & vbNewLine
                        ' The delivery address block is printed only when a delivery type is
                        ' given, and then all its fields print even if empty.
                        If DataGridView14.Item(21, IV).Value <> "" Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Tipo Resa: " & DataGridView14.Item(21, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Indirizzo: " & DataGridView14.Item(22, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero Civico: " & DataGridView14.Item(23, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "CAP: " & DataGridView14.Item(24, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Comune: " & DataGridView14.Item(25, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Provincia: " & DataGridView14.Item(26, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Nazione: " & DataGridView14.Item(27, IV).Value & vbNewLine
                        End If
                        ' The delivery date and time are tested on their own, outside the delivery
                        ' address block.
                        If DataGridView14.Item(28, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data e ora consegna: " & DataGridView14.Item(28, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                    End If
                Next
            End If
            UNO = 0
            '############################################################################
            '############################################################################ Fattura Principale
            If DataGridView15.RowCount > 0 Then
                ' The main invoice block prints number and date from columns 2 and 3 of the first
                ' matching row.
                For IV = 0 To DataGridView15.RowCount - 1
                    If DataGridView15.Item(1, IV).Value = Cont24 Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Fattura Principale" & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Numero Fattura Principale: " & DataGridView15.Item(2, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data Fattura Principale: " & DataGridView15.Item(3, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                        ' Only the first matching row is used for each document.
                        Exit For
                    End If
                Next
            End If
            '#################################################################################################################################

            '################################################################################
            '################################################################################ LINEE

            Dim IntestazioneLinee As Integer = 0
            ' IntestazioneLinee is declared with an initializer inside the document loop, so it is
            ' 0 again for each document, and the lines heading appears once per document that has
            ' lines.
            For I = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Item(1, I).Value = Cont24 Then

                    If IntestazioneLinee = 0 Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati relativi alle linee di dettaglio della fornitura" & vbNewLine
                        IntestazioneLinee = 1
                    End If
                    ' The line number in column 3 is printed and also serves as the key that ties
                    ' article codes, adjustments and other data rows to this line.
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Nr. Linea: " & DataGridView2.Item(3, I).Value & vbNewLine
                    ' The description comes from column 5. Column 4 of the line grid is not
                    ' printed.
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Descrizione bene/servizio: " & DataGridView2.Item(5, I).Value & vbNewLine

                    '############################################################# ARTICOLI
                    For II = 0 To DataGridView3.RowCount - 1
                        ' Article codes are matched on the document key and the line number, since
                        ' column 2 of DataGridView3 holds the number taken from column 3 of the
                        ' line grid.
                        If DataGridView3.Item(1, II).Value = Cont24 And DataGridView3.Item(2, II).Value = DataGridView2.Item(3, I).Value Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Codice articolo" & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Tipologia codice articolo: " & DataGridView3.Item(3, II).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Valore codice articolo: " & DataGridView3.Item(4, II).Value & vbNewLine
                        End If
                    Next
                    '#############################################################
                    If DataGridView2.Item(6, I).Value <> "0.00" Then
                        ' Quantity and unit are printed together, and only when the quantity text
                        ' is not exactly 0.00. A unit entered without a quantity does not appear.
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Quantità: " & DataGridView2.Item(6, I).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Unità di misura: " & DataGridView2.Item(7, I).Value & vbNewLine
                    End If


                    ' The AAAA-MM-GG placeholder marks an unset period bound.
                    If DataGridView2.Item(8, I).Value <> "AAAA-MM-GG" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data inizio periodo di riferimento: " & DataGridView2.Item(8, I).Value & vbNewLine
                    ' Start and end of the reference period are tested separately, so either can
                    ' appear alone.
                    If DataGridView2.Item(9, I).Value <> "AAAA-MM-GG" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Data fine periodo di riferimento: " & DataGridView2.Item(9, I).Value & vbNewLine
                    ' The unit value is printed as stored, with no zero or placeholder test.
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Valore Unitario: " & DataGridView2.Item(10, I).Value & vbNewLine

                    ' UNO here marks whether this line's adjustment heading has been written.
                    UNO = 0

                    ' The amount becomes comma-decimal text because the arithmetic below converts
                    ' these strings to numbers under the current culture, which this expects to
                    ' use a comma. Example: "100.00" becomes "100,00", and one SC row of "10.00"
                    ' leaves 90.
                    ValoreTemp = DataGridView2.Item(11, I).Value.ToString.Replace(".", ",")
                    ' The whole adjustment grid is scanned for each line, and each matching row
                    ' both prints its fields and changes ValoreTemp.
                    For K = 0 To DataGridView16.RowCount - 1
                        ' Adjustment rows are matched on the document key and line number, the
                        ' same pairing used for the VAT summary below.
                        If DataGridView16.Item(1, K).Value = Cont24 And DataGridView16.Item(2, K).Value = DataGridView2.Item(3, I).Value Then

                            If UNO = 0 Then
                                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Sconto/Maggiorazione" & vbNewLine
                                UNO = 1
                            End If

                            ' Type, percentage and amount are printed as stored, even when the
                            ' percentage or amount is 0.00.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Tipo: " & DataGridView16.Item(3, K).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Percentuale(%): " & DataGridView16.Item(4, K).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Importo: " & DataGridView16.Item(5, K).Value & vbNewLine


                            If DataGridView16.Item(3, K).Value = "SC" Then
                                ' The * 1 binds to the amount only and turns its text into a
                                ' number, so the subtraction or addition below is numeric instead
                                ' of string joining. SC rows reduce the value; any other type
                                ' raises it.
                                ValoreTemp = ValoreTemp.ToString.Replace(".", ",") - DataGridView16.Item(5, K).Value.ToString.Replace(".", ",") * 1
                            Else
                                ValoreTemp = ValoreTemp.ToString.Replace(".", ",") + DataGridView16.Item(5, K).Value.ToString.Replace(".", ",") * 1
                            End If
                            ' Each adjustment row is followed by a blank line, so several rows on
                            ' one line appear as separate groups.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine

                        End If
                    Next

                    ' Cleared so the next line's adjustment heading starts fresh.
                    UNO = 0

                    ValoreTemp = ValoreTemp
                    ' With no adjustment row, the value passed is column 11 with its dot turned
                    ' into a comma. With adjustments, it is the arithmetic result converted to
                    ' text.
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Valore totale: " & NumeroConDecimali(ValoreTemp.ToString) & vbNewLine



                    ' The VAT percentage from column 12 is always printed for a matching line, and
                    ' the Natura line is added only when that text is exactly 0.00.
                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "IVA (%): " & DataGridView2.Item(12, I).Value & vbNewLine
                    If DataGridView2.Item(12, I).Value = "0.00" Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Natura : " & DataGridView2.Item(14, I).Value & vbNewLine
                    End If

                    ' The withholding and administration reference lines are each printed only
                    ' when their column has text.
                    If DataGridView2.Item(13, I).Value <> "" Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Ritenuta : " & DataGridView2.Item(13, I).Value & vbNewLine
                    End If
                    If DataGridView2.Item(15, I).Value <> "" Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Riferimento Amministrazione: " & DataGridView2.Item(15, I).Value & vbNewLine
                    End If

                End If

                TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                '############################################################################
                If DataGridView18.RowCount > 0 Then
                    ' UNO is cleared so the other-data heading is written once per line, before
                    ' its first matching row.
                    UNO = 0
                    For IV = 0 To DataGridView18.RowCount - 1
                        ' Rows are paired with the line the same way, on document key and line
                        ' number.
                        If DataGridView18.Item(1, IV).Value = Cont24 And DataGridView18.Item(2, IV).Value = DataGridView2.Item(3, I).Value Then
                            If UNO = 0 Then
                                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & "Altri Dati Gestionali" & vbNewLine
                                UNO = 1
                            End If

                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Tipo Dato: " & DataGridView18.Item(3, IV).Value & vbNewLine
                            If DataGridView18.Item(4, IV).Value <> "" Then
                                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Riferimento Testo: " & DataGridView18.Item(4, IV).Value & vbNewLine
                            End If
                            ' The number reference is left out only when it is exactly 0.00, and
                            ' the date reference only when it still holds the placeholder.
                            If DataGridView18.Item(5, IV).Value <> "0.00" Then
                                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Riferimento Numero: " & DataGridView18.Item(5, IV).Value & vbNewLine
                            End If
                            If DataGridView18.Item(6, IV).Value <> "AAAA-MM-GG" Then
                                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & Tab & Tab & "Riferimento Data: " & DataGridView18.Item(6, IV).Value & vbNewLine
                            End If
                        End If
                    Next
                End If
                UNO = 0
            Next
            '################################################################################
            '################################################################################

            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
            '################################################################################
            '################################################################################

            '############################################################################

            RivalsaINPS = 0
            ' Both values are reset for every document. Without a cassa row for the document they
            ' stay 0, so no contribution is added to any rate group.
            AliquotaCassa = 0
            ' The summary table is rebuilt whenever the line grid has rows; lines of other
            ' documents are skipped inside the loop below.
            If DataGridView2.RowCount > 0 Then

                ' Opened only when closed, because the connection is closed again after each
                ' document's summary and reopened for the next one.
                If objConnectionFTPA.State = ConnectionState.Closed Then
                    objConnectionFTPA.Open()
                End If

                ' Empties the summary table before this document's lines are inserted, so the rate
                ' totals read back below cover only the current document. Without it, rows left
                ' from the previous document in the loop would be summed again.
                QueryString = "DELETE * FROM DatiRiepilogoLinee"

                CMD21 = New OleDbCommand(QueryString, objConnectionFTPA)
                DA21 = CMD21.ExecuteScalar

                For I = 0 To DataGridView2.RowCount - 1
                    ' Reset for every line, so an adjustment found on one line does not switch the
                    ' next line to recomputed values.
                    I_IMP = 0
                    ' Only lines of the current document are inserted, so the table holds this
                    ' document's lines alone when the counts and sums run.
                    If DataGridView2.Item(1, I).Value = Cont24 Then
                        Somma23 = 0
                        ' Starts from the line's stored taxable amount in column 20 and applies
                        ' every matching row of DataGridView16 in turn: SC rows subtract, any
                        ' other type adds. I_IMP stays 0 when the line has no such rows, which
                        ' selects the stored values in the Else branch.
                        Somma2 = CDbl(DataGridView2.Item(20, I).Value.ToString.Replace(".", ","))
                        Somma5 = 0
                        For J = 0 To DataGridView16.RowCount - 1
                            ' A line and an adjustment row pair when document key and line number
                            ' agree: columns 1 and 3 of the line grid against columns 1 and 2 of
                            ' DataGridView16.
                            If DataGridView2.Item(1, I).Value = DataGridView16.Item(1, J).Value And DataGridView2.Item(3, I).Value = DataGridView16.Item(2, J).Value Then
                                ' Holds only the current adjustment row's amount; the running
                                ' total is kept in Somma2.
                                Somma23 = CDbl(DataGridView16.Item(5, J).Value.ToString.Replace(".", ","))
                                If DataGridView16.Item(3, J).Value = "SC" Then
                                    I_IMP = 1
                                    Somma2 = Somma2 - Somma23
                                Else
                                    I_IMP = 2
                                    Somma2 = Somma2 + Somma23
                                End If
                            End If
                        Next

                        For J = 0 To DataGridView5.RowCount - 1
                            If DataGridView2.Item(1, I).Value = DataGridView5.Item(1, J).Value Then
                                ' The cassa amount is converted from the cell under the current
                                ' culture. The rate on the next line goes through Val, which reads
                                ' a dot as the decimal point whatever the culture.
                                RivalsaINPS = DataGridView5.Item(3, J).Value
                                ' Val reads digits up to the first character it cannot use: 22.00
                                ' gives 22, and 22,5 gives 22, because reading stops at the comma.
                                AliquotaCassa = Val(DataGridView5.Item(6, J).Value.ToString)
                            End If
                        Next
                        ' Column 3 of the matching cassa row is divided by 100 here: an amount of
                        ' 40 becomes 0.4. When several cassa rows match the document, only the
                        ' last one read counts; with none, the value stays 0.
                        RivalsaINPS = RivalsaINPS / 100
                        ' The values follow this column list in order: ID_Riga from grid column 0,
                        ' ID_Fattura from 1, NumLinea from 3, IVA from 16, Natura from 17,
                        ' SpeseAccessorie from 18, Arrotondamento from 19, Imponibile and Imposta
                        ' from 20 and 21, EsigibilitaIVA from 22 and RifNormativa from 23.
                        QueryString = "INSERT INTO DatiRiepilogoLinee (ID_Riga,ID_Fattura,NumLinea,IVA,Natura,SpeseAccessorie,Arrotondamento,Imponibile,Imposta,EsigibilitaIVA,RifNormativa) VALUES "
                        ' Only lines that had at least one adjustment row take the recomputed
                        ' amounts. All others keep the stored columns.
                        If I_IMP <> 0 Then
                            ' The recomputed amount is written into SQL text, which needs a dot as
                            ' decimal separator, so the comma that ToString gives under a comma
                            ' culture is swapped for a dot first.
                            A1 = NumeroConDecimali(Somma2.ToString.Replace(",", "."))
                            ' Tax is recomputed from the adjusted taxable amount and the line's
                            ' VAT rate in column 12. Example: column 20 at 100, one SC row of 10
                            ' and a rate of 22 give Somma2 90 and Somma5 19.8.
                            Somma5 = ((Somma2 / 100) * CDbl(DataGridView2.Item(12, I).Value.ToString.Replace(".", ",")))
                            ' The tax gets the same comma-to-dot swap as the taxable amount before
                            ' it goes into the SQL text.
                            A2 = NumeroConDecimali(Somma5.ToString.Replace(",", "."))
                            ' Numeric columns go into the SQL text unquoted, and text columns go
                            ' in single quotes with any embedded quote doubled, so a Natura or
                            ' reference holding an apostrophe still forms a valid literal. A1 and
                            ' A2 take the place of columns 20 and 21 only in this branch.
                            QueryString = QueryString & "(" & DataGridView2.Item(0, I).Value & "," & DataGridView2.Item(1, I).Value & "," & DataGridView2.Item(3, I).Value & "," & DataGridView2.Item(16, I).Value & ",'" & DataGridView2.Item(17, I).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, I).Value & "," & DataGridView2.Item(19, I).Value & "," & A1 & "," & A2 & ",'" & DataGridView2.Item(22, I).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, I).Value.ToString.Replace("'", "''") & "')"
                        Else
                            ' Columns 20 and 21 go into the SQL text exactly as they stand in the
                            ' grid, so they must already use a dot as decimal separator, or the
                            ' statement fails.
                            QueryString = QueryString & "(" & DataGridView2.Item(0, I).Value & "," & DataGridView2.Item(1, I).Value & "," & DataGridView2.Item(3, I).Value & "," & DataGridView2.Item(16, I).Value & ",'" & DataGridView2.Item(17, I).Value.ToString.Replace("'", "''") & "'," & DataGridView2.Item(18, I).Value & "," & DataGridView2.Item(19, I).Value & "," & DataGridView2.Item(20, I).Value & "," & DataGridView2.Item(21, I).Value & ",'" & DataGridView2.Item(22, I).Value.ToString.Replace("'", "''") & "','" & DataGridView2.Item(23, I).Value.ToString.Replace("'", "''") & "')"
                        End If
                        CMD21 = New OleDbCommand(QueryString, objConnectionFTPA)
                        DA21 = CMD21.ExecuteScalar
                        ' I_IMP is also reset at the start of each line, so this second reset does
                        ' not change which branch the next line takes.
                        I_IMP = 0
                    End If
                Next

                ' The table was emptied at the start of this document, so this count equals the
                ' number of lines just inserted for it.
                QueryString = "SELECT count(*) FROM DatiRiepilogoLinee"
                CMD = New OleDbCommand(QueryString, objConnectionFTPA)
                RS = CMD.ExecuteReader
                RS.Read()
                TMP7 = RS(0)
                RS.Close()
                ' The summary heading and blocks appear only if at least one line of this document
                ' was inserted.
                If TMP7 > 0 Then
                    TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati di riepilogo per aliquota IVA e natura" & vbNewLine
                    ' Number of distinct rates, used to bound the read loop below.
                    QueryString = "SELECT count(*) FROM (Select distinct(IVA) FROM DatiRiepilogoLinee)"
                    CMD24 = New OleDbCommand(QueryString, objConnectionFTPA)
                    RS24 = CMD24.ExecuteReader
                    RS24.Read()
                    ' A document whose lines all share one rate gives 1 here, so the rate loop
                    ' below runs once.
                    ContAliquote = RS24(0)
                    RS24.Close()
                    ' Count of zero-rate rows; the Natura breakdown runs only when this is above
                    ' zero.
                    QueryString = "SELECT count(*) FROM DatiRiepilogoLinee WHERE IVA=0"
                    CMD23 = New OleDbCommand(QueryString, objConnectionFTPA)
                    RS23 = CMD23.ExecuteReader
                    RS23.Read()
                    ' Two zero-rate lines with different Natura codes give 2 here, while the
                    ' distinct-rate list holds 0 only once. The whole zero-rate group is then
                    ' handled in a single pass of the rate loop.
                    Cont23 = RS23(0)
                    RS23.Close()
                    ' No ORDER BY is given, so the rate blocks appear in whatever order the
                    ' provider returns the distinct values.
                    QueryString = "SELECT distinct(IVA) FROM DatiRiepilogoLinee"
                    CMD22 = New OleDbCommand(QueryString, objConnectionFTPA)
                    ' RS22 stays open across the whole loop while other readers are opened and
                    ' closed inside it. It is closed only after the last rate.
                    RS22 = CMD22.ExecuteReader
                    ' The loop reads exactly as many rows as the distinct-rate count returned
                    ' above instead of testing Read, so both queries must see the same table
                    ' contents.
                    For Cont22 = 0 To ContAliquote - 1
                        RS22.Read()
                        ' Zero-rate rows are not summed in this branch; they are broken down by
                        ' Natura in the Else branch, one block per Natura code.
                        If RS22(0) <> 0 Then
                            ' The rate is placed into the SQL text as read from the distinct list,
                            ' and the four sums cover only rows with that rate.
                            QueryString = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=" & RS22(0)
                            CMD = New OleDbCommand(QueryString, objConnectionFTPA)
                            RS = CMD.ExecuteReader
                            RS.Read()
                            ' The rate heading shows the distinct value from the list, not a value
                            ' read from the summed row.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Aliquota IVA (%): " & NumeroConDecimali(RS22(0)) & vbNewLine

                            ' Accessory costs and rounding appear only when their formatted sum is
                            ' not the text 0.00.
                            If NumeroConDecimali(RS(0)) <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Spese accessorie: " & NumeroConDecimali(RS(0)) & vbNewLine
                            If NumeroConDecimali(RS(1)) <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Arrotondamento: " & NumeroConDecimali(RS(1)) & vbNewLine

                            ' The contribution value is added to the taxable total of the fund's
                            ' own VAT rate only, before the tax is derived from it.
                            Dim RivalsaAliquota As Double = 0
                            ' AliquotaCassa comes from Val and the group rate from CDbl, and they
                            ' must be equal numbers. A cassa rate of 22.00 matches the rate group
                            ' 22.
                            If CDbl(RS22(0)) = AliquotaCassa Then RivalsaAliquota = RivalsaINPS
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Totale imponibile/importo: " & NumeroConDecimali(RS(2) + RivalsaAliquota) & vbNewLine
                            ' The tax is recomputed from the taxable total and the rate, and the
                            ' summed Imposta column is not used. A sum of 90 plus a contribution
                            ' of 0.4 at rate 22 gives 90.4 and 19.888 before formatting.
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Totale imposta: " & NumeroConDecimali(((RS(2) + RivalsaAliquota) / 100) * RS22(0)) & vbNewLine

                            QueryString = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=" & RS22(0)
                            CMD25 = New OleDbCommand(QueryString, objConnectionFTPA)
                            ' The reader for this rate's first row is opened while RS and RS22 are
                            ' still open on the same connection.
                            RS25 = CMD25.ExecuteReader
                            ' Only the first row of this rate group supplies the Esigibilità code
                            ' and the normative reference; other lines with the same rate are not
                            ' read for these two fields.
                            RS25.Read()
                            ' I, D and S each get a label; an empty value prints nothing.
                            If RS25(0) <> "" Then
                                If RS25(0) = "I" Then NumeroSoci = " (esigibilità immediata)"
                                If RS25(0) = "D" Then NumeroSoci = " (esigibilità differita)"
                                If RS25(0) = "S" Then NumeroSoci = " (scissione dei pagamenti)"
                                TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Esigibilità IVA: " & RS25(0) & NumeroSoci & vbNewLine
                            End If
                            ' The normative reference is printed only when the first row of the
                            ' group has one.
                            If RS25(1) <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Riferimento normativo: " & RS25(1) & vbNewLine
                            RS25.Close()

                            TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                            ' RS is closed only after the esigibility reader, so each rate block
                            ' uses and releases its own two readers.
                            RS.Close()
                        Else
                            If Cont23 > 0 Then
                                ' Number of distinct Natura codes among the zero-rate rows, which
                                ' bounds the read loop just below in the same way.
                                QueryString = "SELECT count(*) FROM (Select distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0)"
                                ' For zero-rate lines with two different Natura codes, this count
                                ' is 2 and two blocks are printed.
                                CMD26 = New OleDbCommand(QueryString, objConnectionFTPA)
                                RS26 = CMD26.ExecuteReader
                                RS26.Read()
                                CONT27 = RS26(0)
                                RS26.Close()

                                QueryString = "SELECT distinct(Natura) FROM DatiRiepilogoLinee WHERE IVA=0"
                                CMD25 = New OleDbCommand(QueryString, objConnectionFTPA)
                                RS25 = CMD25.ExecuteReader
                                ' Each pass handles one Natura code: sums, then esigibility and
                                ' reference, then a blank line.
                                For Cont271 = 0 To CONT27 - 1
                                    RS25.Read()

                                    ' Natura goes into the SQL in quotes with any embedded quote
                                    ' doubled, as in the inserts.
                                    QueryString = "SELECT SUM(SpeseAccessorie),SUM(Arrotondamento),SUM(Imponibile),SUM(Imposta) FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & RS25(0).ToString.Replace("'", "''") & "'"
                                    CMD26 = New OleDbCommand(QueryString, objConnectionFTPA)
                                    RS26 = CMD26.ExecuteReader
                                    RS26.Read()

                                    ' The rate is printed as the fixed text 0.00, since every row
                                    ' in this group was selected with IVA=0.
                                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Aliquota IVA (%): 0.00" & vbNewLine
                                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Natura: " & RS25(0) & vbNewLine

                                    If NumeroConDecimali(RS26(0)) <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Spese accessorie: " & NumeroConDecimali(RS26(0)) & vbNewLine
                                    If NumeroConDecimali(RS26(1)) <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Arrotondamento: " & NumeroConDecimali(RS26(1)) & vbNewLine

                                    ' The taxable total is the plain sum for this Natura, with no
                                    ' contribution added.
                                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Totale imponibile/importo: " & NumeroConDecimali(RS26(2)) & vbNewLine
                                    TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Totale imposta: " & NumeroConDecimali((RS26(3) + ((RivalsaINPS / 100) * RS22(0))) / 10000) & vbNewLine

                                    QueryString = "SELECT EsigibilitaIVA,RifNormativa FROM DatiRiepilogoLinee WHERE IVA=0 AND Natura='" & RS25(0).ToString.Replace("'", "''") & "'"
                                    CMD27 = New OleDbCommand(QueryString, objConnectionFTPA)
                                    RS27 = CMD27.ExecuteReader
                                    RS27.Read()
                                    If RS27(0) <> "" Then
                                        If RS27(0) = "I" Then
                                            NumeroSoci = " (esigibilità immediata)"
                                        Else
                                            NumeroSoci = " (esigibilità differita)"
                                        End If
                                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Esigibilità IVA: " & RS27(0) & NumeroSoci & vbNewLine
                                    End If
                                    If RS27(1) <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Riferimento normativo: " & RS27(1) & vbNewLine
                                    RS27.Close()

                                    ' Both readers of this Natura are closed before the next code
                                    ' is read from RS25.
                                    TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                                    RS26.Close()
                                Next
                                ' The Natura list reader is closed once all CONT27 codes have been
                                ' read.
                                RS25.Close()
                            End If
                        End If
                    Next
                    RS22.Close()
                End If

                ' Closed after each document's summary, so the next iteration starts from a closed
                ' connection.
                If objConnectionFTPA.State = ConnectionState.Open Then
                    objConnectionFTPA.Close()
                End If


            End If
            ' This indentation carries into the first line of the section that follows.
            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab

            '#################################################################################################################################
            '################################################################################ VEICOLI
            If DataGridView19.RowCount > 0 Then
                ' Only the first matching vehicle row is used for each document. Exit For leaves
                ' the scan there.
                For IV = 0 To DataGridView19.RowCount - 1
                    If DataGridView19.Item(1, IV).Value = Cont24 Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati Veicoli" & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Data: " & DataGridView19.Item(2, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Tot.Percorso: " & DataGridView19.Item(3, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                        Exit For
                    End If
                Next
            End If
            '#################################################################################################################################
            If DataGridView21.RowCount > 0 Then
                ' Only the first matching payment row of a document is printed, so a second
                ' payment row with the same key does not appear.
                For IV = 0 To DataGridView21.RowCount - 1
                    If DataGridView21.Item(1, IV).Value = Cont24 Then
                        TestoVisualizzazione20 = TestoVisualizzazione20 & "Dati Pagamento" & vbNewLine
                        ' The payment terms line is printed as stored, and the detail heading
                        ' follows at the left margin without indentation.
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Condizioni Pagamento: " & DataGridView21.Item(2, IV).Value & vbNewLine

                        TestoVisualizzazione20 = TestoVisualizzazione20 & "Dettaglio Pagamento" & vbNewLine

                        If DataGridView21.Item(3, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Beneficiario: " & DataGridView21.Item(3, IV).Value & vbNewLine

                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Modalità pagamento:" & DataGridView21.Item(4, IV).Value & vbNewLine

                        ' The reference date appears unless it still holds the placeholder. Due
                        ' date and amount just below are printed unconditionally.
                        If DataGridView21.Item(5, IV).Value <> "AAAA-MM-GG" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Data riferimento termini pagamento: " & DataGridView21.Item(5, IV).Value & vbNewLine
                        ' A value of exactly 0 days is treated as absent.
                        If DataGridView21.Item(6, IV).Value <> "0" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Giorni termini pagamento: " & DataGridView21.Item(6, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Data scadenza pagamento: " & DataGridView21.Item(7, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Importo pagamento: " & DataGridView21.Item(8, IV).Value & vbNewLine

                        If DataGridView21.Item(9, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Codice ufficio postale: " & DataGridView21.Item(9, IV).Value & vbNewLine

                        ' The receipt person fields are printed for every payment method except
                        ' MP01 and MP16. Surname, name and tax code then appear even if empty, and
                        ' the title only when filled.
                        If DataGridView21.Item(4, IV).Value <> "MP01" And DataGridView21.Item(4, IV).Value <> "MP16" Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Cognome quietanza: " & DataGridView21.Item(10, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Nome quietanza: " & DataGridView21.Item(11, IV).Value & vbNewLine
                            TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "CFquietanza: " & DataGridView21.Item(12, IV).Value & vbNewLine
                            If DataGridView21.Item(13, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Titolo quietanza: " & DataGridView21.Item(13, IV).Value & vbNewLine
                        End If

                        ' The bank fields are printed one by one, each only when its column has
                        ' text.
                        If DataGridView21.Item(14, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Istituto finanziario: " & DataGridView21.Item(14, IV).Value & vbNewLine
                        If DataGridView21.Item(15, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "IBAN: " & DataGridView21.Item(15, IV).Value & vbNewLine
                        If DataGridView21.Item(16, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "ABI: " & DataGridView21.Item(16, IV).Value & vbNewLine
                        If DataGridView21.Item(17, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "CAB: " & DataGridView21.Item(17, IV).Value & vbNewLine
                        If DataGridView21.Item(18, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "BIC: " & DataGridView21.Item(18, IV).Value & vbNewLine
                        ' The text 0.00 means no early payment discount.
                        If DataGridView21.Item(19, IV).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Sconto pagamento anticipato: " & DataGridView21.Item(19, IV).Value & vbNewLine
                        ' The early payment limit and penalty start dates are hidden only while
                        ' they hold the placeholder, and the penalty amount only when it is
                        ' exactly 0.00.
                        If DataGridView21.Item(20, IV).Value <> "AAAA-MM-GG" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Data limite pagamento anticipato: " & DataGridView21.Item(20, IV).Value & vbNewLine
                        If DataGridView21.Item(21, IV).Value <> "0.00" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Penalità pagamenti ritardati: " & DataGridView21.Item(21, IV).Value & vbNewLine
                        If DataGridView21.Item(22, IV).Value <> "AAAA-MM-GG" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Data decorrenza penale: " & DataGridView21.Item(22, IV).Value & vbNewLine
                        If DataGridView21.Item(23, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Codice pagamento: " & DataGridView21.Item(23, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                        Exit For
                    End If
                Next
            End If
            '#################################################################################################################################
            UNO = 0
            '############################################################################ Allegati
            If DataGridView22.RowCount > 0 Then
                ' Every matching attachment row is printed, each followed by a blank line.
                For IV = 0 To DataGridView22.RowCount - 1
                    If DataGridView22.Item(1, IV).Value = Cont24 Then
                        ' The heading is written once, before the first attachment of this
                        ' document.
                        If UNO = 0 Then
                            TestoVisualizzazione20 = TestoVisualizzazione20 & "Allegati" & vbNewLine
                            UNO = 1
                        End If
                        ' Name and compression algorithm are printed unconditionally. Format and
                        ' description are printed only when filled, and the attachment content
                        ' from column 2 comes last.
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Nome attachment: " & DataGridView22.Item(3, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Algoritmo compressione: " & DataGridView22.Item(4, IV).Value & vbNewLine
                        If DataGridView22.Item(5, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Formato attachment: " & DataGridView22.Item(5, IV).Value & vbNewLine
                        If DataGridView22.Item(6, IV).Value <> "" Then TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Descrizione attachment: " & DataGridView22.Item(6, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & Tab & "Attachment: " & DataGridView22.Item(2, IV).Value & vbNewLine
                        TestoVisualizzazione20 = TestoVisualizzazione20 & vbNewLine
                    End If
                Next
            End If
            ' UNO is left at 0 so the next document starts its sections from a cleared flag.
            UNO = 0
            '############################################################################
        Next

        ' The text is assigned once, after every document has been appended.
        VARTextbox2 = TestoVisualizzazione20

    End Sub

End Class
